using EnvDTE;
using StandInIde = VisualStudioStandIn.StandInIde;
using SyvoRix.CodeSMART2008_2K5.MarkerServer;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// The CodeSMART 2008 marker engine (086) keeps the documents it has marked by their full path
    /// until their markers are cleared. The marks themselves go through the IDE's ServiceProvider,
    /// which needs WPF and so doesn't run under Mono.
    /// </summary>
    public class SyvoRixCodeSMART20082K5MarkerSerTests
    {
        [Fact]
        public void DocumentsStayProcessedUntilTheirMarkersAreCleared()
        {
            StandInIde ide = StandInIde.Open(IdeFiles.Folder(("A.cs", "class A { }"), ("B.cs", "class B { }"), ("a.cs", "class a { }")));
            TextDocument Doc(string name) => (TextDocument)ide.Dte.Solution.FindProjectItem(name).Open().Document.Object("TextDocument");
            var engine = new Engine();
            // Without the editor's text manager the engine reports its construction in a message box (where the support library's stand-in is registered).
            ModalWindows.Answering(() => engine.Init(ide.Dte, null, CsMarkerType.CsMarkerTypeFindReferences));
            TextDocument a = Doc("A.cs");
            engine.SetTextDocumentProcessed(a);
            engine.SetTextDocumentProcessed(Doc("B.cs"));
            Assert.True(engine.GetTextDocumentProcessed(Doc("A.cs")));
            Assert.False(engine.GetTextDocumentProcessed(Doc("a.cs")));

            engine.ClearMarkers(a);
            Assert.False(engine.GetTextDocumentProcessed(a));
            Assert.True(engine.GetTextDocumentProcessed(Doc("B.cs")));
            engine.ClearAllMarkers();
            Assert.False(engine.GetTextDocumentProcessed(Doc("B.cs")));
        }
    }
}
