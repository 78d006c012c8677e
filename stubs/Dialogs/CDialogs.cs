// Stand-in for CodeSMART 10's dialogs COM component (AxCsDialogsNet10.CDialogsClass, declared in 049), which can't be
// had; ComStandIns (stubs/ole32) creates it for `New CDialogs` in the View Multiple Copy and Paste Buffers command.
// ShowMCPBuffers shows the ten buffers (0-9) that the copy commands fill, as the buffers' stand-in (DraraRen's
// MCPBuffers.cs) reads them from the code database handed to Init, in a window of its own.
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace DialogsStandIn
{
    [Guid("C6B2C4B0-D628-4741-9EEB-94BB4EBA98E4"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CDialogs : AxCsDialogsNet10.CDialogs
    {
        private DAO.Database db;

        public void Init(EnvDTE80.DTE2 DTEObject, DraraRen.CAppSettings AppSettings_HKCU, DAO.Database DbCode) => Init(DbCode);

        internal void Init(DAO.Database DbCode)
        {
            db = DbCode;
        }

        public void ShowMCPBuffers()
        {
            var buffers = new DraraRenStandIn.CMCPBuffers();
            string[] items = Enumerable.Range(0, 10).Select(i => { short index = (short)i; return "Buffer " + i + ": " + buffers.GetMCPBuffer(ref db, ref index); }).ToArray();
            using (var form = new Form { Name = "MCPBuffers", Text = "Multiple Copy and Paste Buffers", ClientSize = new System.Drawing.Size(400, 220) })
            {
                var list = new ListBox { Name = "lstBuffers", Dock = DockStyle.Fill };
                list.Items.AddRange(items);
                var close = new Button { Name = "btnClose", Text = "Close", DialogResult = DialogResult.Cancel, Dock = DockStyle.Bottom };
                form.Controls.Add(list);
                form.Controls.Add(close);
                form.CancelButton = close;
                form.ShowDialog();
            }
        }
    }
}
