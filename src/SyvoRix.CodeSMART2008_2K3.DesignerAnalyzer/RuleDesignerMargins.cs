/*
 * Looks for controls on a form designer whose distance to a designer edge is close to, but not
 * equal to, a configured standard, and raises a High issue for each such control and edge. Process
 * makes two passes over the controls that have all their properties. The first pass records, for
 * each of the four edges, the smallest positive distance any control has to it. The second pass
 * uses the gap between that minimum and the standard as a tolerance band around the standard. The
 * standard and both deviation limits are read from Options in the constructor, replacing the field
 * initial values.
 */
using System;
using SolvaRen;


namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{

    internal class RuleDesignerMargins: IRule
    {
        public delegate void IssueEventHandler(Object sender, IssueEventArgs args);
        public event IssueEventHandler Issue;
        private const int MAXLONG	= 0x7fffffff;
        private const string S_CATEGORY = "Controls at nonstandard distance from the designer margins";

        private DesignerWrapper m_designerWrapper = null;
        private int m_iStandard = 12;
        /// <summary>
        /// Distances not strictly above this value are never reported.
        /// </summary>
        private int m_iDeviationFromMargin = 1;
        /// <summary>
        /// Bounds only how far above the standard a reported distance may lie; a distance below the
        /// standard always passes this test because the difference is negative.
        /// </summary>
        private int m_iDeviationFromStandard = 10;
        /// <summary>
        /// Scratch value recomputed from the matching edge minimum before each of the four checks
        /// in Process, so its initial value is never read.
        /// </summary>
        private int m_iNeighbourhood = 2;

        public RuleDesignerMargins(DesignerWrapper designerWrapper)
        {
            m_designerWrapper = designerWrapper;
            m_iStandard = Options._StdMarginDistance;
            m_iDeviationFromMargin = Options._StdDistanceToMargin;
            m_iDeviationFromStandard = Options._StdDistanceToStd;

        }

        protected virtual void OnIssue(IssueEventArgs e)
        {
            if (Issue != null)
            {
                Issue(this, e);
            }
        }

        public long EstimateProgressTotalRequirement()
        {
            return 1;
        }

        public int Process()
        {
            // Non-form designers and designers without a control collection end with 0 and no
            // issues; a completed run returns 1.
            if (m_designerWrapper.GetIsForm == false)
            {
                return 0;
            }
            if (m_designerWrapper.Controls == null) return 0;

            // Each minimum starts at MAXLONG so the first positive distance found replaces it; if
            // no control has a positive distance to an edge, that minimum stays at MAXLONG.
            int	iMinLeftEdge		= MAXLONG,
                iMinTopEdge			= MAXLONG,
                iMinRightEdge		= MAXLONG,
                iMinBottomEdge		= MAXLONG,
                iDesignerWidth		= m_designerWrapper.Width,
                iDesignerHeight		= m_designerWrapper.Height,
                iControlsCount		= m_designerWrapper.Controls.Count;

            // Border and title bar sizes come from the system so that right and bottom distances
            // can be taken from the designer's outer Width and Height: two side borders are
            // removed horizontally, and two bottom borders plus the title bar vertically.
            CSysMetrics objMetrics = new CSysMetrics();
            ESysMetric  eMesureX		= ESysMetric.SideBorder;
            int			iBorderWidth	= objMetrics.GetMetric(ref eMesureX);
            eMesureX					= ESysMetric.BottomBorder;
            int			iBorderHeight	= objMetrics.GetMetric(ref eMesureX);
            eMesureX					= ESysMetric.TitleBarHeight;
            int			iTitleHeight	= objMetrics.GetMetric(ref eMesureX);
            int			i;

            ControlWrapperRules controlX;
            /*---------- first pass to calculate the minimum distances between controls and designer edges--------- */
            for(i = 0; i < iControlsCount; i++)
            {
                // The cast requires every entry in the designer's control collection to be a
                // ControlWrapperRules; any other type throws InvalidCastException.
                controlX = (ControlWrapperRules)m_designerWrapper.Controls[i];

                if (controlX.HasAllProperties)
                {
                    int iControlLeft    = MAXLONG,
                        iControlTop     = MAXLONG,
                        iControlRight   = MAXLONG,
                        iControlBottom  = MAXLONG;

                    iControlLeft	= controlX.Left;
                    iControlTop		= controlX.Top;
                    // For example, with a designer Width of 300, a side border of 4, and a control
                    // at Left 12 with Width 260, the right distance is 300 - (12 + 260 + 8) = 20.
                    iControlRight	= iDesignerWidth - (iControlLeft + controlX.Width	+ (2 * iBorderWidth));
                    iControlBottom	= iDesignerHeight - (iControlTop + controlX.Height	+ (2 * iBorderHeight) + iTitleHeight);

				
                    // Only positive distances count, so a control touching or extending past an
                    // edge does not pull that edge's minimum down to zero or below.
                    if (iControlLeft > 0 && iControlLeft < iMinLeftEdge) 
                    {
                        iMinLeftEdge = iControlLeft;
                    }
                    if (iControlTop > 0  && iControlTop  < iMinTopEdge)
                    {
						iMinTopEdge = iControlTop;
                    }
                    if (iControlRight > 0  && iControlRight < iMinRightEdge)
                    {
						iMinRightEdge = iControlRight;
                    }
                    if (iControlBottom > 0  && iControlBottom < iMinBottomEdge)
                    {
						iMinBottomEdge = iControlBottom;
                    }
                } // if
            } // for

            /*---------- second pass using those 'min' values as reference ------*/
            long lStandard = (long)m_iStandard;
            long lMargin = (long)m_iDeviationFromMargin;
            long lStd = (long)m_iDeviationFromStandard;

            // The second pass repeats the distance formulas in long arithmetic and tests each edge
            // of each control separately, so one control can raise up to four issues.
            for (int i2 = 0; i2 < iControlsCount; i2++)
            {
                ControlWrapperRules control2X = (ControlWrapperRules)m_designerWrapper.Controls[i2];

                if (control2X.HasAllProperties)
                {
                    long lControlLeft	= control2X.Left;
                    long lControlTop	= control2X.Top;
                    long lControlRight	= iDesignerWidth - (lControlLeft + control2X.Width + (2 * iBorderWidth));
                    long lControlBottom	= iDesignerHeight - (lControlTop + control2X.Height + (2 * iBorderHeight) + iTitleHeight);

                    //check if LEFT and TOP are at Standard
                    m_iNeighbourhood	= Math.Abs(iMinLeftEdge - m_iStandard);
					// The band is the standard plus or minus the gap between the smallest left
					// distance and the standard. With standard 12, margin deviation 1, standard
					// deviation 10 and a smallest left distance of 9, the band is 9 to 15: a
					// control at Left 9 or 14 is reported, one at 12 is not, and one at 20 lies
					// outside the band. A left minimum still at MAXLONG widens the band to cover
					// nearly every int.
					if(	lControlLeft	>= m_iStandard - m_iNeighbourhood	&& lControlLeft	<= m_iStandard + m_iNeighbourhood	&&
                        lControlLeft	> lMargin											&& lControlLeft != lStandard		&& lControlLeft - lStandard <= lStd)
                    {
                        string s = "The distance between <" + control2X.ComponentName + 
                            "> and the designer left edge is nonstandard: " + lControlLeft + " pixels (it should be " + m_iStandard + ")";
                        IssueEventArgs args = new IssueEventArgs( m_designerWrapper.ProjectName,
                                                                  m_designerWrapper.ProjectItemName,
                                                                  m_designerWrapper.ProjectItemPath,
                                                                  s,
                                                                  S_CATEGORY,
                                                                  ESeverity.High,
                                                                  control2X.ComponentName);
                        OnIssue(args);
                    }
					// The top, right and bottom checks repeat the left test using their own edge
					// minimum, so the band width can differ from edge to edge.
					m_iNeighbourhood	= Math.Abs(iMinTopEdge - m_iStandard);
					if(	lControlTop		>= m_iStandard - m_iNeighbourhood	&& lControlTop	<= m_iStandard + m_iNeighbourhood	&&
                        lControlTop		> lMargin											&& lControlTop	!= lStandard		&& lControlTop - lStandard	<= lStd)
                    {
                        string s = "The distance between <" + control2X.ComponentName + "> and the designer top edge is nonstandard: " + lControlTop + " pixels (it should be " + m_iStandard + ")";
                        IssueEventArgs args = new IssueEventArgs( m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath,
                            s, S_CATEGORY,
                            ESeverity.High,
                            control2X.ComponentName);
                        OnIssue(args);
                    }

                    //check if RIGHT and BOTTOM are at Standard
                    m_iNeighbourhood	= Math.Abs(iMinRightEdge - m_iStandard);
					if(	lControlRight	>= m_iStandard - m_iNeighbourhood	&& lControlRight	<= m_iStandard + m_iNeighbourhood	&&
                        lControlRight	> lMargin											&& lControlRight	!= lStandard		&& lControlRight - lStandard	<= lStd)
                    {
                        string s = "The distance between <" + control2X.ComponentName + "> and the designer right edge is nonstandard: " + lControlRight + " pixels (it should be " + m_iStandard + ")";
                        IssueEventArgs args = new IssueEventArgs( m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath,
                            s, S_CATEGORY,
                            ESeverity.High,
                            control2X.ComponentName);
                        OnIssue(args);
                    }
                    m_iNeighbourhood	= Math.Abs(iMinBottomEdge - m_iStandard);
					if(	lControlBottom	>= m_iStandard - m_iNeighbourhood	&& lControlBottom	<= m_iStandard + m_iNeighbourhood	&&
                        lControlBottom	> lMargin											&& lControlBottom	!= lStandard		&& lControlBottom - lStandard	<= lStd)
                    {
                        string s = "The distance between <" + control2X.ComponentName + "> and the designer bottom edge is nonstandard: " + lControlBottom + " pixels (it should be " + m_iStandard + ")";
                        IssueEventArgs args = new IssueEventArgs( m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath,
                            s, S_CATEGORY,
                            ESeverity.High,
                            control2X.ComponentName);
                        OnIssue(args);
                    }
                } // if control2X.HasAllProperties
            } // for control2 = 0

            return 1;
        } // Process()
    }
}
