using System.Windows.Forms;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
	/// <summary>
	/// A rule for checking the 'MinimumSize' property of sizable form designers.
	/// </summary>
	internal class RuleSizableFormsMinSize : IRule												// PROD-2211
	{
		#region Constants

		/// <summary>
		/// Category of violated rule.
		/// </summary>
		private const string S_CATEGORY = "Sizable forms having the 'MinimumSize' property not set.";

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
		public RuleSizableFormsMinSize(DesignerWrapper designerWrapper)
		{
			m_designerWrapper = designerWrapper;
		}

		#endregion Constructor

		#region Events

		/// <summary>
		/// Represents the method that will handle the Issue event.
		/// </summary>
		/// <param name="sender">The source of the event. Usually this is an instance of RuleSizableFormsMinSize.</param>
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
			Form root = m_designerWrapper.DesignerHost.RootComponent as Form;
			if (root == null)
				return 0;
			// Only forms that can be resized by the user are checked.
			if (root.FormBorderStyle == FormBorderStyle.Sizable || root.FormBorderStyle == FormBorderStyle.SizableToolWindow)
			{
				// Setting either the minimum width or height is enough to avoid the issue.
				if (root.MinimumSize.Width == 0 && root.MinimumSize.Height == 0)
				{
					IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath, "The sizeable <" + root.Name + "> has its MinimumSize property not explicitly set. This may lead to interface issues when resizing the form to its minimum.", S_CATEGORY, ESeverity.High, "");
					OnIssue(args);
				}
			}
			return 1;
		}

		#endregion ITask Members
	}
}
