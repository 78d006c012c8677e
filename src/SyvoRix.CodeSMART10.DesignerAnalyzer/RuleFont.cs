using System.Drawing;
using System.Windows.Forms;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
	/// <summary>
	/// A rule for checking the 'Font' property of designer/controls.
	/// </summary>
	internal class RuleFont : IRule													// PROD-2211
	{
		#region Constants

		/// <summary>
		/// Category of violated rule.
		/// </summary>
		private const string S_CATEGORY = "Designers and controls with a nonstandard Font property";

		#endregion Constants

		#region Private Fields

		/// <summary>
		/// A wrapper for the solution item (designer) being analyzed by the rule.
		/// </summary>
		private DesignerWrapper m_designerWrapper;

		private string m_sFontName = "";
		/// <summary>
		/// The size is kept in hundredths of a point; 825 stands for 8.25 pt.
		/// </summary>
		private float m_iFontSize = 825f;

		#endregion Private Fields

		#region Constructor

		/// <summary>
		/// Prepares a new instance (sets the designer wrapper to the given one).
		/// </summary>
		/// <param name="designerWrapper">Designer wrapper to be set.</param>
		public RuleFont(DesignerWrapper designerWrapper)
		{
			m_designerWrapper = designerWrapper;
            m_sFontName = SyvoRix.CodeSMART10.DesignerAnalyzer.Options._FontName;
            m_iFontSize = SyvoRix.CodeSMART10.DesignerAnalyzer.Options._FontSize;
		}

		#endregion Constructor

		#region Events

		/// <summary>
		/// Represents the method that will handle the Issue event.
		/// </summary>
		/// <param name="sender">The source of the event. Usually this is an instance of RuleFont.</param>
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
		/// <returns>One to indicate that the designer was analyzed.</returns>
		public int Process()
		{

			if (m_designerWrapper.Font != null)
			{
				Font myFont = m_designerWrapper.Font;

				// Both the name and the size must match exactly; the size is compared as a float
				// after dividing by 100.
				if ((myFont.Name != m_sFontName || myFont.SizeInPoints != (m_iFontSize / 100.0f)))
				{
					string sMessage = "The <" + this.m_designerWrapper.ProjectItemName + "> designer has a nonstandard value for the 'Font' property: '" + myFont.Name + ", " + myFont.SizeInPoints + "pt' (the default value is '" + m_sFontName + ", " + m_iFontSize / 100.0f + "pt')";
					// PROD-2855
					IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath, sMessage, S_CATEGORY, ESeverity.High, "");
					OnIssue(args);
				}
			}


			if (m_designerWrapper.Controls != null)
			{
				for (int i = 0; i < m_designerWrapper.Controls.Count; i++)
				{
					ControlWrapperRules controlX = m_designerWrapper.Controls[i];

					// Controls without a font value are skipped, and each control differing from
					// the standard raises its own issue.
					Font myFont = controlX.Font;

					if (myFont != null)
					{
						if (myFont.Name != m_sFontName || myFont.SizeInPoints != (m_iFontSize / 100.0f))
						{
							string sMessage = "The <" + controlX.ComponentName + "> control has a nonstandard value for the 'Font' property: '" + myFont.Name + ", " + myFont.SizeInPoints + "pt' (the default value is '" + m_sFontName + ", " + m_iFontSize / 100.0f + "pt')";
							// PROD-2855
							IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath, sMessage, S_CATEGORY, ESeverity.High, controlX.ComponentName);
							OnIssue(args);
						}
					}
				}
			}
			return 1;
		}

		#endregion ITask Members
	}
}
