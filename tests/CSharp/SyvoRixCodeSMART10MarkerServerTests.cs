using System;
using System.Collections.Generic;
using EnvDTE;
using StandInIde = VisualStudioStandIn.StandInIde;
using SyvoRix.CodeSMART10.MarkerServer;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// The marker engine (011) keeps the documents it has marked by their full path. The
    /// marks themselves go through the IDE's ServiceProvider, which needs WPF and so doesn't run
    /// under Mono.
    /// </summary>
    public class SyvoRixCodeSMART10MarkerServerTests
    {
        [Fact]
        public void ProcessedDocumentsAreKnownByTheirPath()
        {
            StandInIde ide = StandInIde.Open(IdeFiles.Folder(("A.cs", "class A { }"), ("B.cs", "class B { }"), ("a.cs", "class a { }")));
            TextDocument Doc(string name) => (TextDocument)ide.Dte.Solution.FindProjectItem(name).Open().Document.Object("TextDocument");
            var engine = new Engine();
            engine.Init(ide.Dte, CsMarkerType.CsMarkerTypeSpellingChecker);

            engine.SetTextDocumentProcessed(Doc("A.cs"));
            engine.SetTextDocumentProcessed(Doc("A.cs"));
            Assert.True(engine.GetTextDocumentProcessed(Doc("A.cs")));
            Assert.False(engine.GetTextDocumentProcessed(Doc("B.cs")));
            // Paths compare case-sensitively, and a document whose path can't be read counts as unprocessed.
            Assert.False(engine.GetTextDocumentProcessed(Doc("a.cs")));
            Assert.False(engine.GetTextDocumentProcessed(EditorFake.Of<TextDocument>(new Dictionary<string, Func<object[], object>>())));
        }
    }
}
