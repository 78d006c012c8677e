/*
 * Flags buttons whose caption matches one of four standard captions (OK, Cancel, Apply, Help) but
 * whose '&' hotkey marker is absent or in another place. The standard captions are read from
 * Options once, in the constructor. Process keeps controls that have a Text property and a
 * mnemonic setting, then checks only buttons. It compares captions after Globals.ClearAmp and
 * lowercasing, and raises the Issue event once for each mismatching button. It returns 0 when the
 * designer has no control list and 1 otherwise.
 */
using System;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
    internal class RuleStdHotKey : IRule
    {
        private const String S_CATEGORY = "'OK', 'Cancel', 'Help' or 'Apply' command buttons with missing or nonstandard hotkey";

        private DesignerWrapper m_designerWrapper;
        private String m_sOk = "";
        private String m_sCancel = "";
        private String m_sApply = "";
        private String m_sHelp = "";

        /// <summary>
        /// The four standard captions are copied from Options here, so later reassignments in
        /// Options do not reach an instance that already exists.
        /// </summary>
        public RuleStdHotKey(DesignerWrapper designerWrapper)
        {
            m_designerWrapper = designerWrapper;
            m_sOk = Options._OKHotkey;
            m_sCancel = Options._CancelHotkey;
            m_sApply = Options._ApplyHotkey;
            m_sHelp = Options._HelpHotkey;
        }

        public event IssueEventHandler Issue;

        /// <summary>
        /// The event is raised only when a handler is subscribed; with none, issues found are
        /// dropped.
        /// </summary>
        protected virtual void OnIssue(IssueEventArgs e)
        {
            if (Issue != null)
                Issue(this, e);
        }

        /// <summary>
        /// Reports one progress unit whatever the number of controls.
        /// </summary>
        public long EstimateProgressTotalRequirement()
        {
            return 1L;
        }

        public int Process()
        {
            if (m_designerWrapper.Controls == null)
                return 0;

            // Standard captions are normalised the same way as each button's caption below, so
            // matching ignores case and whatever ClearAmp strips.
            String clearedHotkeyOk = Globals.ClearAmp(m_sOk).ToLower();
            String clearedHotkeyCancel = Globals.ClearAmp(m_sCancel).ToLower();
            String clearedHotkeyApply = Globals.ClearAmp(m_sApply).ToLower();
            String clearedHotkeyHelp = Globals.ClearAmp(m_sHelp).ToLower();
            // IndexOf gives the first '&' only; -1 means the standard has no marker, and then a
            // matching caption with no '&' passes.
            int ampPosOk = m_sOk.IndexOf("&");
            int ampPosCancel = m_sCancel.IndexOf("&");
            int ampPosApply = m_sApply.IndexOf("&");
            int ampPosHelp = m_sHelp.IndexOf("&");
            // Only controls with a Text property that take a mnemonic (a UseMnemonic property) are
            // checked; a button whose caption has no hotkey is examined too.
            foreach (ControlWrapperRules control in m_designerWrapper.Controls.FindAll(IsControlHasTextPropertyAndHasMnemonic))
            {
                // Non-button controls pass the filter but are never checked.
                if (control.GetIsButton)
                {
                    String realText = control.Text;
                    String realName = control.ComponentName;
                    int realAmpPos = realText.IndexOf("&");
                    String clearedHotkeyActual = Globals.ClearAmp(realText).ToLower();
                    // The else-if chain tries OK, then Cancel, Apply and Help, so a caption
                    // matching two standards is judged against the first one only. Example: for
                    // standard '&OK' the marker is at 0; a caption 'O&K' (1) or 'OK' (-1) that
                    // normalises to the same text raises an issue, while '&ok' (0) passes.
                    if (clearedHotkeyActual == clearedHotkeyOk)
                    {
                        if (realAmpPos != ampPosOk)
                        {
                            // Each issue names the component and its current caption, at High
                            // severity.
                            IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath, "The <" + realName + "> command button has the caption set to '" + control.Text + "' but its hotkey is missing or nonstandard", S_CATEGORY, ESeverity.High, "");
                            this.OnIssue(args);
                        }
                    }
                    else if (clearedHotkeyActual == clearedHotkeyCancel)
                    {
                        if (realAmpPos != ampPosCancel)
                        {
                            IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath, "The <" + realName + "> command button has the caption set to '" + control.Text + "' but its hotkey is missing or nonstandard", S_CATEGORY, ESeverity.High, "");
                            this.OnIssue(args);
                        }
                    }
                    else if (clearedHotkeyActual == clearedHotkeyApply)
                    {
                        if (realAmpPos != ampPosApply)
                        {
                            IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath, "The <" + realName + "> command button has the caption set to '" + control.Text + "' but its hotkey is missing or nonstandard", S_CATEGORY, ESeverity.High, "");
                            this.OnIssue(args);
                        }
                    }
                    else if (clearedHotkeyActual == clearedHotkeyHelp)
                    {
                        if (realAmpPos != ampPosHelp)
                        {
                            IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName, m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath, "The <" + realName + "> command button has the caption set to '" + control.Text + "' but its hotkey is missing or nonstandard", S_CATEGORY, ESeverity.High, "");
                            this.OnIssue(args);
                        }
                    }
                }
            }
            // 1 means the rule ran, whatever the number of issues raised.
            return 1;
        }

        /// <summary>
        /// Filter given to FindAll: keeps controls marked as controls that have both a Text
        /// property and a mnemonic setting.
        /// </summary>
        private bool IsControlHasTextPropertyAndHasMnemonic(ControlWrapperRules control)
        {
            return control.GetIsControl && control.HasTextProperty && control.GetHasMnemonic;
        }

        public delegate void IssueEventHandler(object sender, IssueEventArgs args);
    }
}
