/*
 * Looks up a menu-actions object stored in a text view's property bag under a fixed key and
 * forwards ShowInfo to it. Missing objects and exceptions are logged and swallowed, so callers get
 * no error when a view lacks the object.
 */
#region --- NameSpaces ---

using System;

using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.Utilities;

#endregion NameSpaces --- //(COMMENT_BANNER)

namespace SyvoRix.VS10X.InsertDebugNames
{
    // 176 (.NET Visual Studio Service Definitions)
    public class InsertDebugNamesService : IInsertDebugNamesService
    {
        IInsertDebugNamesMenuActions _GetMenuActions(IWpfTextView textView)
        {
            IInsertDebugNamesMenuActions menuActions = null;

            try
            {
                // TryGetProperty leaves menuActions null when the key is absent, which the null
                // check below detects and logs.
                textView.Properties.TryGetProperty("InsertDebugNamesMenuActions283", out menuActions);
                if (menuActions == null)
                {
                    SyvoRix.VS10X.Common.Xout.LogInf("Cannot get menuActions object for Insert Debug Names");
                }
            }
            catch( System.Exception excep)
            {
                SyvoRix.VS10X.Common.Xout.LogExc("Exception while getting menuActions object for Insert Debug Names", excep);
            }

            // Returns null both when the property is missing and when the lookup threw.
            return menuActions;
        }

        public void ShowInfo(IWpfTextView textView)
        {
            try
            {
                IInsertDebugNamesMenuActions menuactions = this._GetMenuActions(textView);
                // A null result has already been logged by _GetMenuActions, so it is skipped here.
                if (menuactions != null)
                {
                    menuactions.ShowInfo();
                }
            }
            catch (System.Exception excep)
            {
                // Exceptions raised by the menu actions' ShowInfo are logged and not rethrown to
                // the caller.
                SyvoRix.VS10X.Common.Xout.LogExc(excep);
            }
        }
    }
}
