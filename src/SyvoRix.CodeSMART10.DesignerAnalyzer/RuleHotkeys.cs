using System;
using System.Windows.Forms;
using SyvoRix.CodeSMART10.Globals;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
	/// <summary>
	/// A rule for checking the 'Mnemonics' on designer.
	/// </summary>
	internal class RuleHotkeys : IRule                                                             // PROD-4492
	{
		#region Constants

		/// <summary>
		/// Category of violated rule.
		/// </summary>
		private const string S_CATEGORY = "Controls with no hotkey configured";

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
		public RuleHotkeys(DesignerWrapper designerWrapper)
		{
			m_designerWrapper = designerWrapper;
		}
		#endregion Constructor

		#region Events

		/// <summary>
		/// Represents the method that will handle the Issue event.
		/// </summary>
		/// <param name="sender">The source of the event. Usually this is an instance of RuleHotkeys.</param>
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
			if (this.m_designerWrapper.Controls == null)
				return 0;

			var handle = this.m_designerWrapper.Controls.FindAll(IsControlHasTextPropertyAndHasMnemonic);
			
			
			// Controls with empty text are left to the empty caption rule and are not checked for
			// a hotkey.
			foreach (var renula	in handle	)
				if (renula.Text.Length > 0)
					this.TestControl(renula);

			return 1;
		}


		#endregion ITask Members

		#region Helpers

		/// <summary>
		/// Helper function to test the mnemonic in the 'Text' property of the given object and raise an issue if it is missing.
		/// </summary>
		/// <param name="control">Control to be tested.</param>
		private void TestControl(ControlWrapperRules control)
		{
			// Any ampersand counts as a hotkey, including a doubled one that displays a literal
			// ampersand.
			if (control.Text.IndexOf("&", 0) < 0)
			{
				Control objcontrol = control.Component as Control;

				if (objcontrol == null)
					return;

				// PROD-3609
				if (objcontrol.GetType().FullName.ToLower().Equals("system.windows.forms.label"))
				{
					// PROD-4508
					if (objcontrol.Parent != null && objcontrol.Parent.GetNextControl(objcontrol, true) != null)
					{
						//PROD-4492
						IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath, "The control <" + objcontrol.Name + "> doesn't appear to have a hotkey - make sure this is not a mistake", S_CATEGORY, ESeverity.Moderate, objcontrol.Name);
						OnIssue(args);
						return;
					}
				}
				else
				{
					// PROD-2855
					// PROD-4492
					IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath, "The control <" + objcontrol.Name + "> doesn't appear to have a hotkey - make sure this is not a mistake", S_CATEGORY, ESeverity.Moderate, objcontrol.Name);
					OnIssue(args);
				}
			}
		}

		/// <summary>
		/// Helper function to test if the given is a 'Control', has 'Text' and 'Mnemonic' properties.
		/// </summary>
		/// <param name="control">Wrapper for the control to test.</param>
		/// <returns>Boolean value corresponding to the result of test.</returns>
		private bool IsControlHasTextPropertyAndHasMnemonic(ControlWrapperRules control)
		{
			return (control.GetIsControl && control.HasTextProperty && control.GetHasMnemonic);
		}
		#endregion Helpers
	}
}
