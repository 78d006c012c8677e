/*
 * Visual Studio package that publishes a CodeMapControllerService as a service and binds two menu
 * commands, Show and Customize, to callbacks. Each callback finds the active text view and runs
 * _EnableForLanguage, so that a disabled language can be switched on in the registry options. It
 * then asks the controller service to show and focus the map or to open its customize dialog. The
 * view and service lookups log or swallow failures and yield null, so the callbacks check for null
 * at each step instead of throwing.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows; using EnvDTE; using EnvDTE80;
using SyvoRix.VS10X.Common;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.TextManager.Interop;

namespace SyvoRix.VS10X.CodeMap
{
    /// <summary>
    /// These attributes are read at registration. They declare the service, the command table
    /// resource, the product entry, and a UI context, given by GUID, that loads the package
    /// automatically.
    /// </summary>
    [PackageRegistration(UseManagedResourcesOnly = true), 
    ProvideService(typeof(SID_CodeMapControllerService), ServiceName = "VS10x CodeMAP Controller Service"),
    Guid(Guids.guidCodeMapPkgString),
    // We are going to use the extensible menu, so we need to register the menu resource (.ctmenu file)
    ProvideMenuResource("Menus.ctmenu", 1),
    InstalledProductRegistration("VS10x CodeMAP Package", 
        "Powerful Visual Studio code editor visualizer (C#, VB, C++).", "1.1"),
    ProvideAutoLoad("{F1536EF8-92EC-443C-9ED7-FDADF150DA82}")]
    public sealed class VS10xCodeMapPackage : Package
    {
        /// <summary>
        /// Publishes the controller service and wires the Show and Customize commands.
        /// </summary>
        protected override void Initialize()
        {
            base.Initialize();
            // The true argument to AddService promotes the service to Visual Studio's global
            // service container, so it can be obtained outside this package. A failure in any step
            // is logged and skips the steps after it.
            try
            {
                ((System.ComponentModel.Design.IServiceContainer)this).AddService(typeof(SID_CodeMapControllerService), new CodeMapControllerService(), true);
                var mcs = GetService(typeof(System.ComponentModel.Design.IMenuCommandService)) as OleMenuCommandService;
                if (mcs != null)
                {
                    // Each command is matched by the command-set GUID plus its ID from CmdIDs,
                    // which must agree with the entries in the menu resource.
                    mcs.AddCommand(new OleMenuCommand(_MenuCallback_Show, new System.ComponentModel.Design.CommandID(Guids.guidVS10xCmdSet, CmdIDs.cmdidShowCodeMap)));
                    mcs.AddCommand(new OleMenuCommand(_MenuCallback_Customize, new System.ComponentModel.Design.CommandID(Guids.guidVS10xCmdSet, CmdIDs.cmdidCustomizeCodeMap)));
                }
            }
            catch (Exception e)
            {
                Xout.LogExc(e);
            }
        }

        /// <summary>
        /// Does nothing when no active text view is found, unlike the Customize callback, which
        /// shows an error.
        /// </summary>
        private void _MenuCallback_Show(object caller, EventArgs args)
        {
            var wpfTextView = _GetWpfTextView();
            if (wpfTextView != null)
            {
                // A true result means the user has just enabled the language and was told to
                // reopen the window, so the map is not shown now.
                if (_EnableForLanguage(wpfTextView, "CodeMAP window"))
                {
                    return;
                }

                var controllerService = _GetControllerService();
                if (controllerService != null)
                {
                    try
                    {
                        // SetFocus follows Show so that focus moves to the map just made visible.
                        // An exception from either call is logged.
                        controllerService.Show(wpfTextView);
                        controllerService.SetFocus(wpfTextView);
                    }
                    catch (Exception e)
                    {
                        Xout.LogExc("Exception in Show or SetFocus", e);
                    }
                }
            }
        }

        /// <summary>
        /// Returns true only when the view's language is VB, C# or C++, its flag reads false, and
        /// the user agrees to enable it; the flag is then saved as 1. Any other language, an
        /// enabled flag, or a No answer returns false, and the caller carries on. For example, a
        /// "Roslyn C#" buffer with EnabledInCS stored as 0 prompts the user, and a Yes writes 1 and
        /// returns true.
        /// </summary>
        private bool _EnableForLanguage(IWpfTextView wpfTextView, string detail)
        {
            // Is this an enabled language?
            string language = string.Empty;
            // If the content type cannot be read, the name stays empty, matches no branch, and the
            // method returns false.
            try { language = wpfTextView.TextBuffer.ContentType.TypeName; }
            catch { }
            var options = new BasicOptionsManager();
            // Content-type names are compared exactly, including case, and both names that a VB or
            // C# buffer may carry are accepted.
            if (language.Equals("Basic") ||
                language.Equals("Roslyn Visual Basic"))
            {
                if (!(bool)options.LoadOption(BasicOptionKind.EnabledInVB))
                {
                    if (System.Windows.MessageBox.Show(
                        "VS10x CodeMAP is currently disabled for VB and in order " +
                        "to show the " + detail + " at this place, it has to be enabled.\n\n" +
                        "Automatically enable VS10x CodeMAP now for VB?",
                        "VS10x CodeMAP", MessageBoxButton.YesNo, MessageBoxImage.Question) ==
                            MessageBoxResult.Yes)
                    {
                        options.SaveOption(BasicOptionKind.EnabledInVB, 1);
                        System.Windows.MessageBox.Show(
                            "VS10x CodeMAP has been enabled for VB, please close and reopen " +
                            "all VB code windows (including this one)", 
                            "VS10x CodeMAP",  MessageBoxButton.OK, MessageBoxImage.Information);
                        return true;
                    }
                }
            }
            else if (language.Equals("CSharp") ||
                language.Equals("Roslyn C#"))
            {
                if (!(bool)options.LoadOption(BasicOptionKind.EnabledInCS))
                {
                    if (System.Windows.MessageBox.Show(
                        "VS10x CodeMAP is currently disabled for C# and in order " +
                        "to show the " + detail + " at this place, it has to be enabled.\n\n" +
                        "Automatically enable VS10x CodeMAP now for C#?",
                        "VS10x CodeMAP", MessageBoxButton.YesNo, MessageBoxImage.Question) ==
                            MessageBoxResult.Yes)
                    {
                        options.SaveOption(BasicOptionKind.EnabledInCS, 1);
                        System.Windows.MessageBox.Show(
                            "VS10x CodeMAP has been enabled for C#, please close and reopen " +
                            "all C# code windows (including this one)", 
                            "VS10x CodeMAP",  MessageBoxButton.OK, MessageBoxImage.Information);
                        return true;
                    }
                }
            }
            else if (language.Equals("C/C++"))
            {
                if (!(bool)options.LoadOption(BasicOptionKind.EnabledInCPP))
                {
                    if (System.Windows.MessageBox.Show(
                        "VS10x CodeMAP is currently disabled for C++ and in order " +
                        "to show the " + detail + " at this place, it has to be enabled.\n\n" +
                        "Automatically enable VS10x CodeMAP now for C++?",
                        "VS10x CodeMAP", MessageBoxButton.YesNo, MessageBoxImage.Question) ==
                            MessageBoxResult.Yes)
                    {
                        options.SaveOption(BasicOptionKind.EnabledInCPP, 1);
                        System.Windows.MessageBox.Show(
                            "VS10x CodeMAP has been enabled for C++, please close and reopen " +
                            "all C++ code windows (including this one)", 
                            "VS10x CodeMAP",  MessageBoxButton.OK, MessageBoxImage.Information);
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Follows the same steps as the Show callback but opens the customize dialog, and it
        /// reports a missing active view in an error box.
        /// </summary>
        private void _MenuCallback_Customize(object caller, EventArgs args)
        {
            var wpfTextView = _GetWpfTextView();
            if (wpfTextView != null)
            {
                if (_EnableForLanguage(wpfTextView, "'VS10x CodeMAP - Customize' dialog"))
                {
                    return;
                }

                var controllerService = _GetControllerService();
                if (controllerService != null)
                {
                    try
                    {
                        controllerService.ShowCustomize(wpfTextView);
                    }
                    catch (Exception e)
                    {
                        Xout.LogExc("Exception in ShowOptions", e);
                    }
                }
            }
            else
            {
                System.Windows.MessageBox.Show(
                    "No code document currently active. Please open or switch to a supported code " +
                    "document and try again.", "VS10x CodeMAP",  
                    MessageBoxButton.OK, MessageBoxImage.Error);
            }
        }

        private ICodeMapControllerService _GetControllerService()
        {
            ICodeMapControllerService controllerService = null;
            // The service is queried from this package's own container, where Initialize added it.
            // Exceptions are swallowed and treated as a missing service, which is logged.
            try { controllerService = GetService(typeof(SID_CodeMapControllerService)) as ICodeMapControllerService; }
            catch { }

            if (controllerService == null)
            {
                Xout.LogExc("Null ICodeMapControllerService in VS10xCodeMapPackage.ShowMenuCommandCallback", null);
            }
            return controllerService;
        }

        private IWpfTextView _GetWpfTextView()
        {
            var vsTextManager = GetService(typeof(VsTextManagerClass)) as IVsTextManager;
            if (vsTextManager == null)
            {
                Xout.LogExc("Null IVsTextManager in VS10xCodeMapPackage._GetWpfTextView", null);
                return null;
            }

            IVsTextView vsTextView = null;
            IWpfTextView wpfTextView = null;
            // The first argument, 1, asks only for a view that has focus. When no view comes back,
            // the method returns null.
            vsTextManager.GetActiveView(1, null, out vsTextView);
            if (vsTextView != null)
            {
                // Conversion to the WPF view is left to Support.GetWpfTextView; an exception there
                // also yields null.
                try { wpfTextView = SyvoRix.VS10X.Common.Support.GetWpfTextView(vsTextView); }
                catch { }
            }
            return wpfTextView;
        }
    }
}
