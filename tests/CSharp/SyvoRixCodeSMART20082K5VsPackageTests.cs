using System;
using Microsoft.VisualStudio.OLE.Interop;
using SyvoRix.CodeSMART2008_2K5.VsPackage;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// The client of a CodeSMART line marker (027), as the marker server (086) hands it to the
    /// editor: its tooltip, its "Clear Highlighting" context command and what that command raises.
    /// </summary>
    public class SyvoRixCodeSMART20082K5VsPackageTests
    {
        private const string HowToClear = "Right-click and choose 'Clear Highlighting' to remove this operation's highlights";

        [Fact]
        public void TheMarkerTellsWhatItIsAndOffersToClearItself()
        {
            var client = new CsMarkerClient(true, "CodeSMART Find References Result", " line 12 ");
            var text = new string[1];
            client.GetTipText(null, text);
            Assert.Equal("CodeSMART Find References Result" + Environment.NewLine + HowToClear + Environment.NewLine + Environment.NewLine + "Details: line 12", text[0]);
            var flags = new uint[] { 7 };
            client.GetMarkerCommandInfo(null, 0, text, flags);
            Assert.Equal("Clear Highlighting", text[0]);
            Assert.Equal(7u, flags[0]);
            int cleared = 0;
            client.ExecCommand += (s, e) => cleared++;
            client.ExecMarkerCommand(null, 3);
            Assert.Equal(1, cleared);

            // A marker that can't be cleared hides the command; one without a description tells
            // only how to clear, whatever its details.
            var names = new CsMarkerClient(false, "", "details");
            names.GetMarkerCommandInfo(null, 0, text, flags);
            Assert.Equal((uint)OLECMDF.OLECMDF_DEFHIDEONCTXTMENU, flags[0]);
            names.GetTipText(null, text);
            Assert.Equal(HowToClear, text[0]);
        }
    }
}
