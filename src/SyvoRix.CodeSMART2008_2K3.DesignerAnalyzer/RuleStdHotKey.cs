/*
 * Checks where the hotkey sits on buttons whose caption matches one of four configured OK, Cancel,
 * Apply or Help captions after Globals.ClearAmp and lowercasing. Each configured string marks its
 * mnemonic with an ampersand. Process precomputes the cleaned lowercase text of each option and
 * the index of its first ampersand. For every qualifying button it then compares the index of the
 * first ampersand in the button's own text and raises a high-severity Issue when the two differ.
 * Only components that are controls with a text property, GetHasMnemonic true and GetIsButton true
 * are examined.
 */
using System;
using System.Windows.Forms;
using CSDesignerANet;
using Microsoft.Win32;
using CSSupportNet;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	/// <summary>
	/// OK, Cancel, Apply and Help command buttons are expected to have hotkeys configured and standard
	/// </summary>
	internal class RuleStdHotKey : IRule
	{
		#region Constants

		private const string S_CATEGORY = "'OK', 'Cancel', 'Help' or 'Apply' command buttons with missing or nonstandard hotkey";

		#endregion

		#region Private members

		private DesignerWrapper m_designerWrapper = null;
		private string m_sOk = "";
		private string m_sCancel = "";
		private string m_sApply = "";
		private string m_sHelp = "";

		#endregion
		#region Constructors
		public RuleStdHotKey(DesignerWrapper designerWrapper)
		{
			m_designerWrapper = designerWrapper;

			// Hotkey captions come from Options at construction and keep their ampersands; Process
			// derives the matching text and the mnemonic position from them.
			m_sOk = Options._OKHotkey;
			m_sCancel = Options._CancelHotkey;
			m_sApply = Options._ApplyHotkey;
			m_sHelp = Options._HelpHotkey;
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
			// A null Controls collection returns 0 with no issues.
			if(m_designerWrapper.Controls == null)
				return(0);

			string sOk = Globals.ClearAmp( m_sOk).ToLower();
			string sCancel = Globals.ClearAmp( m_sCancel).ToLower();
			string sApply = Globals.ClearAmp( m_sApply).ToLower();
			string sHelp = Globals.ClearAmp( m_sHelp).ToLower();
			// Index of the first ampersand, or -1 when the configured caption has none.
			int iOk = m_sOk.IndexOf ( "&");
			int iCancel = m_sCancel.IndexOf ( "&");
			int iApply = m_sApply.IndexOf ( "&");
			int iHelp = m_sHelp.IndexOf ( "&");

			foreach (ControlWrapperRules ctl in m_designerWrapper.Controls)
			{
				if (IsControlHasTextPropertyAndHasMnemonic(ctl)&& ctl.GetIsButton)
				{
					string s = ctl.Text;
					string sName = ctl.ComponentName;
					// With the OK option '&OK', iOk is 0; a button text 'O&K' cleans to 'ok',
					// matches, and gives index 1, so it is reported, while '&Ok' gives 0 and
					// passes.
					int index = s.IndexOf ( "&");
					string sClearAmpCaption = Globals.ClearAmp( s).ToLower();
					// The chain stops at the first caption that matches, so if two options clean
					// to the same text only the earlier one is checked.
					if (sClearAmpCaption == sOk)
					{
						if (index != iOk)
						{
							// The message quotes the button text as typed, ampersand included, not
							// the cleaned form.
							IssueEventArgs issueAtLabel = new IssueEventArgs ( 
								m_designerWrapper.ProjectName, 
								m_designerWrapper.ProjectItemName, 
								m_designerWrapper.ProjectItemPath, 
								"The <" 
								+ sName
								+ "> command button has the caption set to '" + ctl.Text 
								+ "' but its hotkey is missing or nonstandard" ,
								S_CATEGORY,
								ESeverity.High,
								"" ); 
							OnIssue ( issueAtLabel );
						}
					}
					else if (sClearAmpCaption == sCancel)
					{
						if (index != iCancel)
						{
							IssueEventArgs issueAtLabel = new IssueEventArgs ( 
								m_designerWrapper.ProjectName, 
								m_designerWrapper.ProjectItemName, 
								m_designerWrapper.ProjectItemPath, 
								"The <" 
								+ sName
								+ "> command button has the caption set to '" + ctl.Text 
								+ "' but its hotkey is missing or nonstandard" ,
								S_CATEGORY,
								ESeverity.High,
								"" ); 
							OnIssue ( issueAtLabel );
						}
					}
					else if (sClearAmpCaption == sApply)
					{
						if (index != iApply)
						{
							IssueEventArgs issueAtLabel = new IssueEventArgs ( 
								m_designerWrapper.ProjectName, 
								m_designerWrapper.ProjectItemName, 
								m_designerWrapper.ProjectItemPath, 
								"The <" 
								+ sName
								+ "> command button has the caption set to '" + ctl.Text 
								+ "' but its hotkey is missing or nonstandard" ,
								S_CATEGORY,
								ESeverity.High,
								"" ); 
							OnIssue ( issueAtLabel );
						}
					}
					else if (sClearAmpCaption == sHelp)
					{
						if (index != iHelp)
						{
							IssueEventArgs issueAtLabel = new IssueEventArgs ( 
								m_designerWrapper.ProjectName, 
								m_designerWrapper.ProjectItemName, 
								m_designerWrapper.ProjectItemPath, 
								"The <" 
								+ sName
								+ "> command button has the caption set to '" + ctl.Text 
								+ "' but its hotkey is missing or nonstandard" ,
								S_CATEGORY,
								ESeverity.High,
								"" ); 
							OnIssue ( issueAtLabel );
						}
					}
				}
			}
			return(1);
		}

		/// <summary>
		/// All three wrapper flags must hold; a button failing any of them is skipped.
		/// </summary>
		private bool IsControlHasTextPropertyAndHasMnemonic( ControlWrapperRules control )
		{
			return control.GetIsControl && control.HasTextProperty && control.GetHasMnemonic;
		}

		#endregion

	}
}
