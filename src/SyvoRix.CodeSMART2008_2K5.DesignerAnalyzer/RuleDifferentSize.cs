using System;
using CyvaTor;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
    //
    // This class defines the rule
    //
    internal class RuleDifferentSize : IRule
    {
        //
        // Category string that will be associated with this issue
        //
        private const string S_CATEGORY = "Controls with minor size differences";

        private DesignerWrapper m_designerWrapper;
        /// <summary>
        /// One configured deviation serves as the tolerance for both width and height.
        /// </summary>
        private int m_grid = 0;
        private bool m_bOnlyWarnIdentical;	// warn only if the control types are identical

        private PairControlsCollection m_pairAlignCollection;

        public RuleDifferentSize(DesignerWrapper designerWrapper)
        {
            m_designerWrapper = designerWrapper;
            m_pairAlignCollection = new PairControlsCollection();

            //
            // Read the option values
            //
            m_grid = Options._SizeDeviation;
            m_bOnlyWarnIdentical = Options._CtlSameSizeWarn;       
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
            return 1;
        }

        //
        // Implements abstract base method
        //
        public int Process()
        {
            int delta_w = m_grid;
            int delta_h = m_grid;

            if (m_designerWrapper.Controls == null)
                return 0;

            int iNumOfControls = m_designerWrapper.Controls.Count;
            bool bIgnore;
            //
            // Build up a collection of the controls that differ slightly in size
            // 
            // Compare all controls one by one with the rest of controls
            for (int i = 0; i < iNumOfControls - 1; i++)
            {	// substract 1 because there is at least 1 control after the cutoff point - the control cannot be compared with itself
                ControlWrapperRules controlX = m_designerWrapper.Controls[i];
                // Auto-sized controls are left out, since the control sets their size rather than
                // the designer.
                if (controlX.HasSize && !AutoSizeTrue(controlX))
                {
                    for (int j = i + 1; j < iNumOfControls; j++)
                    {
                        ControlWrapperRules controlY = m_designerWrapper.Controls[j];
                        if (controlY.HasSize && !AutoSizeTrue(controlY))
                        {
                            bIgnore = false;
                            if (m_bOnlyWarnIdentical)
                            {
                                // With the option on, only controls of exactly the same runtime
                                // type are compared.
                                if (controlX.Component.GetType() != controlY.Component.GetType())
                                    bIgnore = true;
                            }

                            if (!bIgnore && !controlX.Equals(controlY))
                            {
                                //
                                // do the sizes differ slightly?
                                //
                                int diff_w = Math.Abs(controlX.Width - controlY.Width);
                                // A difference of 0 means the sizes are identical and is not
                                // reported. For example, widths 75 and 77 with a tolerance of 3
                                // are reported, while 75 and 80 are not.
                                if (0 < diff_w && diff_w <= delta_w)
                                {
                                    PairControls pair = new PairControls(controlX, controlY, EDirection.eLeft);
                                    // The suffix keeps the key of a width pair apart from the
                                    // height pair for the same two controls. A pair can therefore
                                    // be reported once for width and once for height.
                                    pair.Key = pair.Key + "W";	// add width attribute to the 'key' property
                                    this.m_pairAlignCollection.Add(pair);
                                }

                                int diff_h = Math.Abs(controlX.Height - controlY.Height);
                                if (0 < diff_h && diff_h <= delta_h)
                                {
                                    PairControls pair = new PairControls(controlX, controlY, EDirection.eTop);
                                    pair.Key = pair.Key + "H";	// add height attribute to the 'key' property
                                    this.m_pairAlignCollection.Add(pair);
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
                // The collection is a field, so pairs added in an earlier call to Process are
                // reported again.
                PairControls myPair = m_pairAlignCollection[i];
                string sWho = "";
                if (myPair != null)
                {
                    string sFirst = myPair.FirstControl.ComponentName;
                    switch (myPair.Direction)
                    {
                        case EDirection.eLeft: sWho = "left"; break;
                        case EDirection.eTop: sWho = "top"; break;
                    }
                    string sMess = "Controls <" + sFirst + "> and <" + myPair.SecondControl.ComponentName;
                    string sRule = "Width";
                    // The direction is reused as a marker: eLeft means width and eTop means
                    // height.
                    if (sWho == "top") sRule = "Height";
                    sMess = sMess + "> do not seem to have the same '" + sRule + "' values";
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
            return 1;
        }
        //
        // Test auto size
        //
        private bool AutoSizeTrue(ControlWrapperRules controlX)
        {
            return controlX.AutoSize;
        }      
    }
}
