/*
 * Finds pairs of controls whose widths or heights differ by a small nonzero amount, no more than
 * the size deviation from Options, and raises a Moderate issue for each such pair and dimension.
 * Process first walks every unordered pair of controls that report a size and are not AutoSize,
 * storing qualifying pairs in m_pairAlignCollection. It then walks that collection to build the
 * messages. The collection is created in the constructor and is not cleared by Process, so entries
 * from an earlier call on the same instance remain in it.
 */
using System;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
    /// <summary>
    /// This rule checks all control pairs on whether they have the same sizes (up to a given grid factor).
    /// </summary>
    internal class RuleDifferentSize : IRule
    {
        public delegate void IssueEventHandler(Object sender, IssueEventArgs args);
        public event IssueEventHandler Issue;
        private const string S_CATEGORY = "Controls with minor size differences";

        private DesignerWrapper m_designerWrapper = null;
        private int m_grid;
        /// <summary>
        /// When true, only controls whose underlying components have the same runtime type are
        /// compared.
        /// </summary>
        private bool m_bOnlyWarnIdentical;
        private PairControlsCollection m_pairAlignCollection;

        public RuleDifferentSize(DesignerWrapper designerWrapper)
        {
            m_designerWrapper = designerWrapper;
            m_pairAlignCollection = new PairControlsCollection();
            m_grid = Options._SizeDeviation;
            m_bOnlyWarnIdentical = Options._CtlSameSizeWarn;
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
            int iWidthGrid	= m_grid;
            int iHeightGrid	= m_grid;

            // Without a control collection there is nothing to compare and 0 is returned;
            // otherwise 1 is returned even if no issue was raised.
            if (m_designerWrapper.Controls == null) return 0;

            int iControlsCount = m_designerWrapper.Controls.Count;
            for (int i = 0; i < iControlsCount; i ++)
            {
                ControlWrapperRules controlX = (ControlWrapperRules)m_designerWrapper.Controls[i];
                if (controlX.HasSize && !AutoSizeTrue(controlX))
                {
                    // Starting at i + 1 visits each unordered pair once, so n eligible controls
                    // give n(n-1)/2 comparisons.
                    for (int i2 = (i + 1); i2 < iControlsCount; i2 ++)
                    {
                        ControlWrapperRules control2X = (ControlWrapperRules)m_designerWrapper.Controls[i2];
                        if(control2X.HasSize && !AutoSizeTrue(control2X))
                        {
                            // The condition reduces to: the option is off, or both components have
                            // the same type.
                            if (!m_bOnlyWarnIdentical || (m_bOnlyWarnIdentical && (controlX.Component.GetType() == control2X.Component.GetType())) )
                            {
                                if (!(controlX.Equals(control2X)))
                                {
                                    int diffWidth = Math.Abs(controlX.Width - control2X.Width);
                                    // Only differences from 1 up to the grid are collected; with a
                                    // grid of 2, widths 100 and 102 are paired, while 100 and 100,
                                    // or 100 and 105, are not.
                                    if ((0 < diffWidth) && (diffWidth <= iWidthGrid))
                                    {
                                        PairControls pairControls = new PairControls(controlX,control2X,EDirection.eLeft);
                                        // The W and H suffixes give the width entry and the height
                                        // entry for the same pair different keys when both
                                        // dimensions differ.
                                        pairControls.Key = pairControls.Key + "W";
                                        m_pairAlignCollection.Add(pairControls);
                                    }
                                    int diffHeight = Math.Abs(controlX.Height - control2X.Height);
                                    if ((0 < diffHeight) && (diffHeight <= iHeightGrid))
                                    {
                                        PairControls pairControls = new PairControls(controlX,control2X,EDirection.eTop);
                                        pairControls.Key = pairControls.Key + "H";
                                        m_pairAlignCollection.Add(pairControls);
                                    }
                                }
                            }								
                        }
                    }
                }
            }
            // add an issue for each pair
            for (int i= 0;i < m_pairAlignCollection.Count;i++)
            {
                PairControls pairControls = m_pairAlignCollection[i];
                string sDirection = "";
                if (pairControls != null)
                {
                    string sCompName = pairControls.FirstControl.ComponentName;
                    // eLeft marks a width difference and eTop a height difference; any other
                    // direction leaves sDirection empty, and the message then names Width.
                    switch(pairControls.Direction)
                    {
                    case EDirection.eLeft:
                        sDirection = "left";
                        break;
                    case EDirection.eTop:
                        sDirection = "top";
                        break;
                    default:
                        break;
                    }
                    string sMess = "Controls <" + sCompName + "> and <" + pairControls.SecondControl.ComponentName;
                    string sProp = "Width";
                    if (sDirection == "top")
                    {
                        sProp = "Height";
                    }
                    sMess = sMess + "> do not seem to have the same '" + sProp + "' values";
                    IssueEventArgs args = new IssueEventArgs( m_designerWrapper.ProjectName,
                                                              m_designerWrapper.ProjectItemName,
                                                              m_designerWrapper.ProjectItemPath,
                                                              sMess,
                                                              S_CATEGORY,
                                                              ESeverity.Moderate,
                                                              pairControls.FirstControl.ComponentName);
                    OnIssue(args);
                }
            }
            return 1;
        }
        /// <summary>
        /// AutoSize controls are excluded from both sides of every comparison.
        /// </summary>
        private bool AutoSizeTrue(ControlWrapperRules controlX)
        {
            return controlX.AutoSize;
        }
    }
}
