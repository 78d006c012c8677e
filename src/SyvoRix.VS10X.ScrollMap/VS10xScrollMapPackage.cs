using System;
using System.ComponentModel.Design;
using System.Runtime.InteropServices;
using Microsoft.VisualStudio.Shell;
using SyvoRix.VS10X.Common;

namespace SyvoRix.VS10X.ScrollMap
{
    /* tell package manager that we have a package that does not need language service */
    [PackageRegistrationAttribute(UseManagedResourcesOnly = true)]
    [InstalledProductRegistrationAttribute("VS10x Scroll Map Package", "Display edit, CodeSMART extended find and other CodeSMART result items location on an area to the left of the editor's vertical scrollbar", "1.1")]
    /* defines the scroll map package service */
    [ProvideService(typeof(SID_ScrollMapService), 
        ServiceName = "VS10x Scroll Map Controller Service")]
    [GuidAttribute("996522C7-B683-47E3-8F4C-CD64996F7052")]

    public sealed class VS10xScrollMapPackage : Package
    {
        public VS10xScrollMapPackage()
        {
        }

        /// <summary>
        /// Initialization of the package.
        /// defines the service for the provider
        /// </summary>
        protected override void Initialize()
        {
            // Base initialization runs first so the package's service container is ready before
            // the service is added to it.
            base.Initialize();

            /* create service */
            try
            {
                ScrollMapService service = new ScrollMapService();

                // A constructor never yields null, so in practice only the add branch runs.
                if (service != null)
                {
                    ((IServiceContainer)this).AddService(typeof(SID_ScrollMapService), service, true /* promote */);
                }
                else
                    Xout.LogInf("Registrar.Initialize - could not create ScrollMapService is null");
            }
            catch (Exception Exc)
            {
                // Any failure is logged and swallowed, so the package still loads, just without
                // the service.
                Xout.LogExc(Exc);
            }
        }
    }
}
