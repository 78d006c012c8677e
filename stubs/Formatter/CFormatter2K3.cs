// Stand-in for the code formatter of the VS 2003 edition (AxCsFormatterNet2K3.CFormatterClass, declared in 090), which
// can't be had; ComStandIns (stubs/ole32) creates it for `New CFormatter`. SortProcedures is its sort options dialog, a
// plain window "Sort Procedures" holding the scope (cboScope: class at the caret, active document, active project,
// entire solution; the last one chosen first) and OK/Cancel: OK keeps the scope in the HKCU setting
// SortProcedures\LastSortingScope, which the sorter reads, and answers True; Cancel answers False. ReformatCode and
// ReformatCodeUnattended lay out the active document with the IDE's own formatter (SmartFormat); the wizard that
// ReformatCode opens in the product isn't rebuilt.
using System.Runtime.InteropServices;
using System.Windows.Forms;
using AxCsFormatterNet2K3;
using SolvaRen;

namespace FormatterStandIn
{
    [Guid("D5B83F07-6E21-4C9A-B3F8-20A7E9C1D4B6"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CFormatter2K3 : _CFormatter
    {
        private static readonly ScopeCombo[] Scopes = { ScopeCombo.enmScope_classAtCursor, ScopeCombo.enmScope_activeDocument, ScopeCombo.enmScope_activeProject, ScopeCombo.enmScope_activeSolution };

        private CAppSettings settings;
        private EnvDTE.DTE dte;

        public void Init(EnvDTE.DTE DTEObject, EnvDTE.AddIn AddInObject, CAppSettings AppSettings_HKCU, CAppSettings AppSettings_HKLM, DAO.Workspace WorkspaceObject, DAO.Database DbTeam, DAO.DBEngine DBEngineObject)
        {
            settings = AppSettings_HKCU;
            dte = DTEObject;
        }

        public void ReformatCode() => ReformatCodeUnattended();

        public void ReformatCodeUnattended()
        {
            if (dte.ActiveDocument?.Object("TextDocument") is EnvDTE.TextDocument text)
                text.StartPoint.CreateEditPoint().SmartFormat(text.EndPoint);
        }

        public bool SortProcedures()
        {
            string section = "SortProcedures", key = "LastSortingScope";
            object last = (int)ScopeCombo.enmScope_classAtCursor;
            var scope = new ComboBox { Name = "cboScope", DropDownStyle = ComboBoxStyle.DropDownList, Left = 10, Top = 10, Width = 260 };
            scope.Items.AddRange(new object[] { "Class at the caret", "Active document", "Active project", "Entire solution" });
            scope.SelectedIndex = System.Math.Max(0, System.Array.IndexOf(Scopes, (ScopeCombo)System.Convert.ToInt32(settings.GetSetting(ref section, ref key, ref last))));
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
