using System.Windows.Forms;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
	/// <summary>
	/// A rule for checking the 'AcceptButton' and 'CancelButton' properties of form designers.
	/// </summary>
	internal class RuleDefaultCancel : IRule
	{
		#region Constants

		/// <summary>
		/// Rule category string.
		/// </summary>
		private const string S_CATEGORY = "Forms having the 'AcceptButton' and/or 'CancelButton' properties not set.";																																								// PROD-4508, PROD-4488

		#endregion Constants

		#region Private Fields

		/// <summary>
		/// A wrapper for the solution item (designer) being analyzed by the rule.
		/// </summary>
		private DesignerWrapper m_designerWrapper;

		#endregion Private Fields

		#region Constructor

		/// <summary>
		/// Prepares a new instance (sets the designer wrapper to the given one).
		/// </summary>
		/// <param name="designerWrapper">Designer wrapper to be set.</param>
		public RuleDefaultCancel(DesignerWrapper designerWrapper)
		{
			m_designerWrapper = designerWrapper;
		}
		#endregion Constructor

		#region Events

		/// <summary>
		/// Represents the method that will handle the Issue event.
		/// </summary>
		/// <param name="sender">The source of the event. Usually this is an instance of RuleDefaultCancel.</param>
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
			// The root component is not always a form; anything else, including a user control, is
			// skipped and reported as zero so the caller can count it as not analyzed.
			Form root = m_designerWrapper.DesignerHost.RootComponent as Form;
			if (root == null)
				return 0;

			// Each property is checked on its own, so a form with neither set raises two separate
			// issues under the same category.
			if (root.AcceptButton == null)
			{
				// PROD-2855
				IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath, "<" + root.Name + "> doesn't have the 'AcceptButton' property set", S_CATEGORY, ESeverity.Moderate, "");
				OnIssue(args);
			}
			if (root.CancelButton == null)
			{
				// PROD-2855
				IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath, "<" + root.Name + "> doesn't have the 'CancelButton' property set", S_CATEGORY, ESeverity.Moderate, "");
				OnIssue(args);
			}

			// One is returned even when no issue was raised; the return value only says the
			// designer was examined.
			return 1;
		}
		#endregion ITask Members
	}
}
