using System;
using System.Windows.Forms;
using SyvoRix.CodeSMART10.Globals;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
	/// <summary>
	/// A rule for checking the 'OK' and 'Cancel' buttons of form designers.
	/// </summary>
	internal class RuleOkCancel : IRule												// PROD-2211
	{
		#region Constants

		/// <summary>
		/// Category of violated rule.
		/// </summary>
		private const string S_CATEGORY = "'OK'/'Cancel' buttons not set as 'AcceptButton'/'CancelButton'";

		#endregion Constants

		#region Private Fields

		/// <summary>
		/// A wrapper for the solution item (designer) being analyzed by the rule.
		/// </summary>
		private DesignerWrapper m_designerWrapper;

		private string m_sCancel = "";
		private string m_sOk = "";
		#endregion Private Fields

		#region Constructor
		/// <summary>
		/// Prepares a new instance (sets the designer wrapper to the given one).
		/// </summary>
		/// <param name="designerWrapper">Designer wrapper to be set.</param>
		public RuleOkCancel(DesignerWrapper designerWrapper)
		{
			m_designerWrapper = designerWrapper;
			m_sOk = SyvoRix.CodeSMART10.DesignerAnalyzer.Options._OKCaption;
			m_sCancel = SyvoRix.CodeSMART10.DesignerAnalyzer.Options._CancelCaption;
		}
		#endregion Constructor

		#region Events
		/// <summary>
		/// Represents the method that will handle the Issue event.
		/// </summary>
		/// <param name="sender">The source of the event. Usually this is an instance of RuleOkCancel.</param>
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
			int iButtons = 0;

			Form root = m_designerWrapper.DesignerHost.RootComponent as Form;
			if (root == null)
				return 0;

			if (m_designerWrapper.Controls == null)
				return 0;

			// PROD-2211
			var handle = m_designerWrapper.Controls.FindAll(IsButton);
			foreach (var renula	in handle	)
			{
				// Ampersands are removed and case is ignored, so "&OK" matches an OK caption of
				// "ok".
				string captionText = Globals.ClearAmp(renula.Text.ToLower());
				string componentName = renula.ComponentName;
				// A caption equal to both configured captions is counted twice.
				if (captionText.Equals(m_sOk.ToLower()))
				{
					// The button is compared by reference with the form's accept button.
					if (root.AcceptButton != (IButtonControl)renula.Component)
					{
						// PROD-2855
						IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath, "The <" + componentName + "> command button has the caption set to '" + m_sOk + "' but it isn't an accept button - make sure this is not a mistake", S_CATEGORY, ESeverity.Moderate, "");
						OnIssue(args);
					}
					iButtons++;
				}
				if (captionText.Equals(m_sCancel.ToLower()))
				{
					if (root.CancelButton != (IButtonControl)renula.Component)
					{
						//PROD-2855
						IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath, "The <" + componentName + "> command button has the caption set to '" + m_sCancel + "' but it isn't a cancel button - make sure this is not a mistake", S_CATEGORY, ESeverity.Moderate, "");
						OnIssue(args);
					}
					iButtons++;
				}

				// Scanning stops after two matches, so buttons with the same caption further on
				// are not checked.
				if (iButtons == 2)
					break; // foreach ctl
			}

			return 1;
		}
		#endregion ITask Members

		#region Helpers

		/// <summary>
		/// Helper function to test if the given object is a button.
		/// </summary>
		/// <param name="control">Candidate for checking.</param>
		/// <returns>Boolean value corresponding to the result of test.</returns>
		private bool IsButton(ControlWrapperRules control)
		{
			return control.GetIsButton;
		}

		#endregion Helpers
	}
}
