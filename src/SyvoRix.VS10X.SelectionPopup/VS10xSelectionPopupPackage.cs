/*
 * Visual Studio package that, on initialization, creates the popup events service and the
 * controller service. It publishes both through its service container under the
 * SID_SelectionPopupEventsService and SID_SelectionPopupControllerService types, which the
 * ProvideService attributes declare to the shell. Both services are created only when the shell's
 * text manager is available; the events service keeps the text manager so it can locate the active
 * view. Failures are logged rather than thrown, so a problem here leaves the services unregistered
 * without stopping package load.
 */
namespace SyvoRix.VS10X.SelectionPopup
{
    using SyvoRix.VS10X.Common;
    using Microsoft.VisualStudio.Shell;
    using Microsoft.VisualStudio.TextManager.Interop;
    using System;
    using System.ComponentModel.Design;
    using System.Diagnostics.CodeAnalysis;
    using System.Runtime.InteropServices;
    using System.Runtime.Versioning;
    
    /// <summary>
    /// Selection popup package registration class.
    /// </summary>
    [PackageRegistration(UseManagedResourcesOnly = true)]
    [InstalledProductRegistration("VS10x Selection Popup Package",
                  "Display a semi-transparent contextual toolbar nearby the code selection",
                  "1.2")]
    [ProvideService(typeof(SID_SelectionPopupEventsService),
        ServiceName = "VS10x Selection Popup Events Provider")]
    [ProvideService(typeof(SID_SelectionPopupControllerService),
        ServiceName = "VS10x Selection Popup Controller Service")]
    [Guid("6477FAA7-6F26-4E00-840B-23BEFF4C86A3")]
    public sealed class VS10xSelectionPopupPackage : Microsoft.VisualStudio.Shell.Package
    {
        public VS10xSelectionPopupPackage()
        {

       }

        protected override void Initialize()
        {
            // Base initialization runs first so that GetService and the package's service
            // container are ready before the services are added.
            base.Initialize();
            try
            {
                // A null result from GetService is handled by the else branch, while a result of
                // the wrong type makes the cast throw into the catch below.
                IVsTextManager textManager = (IVsTextManager)(GetService(typeof(SVsTextManager)));
                if (textManager != null)
                {
                    ISelectionPopupEventsService selectionPopupEventsService = new SelectionPopupEventsService(textManager);
                    if (selectionPopupEventsService != null)
                    {
                        ((IServiceContainer)this).AddService(typeof(SID_SelectionPopupEventsService), selectionPopupEventsService, true);
                    }
                    else
                    {
                        Xout.LogInf("Registrar.Initialize - selectionPopupEventsService is null");
                    }

                    // This service does not need the text manager, yet it is registered only
                    // inside this branch, so it is absent whenever the text manager is missing.
                    ISelectionPopupControllerService selectionPopupControllerService = new SelectionPopupControllerService();
                    if (selectionPopupControllerService != null)
                    {
                        ((IServiceContainer)this).AddService(typeof(SID_SelectionPopupControllerService), selectionPopupControllerService, true);
                    }
                    else
                    {
                        Xout.LogInf("Registrar.Initialize - selectionPopupControllerService is null");
                    }
                }
                else
                {
                    Xout.LogInf("Registrar.Initialize - textManager is null");
                }
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }
    }
}
