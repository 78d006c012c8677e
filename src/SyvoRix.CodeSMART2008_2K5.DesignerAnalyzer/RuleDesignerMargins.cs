/*
 * Reports controls whose distance from a dialog edge is close to a configured standard margin but
 * not equal to it. Process runs only for form designers that have a control list. A first pass
 * over the controls finds, for each of the four sides, the smallest positive distance from any
 * control to that edge. A second pass uses the gap between that nearest distance and the standard
 * as a per-side tolerance window, and raises a High severity issue naming each control that falls
 * inside the window without being exactly at the standard. The standard and the two deviation
 * limits come from Options in the constructor.
 */
using System;
using System.Windows.Forms;
using CyvaTor;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
    //
    // This class defines the rule
    //
    internal class RuleDesignerMargins : IRule
    {
        /// <summary>
        /// Largest positive Int32, used as the "no distance found yet" value for the
        /// nearest-distance trackers.
        /// </summary>
        private const int MAXLONG = 0x7fffffff;
        //
        // Category string that will be associated with this issue
        //
        private const string S_CATEGORY = "Controls at nonstandard distance from the designer margins";

        private DesignerWrapper m_designerWrapper;
        /// <summary>
        /// These initial values are replaced by the Options values in the constructor.
        /// </summary>
        private int m_iStandard = 12;
        private int m_iDeviationFromMargin = 1;
        private int m_iDeviationFromStandard = 10;
        /// <summary>
        /// Per-side tolerance shared by the four side checks in Process, which recompute it before
        /// each use.
        /// </summary>
        private int m_iNeighbourhood;

        //
        // Constructor
        //
        public RuleDesignerMargins(DesignerWrapper designerWrapper)
        {
            m_designerWrapper = designerWrapper;
                    //
        // Read the option values
        //
        m_iStandard = Options._StdMarginDistance;
        m_iDeviationFromMargin = Options._StdDistanceToMargin;
        m_iDeviationFromStandard = Options._StdDistanceToStd;

        // Process overwrites this before every read, so this value never reaches a side check.
        m_iNeighbourhood = 2;

        }

        //
        // Event handler for an 'Issue' event
        //
        public delegate void IssueEventHandler(Object sender, IssueEventArgs args);
        public event IssueEventHandler Issue;

        //
        // 'Issue' event permormer
        //
        protected virtual void OnIssue(IssueEventArgs e)
        {
            //
            // Fire an event, if anyone cares
            //
            if (Issue != null)
                Issue(this, e);
        }

        //
        // Implements abstract base method
        //
        public Int64 EstimateProgressTotalRequirement()
        {
            // A fixed single unit for the whole two-pass check.
            return 1;
        }

        //
        // Implements abstract base method
        //
        public int Process()
        {
            //
            // Sanity checks
            //
            bool bIsForm = m_designerWrapper.GetIsForm;
            // Only form designers are checked; 0 reports that the rule did not apply.
            if (!bIsForm)
                return 0;

            // Without a control list there is nothing to measure, so the rule reports 0.
            if (m_designerWrapper.Controls == null)
                return 0;


            //
            // Find controls that are closest to the four sides of the dialog
            //
            int iNearestDistLeft = MAXLONG;
            // Each tracker starts at MAXLONG so the first qualifying distance replaces it; a side
            // where no control has a positive distance keeps MAXLONG.
            int iNearestDistRight = MAXLONG;
            int iNearestDistTop = MAXLONG;
            int iNearestDistBottom = MAXLONG;

            // Dialog size is taken from the wrapper. The right and bottom distances below treat it
            // as including two frame borders and, vertically, the caption bar.
            int iDialogWidth = m_designerWrapper.Width;
            int iDialogHeight = m_designerWrapper.Height;

            int iNumControls = m_designerWrapper.Controls.Count;


            // Obtain system metrics
            CSysMetrics objMetrics = new CSysMetrics();
            ESysMetric eMetric;
            eMetric = ESysMetric.eFrameBorderW; 
            // The three metric values are read once and reused for every control in both passes.
            int iFrameBorderWidth = objMetrics.GetMetric(ref eMetric);
            eMetric = ESysMetric.eFrameBorderH;
            int iFrameBorderHeight = objMetrics.GetMetric(ref eMetric);
            eMetric = ESysMetric.eCaptionBarH;
            int iCaptionHeight = objMetrics.GetMetric(ref eMetric);
                                        
            int iPos;
            ControlWrapperRules control;
            // First pass: only records the nearest positive distance per side and raises nothing.
            for (iPos = 0; iPos < iNumControls; iPos++)
            {
                control = m_designerWrapper.Controls[iPos];
                // Controls lacking any required property are skipped here and in the second pass,
                // so they neither set a nearest distance nor get reported.
                if (control.HasAllProperties)
                {
                    int iDistLeft = MAXLONG;
                    int iDistTop = MAXLONG;
                    int iDistRight = MAXLONG;
                    int iDistBottom = MAXLONG;

                    iDistLeft = control.Left;	// from parent left
                    iDistTop = control.Top;		// from parent top
                    // For example, width 300, left 12, control width 260 and frame border 4 give
                    // 300 - (12 + 260 + 8) = 20 pixels to the right edge.
                    iDistRight = iDialogWidth - (iDistLeft + control.Width + 2 * iFrameBorderWidth);	// from parent right
                    // For example, height 200, top 12, control height 150, border 4 and caption 20
                    // give 200 - (12 + 150 + 8 + 20) = 10. Only distances above zero count below,
                    // so controls touching or crossing an edge do not become the nearest.
                    iDistBottom = iDialogHeight - (iDistTop + control.Height + 2 * iFrameBorderHeight + iCaptionHeight);	// from parent bottom

                    // control that is closest to the left side of the designer
                    if (iDistLeft > 0 && iDistLeft < iNearestDistLeft)
                        iNearestDistLeft = iDistLeft;
                    // control that is closest to the top side of the designer
                    if (iDistTop > 0 && iDistTop < iNearestDistTop)
                        iNearestDistTop = iDistTop;
                    // control that is closest to the right side of the designer
                    if (iDistRight > 0 && iDistRight < iNearestDistRight)
                        iNearestDistRight = iDistRight;
                    // control that is closest to the bottom side of the designer
                    if (iDistBottom > 0 && iDistBottom < iNearestDistBottom)
                        iNearestDistBottom = iDistBottom;
                }
            }

            // The target for every side is the configured standard; left and top copies are used
            // for right and bottom as well.
            long iLeftBase = m_iStandard;
            long iTopBase = m_iStandard;

            // The "Under" and "Over" copies hold the same value, so every side uses the same
            // margin and standard limits.
            long iDeviationFromMarginUnder = m_iDeviationFromMargin;
            long iDeviationFromMarginOver = m_iDeviationFromMargin;

            long iDeviationFromStandardUnder = m_iDeviationFromStandard;
            long iDeviationFromStandardOver = m_iDeviationFromStandard;

            //
            // Walk through controls
            //
            for (int i = 0; i < iNumControls; i++)
            {
                // Second pass: recomputes each control's four distances the same way as the first
                // pass and tests them against the per-side windows.
                ControlWrapperRules controlX = m_designerWrapper.Controls[i];
                if (controlX.HasAllProperties)
                {
                    long iCurrDistLeft = controlX.Left;		// from parent left
                    long iCurrDistTop = controlX.Top;		// from parent top
                    long iCurrDistRight = iDialogWidth - (iCurrDistLeft + controlX.Width + 2 * iFrameBorderWidth);		// from parent right
                    long iCurrDistBottom = iDialogHeight - (iCurrDistTop + controlX.Height + 2 * iFrameBorderHeight + iCaptionHeight);		// from parent bottom

                    // Worked example with standard 12, margin deviation 1 and standard deviation
                    // 10: a nearest left of 9 gives tolerance 3 and window 9..15. A control at 9
                    // passes (9 > 1, 9 != 12, 9 - 12 = -3 <= 10) and is reported; one at 12 is
                    // skipped as aligned; one at 16 is outside. The nearest control always lies
                    // inside its own window. If the nearest equals 12, the window holds only 12,
                    // which is excluded, so that side raises nothing.
                    m_iNeighbourhood = Math.Abs(iNearestDistLeft - m_iStandard);
                    //
                    // At nonstandard distance from the left border
                    //
                    if (iCurrDistLeft >= (m_iStandard - m_iNeighbourhood) &&
                        iCurrDistLeft <= (m_iStandard + m_iNeighbourhood) &&
                        iCurrDistLeft > iDeviationFromMarginUnder &&	// isn't too close to the margin
                        iCurrDistLeft != iLeftBase &&	// isn't aligned perfectly
                        iCurrDistLeft - iLeftBase <= iDeviationFromStandardUnder
                        )
                    {
                        // The message shows the measured distance and the configured standard.
                        string sMess = "The distance between <" + controlX.ComponentName +
                            "> and the designer left edge is nonstandard: " +
                            iCurrDistLeft + " pixels (it should be " + m_iStandard + ")";
                        // Each side issue carries the control name, so one control can produce up
                        // to four issues.
                        IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName,
                                                                 m_designerWrapper.ProjectItemName,
                                                                 m_designerWrapper.ProjectItemPath,
                                                                 sMess, 
                                                                 S_CATEGORY,
                                                                 ESeverity.High,
                                                                 controlX.ComponentName);
                        OnIssue(args);
                    }

                    // Same test as the left side, using the nearest top distance for the window.
                    m_iNeighbourhood = Math.Abs(iNearestDistTop - m_iStandard);
                    //
                    // At nonstandard distance from the top border
                    //
                    if (iCurrDistTop >= (m_iStandard - m_iNeighbourhood) &&
                        iCurrDistTop <= (m_iStandard + m_iNeighbourhood) &&
                        iCurrDistTop > iDeviationFromMarginOver &&	// isn't too close to the margin
                        iCurrDistTop != iTopBase &&	// isn't aligned perfectly
                        iCurrDistTop - iTopBase <= iDeviationFromStandardOver
                        )
                    {
                        string sMess = "The distance between <" + controlX.ComponentName +
                            "> and the designer top edge is nonstandard: " +
                            iCurrDistTop + " pixels (it should be " + m_iStandard + ")";
                        IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName,
                                                                 m_designerWrapper.ProjectItemName,
                                                                 m_designerWrapper.ProjectItemPath,
                                                                 sMess,
                                                                 S_CATEGORY,
                                                                 ESeverity.High,
                                                                 controlX.ComponentName);
                        OnIssue(args);

                    }

                    // The right side is judged against the same standard and limits as the left
                    // side, with its window taken from the nearest right distance.
                    m_iNeighbourhood = Math.Abs(iNearestDistRight - m_iStandard);
                    //
                    // At nonstandard distance from the right border
                    //
                    if (iCurrDistRight >= (m_iStandard - m_iNeighbourhood) &&
                        iCurrDistRight <= (m_iStandard + m_iNeighbourhood) &&
                        iCurrDistRight > iDeviationFromMarginUnder &&	// isn't too close to the margin
                        iCurrDistRight != iLeftBase &&	// isn't aligned perfectly
                        iCurrDistRight - iLeftBase <= iDeviationFromStandardUnder
                        )
                    {
                        string sMess = "The distance between <" + controlX.ComponentName +
                            "> and the designer right edge is nonstandard: " +
                            iCurrDistRight + " pixels (it should be " + m_iStandard + ")";
                        IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName,
                                                                 m_designerWrapper.ProjectItemName,
                                                                 m_designerWrapper.ProjectItemPath,
                                                                 sMess,
                                                                 S_CATEGORY,
                                                                 ESeverity.High,
                                                                 controlX.ComponentName);
                        OnIssue(args);
                    }

                    // The bottom side mirrors the top side, using the nearest bottom distance for
                    // its window.
                    m_iNeighbourhood = Math.Abs(iNearestDistBottom - m_iStandard);
                    //
                    // At nonstandard distance from the bottom border
                    //
                    if (iCurrDistBottom >= (m_iStandard - m_iNeighbourhood) &&
                        iCurrDistBottom <= (m_iStandard + m_iNeighbourhood) &&
                        iCurrDistBottom > iDeviationFromMarginOver &&	// isn't too close to the margin
                        iCurrDistBottom != iTopBase &&	// isn't aligned perfectly
                        iCurrDistBottom - iTopBase <= iDeviationFromStandardOver
                        )
                    {
                        string sMess = "The distance between <" + controlX.ComponentName +
                            "> and the designer bottom edge is nonstandard: " +
                            iCurrDistBottom + " pixels (it should be " + m_iStandard + ")";
                        IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName,
                                                                 m_designerWrapper.ProjectItemName,
                                                                 m_designerWrapper.ProjectItemPath,
                                                                 sMess,
                                                                 S_CATEGORY,
                                                                 ESeverity.High,
                                                                 controlX.ComponentName);
                        OnIssue(args);
                    }
                }
            }
            // 1 means the form was examined, whether or not issues were raised.
            return 1;
        }
    }
}
