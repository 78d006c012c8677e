using System;
using System.Windows.Forms;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
	/// <summary>
	/// A rule for checking the 'Text' property of form designers.
	/// </summary>
	internal class RuleFormCaption : IRule												// PROD-2210
	{
		#region Constants

		/// <summary>
		/// Rule category string.
		/// </summary>
		private const string S_CATEGORY = "Forms still having the default caption";				// Prod-2210

		#endregion Constants

		#region Private Fields

		/// <summary>
		/// A wrapper for the solution item (designer) being analyzed by the rule.
		/// </summary>
		private DesignerWrapper m_designerWrapper;

		private string m_sCaptionDef = "";
		#endregion Private Fields

		#region Constructor

		/// <summary>
		/// Prepares a new instance (sets the designer wrapper to the given one).
		/// </summary>
		/// <param name="designerWrapper">Designer wrapper to be set.</param>
		public RuleFormCaption(DesignerWrapper designerWrapper)
		{
			m_designerWrapper = designerWrapper;
			m_sCaptionDef = SyvoRix.CodeSMART10.DesignerAnalyzer.Options._DefaultFormCaption;
		}

		#endregion Constructor

		#region Events

		/// <summary>
		/// Represents the method that will handle the Issue event.
		/// </summary>
		/// <param name="sender">The source of the event. Usually this is an instance of RuleFormCaption.</param>
		/// <param name="args">Information which is used to indicate that an issue should be displayed.</param>
		public delegate void IssueEventHandler(object sender, IssueEventArgs args);

		/// <summary>
		/// Occurs when there is an issue to be displayed.
		/// </summary>
		public event IssueEventHandler Issue;

		#endregion Events

		#region ITask Members

		/// <summary>
		/// Raises the 'Issue' event passing the relevant arguments. In this case, the event will be actually raised only if a condition was met.
		/// </summary>
		/// <param name="e">Information which is used to indicate that an issue should be displayed.</param>
		protected virtual void OnIssue(IssueEventArgs e)
		{
			if (Issue != null)
				Issue(this, e);
		}

		/// <summary>
		/// Calculates an estimate of the duration of the current rule (required for progress meter).
		/// </summary>
		/// <returns>Estimated duration of the current rule (required for progress meter).</returns>
		public long EstimateProgressTotalRequirement()
		{
			return 1;
		}

		/// <summary>
		/// Does the actual processing required by this rule.
		/// </summary>
		/// <returns>One when the designer was analyzed, zero when it was skipped.</returns>
		public int Process()
		{
			// Designers that are not forms always return one without any check.
			if (m_designerWrapper.GetIsForm)
			{
				Form root = m_designerWrapper.DesignerHost.RootComponent as Form;
				if (root == null)
					return 0;

				// PROD-3154
				if (root.FormBorderStyle == FormBorderStyle.None)
					return 0;

				string sCaption = root.Text;
				if (!FormCaptionChanged(sCaption, m_sCaptionDef))
				{
					// PROD-2855
					IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath, "The <" + root.Name + "> caption seems to have the default value. Do not forget to set it to an explicit value", S_CATEGORY, ESeverity.High, "");
					OnIssue(args);
				}
			}
			return 1;
		}
		#endregion ITask Members

		#region Helpers
		/// <summary>
		/// Method for Checking the 'Text' property default value on form designers.
		/// </summary>
		/// <param name="sCaption">Caption of the form.</param>
		/// <param name="sCaptionDef">Default caption to compare against.</param>
		/// <returns>False if the caption is the default one (optionally followed by a number), true otherwise.</returns>
		private bool FormCaptionChanged(string sCaption, string sCaptionDef)
		{
			// PROD-3355
			// changed comparison from Contains to Equals
			if (sCaption.Equals(sCaptionDef))
				return false;

			// PROD-3390
			if (sCaption.StartsWith(sCaptionDef) && sCaptionDef.Length < sCaption.Length)
			{
				// has a number in the tail?
				string tailStr = sCaption.Substring(sCaptionDef.Length);
				try
				{
					// A tail that is not a valid integer throws and falls through to true, meaning
					// the caption is treated as changed.
					int iTail = Convert.ToInt32(tailStr);
					return (iTail < 0) ;
				}
				catch
				{
				}

			}

			return true;

		}

		#endregion Helpers
	}
}
