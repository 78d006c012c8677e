/*
 * Warns with high severity when the designed Form can be resized by the user yet its MinimumSize
 * is still zero in both dimensions. Only the Sizable and SizableToolWindow border styles count as
 * resizable. A root that is not a Form returns 0; every other path returns 1.
 */
using System.Windows.Forms;
using CSDesignerANet;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	/// <summary>
	/// Sizable forms still having the MinimumSize property in its default value 
	/// </summary>
	class RuleSizableFormsMinSize : IRule
	{
		#region Constants

		private const string S_CATEGORY = "Sizable forms having the 'MinimumSize' property not set.";

		#endregion

		#region Private members

		private DesignerWrapper m_designerWrapper = null;

		#endregion

		#region Constructors
		public RuleSizableFormsMinSize(DesignerWrapper designerWrapper)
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

		public long EstimateProgressTotalRequirement()
		{
			return 1;
		}

		public int Process()
		{
			Form w1 = m_designerWrapper.DesignerHost.RootComponent as Form;
			if ( w1 == null )  
			{
				return 0;
			}

			// Fixed and borderless styles are skipped because the user cannot drag them to a
			// smaller size.
			if (w1.FormBorderStyle == System.Windows.Forms.FormBorderStyle.Sizable
				|| w1.FormBorderStyle == System.Windows.Forms.FormBorderStyle.SizableToolWindow)
			{
				// Both Width and Height must be 0; setting either one to a nonzero value
				// suppresses the issue.
				if (w1.MinimumSize.Width == 0)
				{
					if (w1.MinimumSize.Height == 0)
					{
						OnIssue ( new IssueEventArgs ( 
							m_designerWrapper.ProjectName, 
							m_designerWrapper.ProjectItemName, 
							m_designerWrapper.ProjectItemPath, 
							"The sizeable <" + w1.Name 
							+ "> has its MinimumSize property not explicitly set. This may lead to interface issues when resizing the form to its minimum.",
							S_CATEGORY,
							ESeverity.High,
							"" ));
					}
				}
			}
			return(1);
		}

		#endregion


	}
}
