/*
 * Visual Studio package that wires the marker menu commands to the highlight service. Initialize
 * registers five menu commands under the shared command-set GUID, one per color plus unmark, and
 * then registers a single YellowMarkerService instance. When a command fires, its handler finds
 * the focused text view and refuses to act on an empty selection. It then fetches the service
 * through GetService and asks it to color or clear the selection. The package keeps no fields, so
 * any per-view highlight state lives behind the service.
 */
using System;
using System.ComponentModel.Design;
using System.Runtime.InteropServices;
using System.Windows;
using SyvoRix.VS10X.Common;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.TextManager.Interop;

namespace SyvoRix.VS10X.CodeMarker
{
    [PackageRegistration(UseManagedResourcesOnly = true)]
    [Guid("471B76E9-AD56-4284-90C5-A90DBEB7B0C4")]
    [ProvideService(typeof(SID_YellowMarkerService), ServiceName = "VS10x Code Marker Controller Service")]
    [ProvideMenuResource("Menus.ctmenu", 1)]
    [InstalledProductRegistration("VS10x Code Marker Package", "Use colored markers to highlight code. Classic yellow, green, cyan and magenta are available.", "1.2")]
    public sealed class VS10xCodeMarkerPackage : Package
    {
        public VS10xCodeMarkerPackage() {}

        /// <summary>
        /// The shell calls this when the package loads. Everything after base.Initialize sits in
        /// one try block, so an exception part-way leaves the later commands or the service
        /// unregistered and is only passed to Xout.LogExc.
        /// </summary>
        protected override void Initialize()
        {
            base.Initialize();

            try
            {
                OleMenuCommandService mcs = GetService(typeof(IMenuCommandService)) as OleMenuCommandService;
                // Without the menu command service no commands are added, but the highlight
                // service below is still registered.
                if (null != mcs)
                {
                    // Create the command for the menu item.
                    CommandID menuCommandIDY = new CommandID(Guids.guidCodeMarkerPkgCmdSet, CmdIDs.cmdidCodeMarkerYellow);
                    // Each OleMenuCommand binds one command ID to its callback; the same three
                    // steps repeat for green, cyan, magenta and unmark.
                    OleMenuCommand menuItemCommandY = new OleMenuCommand(MenuCommandCallbackYellow, menuCommandIDY);
                    mcs.AddCommand(menuItemCommandY);
             
                    CommandID menuCommandIDG = new CommandID(Guids.guidCodeMarkerPkgCmdSet, CmdIDs.cmdidCodeMarkerGreen);
                    OleMenuCommand menuItemCommandG = new OleMenuCommand(MenuCommandCallbackGreen, menuCommandIDG);
                    mcs.AddCommand(menuItemCommandG);
              
                    CommandID menuCommandIDC = new CommandID(Guids.guidCodeMarkerPkgCmdSet, CmdIDs.cmdidCodeMarkerCyan);
                    OleMenuCommand menuItemCommandC = new OleMenuCommand(MenuCommandCallbackCyan, menuCommandIDC);
                    mcs.AddCommand(menuItemCommandC);

                    CommandID menuCommandIDM = new CommandID(Guids.guidCodeMarkerPkgCmdSet, CmdIDs.cmdidCodeMarkerMagenta);
                    OleMenuCommand menuItemCommandM = new OleMenuCommand(MenuCommandCallbackMagenta, menuCommandIDM);
                    mcs.AddCommand(menuItemCommandM);

                    CommandID menuCommandIDN = new CommandID(Guids.guidCodeMarkerPkgCmdSet, CmdIDs.cmdidCodeMarkerNone);
                    OleMenuCommand menuItemCommandN = new OleMenuCommand(MenuCommandCallbackNone, menuCommandIDN);
                    mcs.AddCommand(menuItemCommandN);
                }

                // One instance serves every view and every command. Handlers look it up at click
                // time, so registering it after the commands is fine.
                var yellowMarkerService = new YellowMarkerService();
                // The third AddService argument, true, promotes the service to the parent
                // container so code outside this package can obtain it.
                if (null != yellowMarkerService)
                {
                  ((IServiceContainer)this).AddService(typeof(SID_YellowMarkerService), yellowMarkerService, true);
                }
                else
                {
                  Xout.LogInf("Registrar.Initialize - yellowMarkerService is null");
                }
            }
            catch (Exception x)
            {
                Xout.LogExc(x);
            }
        }

