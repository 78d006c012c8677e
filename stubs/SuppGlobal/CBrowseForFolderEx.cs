// Stand-in for the support library's folder browser (SolvaRen.CBrowseForFolderExClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New SolvaRen.CBrowseForFolderEx`. Browse shows Windows Forms' folder
// dialog with DialogTitle, starting at InitialPath; on OK, SelectedPath is the folder chosen.
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using SolvaRen;

namespace SuppGlobalStandIn
{
    [Guid("CE1BF476-41E2-49F0-8B6C-9FAB0C6E8F99"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CBrowseForFolderEx : _CBrowseForFolderEx
    {
        public string InitialPath { get; set; } = "";

        public int HWndOwner { get; set; }

        public string DialogTitle { get; set; } = "";

        public EBrowseForFolderFlags Flags { get; set; }

        public string SelectedPath { get; private set; } = "";

        public bool Browse()
        {
            using (var dialog = new FolderBrowserDialog { Description = DialogTitle, SelectedPath = InitialPath,
                ShowNewFolderButton = (Flags & EBrowseForFolderFlags.eBrowseForFolderFlag_UseNewUI) != 0 })
            {
                if (dialog.ShowDialog() != DialogResult.OK)
                    return false;
                SelectedPath = dialog.SelectedPath;
                return true;
            }
        }

        void _CBrowseForFolderEx.Init(ref string InitialPath, ref int HWndOwner, ref string DialogTitle, ref EBrowseForFolderFlags Flags) => throw new NotImplementedException();
    }
}
