/*
 * Warns about controls expected to carry a keyboard mnemonic whose non-empty text has no '&'.
 * Process filters the control list with a predicate that requires a control with a text property
 * and the mnemonic flag. It skips empty texts and hands each remaining control to TestControl,
 * which raises a Moderate severity issue. A plain Label is reported only when its parent has a
 * next control in the tab order, since a label's hotkey moves focus to that control. Process
 * returns 0 when there is no control list and 1 otherwise.
 */
using System;
using System.Collections.Generic;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
    //
    // This class defines the rule
    //
    internal class RuleHotkeys : IRule
    {
        //
        // Category string that will be associated with this issue
        //
        private const string S_CATEGORY = "Controls with no hotkey configured";

        /// <summary>
        /// Supplies the control list and the project fields copied into each issue.
        /// </summary>
        private DesignerWrapper m_designerWrapper;

        //
        // Constructor
        //
        public RuleHotkeys(DesignerWrapper designerWrapper)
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
            // A fixed single unit for the whole check.
            return 1;
        }

        //
        // Implements abstract base method
        //
        public int Process()
        {
            // No control list means nothing to check; 0 reports that the rule did not apply.
            if (m_designerWrapper.Controls == null)
                return 0;

            List<ControlWrapperRules> listControlsTextMnemonic = 
                m_designerWrapper.Controls.FindAll(this.IsControlHasTextPropertyAndHasMnemonic);

            foreach (ControlWrapperRules control in listControlsTextMnemonic)
            {
                // Empty texts are left out here because there is nothing to put a hotkey on.
                if(control.Text.Length > 0)
                    TestControl(control);
            }
            return 1;
        }

        private void TestControl(ControlWrapperRules control)
        {
            // Any '&' anywhere in the text counts as a hotkey marker; only texts with none go
            // further.
            if (control.Text.IndexOf("&", 0) < 0)
            {
                // Wrapped components that are not Windows Forms controls are skipped without an
                // issue.
                System.Windows.Forms.Control cr = control.Component as System.Windows.Forms.Control;
                if (cr == null)
                    return;

                Type nextType = cr.GetType();
                string sType = nextType.FullName;
                // Compares the exact runtime type name, ignoring case, so a class derived from
                // Label does not match and is reported through the general branch.
                if (sType.ToLower().Equals("system.windows.forms.label"))
                {
                    //
                    // Only warn when the label has a next control in the tab order
                    //
                    System.Windows.Forms.Control next = cr.Parent != null ? cr.Parent.GetNextControl(cr, true) : null;
                    // A label with no parent, or with no next control, is not reported.
                    if (next != null)
                    {
                        IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName,
                                                                 m_designerWrapper.ProjectItemName,
                                                                 m_designerWrapper.ProjectItemPath,
                                                                 "The control <" + cr.Name + "> doesn't appear to have a hotkey - make sure this is not a mistake",
                                                                 S_CATEGORY,
                                                                 ESeverity.Moderate,
                                                                 cr.Name);
                        OnIssue(args);
                    }
                }
                else
                {
                    // Every non-label control without '&' is reported, with no tab-order check.
                    IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName,
                                                             m_designerWrapper.ProjectItemName,
                                                             m_designerWrapper.ProjectItemPath,
                                                             "The control <" + cr.Name + "> doesn't appear to have a hotkey - make sure this is not a mistake",
                                                             S_CATEGORY,
                                                             ESeverity.Moderate,
                                                             cr.Name);
                    OnIssue(args);
                }
            }
        }

        /// <summary>
        /// Filter for Process: all three flags must be set, so controls not marked as taking a
        /// mnemonic are never tested.
        /// </summary>
        private bool IsControlHasTextPropertyAndHasMnemonic(ControlWrapperRules control)
        {
            return (control.GetIsControl && control.HasTextProperty && control.GetHasMnemonic);
        }
    }
}
