/*
 * Defines the Visual Studio package that, when the shell initializes it, creates one
 * SuperCopyPasteService and registers it under the SID_SuperCopyPasteService type. Other
 * components can then obtain the service from the package's service container. The attributes
 * describe the package and advertise that service to the shell. An exception during setup is
 * logged rather than rethrown, so the package stays loaded without the service.
 */
using System;
using System.Runtime.InteropServices;

using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Shell.Interop;
using System.ComponentModel.Design;
using System.Diagnostics.CodeAnalysis;
using System.Windows;
using Microsoft.VisualStudio.Editor;
using Microsoft.VisualStudio.Text;
using Microsoft.VisualStudio.Utilities;
using Microsoft.VisualStudio.Text.Operations;
using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.Text.Classification;

using System.Timers;
using System.Windows.Controls;

using SyvoRix.VS10X.Common;

namespace SyvoRix.VS10X.SuperCopyPaste {
	////////////////////////////////////////////////////////////////////////////////

	[PackageRegistration(UseManagedResourcesOnly = true)]
	[InstalledProductRegistration("VS10x Super Copy Paste Package", "Add multiple copy and paste buffers to the VS 2010 editor. Features on-paste buffers visualization.", "1.2")]
	[ProvideService(typeof(SID_SuperCopyPasteService), ServiceName = "VS10x Super Copy Paste Service")]
	[Guid("39C83D88-C91B-40D0-8319-4BE556D10331")]
	public sealed class VS10xSuperCopyPastePackage : Package {

		////////////////////////////////////////////////////////////////////////////////

		public VS10xSuperCopyPastePackage() {
		}

		////////////////////////////////////////////////////////////////////////////////

		protected override void Initialize() {
			base.Initialize();
			try {
				// The AddService call below passes true for promote, so the service is also
				// offered to parent service containers beyond this package.
				var superCopyPasteService = new SuperCopyPasteService();
				if (superCopyPasteService != null) {
					((IServiceContainer)this).AddService(typeof(SID_SuperCopyPasteService), superCopyPasteService, true);
				}
				else {
					Xout.LogInf("Registrar.Initialize - SuperCopyPasteService is null");
				}
			}
			catch (Exception ex) {
				// Logging here keeps a setup exception from escaping Initialize into the shell's
				// package load.
				Xout.LogExc(ex);
			}
		}
	}
}
