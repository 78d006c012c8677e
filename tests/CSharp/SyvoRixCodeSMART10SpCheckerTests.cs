using System.IO;
using StandInIde = VisualStudioStandIn.StandInIde;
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
        [Fact]
        public void SpellingCheckFindsTheWrongWordAndBrowsesToItsLine()
        {
            ComStandIns.ComStandIns.Register();
            // In C# a quote opens a character, not a comment: nothing on the first line is checked.
            string folder = IdeFiles.Folder(("Totals.cs", "char c = 'x'; int total = 0;\r\n// Returns the total of the tems in the list\r\nstring s = \"Done\";\r\n"));
            StandInIde ide = StandInIde.Open(Path.Combine(folder, "Totals.cs"));
            var checker = new SpellingChecker(ide.Dte, null, null, null, null);
            int browsed = 0;
            checker.SelectInCode += line => browsed = line;

            checker.DoSpelling();
            Assert.True(checker.IsCreated());
            Assert.True(checker.HandleCommand("ResultPane_BrowseInCode"));
            Assert.Equal(2, browsed);

            // Mended, a new search finds nothing to browse to.
            ide.Select(2, 29, 2, 33);
            ide.Type("items");
            browsed = 0;
            Assert.True(checker.HandleCommand("SpellingChecker"));
            checker.HandleCommand("ResultPane_BrowseInCode");
            Assert.Equal(0, browsed);
            checker.Shutdown();
            Assert.False(checker.IsCreated());
        }
    }
}
