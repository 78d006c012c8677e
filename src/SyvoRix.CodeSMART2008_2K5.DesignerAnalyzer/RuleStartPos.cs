/*
 * Raises one High-severity Issue when the designer is a form whose StartPosition is Manual. The
 * DesignerWrapper's GetIsForm flag is tested before the root component is cast. If either test
 * fails, Process returns 0 without reporting.
 */
using System.Windows.Forms;
using SyvoRix.CodeSMART2008_2K5.Globals;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer {
  internal class RuleStartPos : IRule {
    public delegate void IssueEventHandler(object sender, IssueEventArgs args);
    public event IssueEventHandler Issue;

    protected virtual void OnIssue(IssueEventArgs e) {
      if (Issue != null)
        Issue(this, e);
    }

    private const string S_CATEGORY = "Forms with 'StartPosition' property set to Manual";
    private DesignerWrapper m_designerWrapper;

    public RuleStartPos(DesignerWrapper designerWrapper) {
      m_designerWrapper = designerWrapper;
    }

    public long EstimateProgressTotalRequirement() {
      return 1;
    }

    public int Process() {
      if (!m_designerWrapper.GetIsForm) {
        return 0;
      }
      Form form = m_designerWrapper.DesignerHost.RootComponent as Form;
      if (form == null)
        return 0;
      // Only Manual is reported; every other FormStartPosition value passes.
      if (form.StartPosition == FormStartPosition.Manual) {
        IssueEventArgs issToLog = new IssueEventArgs(m_designerWrapper.ProjectName,
          m_designerWrapper.ProjectItemName, m_designerWrapper.ProjectItemPath,
          "The <" + form.Name + "> StartPosition property is set to 'Manual' - do not forget to change it or have some custom position save/restore code implemented",
          S_CATEGORY, ESeverity.High, "");
        OnIssue(issToLog);
      }
      // Returns 1 whenever the form was examined, whether or not an issue was raised.
      return 1;
    }
  }
}
