using System;
using System.Collections.Generic;
using EnvDTE;
using SyvoRix.CodeSMART10.VtenGoodies;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// The build pane enhancer (012): after a build in which projects failed, the Build pane of the
    /// Output window lists them by short name, in the order of their paths.
    /// </summary>
    public class SyvoRixCodeSMART10VtenGoodiesTests
    {
        private static Dictionary<string, Func<object[], object>> Members(params object[] pairs)
        {
            var members = new Dictionary<string, Func<object[], object>>();
            for (int i = 0; i < pairs.Length; i += 2)
                members.Add((string)pairs[i], (Func<object[], object>)pairs[i + 1]);
            return members;
        }

        [Fact]
        public void FailedProjectsAreListedInTheBuildPane()
        {
            var pane = new List<string>();
            var handlers = new Dictionary<string, Delegate>();
            Func<object[], object> keep(string name) => a => { handlers[name] = (Delegate)a[0]; return null; };
            var buildPane = EditorFake.Of<OutputWindowPane>(Members("OutputString", (Func<object[], object>)(a => { pane.Add((string)a[0]); return null; })));
            var panes = EditorFake.Of<OutputWindowPanes>(Members("Item", (Func<object[], object>)(a => (string)a[0] == "Build" ? buildPane : null)));
            var outputWindow = EditorFake.Of<OutputWindow>(Members("get_OutputWindowPanes", (Func<object[], object>)(a => panes)));
            var toolWindows = EditorFake.Of<EnvDTE80.ToolWindows>(Members("get_OutputWindow", (Func<object[], object>)(a => outputWindow)));
            var buildEvents = EditorFake.Of<BuildEvents>(Members("add_OnBuildBegin", keep("begin"), "add_OnBuildDone", keep("done"), "add_OnBuildProjConfigDone", keep("project")));
            var events = EditorFake.Of<Events>(Members("get_BuildEvents", (Func<object[], object>)(a => buildEvents)));
            var dte = EditorFake.Of<EnvDTE80.DTE2>(Members("get_ToolWindows", (Func<object[], object>)(a => toolWindows), "get_Events", (Func<object[], object>)(a => events)));

            new OutputBuildPaneEnhancer(dte);
            var begin = (_dispBuildEvents_OnBuildBeginEventHandler)handlers["begin"];
            var done = (_dispBuildEvents_OnBuildDoneEventHandler)handlers["done"];
            var project = (_dispBuildEvents_OnBuildProjConfigDoneEventHandler)handlers["project"];

            begin(vsBuildScope.vsBuildScopeSolution, vsBuildAction.vsBuildActionBuild);
            project("src\\Lib\\Core.Data.csproj", "Debug", "Any CPU", "Debug", false);
            project("src\\App\\App.csproj", "Debug", "Any CPU", "Debug", true);
            project("lib\\Zeta.vbproj", "Debug", "Any CPU", "Debug", false);
            done(vsBuildScope.vsBuildScopeSolution, vsBuildAction.vsBuildActionBuild);
            Assert.Equal(new[] { "        Zeta\n", "        Core.Data\n" }, pane.GetRange(3, pane.Count - 3));

            // A clean is not reported: its failures are not collected and nothing is written.
            pane.Clear();
            begin(vsBuildScope.vsBuildScopeSolution, vsBuildAction.vsBuildActionClean);
            project("lib\\Zeta.vbproj", "Debug", "Any CPU", "Debug", false);
            done(vsBuildScope.vsBuildScopeSolution, vsBuildAction.vsBuildActionClean);
            Assert.Empty(pane);
        }
    }
}
