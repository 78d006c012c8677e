using System;
using System.Windows.Forms;
using DAO;
using SyvoRix.CodeSMART10.Globals;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
	/// <summary>
	/// A rule for checking the 'Text' property of controls on designer.
	/// </summary>
	internal class RuleEmptyCaption : IRule														// PROD-2211
	{
		#region Constants

		/// <summary>
		/// Category of violated rule.
		/// </summary>
		private const string S_CATEGORY = "Controls with an empty 'caption' property value";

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
		public RuleEmptyCaption(DesignerWrapper designerWrapper)
		{
			m_designerWrapper = designerWrapper;
		}

		#endregion Constructor

		#region Events

		/// <summary>
		/// Represents the method that will handle the Issue event.
		/// </summary>
		/// <param name="sender">The source of the event. Usually this is an instance of RuleEmptyCaption.</param>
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

			// The exception lookup runs inside the filter, so the recordset is opened once per
			// control.
			var handle = this.m_designerWrapper.Controls.FindAll(IsControlAndHasTextProperty);
			foreach (var renula in handle)
			{
				// Only a zero-length text is reported; text made only of spaces passes.
				if (renula.Text.Length == 0)
				{
					// PROD-2855
					// PROD-3381
					IssueEventArgs args = new IssueEventArgs(this.m_designerWrapper.ProjectName, this.m_designerWrapper.ProjectItemName, this.m_designerWrapper.ProjectItemPath, "The control <" + renula.ComponentName + "> has an empty 'caption' property value - make sure this is not a mistake", S_CATEGORY, ESeverity.Low, renula.ComponentName);
					this.OnIssue(args);
				}
			}
			return 1;
		}

		#endregion ITask Members

		#region Helpers

		/// <summary>
		/// Helper function to test if the given control is a 'Control' and has a 'Text' property,
		/// skipping the control types listed as exceptions.
		/// </summary>
		/// <param name="control">Wrapper for the control to test.</param>
		/// <returns>Boolean value corresponding to the result of test.</returns>
		private bool IsControlAndHasTextProperty(ControlWrapperRules control)
		{
            DAO.Recordset rsResultset = null;
            try
            {
                // do not intercept these sorts of elements
                // PROD-3802: isolated table
                string sqlExTable = "SELECT * FROM EmptyExceptions WHERE VSVersion = '" + EscapeSql(SyvoRix.CodeSMART10.DesignerAnalyzer.Utils.GetVSVersion()) + "'";
                rsResultset = DAOWrapper.OpenRecordset(Globals.dbTeam, sqlExTable, RecordsetTypeEnum.dbOpenDynaset);
                Type type = control.Component.GetType();
                // Quotes are doubled so type and assembly names containing an apostrophe do not
                // break the criteria string.
                string sqlExFindKey = "FullName = '" + EscapeSql(type.FullName) + "' and AssemblyFullName = '" + EscapeSql(type.Assembly.ToString()) + "'";
                //PROD-3408: simplified
                rsResultset.FindFirst(sqlExFindKey);
                // A matching row excludes the control type regardless of its other properties.
                if (!rsResultset.NoMatch)
                    return false;
            }
            finally
            {
                // Errors while closing are swallowed so they cannot hide the result or an
                // exception from the lookup.
                try
                {
                    if (rsResultset != null)
                    {
                        rsResultset.Close();
                    }
                }
                catch
                {
                }
            }

            return (control.GetIsControl && control.HasTextProperty && control.GetHasMnemonic);
		}

		/// <summary>
		/// Doubles the single quotes of a value used inside a quoted SQL literal.
		/// </summary>
		/// <param name="value">Value to be escaped.</param>
		/// <returns>The escaped value.</returns>
		private static string EscapeSql(string value)
		{
			// Null is returned unchanged.
			return value == null ? value : value.Replace("'", "''");
		}
		#endregion Helpers
	}
}
