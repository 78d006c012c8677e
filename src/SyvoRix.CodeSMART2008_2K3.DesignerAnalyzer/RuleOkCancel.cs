/*
 * Checks that a button captioned with the configured OK text is the form's AcceptButton and that
 * one captioned with the configured Cancel text is its CancelButton, raising a moderate-severity
 * Issue for each that is not. Button text is lowercased and passed through Globals.ClearAmp before
 * it is compared with the lowercased option text. Process needs the designer root to be a Form and
 * a non-null Controls collection, and it stops scanning once two matching buttons have been
 * handled.
 */
using System;
using System.Windows.Forms;
using CSDesignerANet;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	/// <summary>
	/// 'OK'/'Cancel' buttons not set as 'AcceptButton'/'CancelButton'
	/// </summary>
	internal class RuleOkCancel : IRule
	{
		#region Constants

		private const string S_CATEGORY = "'OK'/'Cancel' buttons not set as 'AcceptButton'/'CancelButton'";

		#endregion


		#region Private members

		private DesignerWrapper m_designerWrapper = null;
		private string m_sCancel = "";
		private string m_sOk = "";

		#endregion


		#region Constructors
		public RuleOkCancel(DesignerWrapper designerWrapper)
		{
			m_designerWrapper = designerWrapper;

			// Configured captions are read once here; each comparison lowercases them but does not
			// pass them through ClearAmp.
			m_sOk = Options._OKCaption;
			m_sCancel = Options._CancelCaption;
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

		public long EstimateProgressTotalRequirement()
		{
			return 1;
		}

		public int Process()
		{
			int foundCount = 0;	//counter to break loop when OK and Cancel buttons found
			// Only Form roots are checked; any other root returns 0 before Controls is looked at.
			Form w1 = m_designerWrapper.DesignerHost.RootComponent as Form;
			if ( w1 == null )  
			{
				return 0;
			}

			if(m_designerWrapper.Controls == null)
				return(0);//User didn't select any components

			foreach ( ControlWrapperRules ctl in m_designerWrapper.Controls )
			{
				if (IsButton(ctl))
				{
					// Lowercasing and ClearAmp make the button text comparable with the configured
					// caption regardless of case.
					string sText = Globals.ClearAmp( ctl.Text.ToLower());
					string sName = ctl.ComponentName;
					if (sText.Equals( m_sOk.ToLower()) )
					{
						//OK is expected not to have ampersant - this will be checked by another rule
						if (w1.AcceptButton != (System.Windows.Forms.IButtonControl)ctl.Component)
						{
							// AcceptButton is compared by reference with this button's component,
							// so only that exact component satisfies the rule.
							IssueEventArgs issueAtLabel = new IssueEventArgs ( 
								m_designerWrapper.ProjectName, 
								m_designerWrapper.ProjectItemName, 
								m_designerWrapper.ProjectItemPath, 
								"The <" 
								+ sName
								+ "> command button has the caption set to '" + m_sOk 
								+ "' but it isn't an accept button - make sure this is not a mistake" ,
								S_CATEGORY,
								ESeverity.Moderate,
								"" ); 
							OnIssue ( issueAtLabel );
						}
						foundCount++;
					}
					
					// This is not an else branch: when the OK and Cancel options are equal, one
					// button is checked against both properties.
					if (sText.Equals( m_sCancel.ToLower()) )
					{
						//Cancel is expected not to have ampersant - this will be checked by another rule
						if (w1.CancelButton != (System.Windows.Forms.IButtonControl)ctl.Component)
						{
							IssueEventArgs issueAtLabel = new IssueEventArgs ( 
								m_designerWrapper.ProjectName, 
								m_designerWrapper.ProjectItemName, 
								m_designerWrapper.ProjectItemPath, 
								"The <" 
								+ sName
								+ "> command button has the caption set to '" + m_sCancel 
								+ "' but it isn't a cancel button - make sure this is not a mistake" ,
								S_CATEGORY,
								ESeverity.Moderate,
								"" ); 
							OnIssue ( issueAtLabel );
						}
						foundCount++;
					}
					// The counter counts matches rather than distinct captions, so two buttons
					// both captioned OK also reach 2 and end the loop.
					if (foundCount == 2)
					{
						break; //both OK and Cancel already managed - can exit loop
					}
				}
			}
			return(1);
		}

		/// <summary>
		/// Delegates to the wrapper's own button flag.
		/// </summary>
		private bool IsButton( ControlWrapperRules control )
		{
			return control.GetIsButton;
		}

		#endregion

	}
}
