using System;
using System.Windows.Forms;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
    //
    // This class defines the rule
    //
    internal class RuleFormCaption : IRule
    {
        //
        // Category string that will be associated with this issue
        //
        private const string S_CATEGORY = "Forms still having the default caption";

        private DesignerWrapper m_designerWrapper;

        //
        // Default form caption
        //
        private string m_sCaptionDef = "";

        //
        // Constructor
        //
        public RuleFormCaption(DesignerWrapper designerWrapper)
        {
            m_designerWrapper = designerWrapper;
            //
            // Read the option values
            //
            m_sCaptionDef = Options._DefaultFormCaption;   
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
            //
            // Sanity checks
            //
            bool bIsForm = m_designerWrapper.GetIsForm;
            if (bIsForm == true)
            {
                // find form defining the main dialog
                Form form = m_designerWrapper.DesignerHost.RootComponent as Form;
                // GetIsForm can be true while the root component is not a Form, and that case
                // raises no issue.
                if (form == null)
                    return 0;

                // we don't need to warn the user about borderless forms
                if (form.FormBorderStyle == System.Windows.Forms.FormBorderStyle.None)
                    return 0;

                string sCaption = form.Text;

                //
                // The caption text should always be set
                //
                if (FormCaptionChanged(sCaption, m_sCaptionDef) == false)
                {
                    //					
                    // The caption still has the default value (see the function def)
                    //
                    IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName,
                                                             m_designerWrapper.ProjectItemName,
                                                             m_designerWrapper.ProjectItemPath,
                                                             "The <" + form.Name + "> caption seems to have the default value. Do not forget to set it to an explicit value",
                                                             S_CATEGORY,
                                                             ESeverity.High,
                                                             ""); // No specific control
                    OnIssue(args);
                }
            }

            return 1;
        }

        /// <summary>
        /// This returns false when the caption still looks like a default one. For example, with
        /// the default "Form", the captions "Form" and "Form3" both count as unchanged.
        /// </summary>
        private bool FormCaptionChanged(string sCaption, string sCaptionDef)
        {	//
            // Equal to the default caption
            //		
            if (sCaption.Equals(sCaptionDef))
                return false;

            //
            // Form1 -> Form2, Form3
            //
            if (sCaption.StartsWith(sCaptionDef) && sCaptionDef.Length < sCaption.Length)
            {
                //
                // We only allow a logical sequence
                //
                string sTrailer = sCaption.Substring(sCaptionDef.Length);
                //
                // Try integer conversion
                //					
                int iVal = -1;
                try
                {
                    iVal = Convert.ToInt32(sTrailer);
                    // A trailing number with a minus sign counts as changed. For example, "Form-1"
                    // gives -1.
                    return iVal < 0;
                }
                catch
                {
                    // Trailing text that is not a number, as in "FormMain", counts as changed. An
                    // empty default makes every numeric caption look unchanged.
                    return true;
                }
            }

            return true;
        }
    }
}
