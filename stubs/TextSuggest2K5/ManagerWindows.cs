// The AutoText and SmartComplete manager windows that the stand-ins of the product's text suggest components show
// (CAutoTextManager2K5.cs, CAutoTextManager2K3.cs, CTextSuggest2K5.cs, CTextSuggest2K3.cs), since those components
// can't be had. The AutoText manager lists the personal database's AutoText entries (table MacroDefs: MacroID, LangID,
// Alias, Code, Enabled); Add saves the fields as a new entry, Save writes them to the selected one, Delete removes
// it. CodeSMART 10's manager (CAutoTextManager10.cs) opens it at an alias, or with a new entry's text and language. The SmartComplete manager turns the SmartComplete list (HKCU TextSuggest\EnableTextSuggestList) on or off on OK.
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace TextSuggest2K5StandIn
{
    internal static class ManagerWindows
    {
        private const string Table = "MacroDefs";

        /// <summary>
        /// Shows the AutoText manager modal, at the entry whose alias is seek where one is given, else with the fields
        /// holding newText in the language named (CodeSMART 10's new entry from the selection).
        /// </summary>
        internal static void ShowAutoTextManager(DAO.Database database, string seek = "", string newText = "", string language = "")
        {
            using (var form = new AutoTextManagerForm(database))
            {
                if (form.cboLanguage.Items.Contains(language))
                    form.cboLanguage.SelectedItem = language;
                form.txtCode.Text = newText;
                foreach (ListViewItem item in form.lvwItems.Items)
                    if (seek.Length > 0 && string.Equals(item.Text, seek, StringComparison.OrdinalIgnoreCase))
                    {
                        item.Selected = true;
                        break;
                    }
                form.ShowDialog();
            }
        }

        /// <summary>Shows the SmartComplete manager modal; True when its OK changed the enable setting.</summary>
        internal static bool ShowSmartCompleteManager(bool enabled, Action<bool> save)
        {
            using (var form = new Form { Name = "SmartCompleteManager", Text = "SmartComplete Manager - by CodeSMART", Width = 320, Height = 130 })
            {
                var chkEnable = new CheckBox { Name = "chkEnable", Text = "Enable the SmartComplete list", Checked = enabled, Left = 10, Top = 10, Width = 280 };
                var btnOK = new Button { Name = "btnOK", Text = "OK", DialogResult = DialogResult.OK, Left = 130, Top = 50 };
                var btnCancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 215, Top = 50 };
                form.Controls.AddRange(new Control[] { chkEnable, btnOK, btnCancel });
                form.AcceptButton = btnOK;
                form.CancelButton = btnCancel;
                if (form.ShowDialog() != DialogResult.OK || chkEnable.Checked == enabled)
                    return false;
                save(chkEnable.Checked);
                return true;
            }
        }

        private sealed class AutoTextManagerForm : Form
        {
            private readonly DAO.Database database;
            internal readonly ListView lvwItems = new ListView { Name = "lvwItems", View = View.Details, FullRowSelect = true, MultiSelect = false, HideSelection = false, Left = 10, Top = 10, Width = 200, Height = 300 };
            internal readonly ComboBox cboLanguage = new ComboBox { Name = "cboLanguage", DropDownStyle = ComboBoxStyle.DropDownList, Left = 220, Top = 10, Width = 200 };
            private readonly TextBox txtAlias = new TextBox { Name = "txtAlias", Left = 220, Top = 40, Width = 200 };
            private readonly CheckBox chkEnabled = new CheckBox { Name = "chkEnabled", Text = "Enabled", Checked = true, Left = 430, Top = 40 };
            internal readonly TextBox txtCode = new TextBox { Name = "txtCode", Multiline = true, AcceptsReturn = true, AcceptsTab = true, Left = 220, Top = 70, Width = 300, Height = 200 };
            private readonly Dictionary<int, string> languages = new Dictionary<int, string>();

            internal AutoTextManagerForm(DAO.Database database)
            {
                this.database = database;
                Name = "AutoTextManager";
                Text = "AutoText Manager - by CodeSMART";
                Width = 560;
                Height = 370;
                lvwItems.Columns.Add("Alias", 100);
                lvwItems.Columns.Add("Language", 90);
                lvwItems.SelectedIndexChanged += (s, e) => ShowSelected();
                var btnAdd = new Button { Name = "btnAdd", Text = "Add", Left = 220, Top = 280 };
                var btnSave = new Button { Name = "btnSave", Text = "Save", Left = 300, Top = 280 };
                var btnDelete = new Button { Name = "btnDelete", Text = "Delete", Left = 380, Top = 280 };
                var btnClose = new Button { Name = "btnClose", Text = "Close", DialogResult = DialogResult.Cancel, Left = 460, Top = 280 };
                btnAdd.Click += (s, e) => Write(null);
                btnSave.Click += (s, e) => { if (lvwItems.SelectedItems.Count > 0) Write((int)lvwItems.SelectedItems[0].Tag); };
                btnDelete.Click += (s, e) => Delete();
                Controls.AddRange(new Control[] { lvwItems, cboLanguage, txtAlias, chkEnabled, txtCode, btnAdd, btnSave, btnDelete, btnClose });
                CancelButton = btnClose;

                DAO.Recordset rs = database.OpenRecordset("Languages", DAO.RecordsetTypeEnum.dbOpenTable);
                for (; !rs.EOF; rs.MoveNext())
                {
                    languages[Convert.ToInt32(rs.Fields["LangID"].Value)] = Convert.ToString(rs.Fields["Name"].Value);
                    cboLanguage.Items.Add(Convert.ToString(rs.Fields["Name"].Value));
                }
                rs.Close();
                if (cboLanguage.Items.Count > 0)
                    cboLanguage.SelectedIndex = 0;
                Fill();
            }

            private void Fill()
            {
                lvwItems.Items.Clear();
                DAO.Recordset rs = database.OpenRecordset(Table, DAO.RecordsetTypeEnum.dbOpenTable);
                for (; !rs.EOF; rs.MoveNext())
                {
                    var item = new ListViewItem(Convert.ToString(rs.Fields["Alias"].Value)) { Tag = Convert.ToInt32(rs.Fields["MacroID"].Value) };
                    languages.TryGetValue(Convert.ToInt32(rs.Fields["LangID"].Value), out string language);
                    item.SubItems.Add(language ?? "");
                    lvwItems.Items.Add(item);
                }
                rs.Close();
            }

            /// <summary>The table open at the entry whose MacroID is given (EOF when there is none).</summary>
            private DAO.Recordset Seek(int id)
            {
                DAO.Recordset rs = database.OpenRecordset(Table, DAO.RecordsetTypeEnum.dbOpenTable);
                while (!rs.EOF && Convert.ToInt32(rs.Fields["MacroID"].Value) != id)
                    rs.MoveNext();
                return rs;
            }

            private void ShowSelected()
            {
                if (lvwItems.SelectedItems.Count == 0)
                    return;
                DAO.Recordset rs = Seek((int)lvwItems.SelectedItems[0].Tag);
                if (!rs.EOF)
                {
                    txtAlias.Text = Convert.ToString(rs.Fields["Alias"].Value);
                    txtCode.Text = Convert.ToString(rs.Fields["Code"].Value);
                    chkEnabled.Checked = Convert.ToBoolean(rs.Fields["Enabled"].Value is DBNull ? false : rs.Fields["Enabled"].Value);
                    languages.TryGetValue(Convert.ToInt32(rs.Fields["LangID"].Value), out string language);
                    cboLanguage.SelectedItem = language;
                }
                rs.Close();
            }

            /// <summary>Saves the fields as a new entry (id Nothing) or into the entry given.</summary>
            private void Write(int? id)
            {
                if (txtAlias.Text.Trim().Length == 0)
                    return;
                DAO.Recordset rs = id.HasValue ? Seek(id.Value) : database.OpenRecordset(Table, DAO.RecordsetTypeEnum.dbOpenTable);
                if (id.HasValue && rs.EOF)
                {
                    rs.Close();
                    return;
                }
                if (id.HasValue)
                    rs.Edit();
                else
                    rs.AddNew();
                foreach (var language in languages)
                    if (language.Value == (string)cboLanguage.SelectedItem)
                        rs.Fields["LangID"].Value = language.Key;
                rs.Fields["Alias"].Value = txtAlias.Text.Trim();
                rs.Fields["Code"].Value = txtCode.Text;
                rs.Fields["Enabled"].Value = chkEnabled.Checked;
                rs.Update();
                rs.Close();
                Fill();
            }

            private void Delete()
            {
                if (lvwItems.SelectedItems.Count == 0)
                    return;
                DAO.Recordset rs = Seek((int)lvwItems.SelectedItems[0].Tag);
                if (!rs.EOF)
                    rs.Delete();
                rs.Close();
                Fill();
            }
        }
    }
}
