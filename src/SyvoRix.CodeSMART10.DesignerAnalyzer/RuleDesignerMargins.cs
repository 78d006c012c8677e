using System;
using System.Windows.Forms;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
	/// <summary>
	/// Reports controls whose distance to a designer edge is close to, but not exactly, the
	/// configured standard margin.
	/// </summary>
	internal class RuleDesignerMargins : IRule
	{
		#region Constants

		const int MAXLONG = Int32.MaxValue;
		const string S_CATEGORY = "Controls at nonstandard distance from the designer margins";

		#endregion Constants

		#region Private Fields

		private DesignerWrapper m_designerWrapper;
		/// <summary>
		/// The distance in pixels from the control to the designer margin that should be exceeded so that the distance is considered not only deviation from margin but deviation from standard.
		/// </summary>
		private int m_iStandard = 12;
		/// <summary>
		/// Predefined deviation from designer margin in pixels under which no issue is raised.
		/// </summary>
		private int m_iDeviationFromMargin = 1;
		/// <summary>
		/// Predefined deviation from standard in pixels under which no issue is raised.
		/// </summary>
		private int m_iDeviationFromStandard = 10;
		/// <summary>
		/// Allowed deviation from the 'Standard' (+/-).
		/// </summary>
		private int m_iNeighbourhood = 2;
		#endregion Private Fields

		#region Constructor

		/// <summary>
		/// Prepares a new instance (sets the designer wrapper to the given one).
		/// </summary>
		/// <param name="designerWrapper">Designer wrapper to be set.</param>
		public RuleDesignerMargins(DesignerWrapper designerWrapper)
		{
			m_designerWrapper = designerWrapper;
			m_iStandard = SyvoRix.CodeSMART10.DesignerAnalyzer.Options._StdMarginDistance;
			m_iDeviationFromMargin = SyvoRix.CodeSMART10.DesignerAnalyzer.Options._StdDistanceToMargin;
			m_iDeviationFromStandard = SyvoRix.CodeSMART10.DesignerAnalyzer.Options._StdDistanceToStd;
		}

		#endregion Constructor

		#region Events

		/// <summary>
		/// Represents the method that will handle the Issue event.
		/// </summary>
		/// <param name="sender">The source of the event. Usually this is an instance of RuleDesignerMargins.</param>
		/// <param name="args">Information which is used to indicate that an issue should be displayed.</param>
		public delegate void IssueEventHandler(object sender, IssueEventArgs args);

		/// <summary>
		/// Occurs when there is an issue to be displayed.
		/// </summary>
		public event IssueEventHandler Issue;

		#endregion Events
		/// <summary>
		/// Raises the 'Issue' event passing the relevant arguments. In this case, the event will be actually raised only if a condition was met.
		/// </summary>
		/// <param name="e">Information which is used to indicate that an issue should be displayed.</param>
		protected virtual void OnIssue(IssueEventArgs e)
		{
			if (Issue != null)
				Issue(this, e);
		}

		#region ITask Members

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
			// Only form designers are examined, because the edge distances below depend on the
			// form's border and caption metrics.
			if (!m_designerWrapper.GetIsForm) return 0;

			if (m_designerWrapper.Controls == null)
				return 0;

			// Int32.MaxValue marks "no positive distance found yet"; if no control has a positive
			// gap on a side, that side keeps this value.
			int ourLeft = MAXLONG;
			int ourTop = MAXLONG;
			int ourRight = MAXLONG;
			int ourBottom = MAXLONG;

			int formWidth = m_designerWrapper.Width;
			int formHeight = m_designerWrapper.Height;
			
			int iCount = m_designerWrapper.Controls.Count;

			DraraRen.CSysMetricsClass oSystemMetrics = new DraraRen.CSysMetricsClass();
			DraraRen.ESysMetric oMetrics;
			
			// system borders...PROD-2872
			oMetrics = DraraRen.ESysMetric.eSysMetric_FrameWidth; 
			// Frame and caption sizes are subtracted so that right and bottom gaps are measured
			// inside the client area rather than the outer window size.
			int dcxsize = oSystemMetrics.GetMetric(ref oMetrics);
			oMetrics = DraraRen.ESysMetric.eSysMetric_FrameHeight;
			int dcysize = oSystemMetrics.GetMetric(ref oMetrics);
			oMetrics = DraraRen.ESysMetric.eSysMetric_CaptionHeight;
			int captionExtra = oSystemMetrics.GetMetric(ref oMetrics);


			for (int i = 0; i < iCount; i++)
			{

				ControlWrapperRules controlX = m_designerWrapper.Controls[i];
				if (controlX.HasAllProperties)
				{
					int left = MAXLONG;
					int top = MAXLONG;
					int right = MAXLONG;
					int bottom = MAXLONG;

					left = controlX.Left;
					top = controlX.Top;

					// Example: form width 300, left 12, width 260, frame 4 gives 300 - (12 + 260 +
					// 8) = 20 pixels to the right edge.
					right = formWidth - (left + controlX.Width + 2 * dcxsize);
					bottom = formHeight - (top + controlX.Height + 2 * dcysize + captionExtra);
					
					// Zero and negative gaps are ignored, so controls touching or overflowing an
					// edge never set the smallest gap.
					if (left > 0 && left < ourLeft)
						ourLeft = left;
					if (top > 0 && top < ourTop)
						ourTop = top;

					if (right > 0 && right < ourRight)
						ourRight = right;
					if (bottom > 0 && bottom < ourBottom)
						ourBottom = bottom;
				}
			}


			long stdLeft = m_iStandard;
			long stdTop = m_iStandard;
			long rules_devY = m_iDeviationFromMargin;
			long rules_devX = m_iDeviationFromMargin;
			long devStdY = m_iDeviationFromStandard;
			long devStdX = m_iDeviationFromStandard;

			for (int i = 0; i < iCount; i++)
			{

				ControlWrapperRules controlX = m_designerWrapper.Controls[i];
				if (controlX.HasAllProperties)

				{
					long left = controlX.Left;
					long top = controlX.Top;
					long right = formWidth - (left + controlX.Width + 2 * dcxsize);
					long bottom = formHeight - (top + controlX.Height + 2 * dcysize + captionExtra);
				
					// The allowed band is the distance between the smallest gap found on this side
					// and the standard; with a smallest left of 8 and a standard of 12 the band is
					// 4 to 20.
					m_iNeighbourhood = Math.Abs(ourLeft - m_iStandard);
					// A distance exactly equal to the standard, at or below the margin deviation,
					// or more than the standard deviation above the standard is not reported.
					if (left >= (m_iStandard - m_iNeighbourhood) && left <= (m_iStandard + m_iNeighbourhood) && left > rules_devX && left != stdLeft && left - stdLeft <= devStdX)
					{
						string sMessage = "The distance between <" + controlX.ComponentName + "> and the designer left edge is nonstandard: " + left + " pixels (it should be " + m_iStandard + ")"; // PROD-1633
						IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath, sMessage, S_CATEGORY, ESeverity.High, controlX.ComponentName);
						OnIssue(args);
					}

					m_iNeighbourhood = Math.Abs(ourTop - m_iStandard);
					if (top >= (m_iStandard - m_iNeighbourhood) && top <= (m_iStandard + m_iNeighbourhood) && top > rules_devY && top != stdTop && top - stdTop <= devStdY)
					{
						string sMessage = "The distance between <" + controlX.ComponentName + "> and the designer top edge is nonstandard: " + top + " pixels (it should be " + m_iStandard + ")"; // PROD-1633
						IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath, sMessage, S_CATEGORY, ESeverity.High, controlX.ComponentName);
						OnIssue(args);
					}

					m_iNeighbourhood = Math.Abs(ourRight - m_iStandard);
					if (right >= (m_iStandard - m_iNeighbourhood) && right <= (m_iStandard + m_iNeighbourhood) && right > rules_devX &&
						right != stdLeft && right - stdLeft <= devStdX)
					{
						string sMessage = "The distance between <" + controlX.ComponentName + "> and the designer right edge is nonstandard: " + right + " pixels (it should be " + m_iStandard + ")"; // PROD-1633
						IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath, sMessage, S_CATEGORY, ESeverity.High, controlX.ComponentName);
						OnIssue(args);
					}

					m_iNeighbourhood = Math.Abs(ourBottom - m_iStandard);
					if (bottom >= (m_iStandard - m_iNeighbourhood) && bottom <= (m_iStandard + m_iNeighbourhood) && bottom > rules_devY
						&& bottom != stdTop && bottom - stdTop <= devStdY)
						{
							string sMessage = "The distance between <" + controlX.ComponentName + "> and the designer bottom edge is nonstandard: " + bottom + " pixels (it should be " + m_iStandard + ")"; // PROD-1633
							IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath, sMessage, S_CATEGORY, ESeverity.High, controlX.ComponentName);
							OnIssue(args);
						}
					}
				}

			return 1;
		}
		#endregion ITask Members
	}
}
