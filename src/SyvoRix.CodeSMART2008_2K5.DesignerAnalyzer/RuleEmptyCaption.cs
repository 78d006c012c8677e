using System;
using System.Collections.Generic;
using SyvoRix.CodeSMART2008_2K5.Globals;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
    //
    // This class defines the rule
    //
    internal class RuleEmptyCaption : IRule
    {
        //
        // Category string that will be associated with this issue
        //
        private const string S_CATEGORY = "Controls with an empty 'caption' property value";

        private DesignerWrapper m_designerWrapper;

        //
        // Constructor
        //
        public RuleEmptyCaption(DesignerWrapper designerWrapper)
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
            if (m_designerWrapper.Controls == null)
                return 0;

            // The filter below opens a recordset for every control, so the cost of this call grows
            // with the number of controls.
            List<ControlWrapperRules> listControlsTextMnemonic =
                m_designerWrapper.Controls.FindAll(this.IsControlAndHasTextProperty);

            foreach (ControlWrapperRules control in listControlsTextMnemonic)
            {
                // This filter returns only controls with a mnemonic, so the check applies to that
                // subset; a control's Text must not be null here.
                if (control.Text.Length == 0)
                {
                    IssueEventArgs args = new IssueEventArgs(m_designerWrapper.ProjectName,
                                                             m_designerWrapper.ProjectItemName,
                                                             m_designerWrapper.ProjectItemPath,
                                                             "The control <" + control.ComponentName +
                                                             "> has an empty 'caption' property value - make sure this is not a mistake",
                                                             S_CATEGORY,
                                                             ESeverity.Low,
                                                             control.ComponentName);
                    OnIssue(args);
                }

            }
            return 1;
        }

        private bool IsControlAndHasTextProperty(ControlWrapperRules control)
        {
            // Quotes are doubled so that a version string or type name containing an apostrophe
            // cannot break the criteria.
            string sQuery = "SELECT * FROM EmptyExceptions WHERE VSVersion = '" +
                 EscapeQuotes(Utils.GetVSVersion()) + "'";
            DAO.Recordset recordSet = null;
            try
            {
                recordSet = 
                    SyvoRix.CodeSMART2008_2K5.Globals.DAOWrapper.OpenRecordset(Globals.dbTeam, sQuery,
                    DAO.RecordsetTypeEnum.dbOpenDynaset);

                Type controlType = control.Component.GetType();
                string sOrigFullName = controlType.FullName;
                // Look for exceptions in the Empty captions 
                string sFind = "FullName = '" + EscapeQuotes(sOrigFullName) + "' and AssemblyFullName = '" +
                               EscapeQuotes(controlType.Assembly.ToString()) + "'";
                
                // A control type is excluded when both its full type name and its assembly
                // identity match a row for the current Visual Studio version.
                recordSet.FindFirst(sFind);
                //
                // Found the control
                //
                if (recordSet.NoMatch == false)
                    //
                    // Exclude it from a processing
                    //
                    return false;
            }
            finally
            {
                // Close errors are swallowed so that they do not hide an exception from the lookup
                // or replace the return value already chosen.
                try
                {
                    if (recordSet != null)
                        recordSet.Close();

                }
                catch { }
            }
            if (control.GetIsControl && control.HasTextProperty)
                return control.GetHasMnemonic;

            return false;
        }

        //
        // Doubles single quotes so a value can be used inside a quoted criteria string
        //
        private static string EscapeQuotes(string sValue)
        {
            // A null value is returned unchanged, so it enters the criteria as the text of an
            // empty string.
            if (sValue == null)
                return sValue;
            return sValue.Replace("'", "''");
        }
    }
}
