// Stand-in for the differences viewer of the product's tiny-tools COM component (AxCsTinyToolsNet10.CShowDiffClass),
// which can't be had; ComStandIns (stubs/ole32) creates it for `new CShowDiff()`. Init compares the two versions of
// the active document's file, the one saved on disk and the one in the editor, line by line, and shows the result
// in a window: a line of both versions starts with two spaces, a line only the saved one has with "- ", a line
// only the edited one has with "+ ". With no document open there is nothing to compare and no window. Shutdown
// closes the window.
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using AxCsTinyToolsNet10;

namespace ShowDiffStandIn
{
    [Guid("D3C1453A-550F-42BA-BD1C-A13F16E18EBA"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CShowDiff : _CShowDiff
    {
        private Form window;

        public void Init(EnvDTE80.DTE2 DTEObject, DraraRen.CAppSettings AppSettings_HKCU)
        {
            EnvDTE.Document document = DTEObject.ActiveDocument;
            if (document == null)
                return;
            var text = (EnvDTE.TextDocument)document.Object("TextDocument");
            string edited = text.StartPoint.CreateEditPoint().GetText(text.EndPoint);

            var list = new ListBox { Dock = DockStyle.Fill, Name = "lstDifferences" };
            foreach (string line in Compare(Lines(File.ReadAllText(document.FullName)), Lines(edited)))
                list.Items.Add(line);
            window = new Form { Text = "Differences - " + document.Name, Name = "ShowDiff" };
            window.Controls.Add(list);
            window.Show();
        }

        public void Shutdown()
        {
            if (window != null)
                window.Close();
            window = null;
        }

        private static string[] Lines(string text)
        {
            return text.Replace("\r\n", "\n").TrimEnd('\n').Split('\n');
        }

        // The longest common run of lines (by lengths of common suffixes), then a walk from the top.
        private static IEnumerable<string> Compare(string[] saved, string[] edited)
        {
            var common = new int[saved.Length + 1, edited.Length + 1];
            for (int i = saved.Length - 1; i >= 0; i--)
                for (int j = edited.Length - 1; j >= 0; j--)
                    common[i, j] = saved[i] == edited[j] ? common[i + 1, j + 1] + 1 : Math.Max(common[i + 1, j], common[i, j + 1]);
            int a = 0, b = 0;
            while (a < saved.Length || b < edited.Length)
            {
                if (a < saved.Length && b < edited.Length && saved[a] == edited[b])
                {
                    yield return "  " + saved[a++];
                    b++;
                }
                else if (b < edited.Length && (a == saved.Length || common[a, b + 1] > common[a + 1, b]))
                    yield return "+ " + edited[b++];
                else
                    yield return "- " + saved[a++];
            }
        }
    }
}
