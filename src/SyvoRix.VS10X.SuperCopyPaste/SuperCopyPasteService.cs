/*
 * Forwards a ShowInfo request to the actions object stored on a given text view. The lookup reads
 * the view's property bag under a fixed key and logs either a miss or a thrown exception. Both
 * cases return null, so ShowInfo then does nothing.
 */
using System;

using Microsoft.VisualStudio.Text.Editor;

using SyvoRix.VS10X.Common;

namespace SyvoRix.VS10X.SuperCopyPaste {

	////////////////////////////////////////////////////////////////////////////////

	public class SuperCopyPasteService : ISuperCopyPasteService {

		////////////////////////////////////////////////////////////////////////////////

		ISuperCopyPasteMenuActions _GetMenuActions(IWpfTextView textView) {
			ISuperCopyPasteMenuActions menuActions = null;
			try {
				// TryGetProperty leaves menuActions null when the key is absent, which the check
				// below reports.
				textView.Properties.TryGetProperty("SuperCopyPasteMenuActions481", out menuActions);
				if (menuActions == null) {
					Xout.LogInf("Cannot get menuActions object for Super Copy Paste");
				}
			}
			catch (Exception e) {
				Xout.LogExc("Exception while getting menuActions object for Super Copy Paste", e);
			}
			return menuActions;
		}

		////////////////////////////////////////////////////////////////////////////////

		public void ShowInfo(IWpfTextView textView) {
			try {
				var menuActions = _GetMenuActions(textView);
				if (menuActions != null) {
					menuActions.ShowInfo();
				}
			}
			catch (Exception ex) {
				// Exceptions thrown by the actions themselves are logged here, so none reaches the
				// caller.
				Xout.LogExc(ex);
			}
		}
	}
}
