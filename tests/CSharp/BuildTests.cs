using Xunit;

namespace SyvoRix.Tests
{
    public class SmokeTests
    {
        [Fact]
        public void RunnerWorks() { Assert.True(true); }
    }
}
