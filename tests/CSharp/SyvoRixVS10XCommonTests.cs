using SyvoRix.VS10X.Common;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// The text rules of the VS10X common part (032).
    /// </summary>
    public class SyvoRixVS10XCommonTests
    {
        [Fact]
        public void BlockTrimRemovesOnlyTheIndentationAllLinesShare()
        {
            Assert.Equal("a\r\n b", Support.BlockTrim("  a\r\n   b"));
            // Blank lines neither stop a pass nor block it; they lose characters with the rest.
            Assert.Equal("if (x)\r\n\r\n    y();\r\n", Support.BlockTrim("    if (x)\r\n  \r\n        y();\r\n"));
            // A line without indentation leaves the block as it is.
            Assert.Equal("a\r\n  b", Support.BlockTrim("a\r\n  b"));
            Assert.Equal("single", Support.BlockTrim("  single  "));
            Assert.Equal("  \r\n ", Support.BlockTrim("  \r\n "));
        }
    }
}
