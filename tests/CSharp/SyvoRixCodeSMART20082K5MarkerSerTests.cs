using System;
using System.Collections.Generic;
using EnvDTE;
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
        private static TextDocument Doc(string fullName)
        {
            var document = EditorFake.Of<Document>(new Dictionary<string, Func<object[], object>> { { "get_FullName", a => fullName } });
            return EditorFake.Of<TextDocument>(new Dictionary<string, Func<object[], object>> { { "get_Parent", a => document } });
        }

        [Fact]
        public void DocumentsStayProcessedUntilTheirMarkersAreCleared()
        {
            var engine = new Engine();
            engine.Init(EditorFake.Of<DTE>(new Dictionary<string, Func<object[], object>>()), null, CsMarkerType.CsMarkerTypeFindReferences);
            TextDocument a = Doc("/src/A.cs");
            engine.SetTextDocumentProcessed(a);
            engine.SetTextDocumentProcessed(Doc("/src/B.cs"));
            Assert.True(engine.GetTextDocumentProcessed(Doc("/src/A.cs")));
            Assert.False(engine.GetTextDocumentProcessed(Doc("/SRC/a.cs")));

            engine.ClearMarkers(a);
            Assert.False(engine.GetTextDocumentProcessed(a));
            Assert.True(engine.GetTextDocumentProcessed(Doc("/src/B.cs")));
            engine.ClearAllMarkers();
            Assert.False(engine.GetTextDocumentProcessed(Doc("/src/B.cs")));
        }
    }
}
