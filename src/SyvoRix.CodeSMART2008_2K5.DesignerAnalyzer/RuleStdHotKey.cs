/*
 * Checks that buttons captioned with the configured OK, Cancel, Apply or Help text place their '&'
 * hotkey marker at the same position as the configured text, and raises a High-severity Issue when
 * they do not. The four configured strings are read in the constructor. Process derives from each
 * string a normalized caption and the index of its first '&', then compares every qualifying
 * button against them. Only controls that report a text property and a mnemonic, and that are
 * buttons, are examined.
 */
using System;
using System.Windows.Forms;
using SyvoRix.CodeSMART2008_2K5.Globals;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer {
  internal class RuleStdHotKey : IRule {
    public delegate void IssueEventHandler(object sender, IssueEventArgs args);
    public event IssueEventHandler Issue;

    protected virtual void OnIssue(IssueEventArgs e) {
      if (Issue != null)
        Issue(this, e);
    }

    public RuleStdHotKey(DesignerWrapper designerWrapper) {
      m_designerWrapper = designerWrapper;

      // The configured strings keep their ampersands, because Process needs them raw to find the
      // expected hotkey position.
      m_sOk = Options._OKHotkey;
      m_sCancel = Options._CancelHotkey;
      m_sApply = Options._ApplyHotkey;
      m_sHelp = Options._HelpHotkey;
    }

    private string m_sOk = "";
    private string m_sCancel = "";
    private string m_sApply = "";
    private string m_sHelp = "";
    private const string S_CATEGORY = "'OK', 'Cancel', 'Help' or 'Apply' command buttons with missing or nonstandard hotkey";

    private DesignerWrapper m_designerWrapper;

    public long EstimateProgressTotalRequirement() {
      return 1;
    }

    public int Process() {
      //convert standard OK, Cancel, Help and Apply command button text to standard while stripping all ampersands preceding the characters
      if (m_designerWrapper.Controls == null) // Check to see if controls exist
        return 0;
      // These strings are normalized with Globals.ClearAmp and ToLower for matching captions; the
      // raw strings are still used below for the '&' positions.
      string sOk = Globals.ClearAmp(m_sOk).ToLower();
      string sCancel = Globals.ClearAmp(m_sCancel).ToLower();
      string sApply = Globals.ClearAmp(m_sApply).ToLower();
      string sHelp = Globals.ClearAmp(m_sHelp).ToLower();
      // IndexOf gives only the first '&', or -1 when the configured text has none. Example: a
      // configured '&Apply' gives 0, so a button whose text is 'App&ly' has index 3 and is
      // reported.
      int igAmpToCompareAtOk = m_sOk.IndexOf("&");   //the expected underscored character index
      int igAmpToCompareAtCancel = m_sCancel.IndexOf("&");
      int igAmpToCompareAtApply = m_sApply.IndexOf("&");
      int igAmpToCompareAtHelp = m_sHelp.IndexOf("&");

      // The filter does not test for buttons, so controls that are not buttons but have mnemonics
      // are skipped inside the loop by GetIsButton.
      foreach (ControlWrapperRules rule in m_designerWrapper.Controls.FindAll((new Predicate<ControlWrapperRules>(IsControlHasTextPropertyAndHasMnemonic)))) {
        if (rule.GetIsButton) {
          string sText = rule.Text;
          string sName = rule.ComponentName;
          // The position is taken on the raw text, so the comparison is between '&' offsets in
          // unnormalized strings, not between the hotkey letters themselves.
          int igAmpToCompareAt = sText.IndexOf("&");              //real underscored character index for current command button
          string _sBtnCopyWithoutAmp = Globals.ClearAmp(sText).ToLower();
          // The else-if chain picks the first standard caption that matches, in the order OK,
          // Cancel, Apply, Help, so each button is checked against at most one expected position.
          if (_sBtnCopyWithoutAmp == sOk) {
            if (igAmpToCompareAt != igAmpToCompareAtOk) {
              IssueEventArgs issToLog = new IssueEventArgs(m_designerWrapper.ProjectName,
                m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath,
                "The <" + sName + "> command button has the caption set to '" + rule.Text + "' but its hotkey is missing or nonstandard",
                S_CATEGORY, ESeverity.High, "");
              OnIssue(issToLog);
            }
          }                       //end of "OK" caption check
          else if (_sBtnCopyWithoutAmp == sCancel) {
            if (igAmpToCompareAt != igAmpToCompareAtCancel) {
              IssueEventArgs issToLog = new IssueEventArgs(m_designerWrapper.ProjectName,
                m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath,
                "The <" + sName + "> command button has the caption set to '" + rule.Text + "' but its hotkey is missing or nonstandard",
                S_CATEGORY, ESeverity.High, "");
              OnIssue(issToLog);
            }
          }                          //end of "Cancel" caption check
          else if (_sBtnCopyWithoutAmp == sApply) {
            if (igAmpToCompareAt != igAmpToCompareAtApply) {
              IssueEventArgs issToLog = new IssueEventArgs(m_designerWrapper.ProjectName,
                m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath,
                "The <" + sName + "> command button has the caption set to '" + rule.Text + "' but its hotkey is missing or nonstandard",
                S_CATEGORY, ESeverity.High, "");
              OnIssue(issToLog);
            }
          }                          //end of "Apply" caption check
          else if (_sBtnCopyWithoutAmp == sHelp) {
            if (igAmpToCompareAt != igAmpToCompareAtHelp) {
              IssueEventArgs issToLog = new IssueEventArgs(m_designerWrapper.ProjectName,
                m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath,
                "The <" + sName + "> command button has the caption set to '" + rule.Text + "' but its hotkey is missing or nonstandard",
                S_CATEGORY, ESeverity.High, "");
              OnIssue(issToLog);
            }
          }                          //end of "Help" caption check
        }
      }
      // Returns 0 only when there are no controls, and 1 otherwise, whether or not any issue was
      // raised.
      return 1;
    }
    private bool IsControlHasTextPropertyAndHasMnemonic(ControlWrapperRules control) {
      return control.GetIsControl && control.HasTextProperty && control.GetHasMnemonic;
    }
  }
}
