/*
 * Reports each selected designer component that passes a per-control check and has an empty Text,
 * raising the Issue event once per such control with low severity. Process walks the wrapper's
 * Controls and asks IsControlAndHasTextProperty about each one. That method first looks the
 * component's runtime type up in an EmptyExceptions table filtered by the version string from
 * Utils.GetVSVersion, and a listed type is skipped. An unlisted type passes only when the wrapper
 * reports a control with a text property and GetHasMnemonic is true. Every value placed inside the
 * lookup's quoted literals goes through EscapeSql first.
 */
#region Using directives

using System;
using System.Windows.Forms;
using EnvDTE;
using CSDesignerANet;
using CSSupportNet;

#endregion

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	/// <summary>
	/// Controls with an empty 'caption' property value
	/// </summary>
	internal class RuleEmptyCaption : IRule
	{
		#region Constants

		private const string S_CATEGORY = "Controls with an empty 'caption' property value";

		#endregion

		#region Private members

		/// <summary>
		/// Supplies the controls to scan and the project, item and path strings copied into every
		/// issue.
		/// </summary>
		private DesignerWrapper m_designerWrapper = null;

		#endregion

		#region Constructors
		public RuleEmptyCaption(DesignerWrapper designerWrapper)
		{
			m_designerWrapper = designerWrapper;
		}

		#endregion

		#region IRule Members

		#region Event handling

		public delegate void IssueEventHandler( object sender, IssueEventArgs args );
		public event IssueEventHandler Issue;

		/// <summary>
		/// Raises Issue only when at least one handler is attached, with this rule as sender.
		/// </summary>
		protected virtual void OnIssue( IssueEventArgs e )
		{
			if ( Issue != null )
			{
				Issue( this, e );	
			}
		}

		#endregion

		public long EstimateProgressTotalRequirement()
		{
			return 1;
		}

		public int Process()
		{
			// A null Controls collection ends the run with 0 and no issues; otherwise the result
			// is 1 whether or not anything was reported.
			if(m_designerWrapper.Controls == null)
				return(0);//User didn't select any components
			foreach ( ControlWrapperRules ctl in m_designerWrapper.Controls )
			{
				if (IsControlAndHasTextProperty ( ctl))
				{
					// Only a zero-length Text is reported; text made of spaces passes.
					if (ctl.Text.Length == 0) 
					{
						IssueEventArgs issueAtLabel = new IssueEventArgs ( 
							m_designerWrapper.ProjectName, 
							m_designerWrapper.ProjectItemName, 
							m_designerWrapper.ProjectItemPath, 
							"The control <" + ctl.ComponentName
							+">" + " has an empty 'caption' property value - make sure this is not a mistake",
							S_CATEGORY,
							ESeverity.Low,
							ctl.ComponentName ); 
						OnIssue ( issueAtLabel );
					}
				}
			}
			return(1);
		}


		private bool IsControlAndHasTextProperty( ControlWrapperRules control )
		{
			string vSVersion = Utils.GetVSVersion(); 
			// The query and recordset are built afresh on every call, so the lookup runs once per
			// control that Process checks.
			string vSVersionSql = "SELECT * FROM EmptyExceptions WHERE VSVersion = '" + EscapeSql(vSVersion) + "'";
			DAO.Recordset CodeContainer = null;
			try
			{
				CodeContainer = SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.OpenRecordset(Globals.dbTeam, vSVersionSql,  DAO.RecordsetTypeEnum.dbOpenDynaset);

				System.Type t = control.Component.GetType();
				// The lookup matches the full type name against FullName and the assembly display
				// name against AssemblyFullName.
				string strFindFirst = "FullName = '" + EscapeSql(t.FullName) + "' and AssemblyFullName = '" + EscapeSql(t.Assembly.ToString()) + "'";
				CodeContainer.FindFirst(strFindFirst);

				// has codesmart does not include a definition for this control 
				if (CodeContainer.NoMatch )
				{
					// No exception row matched, so the wrapper flags decide: a control with a text
					// property qualifies only if GetHasMnemonic is also true.
					if ( control.GetIsControl && control.HasTextProperty)
						return(control.GetHasMnemonic); 
					else 
						return false;
				}
				else
				{
					// A matching exception row excludes this component type from the empty-caption
					// check.
					return false;
				}
			}
			finally
			{
				// Failures from Close are swallowed, so they cannot replace the result or an
				// exception already leaving the try block.
				try
				{
					if (CodeContainer != null )
						CodeContainer.Close();
				}
				catch
				{
				}

			}
		}

		/// <summary>
		/// Doubles each single quote so the value stays inside a quoted SQL literal, for example
		/// a'b becomes a''b; null becomes an empty string.
		/// </summary>
		private static string EscapeSql( string value )
		{
			if (value == null)
				return "";
			return value.Replace("'", "''");
		}

		#endregion

	}
}
