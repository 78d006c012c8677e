/*
 * Declares the callback that a text view's menu-actions object exposes, letting the service ask it
 * to show information.
 */
#region --- NameSpaces ---


using Microsoft.VisualStudio.Shell.Interop;
using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.Text;

#endregion NameSpaces --- //(COMMENT_BANNER)

namespace SyvoRix.VS10X.InsertDebugNames
{
    // 176 (.NET Visual Studio Service Definitions)
    public interface IInsertDebugNamesMenuActions
    {
        void ShowInfo();
    }
}
