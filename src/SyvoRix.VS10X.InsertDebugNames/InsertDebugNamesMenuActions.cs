/*
 * Gives each document-role code view one menu-action object, created on first request and stored
 * under a fixed property key so that every lookup for that view returns the same instance. The
 * object's only action shows a fixed information box.
 */
#region --- NameSpaces ---

using System;
using System.ComponentModel.Composition;
using System.Windows;

using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.Utilities;

#endregion NameSpaces --- //(COMMENT_BANNER)

namespace SyvoRix.VS10X.InsertDebugNames
{
    /// <summary>
    /// Gives each code view its menu-action object under the key that InsertDebugNamesService
    /// reads.
    /// </summary>
    [Export(typeof(IWpfTextViewCreationListener))]
    [ContentType("code")]
    [TextViewRole(PredefinedTextViewRoles.Document)]
    internal sealed class InsertDebugNamesViewListener : IWpfTextViewCreationListener
    {
        public void TextViewCreated(IWpfTextView textView)
        {
            // The factory runs only when the key is absent, so a second creation call for the same
            // view keeps the first object.
            textView.Properties.GetOrCreateSingletonProperty<IInsertDebugNamesMenuActions>("InsertDebugNamesMenuActions283", () => new InsertDebugNamesMenuActions());
        }
    }

    internal sealed class InsertDebugNamesMenuActions : IInsertDebugNamesMenuActions
    {
        public void ShowInfo()
        {
            // Modal: the call blocks until the user closes the box, and nothing else is changed.
            MessageBox.Show("VS10x Insert Debug Names: press Ctrl+\" to insert position-related strings " 
                            + "(class name, member name and params) at the cursor location.",
                            "VS10x Insert Debug Names", MessageBoxButton.OK, MessageBoxImage.Information);
        }
    }
}
