// Stand-ins for the VS 2003 support library's open-documents list and output pane (SolvaRen.COpenDocumentsClass,
// COutputPaneClass), which can't be had; ComStandIns (stubs/ole32) creates them for `New SolvaRen.COpenDocuments`
// and `New SolvaRen.COutputPane`. They hand their calls on to DraraRen's stand-ins (stubs/DraraRen/CodeEditing.cs):
// the list saves the documents a bulk run changed and left open; the pane writes to the IDE's "CodeSMART" pane.
using System.Collections;
using System.Runtime.InteropServices;
using EnvDTE;
using SolvaRen;

namespace SuppGlobalStandIn
{
    [Guid("91BC2F55-2463-45A5-A39C-86B6F0811928"), ClassInterface(ClassInterfaceType.None)]
    public sealed class OpenDocuments : _COpenDocuments
    {
        private readonly DraraRenStandIn.OpenDocuments list = new DraraRenStandIn.OpenDocuments();

        public void Add(ref ProjectItem Item, ref object Key) { list.Add(ref Item, ref Key); }

        public void Remove(ref object Index) { list.Remove(ref Index); }

        public ProjectItem Item(ref object Index) { return list.Item(ref Index); }

        public void Clear() { list.Clear(); }

        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }

        public void Show(ref string OperationName) { list.Show(ref OperationName); }
    }

    [Guid("EF2138D4-072E-497C-84AC-380687A9DC75"), ClassInterface(ClassInterfaceType.None)]
    public sealed class OutputPane : _COutputPane
    {
        private readonly DraraRenStandIn.OutputPane pane = new DraraRenStandIn.OutputPane();

        public void Init(ref DTE DTEObject)
        {
            var dte = (EnvDTE80.DTE2)DTEObject;
            pane.Init(ref dte);
        }

        public void Activate() { pane.Activate(); }

        public void AddLine(ref string sText, ref bool DontActivate) { pane.AddLine(ref sText, ref DontActivate); }

        public void AddTitle(ref string sText, ref bool DontActivate) { pane.AddTitle(ref sText, ref DontActivate); }

        public void AddSpace(ref bool DontActivate) { pane.AddSpace(ref DontActivate); }
    }
}
