/*
 * Flags a form whose caption still looks like the designer default, comparing the root form's Text
 * with a default caption read from Options. Process acts only when the wrapper reports a form and
 * the root component is a Form with a border. It then asks FormCaptionChanged whether the text
 * differs both from the default and from the default followed by a non-negative number.
 */
using System;
using System.Windows.Forms;
using CSDesignerANet;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	/// <summary>
	/// Forms still having the default caption
	/// </summary>
	internal class RuleFormCaption : IRule
	{
		#region Constants

		private const string S_CATEGORY = "Forms still having the default caption";

		#endregion

		#region Private members

		private DesignerWrapper m_designerWrapper = null;
		private string m_sCaptionDef = "";

		#endregion

		#region Constructors
		public RuleFormCaption(DesignerWrapper designerWrapper)
		{
			m_designerWrapper = designerWrapper;

			// The default caption is read once, at construction.
			m_sCaptionDef = Options._DefaultFormCaption;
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
			// Designers that are not forms return 1 without any check, unlike the early exits
			// below, which return 0.
			if(m_designerWrapper.GetIsForm)
			{
				Form w1 = m_designerWrapper.DesignerHost.RootComponent as Form;
				if ( w1 == null )  
				{
					return 0;
				}

				//a form without a border shows no caption
				if (w1.FormBorderStyle == FormBorderStyle.None)
				{
					return 0;
				}

				string sCaption = w1.Text;
				// Unchanged means equal to the default, or the default plus a numeric suffix such
				// as Form3 when the default is Form.
				if (!FormCaptionChanged(sCaption, m_sCaptionDef))
				{
					IssueEventArgs issueAtLabel = new IssueEventArgs ( 
						m_designerWrapper.ProjectName, 
						m_designerWrapper.ProjectItemName, 
						m_designerWrapper.ProjectItemPath, 
						"The <" + w1.Name + 
						"> caption seems to have the default value. Do not forget to set it to an explicit value",
						S_CATEGORY,
						ESeverity.High,
						"" ); 
					OnIssue ( issueAtLabel );
				}
			}

			return(1);
		}

		/// <summary>
		/// Checks if a form caption has been changed
		/// </summary>
		private bool FormCaptionChanged ( string sCaption, string sCaptionDef)
		{
			// Exact, case-sensitive match with the default.
			if (sCaption.Equals(sCaptionDef))
			{
				return(false);
			}
			// The length test excludes the equal case and leaves a non-empty suffix to parse.
			if (sCaption.StartsWith( sCaptionDef) && sCaptionDef.Length < sCaption.Length)
			{
				//caption starts with sCaptionDef, continue
				string sIncCounter = sCaption.Substring ( sCaptionDef.Length) ;
				int iCounter = -1;
				try
				{
					// Suffix 3 parses and counts as an increment; Main throws and the caption
					// counts as changed; -1 parses but is negative, so control falls through to
					// the final return true.
					iCounter = Convert.ToInt32(sIncCounter);
					if (iCounter >= 0)
					{
						//caption is incremented
						return(false);
					}
				}
				catch
				{
					//string not convertible to integer
					return(true);
				}
			}
			// Any caption that does not start with the default also reaches here and counts as
			// changed.
			return(true);
		}

		#endregion

	}
}
