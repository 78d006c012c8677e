/*
 * Flags a form designer whose root Form can be resized by the user but has a MinimumSize of zero
 * in both dimensions. It raises a single High-severity Issue through the event. Process makes this
 * one check on the DesignerWrapper's root component and does not look at its controls.
 */
using System.Windows.Forms;
using SyvoRix.CodeSMART2008_2K5.Globals;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer {
  internal class RuleSizableFormsMinSize : IRule {
    public delegate void IssueEventHandler(object sender, IssueEventArgs args);
    public event IssueEventHandler Issue;

    protected virtual void OnIssue(IssueEventArgs e) {
      if (Issue != null)
        Issue(this, e);
    }

    private const string S_CATEGORY = "Sizable forms having the 'MinimumSize' property not set.";
    private DesignerWrapper m_designerWrapper;

    public RuleSizableFormsMinSize(DesignerWrapper designerWrapper) {
      m_designerWrapper = designerWrapper;
    }

    public long EstimateProgressTotalRequirement() {
      return 1;
    }

    public int Process() {
      Form form = m_designerWrapper.DesignerHost.RootComponent as Form;
      if (form == null)
        return 0;

      //check the sizing border style of the form first
      if ((form.FormBorderStyle == FormBorderStyle.Sizable) ||
          (form.FormBorderStyle == FormBorderStyle.SizableToolWindow)) {
        // Only a size that is zero in both dimensions is reported, so a MinimumSize of 0 x 200 or
        // 150 x 0 passes.
        if (form.MinimumSize.Width == 0) {
          if (form.MinimumSize.Height == 0) {
            OnIssue(new IssueEventArgs(m_designerWrapper.ProjectName,
              m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath,
              "The sizeable <" + form.Name
              + "> has its MinimumSize property not explicitly set. This may lead to interface issues when resizing the form to its minimum.",
              S_CATEGORY, ESeverity.High, ""));
          }
        }
      }
      // 1 means the form was examined, whether or not an issue was raised; 0 means the root was
      // not a Form.
      return 1;
    }
  }
}
