using EnvDTE;
using StandInIde = VisualStudioStandIn.StandInIde;
using SyvoRix.CodeSMART10.VtenGoodies;
using Xunit;
using BuildEvents = VisualStudioStandIn.BuildEvents;

namespace SyvoRix.Tests
{
    /// <summary>
    /// The build pane enhancer (012): after a build in which projects failed, the Build pane of the
    /// Output window lists them by short name, in the order of their paths.
    /// </summary>
    public class SyvoRixCodeSMART10VtenGoodiesTests
    {
        [Fact]
        public void FailedProjectsAreListedInTheBuildPane()
        {
            StandInIde ide = StandInIde.Open(IdeFiles.Folder(("Program.cs", "class Program { }")));
            new OutputBuildPaneEnhancer(ide.Dte);
            BuildEvents build = ide.Events.BuildEvents;

            build.Raise(vsBuildScope.vsBuildScopeSolution, vsBuildAction.vsBuildActionBuild,
                ("src\\Lib\\Core.Data.csproj", false), ("src\\App\\App.csproj", true), ("lib\\Zeta.vbproj", false));
            Assert.EndsWith("    Build failed for the following project(s):\n        Zeta\n        Core.Data\n", ide.OutputText("Build"));

            // A clean is not reported: its failures are not collected and nothing is written.
            int written = ide.OutputText("Build").Length;
            build.Raise(vsBuildScope.vsBuildScopeSolution, vsBuildAction.vsBuildActionClean, ("lib\\Zeta.vbproj", false));
            Assert.Equal(written, ide.OutputText("Build").Length);
        }
    }
}
