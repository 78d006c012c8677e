/*
 * Raises an Issue of moderate severity for designer controls whose text can carry a mnemonic but
 * has no ampersand in it. Process walks every control in the designer, keeps only controls with a
 * mnemonic-capable, non-empty Text, and hands each one to TestControl, which decides whether to
 * report it. A label is reported only when its parent can name a next control in tab order.
 * Process returns 0 when the designer has no control list and 1 otherwise.
 */
using System;
using System.Windows.Forms;
using CSDesignerANet;
using CSSupportNet;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	/// <summary>
	/// Controls with no hotkey configured
	/// </summary>
	internal class RuleHotkeys : IRule
	{
		#region Constants

		private const string S_CATEGORY = "Controls with no hotkey configured";

		#endregion

		#region Private members

		private DesignerWrapper m_designerWrapper;

		#endregion

		#region Constructors
		
		public RuleHotkeys(DesignerWrapper designerWrapper)
		{
			m_designerWrapper = designerWrapper;
		}

		#endregion

		#region IRule Members

		#region Event handling

		public delegate void IssueEventHandler( object sender, IssueEventArgs args );
		public event IssueEventHandler Issue;

		protected virtual void OnIssue( IssueEventArgs e )
		{
			if ( Issue != null )
			{
				Issue( this, e );	
			}
		}

		#endregion

		/// <summary>
		/// The whole rule counts as one unit of progress.
		/// </summary>
		public long EstimateProgressTotalRequirement()
		{
			return 1;
		}

		/// <summary>
		/// Only controls with a mnemonic-capable non-empty Text are tested.
		/// </summary>
		public int Process()
		{
			if(m_designerWrapper.Controls == null)
				return(0);

			foreach (ControlWrapperRules ctl in m_designerWrapper.Controls)
			{
				if (IsControlHasTextPropertyAndHasMnemonic(ctl))
				{
					// An empty Text has no room for an ampersand, so it is not tested here.
					if ( ctl.Text.Length > 0)
					{
						TestControl(ctl);
					}
				}
			}
			return(1);
		}
		#endregion

		#region Private helpers

		private void TestControl( ControlWrapperRules control )
		{
			// Any ampersand counts as a hotkey, wherever it appears in the text.
			if ( control.Text.IndexOf ( "&", 0 ) < 0 )
			{
				//no ampersant ( hot key) -- maybe it is a label ?
				System.Windows.Forms.Control c  = control.Component as System.Windows.Forms.Control;
				// A component that is not a Windows Forms Control is never reported.
				if ( c == null )  
				{
					return;
				}

				System.Type t = c.GetType();
				// FullName is exact, so a class derived from Label has a different name and is
				// reported through the else branch like any other control.
				string s = t.FullName;

				//not certain whether this works -
				//can we compare apples with apples here...
				if ( s.ToLower().Equals("system.windows.forms.label"))
				{
					// GetNextControl(c, true) gives the control that follows the label in tab
					// order within the same parent. If the label has no parent, or nothing follows
					// it, the label is not reported.
					Control ctl = c.Parent != null ? c.Parent.GetNextControl ( c, true ) : null;
					if ( ctl != null)
					{
						IssueEventArgs issueAtLabel = new IssueEventArgs ( 
							m_designerWrapper.ProjectName, 
							m_designerWrapper.ProjectItemName, 
							m_designerWrapper.ProjectItemPath, 
							"The control <" + c.Name 
							+ "> doesn't appear to have a hotkey - make sure this is not a mistake",
							S_CATEGORY,
							ESeverity.Moderate,
							c.Name );
						OnIssue ( issueAtLabel );
						return;
					}
				}
				else
				{
					IssueEventArgs issue = new IssueEventArgs ( 
						m_designerWrapper.ProjectName, 
						m_designerWrapper.ProjectItemName, 
						m_designerWrapper.ProjectItemPath, 
						"The control <" + c.Name 
						+ "> doesn't appear to have a hotkey - make sure this is not a mistake",
						S_CATEGORY,
						ESeverity.Moderate,
						c.Name );
					OnIssue ( issue );
				}
			}
		}

		private bool IsControlHasTextPropertyAndHasMnemonic( ControlWrapperRules control )
		{
			return control.GetIsControl && control.HasTextProperty && control.GetHasMnemonic;
		}

		#endregion
	}
}
