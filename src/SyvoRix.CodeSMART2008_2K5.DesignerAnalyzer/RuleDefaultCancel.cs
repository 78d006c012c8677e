/*
 * Checks the designer's root form and raises one issue for each of its two dialog buttons, accept
 * and cancel, that is left unset. Process reads the root component from the designer host in the
 * wrapper given to the constructor. It builds an IssueEventArgs with Moderate severity and no
 * control name for each missing button, and passes it through OnIssue to any Issue subscribers. A
 * root that is not a Form returns 0; any form returns 1, whether or not issues were raised.
 */
using System;
using System.Windows.Forms;
using System.Diagnostics;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
    //
    // This class defines the rule
    //
    internal class RuleDefaultCancel : IRule
    {
        //
        // Category string that will be associated with this issue
        //
        private const string S_CATEGORY = "Forms having the 'AcceptButton' and/or 'CancelButton' properties not set.";

        /// <summary>
        /// Supplies the designer host and the project name, item name and path copied into every
        /// issue; set only by the constructor.
        /// </summary>
        private DesignerWrapper m_designerWrapper;

        

        //
        // Constructor
        //
        public RuleDefaultCancel(DesignerWrapper designerWrapper)
        {
            m_designerWrapper = designerWrapper;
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
            // A fixed single unit, matching the one pass Process makes over the root form.
            return 1;
        }

        //
        // Implements abstract base method
        //
        public int Process()
        {
            // find form defining the main dialog
            Form form = m_designerWrapper.DesignerHost.RootComponent as Form;
            // The "as" cast gives null for a root component that is not a Form, so the rule does
            // not apply and reports 0.
            if (form == null)
                return 0;
            // The two checks are independent, so a form missing both buttons raises two issues:
            // accept first, then cancel.
            if (form.AcceptButton == null)
            {
                IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName,
                                                         m_designerWrapper.ProjectItemName,
                                                         m_designerWrapper.ProjectItemPath,
                                                         "<" + form.Name + "> doesn't have the 'AcceptButton' property set",
                                                         S_CATEGORY,
                                                         ESeverity.Moderate, "");
                OnIssue(args);
            }

            if (form.CancelButton == null)
            {
                IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName,
                                                         m_designerWrapper.ProjectItemName,
                                                         m_designerWrapper.ProjectItemPath,
                                                         "<" + form.Name + "> doesn't have the 'CancelButton' property set",
                                                         S_CATEGORY,
                                                         ESeverity.Moderate, "");
                OnIssue(args);
            }
            // 1 means the rule ran, whether or not issues were raised.
            return 1;
        }
    }
}
