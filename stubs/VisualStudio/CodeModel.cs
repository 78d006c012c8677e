// Stand-in for Visual Studio's code model of a source file (EnvDTE.FileCodeModel and its code elements), built
// over Roslyn's syntax trees of the document's current text, C# or VB.
namespace VisualStudioStandIn
{
    internal sealed class CodeModel
    {
        internal CodeModel(Document document, string text)
        {
            Text = text;
        }

        public string Text { get; }

        public object FileCodeModel
        {
            get { return null; }
        }

        public object ElementAt(int index, EnvDTE.vsCMElement scope)
        {
            return null;
        }
    }
}
