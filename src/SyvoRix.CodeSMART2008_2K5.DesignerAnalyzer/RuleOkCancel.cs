/*
 * Checks a designer whose root component is a Form for buttons whose caption equals the configured
 * OK or Cancel caption but that are not set as the form's AcceptButton or CancelButton. It raises
 * one Issue for each such button. The captions are read from Options once, in the constructor.
 * Process then walks the DesignerWrapper's button controls, and findings reach listeners only
 * through the Issue event.
 */
using System;
using System.Windows.Forms;
using SyvoRix.CodeSMART2008_2K5.Globals;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer {
  internal class RuleOkCancel : IRule {
    public delegate void IssueEventHandler(object sender, IssueEventArgs args);
    public event IssueEventHandler Issue;

    protected virtual void OnIssue(IssueEventArgs e) {
      // With no subscriber attached, the IssueEventArgs is discarded and nothing is reported.
      if (Issue != null)
        Issue(this, e);
    }

    public RuleOkCancel(DesignerWrapper designerWrapper) {
      m_designerWrapper = designerWrapper;

      // The captions are copied here, so later changes to Options affect only rules built
      // afterwards.
      m_sOk = Options._OKCaption;
      m_sCancel = Options._CancelCaption;
    }

    private string m_sCancel = "";
    private string m_sOk = "";
    private const string S_CATEGORY = "'OK'/'Cancel' buttons not set as 'AcceptButton'/'CancelButton'";

    private DesignerWrapper m_designerWrapper;

    public long EstimateProgressTotalRequirement() {
      return 1;
    }

    /// <summary>
    /// Returns 0 when the check cannot run (the root is not a Form, or there are no controls) and 1
    /// otherwise, whether or not any issue was raised.
    /// </summary>
    public int Process() {
      int counter = 0;
      Form form = m_designerWrapper.DesignerHost.RootComponent as Form;
      if (form == null)
        return 0;
      if (m_designerWrapper.Controls == null) // Check to see if controls exist
        return 0;
      foreach (ControlWrapperRules rule in m_designerWrapper.Controls.FindAll(new Predicate<ControlWrapperRules>(IsButton))) {
        // Button text is lowercased and passed through Globals.ClearAmp before it is compared with
        // the lowercased configured caption.
        string sText = Globals.ClearAmp(rule.Text.ToLower());
        string sName = rule.ComponentName;
        if (sText.Equals(m_sOk.ToLower())) {
          if (form.AcceptButton != (IButtonControl)rule.Component) {
            IssueEventArgs issToLog = new IssueEventArgs(m_designerWrapper.ProjectName,
              m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath,
              "The <" + sName + "> command button has the caption set to '" + m_sOk + "' but it isn't an accept button - make sure this is not a mistake",
              S_CATEGORY, ESeverity.Moderate, "");
            OnIssue(issToLog);
          }
          // A match is counted whether or not an issue was raised for it.
          counter++;
        }
        if (sText.Equals(m_sCancel.ToLower())) {
          if (form.CancelButton != (IButtonControl)rule.Component) {
            IssueEventArgs issToLog = new IssueEventArgs(m_designerWrapper.ProjectName,
              m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath,
              "The <" + sName + "> command button has the caption set to '" + m_sCancel + "' but it isn't a cancel button - make sure this is not a mistake",
              S_CATEGORY, ESeverity.Moderate, "");
            OnIssue(issToLog);
          }
          counter++;
        }
        // counter adds up matches of both kinds, so the second matching button ends the scan and
        // later buttons are not checked.
        if (counter == 2) // no need to do the remaining ones ;)
          break;
      }
      return 1;
    }
    private bool IsButton(ControlWrapperRules control) {
      return control.GetIsButton;
    }
  }
}