        /// <summary>
        /// Returns the focused view, or null when the text manager is unavailable or none is
        /// returned; callers treat null as nothing to do.
        /// </summary>
        private IVsTextView _GetActiveView()
        {
            IVsTextView textView = null;

            var txtMan = GetService(typeof(VsTextManagerClass)) as IVsTextManager;
            if (null != txtMan)
            {
                // Convert.ToInt16(true) is 1, the must-have-focus flag, and the null buffer places
                // no buffer restriction.
                txtMan.GetActiveView(Convert.ToInt16(true), null, out textView);
            }
            else
            {
                Xout.LogInf("NULL VsTextManager");
            }

            return textView;
        }

        /// <summary>
        /// Shared by the four color handlers. It stops with a warning box when nothing is selected
        /// and otherwise hands the view and color to the service; with no view or no service it
        /// does nothing, silently.
        /// </summary>
        private void _ApplyHighlight(HighlightColor color)
        {
            IVsTextView textView = _GetActiveView();
            if (textView != null)
            {
                string selectedText = string.Empty;
                textView.GetSelectedText(out selectedText);

                // An empty selection returns here, before the service is looked up.
                if (selectedText.Length == 0)
                {
                    MessageBox.Show("No selection to mark. Please select a piece of code and then try again.", "VS10x Code Marker", MessageBoxButton.OK, MessageBoxImage.Exclamation);
                    return;
                }

                // The service is resolved on every click rather than cached in a field.
                IYellowMarkerService srv = GetService(typeof(SID_YellowMarkerService)) as IYellowMarkerService;
                if (srv != null)
                {
                    srv.HighlightSelection(textView, color);
                }
            }
        }

        /// <summary>
        /// Handler invoked when the highlight (i.e YellowMarker) menu is clicked.
        /// </summary>
        private void MenuCommandCallbackYellow(object caller, EventArgs args)
        {
            // Each color callback differs only in the HighlightColor it passes.
            _ApplyHighlight(HighlightColor.Yellow);
        }

        /// <summary>
        /// Handler invoked when the highlight (i.e YellowMarker) menu is clicked.
        /// </summary>
        private void MenuCommandCallbackGreen(object caller, EventArgs args)
        {
            _ApplyHighlight(HighlightColor.Green);
        }

        /// <summary>
        /// Handler invoked when the highlight (i.e YellowMarker) menu is clicked.
        /// </summary>
        private void MenuCommandCallbackCyan(object caller, EventArgs args)
        {
            _ApplyHighlight(HighlightColor.Cyan);
        }

        /// <summary>
        /// Handler invoked when the highlight (i.e YellowMarker) menu is clicked.
        /// </summary>
        private void MenuCommandCallbackMagenta(object caller, EventArgs args)
        {
            _ApplyHighlight(HighlightColor.Magenta);
        }

        /// <summary>
        /// Handler invoked when the unmark menu is clicked.
        /// </summary>
        private void MenuCommandCallbackNone(object caller, EventArgs args)
        {
            // Mirrors _ApplyHighlight but ends in UnhighlightSelection; the check below rejects
            // only an empty selection.
            IVsTextView textView = _GetActiveView();
            if (textView != null)
            {
                string selectedText = string.Empty;
                textView.GetSelectedText(out selectedText);

                if (selectedText.Length == 0)
                {
                    MessageBox.Show("No selection to unmark or current selection not marked. Please select a marked piece of code and then try again.", "VS10x Code Marker", MessageBoxButton.OK, MessageBoxImage.Exclamation);
                    return;
                }

                IYellowMarkerService srv = GetService(typeof(SID_YellowMarkerService)) as IYellowMarkerService;
                if (srv != null)
                {
                    srv.UnhighlightSelection(textView);
                }
            }
        }
    }
}
