/*
 * Finds pairs of controls whose left, top, right or bottom edges nearly line up and reports each
 * pair once. The constructor reads the pixel tolerance and the same-type-only option from Options.
 * Process compares every unordered pair of sized, located, non-auto-sized controls, and stores at
 * most one PairControls per pair, for the first edge found off by between 1 and the tolerance. It
 * then walks the stored pairs and raises a Moderate severity issue naming the first control. It
 * returns 0 when there is no control list and 1 otherwise.
 */
using System;
using CyvaTor;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
    //
    // This class defines the rule
    //
    internal class RuleNotAligned : IRule
    {
        //
        // Category string that will be associated with this issue
        //
        private const string S_CATEGORY = "Controls that might be incorrectly aligned";

        private DesignerWrapper m_designerWrapper;
        /// <summary>
        /// Pixel tolerance for every edge comparison; overwritten from Options in the constructor.
        /// </summary>
        private int m_grid = 0;
        private bool m_bOnlyWarnIdentical;	// warn only if the control types are identical

        /// <summary>
        /// Created once in the constructor; Process only adds to it and then reads every entry.
        /// </summary>
        private PairControlsCollection m_pairAlignCollection;

        public RuleNotAligned(DesignerWrapper designerWrapper)
        {
            m_designerWrapper = designerWrapper;
            m_pairAlignCollection = new PairControlsCollection();

            //
            // Read the option values
            //
            m_grid = Options._MisallignedDeviation;
            m_bOnlyWarnIdentical = Options._CtlMisalignedWarn;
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
            // A fixed single unit for the whole pairwise check.
            return 1;
        }

        //
        // Implements abstract base method
        //
        public int Process()
        {
            // The same tolerance applies horizontally and vertically.
            int delta_x = m_grid;
            int delta_y = m_grid;

            // No control list means nothing to compare; 0 reports that the rule did not apply.
            if (m_designerWrapper.Controls == null)
                return 0;

            int iNumOfControls = m_designerWrapper.Controls.Count;

            bool fAlreadyAddedPair;	// to avoid adding a pair more than once (for each of the deviations)
            bool bIgnore;

            //
            // Build up a collection of the controls that are misaligned
            // 
            // Compare all controls one by one with the rest of controls
            for (int i = 0; i < iNumOfControls - 1; i++)
            {	// substract 1 because there is at least 1 control after the cutoff point - the control cannot be compared with itself
                // Pairs are formed only with later indexes (j > i), so each unordered pair is
                // compared once: 4 controls give 6 comparisons.
                ControlWrapperRules controlX = m_designerWrapper.Controls[i];
                // Controls without size or location, or with AutoSize set, are never paired.
                if (controlX.HasSize && controlX.HasLocation && !AutoSizeTrue(controlX))
                {
                    for (int j = i + 1; j < iNumOfControls; j++)
                    {
                        ControlWrapperRules controlY = m_designerWrapper.Controls[j];
                        if (controlY.HasSize && controlY.HasLocation && !AutoSizeTrue(controlY))
                        {
                            fAlreadyAddedPair = false;
                            bIgnore = false;
                            if (m_bOnlyWarnIdentical)
                            {
                                // Exact runtime type comparison, so a derived class counts as a
                                // different type.
                                if (controlX.Component.GetType() != controlY.Component.GetType())
                                    bIgnore = true;
                            }

                            if (!bIgnore && !controlX.Equals(controlY))
                            {
                                //
                                // does anything seem to be misaligned?
                                //
                                int diff_x = Math.Abs(controlX.Left - controlY.Left);
                                // Worked example with tolerance 3: lefts 10 and 12 differ by 2 and
                                // are recorded as a left pair; 10 and 10 are exactly aligned and
                                // skipped; 10 and 14 differ by 4 and fall outside.
                                if (0 < diff_x && diff_x <= delta_x)
                                {
                                    PairControls pair = new PairControls(controlX, controlY, EDirection.eLeft);
                                    this.m_pairAlignCollection.Add(pair);
                                    fAlreadyAddedPair = true;
                                }
                                // Once an edge is recorded, the later edges are not tested, so a
                                // pair gets one entry for the first near-miss in the order left,
                                // top, right, bottom.
                                if (fAlreadyAddedPair == false)
                                {
                                    int diff_y = Math.Abs(controlX.Top - controlY.Top);
                                    if (0 < diff_y && diff_y <= delta_y)
                                    {
                                        PairControls pair = new PairControls(controlX, controlY, EDirection.eTop);
                                        this.m_pairAlignCollection.Add(pair);
                                        fAlreadyAddedPair = true;
                                    }
                                }
                                if (fAlreadyAddedPair == false)
                                {
                                    // Right edge is Left + Width: 10 + 100 = 110 against 13 + 100
                                    // = 113 gives 3. This is reached only when neither the lefts
                                    // nor the tops were within tolerance.
                                    int diff_right = Math.Abs(controlX.Left + controlX.Width - controlY.Left - controlY.Width);
                                    if (0 < diff_right && diff_right <= delta_x)
                                    {
                                        PairControls pair = new PairControls(controlX, controlY, EDirection.eRight);
                                        this.m_pairAlignCollection.Add(pair);
                                        fAlreadyAddedPair = true;
                                    }
                                }
                                if (fAlreadyAddedPair == false)
                                {
                                    // Bottom edge is Top + Height, tested only when the other
                                    // three edges produced no entry.
                                    int diff_bottom = Math.Abs(controlX.Top + controlX.Height - controlY.Top - controlY.Height);
                                    if (0 < diff_bottom && diff_bottom <= delta_y)
                                    {
                                        PairControls pair = new PairControls(controlX, controlY, EDirection.eBottom);
                                        this.m_pairAlignCollection.Add(pair);
                                    }
                                }
                            }
                        }
                    }
                }
            }

            
            //
            // Issue the results
            //
            for (int i = 0; i < m_pairAlignCollection.Count; ++i)
            {
                // Null entries are skipped.
                PairControls myPair = m_pairAlignCollection[i];
                string sWho="";
                if (myPair != null)
                {
                    string sFirst = myPair.FirstControl.ComponentName;
                    // Turns the recorded edge into the word used in the message.
                    switch (myPair.Direction)
                    {
                        case EDirection.eLeft: sWho = "left"; break;
                        case EDirection.eTop: sWho = "top"; break;
                        case EDirection.eRight: sWho = "right"; break;
                        case EDirection.eBottom: sWho = "bottom"; break;
                    }
                    string sMess = "Controls <" + sFirst + "> and <" + myPair.SecondControl.ComponentName;
                    sMess = sMess + "> do not seem to be properly aligned on their '" + sWho + "' values";
                    // The issue is attached to the first control of the pair; the second appears
                    // only in the message.
                    IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName,
                                                             m_designerWrapper.ProjectItemName,
                                                             m_designerWrapper.ProjectItemPath,
                                                             sMess,
                                                             S_CATEGORY,
                                                             ESeverity.Moderate,
                                                             myPair.FirstControl.ComponentName);			
                    OnIssue(args);
                }
            }

            // Returned whether or not any pair was reported.
            return 1;
        }


        //
        // Test auto size
        //
        private bool AutoSizeTrue(ControlWrapperRules controlX)
        {
            // Auto-sized controls are left out of pairing in Process.
            return controlX.AutoSize;
        }        
    }
}
