/*
 * Package whose Initialize, after the base setup, creates an OptionsService with all six switches
 * enabled. It adds that object to its service container under SID_OptionsService with promote set
 * to true, so the service is offered beyond this package. Failures are logged, not rethrown.
 */
using System;
using System.ComponentModel.Design;
using System.Runtime.InteropServices;

using Microsoft.VisualStudio.Shell;


namespace SyvoRix.VS10X.Common
{
    [PackageRegistration(UseManagedResourcesOnly = true)]
    [InstalledProductRegistration("VS10x Common Package", "VS10x Common Package", "1.1")]
    [ProvideService(typeof(SID_OptionsService), ServiceName = "VS10x Options Service")]
    [Guid("7FD39BD7-19F5-4833-B66A-FD8F922D9E2B")]
    public sealed class VS10xCommonPackage : Package
    {
        public VS10xCommonPackage()
        {
        }

        protected override void Initialize()
        {
            base.Initialize();
            try
            {
                OptionsService optionsService = new OptionsService(true, true, true, true, true, true);
                ((IServiceContainer)this).AddService(typeof(SID_OptionsService), optionsService, true);
            }
            catch (Exception exc)
            {
                Xout.LogExc(exc);
            }
        }
    }
}
