/*
 * Carries one issue found by a rule to its listeners: the project, the item's name and path, the
 * message, its category and severity, and the control involved. Every field is readonly and set
 * once by the constructor.
 */
using System;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
	/// <summary>
	/// Summary description for IssueEventArgs.
	/// </summary>
	internal class IssueEventArgs : EventArgs		
	{
		public readonly string ProjectName;
		public readonly  string ProjectItemName;
		public readonly string ProjectItemPath; 
		public readonly string Text;
		public readonly string Category;
		public readonly ESeverity Severity;
		/// <summary>
		/// RuleColor passes an empty string here when the issue concerns the designer's root
		/// component rather than one control.
		/// </summary>
		public readonly string ControlName;
		
		public IssueEventArgs(string projectName, string projectItemName, string projectItemPath , string sText, string sCategory, ESeverity eSeverity, string sControlName)
		{
			ProjectName = projectName;
			ProjectItemName = projectItemName;
			ProjectItemPath = projectItemPath ;  
			Text =  sText;
			Category = sCategory;
			Severity = eSeverity;
			ControlName = sControlName;
		}
	}
}
