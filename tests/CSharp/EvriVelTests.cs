using System.Collections.Generic;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// The designer analyzer's events (002): the pane's requests (a new search, a browse to a
    /// control) reach the handler of that request with their arguments.
    /// </summary>
    public class EvriVelTests
    {
        [Fact]
        public void AnalyzerRequestsReachTheirHandlers()
        {
            var source = new ConnectionPointSource();
            var events = (EvriVel.__CDesignerAnalyzer_Event)ConnectionPointSource.Provider(typeof(EvriVel.CDesignerAnalyzerClass), "EvriVel.__CDesignerAnalyzer_EventProvider", source);
            var asked = new List<string>();
            events.OperationAsked += (id, data) => asked.Add("op " + id + " " + data);
            events.BrowseInCodeDiffSize += (item, c1, c2) => asked.Add("diff " + c1 + " " + c2);
            Assert.Equal(typeof(EvriVel.__CDesignerAnalyzer).GUID, source.Asked);

            foreach (EvriVel.__CDesignerAnalyzer sink in source.Sinks.Values)
            {
                sink.OperationAsked(3, "x");
                sink.BrowseInCodeDiffSize(null, "btnOk", "btnCancel");
                sink.MenuPopupAsked(1, 2, true, false, 0, false, true, "");
            }
            Assert.Equal(new[] { "op 3 x", "diff btnOk btnCancel" }, asked);
        }
    }
}
