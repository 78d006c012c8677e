/*
 * A Visual Studio package that, when the shell initializes it, creates the marker-span controller
 * service and the AutoText controller service and publishes each through its own service container
 * under its SID type. The ProvideService attributes register those service types with the shell.
 * Initialize calls base.Initialize first, so the package's service container exists before
 * services are added. An exception during creation or registration is logged and swallowed, so
 * services not yet added stay unregistered but package loading is not failed.
 */
namespace SyvoRix.VS10X.CS10Support
{
	#region Using directives
	using System;
	using System.Diagnostics.CodeAnalysis;
	using System.Runtime.InteropServices;

	using Microsoft.VisualStudio;
	using Microsoft.VisualStudio.Shell;
	using Microsoft.VisualStudio.Shell.Interop;
	using Microsoft.Win32;
	using System.ComponentModel.Design;
	using SyvoRix.VS10X.Common;
	#endregion

	[PackageRegistration(UseManagedResourcesOnly = true)]
	[InstalledProductRegistration("CodeSMART Support Package", "CodeSMART Support Package", "1.0")]
	[ProvideService(typeof(SID_MarkerSpansControllerService), ServiceName = "CodeSMART Markers Support Service")]
	[ProvideService(typeof(SID_AutoTextTTControllerService), ServiceName = "CodeSMART AutoText Support Service")]

	[Guid("33AE2558-4D23-4628-A898-5D1A7AF78A3D")]

	public sealed class CodeSMART10SupportPackage : Package
	{
		public CodeSMART10SupportPackage()
		{
		}

		protected override void Initialize()
		{
			base.Initialize();
			try
			{
				// Passing true as the last AddService argument promotes the service to the parent
				// container, so components outside this package can query it by
				// SID_MarkerSpansControllerService.
				MarkerSpansControllerService markerSpansControllerService = new MarkerSpansControllerService();
				if (markerSpansControllerService != null)
				{
					((IServiceContainer)this).AddService(typeof(SID_MarkerSpansControllerService), markerSpansControllerService, true);
				}
				else
				{
					Xout.LogInf("Registrar.Initialize - MarkerSpansControllerService is null");
				}

				// The AutoText service is registered the same way as the marker service, under its
				// own SID type.
				AutoTextTTControllerService autoTextTTControllerService = new AutoTextTTControllerService();
				if (autoTextTTControllerService != null)
				{
					((IServiceContainer)this).AddService(typeof(SID_AutoTextTTControllerService), autoTextTTControllerService, true);
				}
				else
				{
					Xout.LogInf("Registrar.Initialize - AutoTextTTControllerService is null");
				}
			}
			catch (Exception exc) { Xout.LogExc(exc); }
		}
	}
}
