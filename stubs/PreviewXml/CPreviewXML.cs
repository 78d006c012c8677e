// Stand-in for the product's XML comments preview COM component (AxCsPreviewXmlNet10.CPreviewXMLClass), which can't
// be had; ComStandIns (stubs/ole32) creates it for `new CPreviewXML()`. Its tool window (made through the IDE's
// CreateToolWindow2) shows the XML documentation comment ("///" in C#, "'''" in VB) of the active document that holds
// the caret, all its lines (those below the caret too), or else the one nearest above the caret, as plain text: the
// summary, a line "name: text" for each parameter and "Returns: text". A comment that isn't well-formed XML shows a
// line that says so. Show makes the window visible and fills it; Update and the code window's key and mouse messages
// fill it again; Clear empties it; Shutdown closes it.
using System;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Linq;
using AxCsPreviewXmlNet10;

namespace PreviewXmlStandIn
{
    [Guid("16B9EAD8-C6A2-4D4B-B048-0D69AFE3C081"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CPreviewXML : _CPreviewXML
    {
        private EnvDTE80.DTE2 dte;
        private EnvDTE.AddIn addIn;
        private EnvDTE.Window window;
        private PreviewPane pane;

        public void Init(EnvDTE80.DTE2 DTEObject, EnvDTE.AddIn AddInObject, DraraRen.CAppSettings AppSettings_HKCU, DraraRen.CAppSettings AppSettings_HKLM, DraraRen.CCodeEngine CodeEngineObject)
        {
            dte = DTEObject;
            addIn = AddInObject;
        }

        public EnvDTE.Window WindowObject()
        {
            if (window == null)
            {
                object control = null;
                window = ((EnvDTE80.Windows2)dte.Windows).CreateToolWindow2(addIn, typeof(PreviewPane).Assembly.Location, typeof(PreviewPane).FullName,
                    "XML Comments Preview", "{" + typeof(PreviewPane).GUID + "}", ref control);
                pane = (PreviewPane)control;
            }
            return window;
        }

        public bool Visible
        {
            get { return window != null && window.Visible; }
        }

        public void Show()
        {
            WindowObject().Visible = true;
            Update(null);
        }

        public void Update(object CodeElementObject)
        {
            if (pane != null)
                pane.Preview.Text = Render(CommentAtCaret());
        }

        public void Clear()
        {
            if (pane != null)
                pane.Preview.Text = "";
        }

        public void CodeWindowMessage(int MsgVal, int wParam, int lParam, int lplRetVal)
        {
            Update(null);
        }

        public void Shutdown()
        {
            if (window != null)
                window.Close(EnvDTE.vsSaveChanges.vsSaveChangesNo);
            window = null;
            pane = null;
        }

        // The lines of the comment block that holds the caret (its lines below the caret too), else of the block
        // nearest above the caret, without their prefix.
        private string CommentAtCaret()
        {
            EnvDTE.Document document = dte.ActiveDocument;
            if (document == null)
                return null;
            var text = (EnvDTE.TextDocument)document.Object("TextDocument");
            string prefix = document.Language == "Basic" ? "'''" : "///";
            string[] lines = text.StartPoint.CreateEditPoint().GetText(text.EndPoint).Replace("\r\n", "\n").Split('\n');
            int caret = text.Selection.ActivePoint.Line - 1;
            int end = caret;
            while (end >= 0 && !lines[end].TrimStart().StartsWith(prefix))
                end--;
            if (end == caret)
                while (end + 1 < lines.Length && lines[end + 1].TrimStart().StartsWith(prefix))
                    end++;
            int start = end;
            while (start > 0 && lines[start - 1].TrimStart().StartsWith(prefix))
                start--;
            if (end < 0)
                return null;
            return string.Join("\n", lines.Skip(start).Take(end - start + 1).Select(l => l.TrimStart().Substring(prefix.Length)));
        }

        private static string Render(string comment)
        {
            if (comment == null)
                return "";
            XElement doc;
            try
            {
                doc = XElement.Parse("<doc>" + comment + "</doc>");
            }
            catch (XmlException)
            {
                return "The XML comment is not well-formed.";
            }
            var lines = doc.Elements("summary").Select(e => Flat(e.Value))
                .Concat(doc.Elements("param").Select(e => (string)e.Attribute("name") + ": " + Flat(e.Value)))
                .Concat(doc.Elements("returns").Select(e => "Returns: " + Flat(e.Value)));
            return string.Join("\r\n", lines);
        }

        private static string Flat(string text)
        {
            return string.Join(" ", text.Split((char[])null, StringSplitOptions.RemoveEmptyEntries));
        }
    }

    /// <summary>The control of the preview's tool window.</summary>
    public class PreviewPane : UserControl
    {
        public readonly TextBox Preview = new TextBox { Name = "txtPreview", Multiline = true, ReadOnly = true, Dock = DockStyle.Fill };

        public PreviewPane()
        {
            Controls.Add(Preview);
        }
    }
}
