// Stand-in for the XML comment templates manager of CodeSMART 2008 for VS 2003 (the COM class
// AxCsXMLCommentsNet2K3.CXMLCommentsClass), which can't be had; ComStandIns (stubs/ole32) creates it for
// `New CXMLComments`. Init keeps the team database; CustomizeTemplates shows the template of each element kind (the
// XMLComments table's rows, keyed by XMLCommentID as the XML comments inserter reads them) and on OK writes the
// changed ones back.
using System.Runtime.InteropServices;
using System.Windows.Forms;
using AxCsXMLCommentsNet2K3;

namespace XmlCommentsStandIn
{
    [Guid("13EC4AE4-888C-4734-A5C0-D3F6B28C71D6"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CXMLComments2K3 : _CXMLComments
    {
        // In XMLCommentID order: 1 for a namespace to 10 for an event.
        private static readonly string[] Kinds = { "Namespace", "Class", "Interface", "Structure", "Enum", "Delegate", "Field", "Property", "Method", "Event" };

        private DAO.Database team;

        public void Init(EnvDTE.DTE DTEObject, EnvDTE.AddIn AddInObject, SolvaRen.CAppSettings AppSettings_HKCU, SolvaRen.CAppSettings AppSettings_HKLM, DAO.Database DbCode, DAO.Database DbTeam, DAO.Workspace WorkspaceObject)
        {
            team = DbTeam;
        }

        public void CustomizeTemplates()
        {
            var saved = new string[Kinds.Length];
            for (int i = 0; i < Kinds.Length; i++)
                saved[i] = Read(i + 1);
            var texts = (string[])saved.Clone();
            using (var form = new Form { Name = "XMLCommentTemplates", Text = "XML Comment Templates", ShowInTaskbar = false })
            {
                var kind = new ComboBox { Name = "cboKind", DropDownStyle = ComboBoxStyle.DropDownList, Dock = DockStyle.Top };
                var text = new TextBox { Name = "txtTemplate", Multiline = true, AcceptsReturn = true, Dock = DockStyle.Fill };
                var ok = new Button { Name = "btnOK", Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
                kind.Items.AddRange(Kinds);
                int shown = -1;
                kind.SelectedIndexChanged += (s, e) =>
                {
                    if (shown >= 0)
                        texts[shown] = text.Text;
                    shown = kind.SelectedIndex;
                    text.Text = texts[shown];
                };
                form.Controls.AddRange(new Control[] { text, kind, ok });
                kind.SelectedIndex = 0;
                if (form.ShowDialog() != DialogResult.OK)
                    return;
                texts[shown] = text.Text;
            }
            for (int i = 0; i < Kinds.Length; i++)
                if (texts[i] != saved[i])
                    Write(i + 1, texts[i]);
        }

        private string Read(int id)
        {
            DAO.Recordset rs = team.OpenRecordset("XMLComments", DAO.RecordsetTypeEnum.dbOpenTable);
            rs.Index = "XMLCommentID";
            rs.Seek("=", id);
            string text = rs.NoMatch ? "" : rs.Fields["Comment"].Value as string ?? "";
            rs.Close();
            return text;
        }

        private void Write(int id, string text)
        {
            DAO.Recordset rs = team.OpenRecordset("XMLComments", DAO.RecordsetTypeEnum.dbOpenTable);
            rs.Index = "XMLCommentID";
            rs.Seek("=", id);
            if (rs.NoMatch)
            {
                rs.AddNew();
                rs.Fields["XMLCommentID"].Value = id;
            }
            else
                rs.Edit();
            rs.Fields["Comment"].Value = text;
            rs.Update();
            rs.Close();
        }
    }
}
