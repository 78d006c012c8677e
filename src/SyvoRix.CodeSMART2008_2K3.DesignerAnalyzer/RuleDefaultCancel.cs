/*
 * Examines the designer's root component and, when it is a Form, raises one Moderate issue for
 * each of the AcceptButton and CancelButton properties left unset, so a single Process call yields
 * zero, one or two issues. Handlers must be attached to Issue before Process runs, because issues
 * are raised synchronously during the call and are not stored anywhere.
 */
using System;
using System.Windows.Forms;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
    internal class RuleDefaultCancel : IRule
    {
        public delegate void IssueEventHandler(Object sender, IssueEventArgs args);
        public event IssueEventHandler Issue;
        private const string S_CATEGORY = "Forms having the 'AcceptButton' and/or 'CancelButton' properties not set.";

        private DesignerWrapper m_designerWrapper = null;

        public RuleDefaultCancel(DesignerWrapper designerWrapper)
        {
            m_designerWrapper = designerWrapper;
        }

        /// <summary>
        /// The null test covers the case with no subscribers, where raising the event directly
        /// would throw a NullReferenceException.
        /// </summary>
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
            // The as-cast yields null for any root that is not a Form, which ends the check with a
            // return of 0 and no issues; a Form always returns 1, whether or not any issue was
            // raised.
            Form form = m_designerWrapper.DesignerHost.RootComponent as Form;

            if (form == null)
            {
                return 0;
            }

            if (form.AcceptButton == null)
            {
                IssueEventArgs args = new IssueEventArgs( m_designerWrapper.ProjectName,
                                                          m_designerWrapper.ProjectItemName,
                                                          m_designerWrapper.ProjectItemPath,
                                                          "<" + form.Name + "> doesn't have the 'AcceptButton' property set",
                                                          S_CATEGORY,
                                                          ESeverity.Moderate,
                                                          "");

                OnIssue(args);
            }

            if (form.CancelButton == null)
            {
                IssueEventArgs args = new IssueEventArgs( m_designerWrapper.ProjectName,
                                                          m_designerWrapper.ProjectItemName,
                                                          m_designerWrapper.ProjectItemPath,
                                                          "<" + form.Name + "> doesn't have the 'CancelButton' property set",
                                                          S_CATEGORY,
                                                          ESeverity.Moderate,
                                                          "");
                OnIssue(args);
            }

            return 1;
        }
    }
}
