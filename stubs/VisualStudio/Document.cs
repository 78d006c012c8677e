// Stand-in for a Visual Studio document (EnvDTE.Document) over a file on disk and the IDE's open documents
// (EnvDTE.Documents): the document keeps its text as edited, saves it back to the file, and tells the IDE when it
// is activated, saved or closed, which raises the IDE's events.
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using EnvDTE;

namespace VisualStudioStandIn
{
    public sealed class Document : ComObject
    {
        internal readonly StandInIde Ide;
        private CodeModel codeModel;

        internal Document(StandInIde ide, string file, ProjectItem item) : base(typeof(EnvDTE.Document), typeof(EnvDTE.Document))
        {
            Ide = ide;
            FullName = file;
            ProjectItem = item;
            TextDocument = new TextDocument(this, File.ReadAllText(file));
            TextDocument.Buffer.Changed += (first, last) =>
            {
                Saved = false;
                Ide.RaiseLineChanged(this, first, last);
            };
            Saved = true;
            Window = new Window(ide, this, null, Name) { ObjectKind = EnvDTE.Constants.vsViewKindCode };
            Window.Object = new TextWindow(Window).Proxy;
        }

        public object DTE
        {
            get { return Ide.Proxy; }
        }

        public string FullName { get; }

        /// <summary>The form designer's window, once ProjectItem.Open(vsViewKindDesigner) has opened it.</summary>
        internal Window DesignerWindow { get; set; }

        /// <summary>The form's design, kept when its designer closes, as the designer file keeps it.</summary>
        internal object DesignerHost { get; set; }

        public string Name
        {
            get { return System.IO.Path.GetFileName(FullName); }
        }

        public string Path
        {
            get { return System.IO.Path.GetDirectoryName(FullName) + System.IO.Path.DirectorySeparatorChar; }
        }

        public string Kind
        {
            get { return "{8E7B96A8-E33D-11D0-A6D5-00C04FB67F6A}"; }
        }

        public string Type
        {
            get { return "Text"; }
        }

        /// <summary>"Basic", "CSharp", or "Plain Text", by the file's extension.</summary>
        public string Language
        {
            get
            {
                string extension = System.IO.Path.GetExtension(FullName).ToLowerInvariant();
                return extension == ".vb" ? "Basic" : extension == ".cs" ? "CSharp" : "Plain Text";
            }
        }

        public bool ReadOnly { get; set; }

        public bool Saved { get; set; }

        public ProjectItem ProjectItem { get; }

        public TextDocument TextDocument { get; }

        internal Window Window { get; }

        /// <summary>The document's window activated last: its designer while that is open, else its code window.</summary>
        public Window ActiveWindow
        {
            get { return DesignerWindow != null && LastActiveWindow == DesignerWindow ? DesignerWindow : Window; }
        }

        internal Window LastActiveWindow { get; set; }

        public Windows Windows
        {
            get { return new Windows(Ide, new List<Window> { Window }); }
        }

        public Documents Collection
        {
            get { return Ide.Documents; }
        }

        public TextSelection Selection
        {
            get { return TextDocument.Selection; }
        }

        /// <summary>The code model over the current text (C# or VB), or null for other files.</summary>
        internal CodeModel CodeModel
        {
            get
            {
                if (Language == "Plain Text")
                    return null;
                if (codeModel == null || codeModel.Text != TextDocument.Buffer.Text)
                    codeModel = new CodeModel(this, TextDocument.Buffer.Text);
                return codeModel;
            }
        }

        public object Object(string modelKind)
        {
            return TextDocument;
        }

        public void Activate()
        {
            Ide.Activate(this);
        }

        public vsSaveStatus Save(string fileName)
        {
            File.WriteAllText(string.IsNullOrEmpty(fileName) ? FullName : fileName, TextDocument.Buffer.Text);
            Saved = true;
            Ide.Events.DocumentEvents.RaiseDocumentSaved(this);
            return vsSaveStatus.vsSaveSucceeded;
        }

        public void Close(vsSaveChanges save)
        {
            if (save == vsSaveChanges.vsSaveChangesYes)
                Save(null);
            Ide.Close(this);
        }
    }

    [System.Reflection.DefaultMember("Item")]
    public sealed class Documents : ComObject
    {
        private readonly StandInIde ide;
        internal readonly List<Document> List = new List<Document>();

        internal Documents(StandInIde ide) : base(typeof(EnvDTE.Documents), typeof(EnvDTE.Documents))
        {
            this.ide = ide;
        }

        public object DTE
        {
            get { return ide.Proxy; }
        }

        public int Count
        {
            get { return List.Count; }
        }

        /// <summary>By 1-based position or by name or full path.</summary>
        public Document Item(object index)
        {
            if (index is string name)
                return List.FirstOrDefault(d => d.Name == name || d.FullName == name) ?? throw new System.ArgumentException(name);
            return List[System.Convert.ToInt32(index) - 1];
        }

        public Document Open(string pathName, string kind, bool readOnly)
        {
            return ide.Open(ide.DocumentOf(pathName), true);
        }

        public void SaveAll()
        {
            foreach (Document document in List.ToList())
                document.Save(null);
        }

        public void CloseAll(vsSaveChanges save)
        {
            foreach (Document document in List.ToList())
                document.Close(save);
        }

        public IEnumerator GetEnumerator()
        {
            return List.Select(d => d.Proxy).ToList().GetEnumerator();
        }
    }
}
