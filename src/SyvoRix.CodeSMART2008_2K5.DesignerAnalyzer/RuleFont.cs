/*
 * Compares the designer's own font and then each control's font with a configured standard name
 * and point size, and raises a High severity issue for every mismatch. The constructor reads both
 * values from Options, with the size stored in hundredths of a point. Process checks the designer
 * font, with no control name, and then walks the control list. A null font on the designer, the
 * controls or any single control just skips that part. Process returns 1 in every case.
 */
using System;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
    //
    // This class defines the rule
    //
    internal class RuleFont : IRule
    {
        //
        // Category string that will be associated with this issue
        //
        private const string S_CATEGORY = "Designers and controls with a nonstandard Font property";

        /// <summary>
        /// Provides the designer's font, the control list and the project fields copied into each
        /// issue.
        /// </summary>
        private DesignerWrapper m_designerWrapper;

        //
        // Font attributes
        //
        private string m_sFontName = "";
        /// <summary>
        /// Overwritten in the constructor; this initial value is not used by Process.
        /// </summary>
        private float m_iFontSize = 8.25f;


        //
        // Constructor
        //
        public RuleFont(DesignerWrapper designerWrapper)
        {
            m_designerWrapper = designerWrapper;
            //
            // Read the option values
            //
            m_sFontName = Options._FontName;
            // The option holds hundredths of a point: 825 becomes 8.25f. Casting before the
            // division keeps the fraction; plain integer division would give 8.
            m_iFontSize = (float)Options._FontSize /100;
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
            // A fixed single unit for the whole check.
            return 1;
        }

        //
        // Implements abstract base method
        //
        public int Process()
        {
            if (m_designerWrapper.Font != null)
            {
                System.Drawing.Font font = m_designerWrapper.Font;
                // The name comparison is an exact, case-sensitive string compare, and the size is
                // an exact float equality, so "tahoma" or 8.3pt both differ from "Tahoma, 8.25pt".
                if (font.Name != m_sFontName || font.SizeInPoints != m_iFontSize)
                {
                    string sMess = "The <" + m_designerWrapper.ProjectItemName +
                        "> designer has a nonstandard value for the 'Font' property: '" + font.Name + ", " +
                        font.SizeInPoints + "pt' (the default value is '" + m_sFontName + ", " + m_iFontSize + "pt')";
                    // The designer-level issue has no control name because it concerns the
                    // designer itself.
                    IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName,
                                                             m_designerWrapper.ProjectItemName,
                                                             m_designerWrapper.ProjectItemPath,
                                                             sMess,
                                                             S_CATEGORY,
                                                             ESeverity.High,
                                                             "");								
                    OnIssue(args);
                }
            }

            // A missing control list only skips this loop; unlike the other rules, the method
            // still returns 1.
            if (m_designerWrapper.Controls != null)
            {
                for (int i = 0; i < m_designerWrapper.Controls.Count; i++)
                {
                    ControlWrapperRules control = m_designerWrapper.Controls[i];
                    System.Drawing.Font font = control.Font;
                    // Controls without a font are not reported.
                    if (font != null)
                    {
                        // Same exact name and size test as the designer font.
                        if (font.Name != m_sFontName || font.SizeInPoints != m_iFontSize)
                        {
                            string sMess = "The <" + control.ComponentName +
                                "> control has a nonstandard value for the 'Font' property: '" + font.Name + ", " +
                                font.SizeInPoints + "pt' (the default value is '" + m_sFontName + ", " + m_iFontSize + "pt')";
                            IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName,
                                                                     m_designerWrapper.ProjectItemName,
                                                                     m_designerWrapper.ProjectItemPath,
                                                                     sMess,
                                                                     S_CATEGORY,
                                                                     ESeverity.High,
                                                                     control.ComponentName);
                            OnIssue(args);
                        }
                    }
                }
            }
            // Returned whether or not any issue was raised.
            return 1;
        }
    }
}
