/*
 * Declares the service contract, identified by a fixed GUID, through which callers pass a WPF text
 * view to request information for that view.
 */
#region --- NameSpaces ---

using System;
using System.Runtime.InteropServices;

using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.Shell.Interop;

#endregion NameSpaces --- //(COMMENT_BANNER)

namespace SyvoRix.VS10X.InsertDebugNames
{
    // 176 (.NET Visual Studio Service Definitions)
    [Guid("B9E85168-F6AD-459F-91A5-33BBF870F8E1")]
    public interface IInsertDebugNamesService
    {
        void ShowInfo(IWpfTextView textView);
    }

}
