/*
 * Forwards a ShowInfo request for a given WPF text view to the ISelectionPopupMenuActions object
 * stored in that view's property bag under the key "SelectionPopupMenuActions487". The lookup and
 * the call are each wrapped, so a failure is logged and the request quietly does nothing instead
 * of throwing to the caller. The package below registers one instance as a service.
 */
namespace SyvoRix.VS10X.SelectionPopup
{
    using SyvoRix.VS10X.Common;
    using Microsoft.VisualStudio.Text.Editor;
    using System;
    using System.Runtime.InteropServices;

    [Guid("7B7FA933-2139-453F-91EB-4B8A7FB6F344")]
    public interface ISelectionPopupControllerService
    {
        void ShowInfo(IWpfTextView textView);
      
    }

    public class SelectionPopupControllerService : ISelectionPopupControllerService
    {
        /// <summary>
        /// Gets an object with callback methods to be invoked by the popup buttons
        /// </summary>
        /// <param name="textView">Current text view</param>
        /// <returns>An ISelectionPopupMenuActions object which is exposed via the text view property: SelectionPopupMenuActions487</returns>
        private ISelectionPopupMenuActions _GetMenuActions(IWpfTextView textView)
        {
            // Starts as null so that both a missing property and an exception end with null
            // returned; callers must check for it.
            ISelectionPopupMenuActions menuActions = null;
            try
            {
                // When the key is absent, TryGetProperty leaves menuActions null; its bool result
                // is ignored and the null check below handles that case.
                textView.Properties.TryGetProperty<ISelectionPopupMenuActions>("SelectionPopupMenuActions487", out menuActions);

                if (menuActions == null)
                {
                    Xout.LogInf("Cannot get menuActions object for Selection Popup");
                }
            }
            catch (Exception ex)
            {
                Xout.LogExc("Exception while getting menuActions object for Selection Popup", ex);
            }
            return menuActions;
        }

        public void ShowInfo(IWpfTextView textView)
        {
            try
            {
                ISelectionPopupMenuActions menuActions = _GetMenuActions(textView);
                // A null result has already been logged by _GetMenuActions, so the request is
                // simply dropped here.
                if (menuActions != null)
                {
                    menuActions.ShowInfo();
                }
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }
    }
}
