/*
 * Carries one reported designer issue as event data: where it was found (project, item name and
 * folder path), its text, category and severity, and the control it concerns.
 */
using System;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
    class IssueEventArgs : System.EventArgs 
    { 
        public readonly string ProjectName = "";
        public readonly string ProjectItemName = "";
        public readonly string ProjectItemPath = "";
        public readonly string Text = "";
        public readonly string Category = "";
        public readonly ESeverity Severity;
        public readonly string ControlName = "";
    
        /// <summary>
        /// The readonly fields can be set only here. Every one is assigned from the arguments, so
        /// the empty-string initializers never survive and a null argument stays null.
        /// </summary>
        public IssueEventArgs(string projectName, string projectItemName, string projectItemPath, 
                              string sText, string sCategory, ESeverity eSeverity, string sControlName)
        {
            ProjectName = projectName;
            ProjectItemName = projectItemName;
            ProjectItemPath = projectItemPath;
            Text = sText;
            Category = sCategory;
            Severity = eSeverity;
            ControlName = sControlName;
        }     
    }
}
