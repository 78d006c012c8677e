using System;
using System.Collections.Generic;
using EnvDTE;
using SyvoRix.CodeSMART10.SpChecker;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// The spelling checker (070) drives the checking component (the COM class ZenteNia.CSpCheckerClass), which
    /// the COM stand-ins create: it checks the active document and reports a result's line through SelectInCode.
    /// </summary>
    public class SyvoRixCodeSMART10SpCheckerTests
    {
        private static EnvDTE80.DTE2 IdeWithActiveDocument(Func<string> text)
        {
            TextPoint end = EditorFake.Of<TextPoint>(new Dictionary<string, Func<object[], object>>());
            EditPoint edit = EditorFake.Of<EditPoint>(new Dictionary<string, Func<object[], object>> { { "GetText", a => text() } });
            TextPoint start = EditorFake.Of<TextPoint>(new Dictionary<string, Func<object[], object>> { { "CreateEditPoint", a => edit } });
            TextDocument textDocument = EditorFake.Of<TextDocument>(new Dictionary<string, Func<object[], object>> { { "get_StartPoint", a => start }, { "get_EndPoint", a => end }, { "get_Language", a => "CSharp" } });
            Document document = EditorFake.Of<Document>(new Dictionary<string, Func<object[], object>> { { "Object", a => textDocument } });
            return EditorFake.Of<EnvDTE80.DTE2>(new Dictionary<string, Func<object[], object>> { { "get_ActiveDocument", a => document } });
        }

        [Fact]
        public void SpellingCheckFindsTheWrongWordAndBrowsesToItsLine()
        {
            ComStandIns.ComStandIns.Register();
            // In C# a quote opens a character, not a comment: nothing on the first line is checked.
            string text = "char c = 'x'; int total = 0;\r\n// Returns the total of the tems in the list\r\nstring s = \"Done\";\r\n";
            var checker = new SpellingChecker(IdeWithActiveDocument(() => text), null, null, null, null);
            int browsed = 0;
            checker.SelectInCode += line => browsed = line;

            checker.DoSpelling();
            Assert.True(checker.IsCreated());
            Assert.True(checker.HandleCommand("ResultPane_BrowseInCode"));
            Assert.Equal(2, browsed);

            // Mended, a new search finds nothing to browse to.
            text = text.Replace("tems", "items");
            browsed = 0;
            Assert.True(checker.HandleCommand("SpellingChecker"));
            checker.HandleCommand("ResultPane_BrowseInCode");
            Assert.Equal(0, browsed);
            checker.Shutdown();
            Assert.False(checker.IsCreated());
        }
    }
}
