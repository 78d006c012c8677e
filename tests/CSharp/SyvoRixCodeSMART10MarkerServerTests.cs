using System;
using System.Collections.Generic;
using EnvDTE;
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
        private static TextDocument Doc(string fullName)
        {
            var document = EditorFake.Of<Document>(new Dictionary<string, Func<object[], object>> { { "get_FullName", a => fullName } });
            return EditorFake.Of<TextDocument>(new Dictionary<string, Func<object[], object>> { { "get_Parent", a => document } });
        }

        [Fact]
        public void ProcessedDocumentsAreKnownByTheirPath()
        {
            var engine = new Engine();
            engine.Init(EditorFake.Of<EnvDTE80.DTE2>(new Dictionary<string, Func<object[], object>>()), CsMarkerType.CsMarkerTypeSpellingChecker);

            engine.SetTextDocumentProcessed(Doc("/src/A.cs"));
            engine.SetTextDocumentProcessed(Doc("/src/A.cs"));
            Assert.True(engine.GetTextDocumentProcessed(Doc("/src/A.cs")));
            Assert.False(engine.GetTextDocumentProcessed(Doc("/src/B.cs")));
            // Paths compare case-sensitively, and a document whose path can't be read counts as unprocessed.
            Assert.False(engine.GetTextDocumentProcessed(Doc("/SRC/a.cs")));
            Assert.False(engine.GetTextDocumentProcessed(EditorFake.Of<TextDocument>(new Dictionary<string, Func<object[], object>>())));
        }
    }
}
