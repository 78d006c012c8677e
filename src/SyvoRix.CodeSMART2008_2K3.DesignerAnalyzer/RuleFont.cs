/*
 * Compares the font of the designer and of each selected control with a standard face name and
 * size read from Options, raising a high-severity Issue for every mismatch. The size option is
 * held in hundredths of a point and divided by 100 before it is compared with Font.SizeInPoints.
 * The designer-level issue carries an empty component name, while control issues carry the
 * control's ComponentName.
 */
using System.Drawing;
using CSDesignerANet;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	/// <summary>
	/// Designers and controls with a nonstandard Font property
	/// </summary>
	internal class RuleFont : IRule
	{
		#region Constants

		private const string S_CATEGORY = "Designers and controls with a nonstandard Font property";

		#endregion

		
		#region Private members

		private DesignerWrapper m_designerWrapper = null;
		private string m_sFontName = "";
		/// <summary>
		/// Size in hundredths of a point, so 825 stands for 8.25pt; the constructor overwrites it
		/// from Options.
		/// </summary>
		private float m_iFontSize = 825f;

		#endregion

		
		#region Constructors
		public RuleFont(DesignerWrapper designerWrapper)
		{
			m_designerWrapper = designerWrapper;

			// Options are read once here, so later option changes reach only rule instances
			// created after them.
			m_sFontName = Options._FontName;
			m_iFontSize = Options._FontSize;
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
			//designer Font
			if (m_designerWrapper.Font != null)
			{
				Font objFont = m_designerWrapper.Font;
				// Either a different face name or a different point size raises the issue; with
				// the option at 825, an 8.25pt font matches and a 9pt one does not. The float
				// values are compared exactly.
				if (objFont.Name != m_sFontName || objFont.SizeInPoints != (m_iFontSize/100))
				{
					string sError = "The <" + m_designerWrapper.ProjectItemName + 
						"> designer has a nonstandard value for the 'Font' property: '" + 
						objFont.Name + ", " + objFont.SizeInPoints + 
						"pt' (the default value is '" + 
						m_sFontName + ", " + (m_iFontSize/100) + 
						"pt')";
					IssueEventArgs issueAtLabel = new IssueEventArgs ( 
						m_designerWrapper.ProjectName, 
						m_designerWrapper.ProjectItemName, 
						m_designerWrapper.ProjectItemPath, 
						sError,
						S_CATEGORY,
						ESeverity.High,
						""); 
					OnIssue ( issueAtLabel );
				}
			}

			//controls Font
			if(m_designerWrapper.Controls != null)
			{
				// Index-based walk over Controls; each entry is cast to ControlWrapperRules. When
				// Controls is null this pass is skipped, but the designer check above has already
				// run.
				for (int i=0; i<m_designerWrapper.Controls.Count; i++)
				{
					ControlWrapperRules control = (ControlWrapperRules)m_designerWrapper.Controls[i];
					Font objFont = control.Font;	
					// Controls that expose no font are skipped.
					if (objFont != null)
					{
                        if (objFont.Name != m_sFontName || objFont.SizeInPoints != (m_iFontSize / 100))
						{
							string sError = "The <" + control.ComponentName + 
								"> control has a nonstandard value for the 'Font' property: '" + 
								objFont.Name + ", " + objFont.SizeInPoints + 
								"pt' (the default value is '" + 
								m_sFontName + ", " + (m_iFontSize/100) + 
								"pt')";
							IssueEventArgs issueAtLabel = new IssueEventArgs ( 
								m_designerWrapper.ProjectName, 
								m_designerWrapper.ProjectItemName, 
								m_designerWrapper.ProjectItemPath, 
								sError,
								S_CATEGORY,
								ESeverity.High,
								control.ComponentName); 
							OnIssue ( issueAtLabel );
						}
					}
				}
			}

			// Returns 1 whether or not issues were raised, including when Controls is null.
			return 1;
		}

		#endregion

	}
}
