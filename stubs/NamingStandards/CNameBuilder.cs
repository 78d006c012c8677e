// Stand-in for the naming standards COM component (AxCsNamingStandardsNet2K5.CNameBuilderClass), which can't be
// had; ComStandIns (stubs/ole32) creates it for `New CNameBuilder`. Its standards are the control prefixes of
// standards.txt, beside this assembly (a control type's full name and its prefix a line, in any case). Init reads
// them; GetStdControlName puts the prefix of the control's type before the significant text, whose first letter
// it capitalises, and leaves the text of a type without a prefix as it is. Customize opens a plain window of the
// prefixes, whose OK saves them to standards.txt. The same file gives the prefixes of data types: a variable's or an
// argument's standard name is its type's prefix before the capitalised name, and a variable at class level
// (VarPosition 1) begins with "m_"; a name whose type has no prefix stays as it is. The class and conformance
// standards are reached by no job and throw NotImplementedException.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using AxCsNamingStandardsNet2K5;

namespace NamingStandardsStandIn
{
    [Guid("56BF6534-E12D-45D2-A2A2-B2F2B932174F"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CNameBuilder : _CNameBuilder
    {
        private static readonly string StandardsFile = Path.Combine(Path.GetDirectoryName(typeof(CNameBuilder).Assembly.Location), "standards.txt");

        private List<KeyValuePair<string, string>> prefixes;

        public void Init(EnvDTE.DTE DteObject, EnvDTE.AddIn AddinObject, CyvaTor.CAppSettings AppSettingsObject_HKCU, CyvaTor.CAppSettings AppSettingsObject_HKLM, DAO.Database DbCode, DAO.Database DbTeam, DAO.Workspace WorkspaceObject)
        {
            prefixes = File.ReadAllLines(StandardsFile)
                .Select(l => l.Split((char[])null, StringSplitOptions.RemoveEmptyEntries))
                .Where(p => p.Length == 2)
                .Select(p => new KeyValuePair<string, string>(p[0], p[1]))
                .ToList();
        }

        public string GetStdControlName(string SignificantText, string ControlTypeFulName, CyvaTor.EFileType CurrentLanguage)
        {
            string text = SignificantText.Trim();
            string prefix = prefixes.Where(p => string.Equals(p.Key, ControlTypeFulName, StringComparison.OrdinalIgnoreCase)).Select(p => p.Value).FirstOrDefault();
            if (prefix == null || text.Length == 0)
                return text;
            return prefix + char.ToUpperInvariant(text[0]) + text.Substring(1);
        }

        public void Customize()
        {
            using (var form = new Form { Text = "Naming Standards Manager", Width = 480, Height = 400 })
            {
                var grid = new DataGridView { Name = "grdPrefixes", Dock = DockStyle.Fill };
                grid.Columns.Add("ControlType", "Control type");
                grid.Columns.Add("Prefix", "Prefix");
                foreach (KeyValuePair<string, string> p in prefixes)
                    grid.Rows.Add(p.Key, p.Value);
                var ok = new Button { Name = "btnOK", Text = "OK", DialogResult = DialogResult.OK };
                var cancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Left = ok.Width + 8 };
                var buttons = new Panel { Dock = DockStyle.Bottom, Height = ok.Height + 8 };
                buttons.Controls.AddRange(new Control[] { ok, cancel });
                form.Controls.AddRange(new Control[] { grid, buttons });
                form.AcceptButton = ok;
                form.CancelButton = cancel;
                if (form.ShowDialog() != DialogResult.OK)
                    return;
                // A row whose type or prefix is left blank holds no standard.
                prefixes = grid.Rows.Cast<DataGridViewRow>()
                    .Select(r => new KeyValuePair<string, string>(Convert.ToString(r.Cells[0].Value).Trim(), Convert.ToString(r.Cells[1].Value).Trim()))
                    .Where(p => p.Key.Length > 0 && p.Value.Length > 0)
                    .ToList();
                File.WriteAllLines(StandardsFile, prefixes.Select(p => p.Key + " " + p.Value));
            }
        }

        public string GetStdVariableName(string VariableName, string VariableTypeFullName, short VarPosition, CyvaTor.EFileType CurrentLanguage)
        {
            string name = GetStdControlName(VariableName, VariableTypeFullName, CurrentLanguage);
            return VarPosition == 1 ? "m_" + name : name;
        }

        public string GetStdArgumentName(string ArgumentName, string ArgumentTypeFullName, CyvaTor.EFileType CurrentLanguage)
        {
            return GetStdControlName(ArgumentName, ArgumentTypeFullName, CurrentLanguage);
        }

        public string GetStdClassName(string SignificantText, int AClassKind)
        {
            throw new NotImplementedException();
        }

        public bool ConformsToStandards(string Name, int AnElementKind)
        {
            throw new NotImplementedException();
        }
    }
}
