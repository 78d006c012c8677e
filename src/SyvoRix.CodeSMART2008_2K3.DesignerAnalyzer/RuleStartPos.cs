/*
 * Raises a high-severity Issue when the designed form's StartPosition is Manual. The wrapper must
 * report a form and its root component must be a Form; if either check fails, Process returns 0
 * with no issue, and otherwise it returns 1.
 */
using System.Windows.Forms;
using CSDesignerANet;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	/// <summary>
	/// Forms with StartPosition = Manual
	/// </summary>
	internal class RuleStartPos : IRule
	{
		#region Constants

		private const string S_CATEGORY = "Forms with 'StartPosition' property set to Manual";

		#endregion

		#region Private members

		private DesignerWrapper m_designerWrapper = null;

		#endregion

		#region Constructors
		public RuleStartPos(DesignerWrapper designerWrapper)
		{
			// The wrapper supplies the form test, the root component and the project strings used
			// in the message.
			m_designerWrapper = designerWrapper;
		}

		#endregion

		#region IRule Members

		#region Event handling

		public delegate void IssueEventHandler( object sender, IssueEventArgs args );
		public event IssueEventHandler Issue;

		/// <summary>
		/// Attached handlers run synchronously on the caller's thread, in subscription order.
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
			if(!m_designerWrapper.GetIsForm)
				return 0;

			Form w1 = m_designerWrapper.DesignerHost.RootComponent as Form;
			if ( w1 == null )  
			{
				return 0;
			}

			// Every other FormStartPosition value passes without an issue.
			if (w1.StartPosition == System.Windows.Forms.FormStartPosition.Manual)
			{
				IssueEventArgs issueAtLabel = new IssueEventArgs ( 
					m_designerWrapper.ProjectName, 
					m_designerWrapper.ProjectItemName, 
					m_designerWrapper.ProjectItemPath, 
					"The <" + w1.Name 
					+ "> StartPosition property is set to 'Manual' - do not forget to change it or have some custom position save/restore code implemented" ,
					S_CATEGORY,
					ESeverity.High,
					"" ); 
				OnIssue ( issueAtLabel );
			}
			return(1);
		}

		#endregion
		}
}
