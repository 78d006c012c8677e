using System;
using System.Collections.Generic;
using EnvDTE;

namespace SyvoRix.CodeSMART10.VtenGoodies
{
    /// <summary>
    /// An instance of this class orchestrates enhancing the "Build" pane of the VS2010 Output window.
    /// </summary>
    public class OutputBuildPaneEnhancer
    {
        /// <summary>
        /// Keyed by full project path, so failures are listed in path order; the value is the short
        /// name that gets printed.
        /// </summary>
        private SortedList<string, string> _failedProjects   = null;
        private OutputWindowPane           _buildPane        = null;
        private BuildEvents                _buildEvents      = null;

        /// <summary>
        /// Writes to the "Build" pane of the Output window and follows the IDE's build events.
        /// </summary>
        public OutputBuildPaneEnhancer(EnvDTE80.DTE2 dte)
        {
            _buildPane = dte.ToolWindows.OutputWindow.OutputWindowPanes.Item("Build");
            _buildEvents = dte.Events.BuildEvents;
            _buildEvents.OnBuildBegin += BuildEvents_OnBuildBegin;
            _buildEvents.OnBuildDone += BuildEvents_OnBuildDone;
            _buildEvents.OnBuildProjConfigDone += BuildEvents_OnBuildProjConfigDone;
        }

        /// <summary>
        /// Handler for the pre-build event.
        /// </summary>
        private void BuildEvents_OnBuildBegin(vsBuildScope Scope, vsBuildAction Action)
        {
            // Do not report any log information for batch builds...
            if (Scope == vsBuildScope.vsBuildScopeBatch)
                return;

            // We do NOT want to show the list of projects for clean or deploy actions...
            if ((Action == vsBuildAction.vsBuildActionClean) ||
                (Action == vsBuildAction.vsBuildActionDeploy))
                return;

            // A fresh list marks that a reported build is running. Failures are recorded only
            // while the list is non-null.
            _failedProjects = new SortedList<string, string>();
        }


        /// <summary>
        /// Handler for the post-build event.
        /// </summary>
        private void BuildEvents_OnBuildDone(vsBuildScope Scope, vsBuildAction Action)
        {
            // Do not report any log information for batch builds...
            if (Scope == vsBuildScope.vsBuildScopeBatch)
                return;

            // We do NOT want to show the list of projects for clean or deploy actions...
            if ((Action == vsBuildAction.vsBuildActionClean) ||
                (Action == vsBuildAction.vsBuildActionDeploy))
                return;

            if (_failedProjects.Count > 0)
            {
                _buildPane.OutputString("\nBUILD PARTIALLY FAILED (status by CodeSMART)\n");
                _buildPane.OutputString("                ¯¯¯¯¯¯\n");
                _buildPane.OutputString("    Build failed for the following project(s):\n");

                foreach (KeyValuePair<string, string> kv in _failedProjects)
                {
                    _buildPane.OutputString("        " + kv.Value + "\n");
                }

                _failedProjects.Clear();
            }

            // Resetting the list means project results that arrive outside a reported build are
            // ignored.
            _failedProjects = null;
        }


        /// <summary>
        /// Handler for the post-build-for-project-config event.
        /// </summary>
        private void BuildEvents_OnBuildProjConfigDone(string Project, string ProjectConfig, string Platform, string SolutionConfig, bool Success)
        {
            // Make sure this post-event came AFTER the pre-build was handled...
            if ((Success == false) &&
                (_failedProjects != null))
            {
                string  basename = "";
                // Example: "src\Lib\Core.Data.csproj" becomes "Core.Data". The folder is cut at
                // the last backslash, then the extension at the last dot.
                int     index = Project.LastIndexOf("\\");

                if (index > -1)
                {
                    basename = Project.Substring(index + 1);
                }
                else
                    basename = Project;

                index = basename.LastIndexOf(".");
                if (index > -1)
                {
                    basename = basename.Substring(0, index);
                }

                // If the same project path fails twice before OnBuildDone, Add throws
                // ArgumentException.
                _failedProjects.Add(Project, basename);
            }
        }
    }
}
