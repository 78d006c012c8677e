// Stand-in for the code formatter of the 2K5 edition (AxCsFormatterNet2K5.CFormatterClass, declared in 048), which
// can't be had; ComStandIns (stubs/ole32) creates it for `New CFormatter`. SortProcedures is its sort options dialog, a
// plain window "Sort Procedures" holding the scope (cboScope: class at the caret, active document, active project,
// current solution folder, entire solution; the last one chosen first) and OK/Cancel: OK keeps the scope in the HKCU
// setting SortProcedures\LastSortingScope, which the sorter reads, and answers True; Cancel answers False. ReformatCode
// (and ReformatCodeUnattended, without a window) lays out the active document again by the IDE's own smart format.
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using AxCsFormatterNet2K5;
using CyvaTor;

namespace FormatterStandIn
{
    [Guid("285B7278-A686-455B-B5EC-F05FBD019CF2"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CFormatter2K5 : _CFormatter
    {
        private static readonly ScopeCombo[] Scopes = { ScopeCombo.eCurrentElement, ScopeCombo.eCurrentDoc, ScopeCombo.eCurrentProject, ScopeCombo.eCurrentSolutionFolder, ScopeCombo.eWholeSolution };

        private CAppSettings settings;
        private EnvDTE.DTE dte;

        public void Init(EnvDTE.DTE DTEObject, EnvDTE.AddIn AddInObject, CAppSettings AppSettings_HKCU, CAppSettings AppSettings_HKLM, DAO.Workspace WorkspaceObject, DAO.Database DbTeam, DAO.DBEngine DBEngineObject)
        {
            settings = AppSettings_HKCU;
            dte = DTEObject;
        }

        public void ReformatCode()
        {
            var document = (EnvDTE.TextDocument)dte.ActiveDocument.Object("TextDocument");
            document.StartPoint.CreateEditPoint().SmartFormat(document.EndPoint);
        }

        public void ReformatCodeUnattended()
        {
            ReformatCode();
        }

        public bool SortProcedures()
        {
            string section = "SortProcedures", key = "LastSortingScope";
            object last = (int)ScopeCombo.eCurrentElement;
            var scope = new ComboBox { Name = "cboScope", DropDownStyle = ComboBoxStyle.DropDownList, Left = 10, Top = 10, Width = 260 };
            scope.Items.AddRange(new object[] { "Class at the caret", "Active document", "Active project", "Current solution folder", "Entire solution" });
            scope.SelectedIndex = Math.Max(0, Array.IndexOf(Scopes, (ScopeCombo)Convert.ToInt32(settings.GetSetting(ref section, ref key, ref last))));
            var ok = new Button { Name = "cmdOK", Text = "OK", DialogResult = DialogResult.OK, Left = 110, Top = 45 };
            var cancel = new Button { Name = "cmdCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 195, Top = 45 };
            using (var dialog = new Form { Name = "SortProcedures", Text = "Sort Procedures", ClientSize = new System.Drawing.Size(280, 80), AcceptButton = ok, CancelButton = cancel })
            {
                dialog.Controls.AddRange(new Control[] { scope, ok, cancel });
                if (dialog.ShowDialog() != DialogResult.OK)
                    return false;
            }
            object chosen = (int)Scopes[scope.SelectedIndex];
            settings.SaveSetting(ref section, ref key, ref chosen);
            return true;
        }
    }
}
