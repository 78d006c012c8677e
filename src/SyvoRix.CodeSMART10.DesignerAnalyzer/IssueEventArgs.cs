/*
 * Carries one rule finding to the handlers of a rule's Issue event. It holds the designer's
 * project, item and path, the message, a category, a severity and a control name, all set once in
 * the constructor.
 */
using System;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer {
	/// <summary>
	/// Describes an issue found by a rule.
	/// </summary>
	internal class IssueEventArgs : EventArgs
	{
		public readonly string ProjectName;
		public readonly string ProjectItemName;
		public readonly string ProjectItemPath;
		public readonly string Text;
		public readonly string Category;
		public readonly ESeverity Severity;
		/// <summary>
		/// RuleColor passes an empty string here when the finding is on the designer itself rather
		/// than on a control.
		/// </summary>
		public readonly string ControlName;

		public IssueEventArgs(string projectName, string projectItemName, string projectItemPath, string sText, string sCategory, ESeverity eSeverity, string sControlName)
		{
			ProjectName = projectName;
			ProjectItemName = projectItemName;
			ProjectItemPath = projectItemPath;
			Text = sText;
			Category = sCategory;
			Severity = eSeverity;
			ControlName = sControlName;
		}//IssueEventArgs
	}//IssueEventArgs
}//SyvoRix.CodeSMART10.DesignerAnalyzer
