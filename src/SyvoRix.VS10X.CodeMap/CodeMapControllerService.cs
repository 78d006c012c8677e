/*
 * Implements the controller service by forwarding each request to an ICodeMapMenuActions object
 * stored in the given text view's property bag. Every public method first looks that object up
 * through _GetMenuActions. When none is found, Show and Hide do nothing, while SetFocus and
 * ShowCustomize tell the user in an error message box. The service keeps no state of its own, so
 * one instance can serve every view.
 */
using System;using System.Runtime.InteropServices;
namespace SyvoRix.VS10X.CodeMap
{
    internal class CodeMapControllerService : ICodeMapControllerService
    {
        public CodeMapControllerService() { }
        /// <summary>
        /// Returns null both when the view has no entry under the property key and when the lookup
        /// throws, and logs either case, so callers only need a null check.
        /// </summary>
        private ICodeMapMenuActions _GetMenuActions(Microsoft.VisualStudio.Text.Editor.IWpfTextView textView)
        {
            ICodeMapMenuActions menuActions = null;
            try 
            { 
                textView.Properties.TryGetProperty<ICodeMapMenuActions>("CodeMap877", out menuActions); 
                if (menuActions == null)
                {
                    SyvoRix.VS10X.Common.Xout.LogInf("Cannot get menuActions object for CodeMAP");
                }
            }
            catch (Exception ex) 
            { 
                SyvoRix.VS10X.Common.Xout.LogExc("Exception while getting menuActions object for CodeMAP", ex); 
            }
            return menuActions;
        }
        /// <summary>
        /// Show does not move focus; callers that want focus, such as the package's Show command,
        /// call SetFocus afterwards.
        /// </summary>
        public void Show(Microsoft.VisualStudio.Text.Editor.IWpfTextView textView)
        {
            var menuActions = _GetMenuActions(textView);
            if (menuActions != null)
            {
                menuActions.Show();
            }
        }
        public void Hide(Microsoft.VisualStudio.Text.Editor.IWpfTextView textView)
        {
            var menuActions = _GetMenuActions(textView);
            if (menuActions != null)
            {
                menuActions.Hide();
            }
        }
        public void SetFocus(Microsoft.VisualStudio.Text.Editor.IWpfTextView textView)
        {
            var menuActions = _GetMenuActions(textView);
            if (menuActions != null)
            {
                menuActions.SetFocus();
            }
            else
            {
                System.Windows.MessageBox.Show(
                    "VS10x CodeMAP is not available in this document, so there is nothing to show " +
                    "and/or set focus to.\n\n" +
                    "Please open a supported document and try again.", 
                    "VS10x CodeMAP",  System.Windows.MessageBoxButton.OK, 
                    System.Windows.MessageBoxImage.Error);
            }
        }
        public void ShowCustomize(Microsoft.VisualStudio.Text.Editor.IWpfTextView textView)
        {
            var menuActions = _GetMenuActions(textView);
            if (menuActions != null)
            {
                menuActions.ShowCustomize();
            }
            else
            {
                System.Windows.MessageBox.Show(
                    "VS10x CodeMAP is not available in this document, so it cannot bring up its " +
                    "'Customize' dialog.\n\n" +
                    "Please open a supported document and try again.",
                    "VS10x CodeMAP", System.Windows.MessageBoxButton.OK,
                    System.Windows.MessageBoxImage.Error);
            }
        }
    }
}
