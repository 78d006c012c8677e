// Stand-in for CodeSMART 10's outlining COM component (AxCsOutliningNet10.COutliningClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New COutliningClass` in 049's outlining commands. On the active VB or C#
// document: CreateRegionFromSelection puts the selected lines in a region (#Region "name" ... #End Region, or
// #region name ... #endregion) named in a plain window (OK/Cancel); CollapseDefinitions runs the IDE's own
// Edit.CollapseToDefinitions; CollapseAllRegions collapses each region (nested ones too) from the end of its #Region
// line to the end of its #End Region line, as an outlining section of the document. A zone (an "XRegion") has no text
// in the file: CreateXRegionFromSelection collapses the selected lines, as the IDE's hide selection does, and keeps
// them as a zone of the document; CollapseAllXRegions collapses each zone kept for the active document.
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Text.RegularExpressions;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using AxCsOutliningNet10;
using EnvDTE;

namespace OutliningStandIn
{
    [Guid("2D0567C1-1255-4644-B03C-9DB12208AFD8"), ClassInterface(ClassInterfaceType.None)]
    public sealed class COutlining : _COutlining
    {
        // The zones made in each document (its TextDocument), start and end, kept across the component's instances.
        private static readonly ConditionalWeakTable<object, List<EditPoint[]>> zones = new ConditionalWeakTable<object, List<EditPoint[]>>();

        private EnvDTE80.DTE2 dte;

        public void Init(EnvDTE80.DTE2 DTEObject, AddIn AddInObject, DraraRen.CAppSettings AppSettings_HKCU, DraraRen.CAppSettings AppSettings_HKLM, DAO.Database DbCode, DAO.Database DbTeam, DAO.Workspace WorkspaceObject)
        {
            dte = DTEObject;
        }

        public void CollapseDefinitions()
        {
            dte.ExecuteCommand("Edit.CollapseToDefinitions", "");
        }

        public void CollapseAllRegions()
        {
            var document = (TextDocument)dte.ActiveDocument.Object("TextDocument");
            var point = document.StartPoint.CreateEditPoint();
            var starts = new Stack<EditPoint>();
            for (int line = 1, last = document.EndPoint.Line; line <= last; line++)
            {
                point.MoveToLineAndOffset(line, 1);
                Match marker = Regex.Match(point.GetLines(line, line + 1), @"^\s*#\s*(end\s*)?region\b", RegexOptions.IgnoreCase);
                if (!marker.Success)
                    continue;
                point.EndOfLine();
                if (!marker.Groups[1].Success)
                    starts.Push(point.CreateEditPoint());
                else if (starts.Count > 0)
                    starts.Pop().OutlineSection(point);
            }
        }

        public void CollapseAllXRegions()
        {
            if (zones.TryGetValue(dte.ActiveDocument.Object("TextDocument"), out List<EditPoint[]> made))
                foreach (EditPoint[] zone in made)
                    zone[0].OutlineSection(zone[1]);
        }

        public void CreateXRegionFromSelection()
        {
            var document = (TextDocument)dte.ActiveDocument.Object("TextDocument");
            if (document.Selection.IsEmpty)
            {
                dte.StatusBar.Text = "Create Zone From Selection: select the lines of the zone first.";
                return;
            }
            var start = document.CreateEditPoint(null);
            start.MoveToLineAndOffset(document.Selection.TopLine, 1);
            var end = document.CreateEditPoint(null);
            end.MoveToLineAndOffset(document.Selection.BottomLine, 1);
            end.EndOfLine();
            start.OutlineSection(end);
            zones.GetOrCreateValue(document).Add(new[] { start, end });
        }

        public void CreateRegionFromSelection()
        {
            var selection = (TextSelection)dte.ActiveDocument.Selection;
            int top = selection.TopLine, bottom = selection.BottomLine;
            string name = AskName();
            if (name == null)
                return;
            bool vb = dte.ActiveDocument.Language == "Basic";
            var document = (TextDocument)dte.ActiveDocument.Object("TextDocument");
            var start = document.CreateEditPoint(null);
            start.MoveToLineAndOffset(top, 1);
            string line = start.GetLines(top, top + 1);
            string indent = line.Substring(0, line.Length - line.TrimStart().Length);
            var end = document.CreateEditPoint(null);
            end.MoveToLineAndOffset(bottom, 1);
            end.EndOfLine();
            end.Insert("\r\n" + indent + (vb ? "#End Region" : "#endregion"));
            start.Insert(indent + (vb ? "#Region \"" + name + "\"" : "#region " + name) + "\r\n");
        }

        // The region's name, or null when the window is cancelled or left empty.
        private static string AskName()
        {
            using (var form = new Form { Text = "Create Region From Selection", Width = 360, Height = 120 })
            {
                var text = new TextBox { Name = "txtName", Dock = DockStyle.Top };
                var ok = new Button { Name = "btnOK", Text = "OK", DialogResult = DialogResult.OK };
                var cancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Left = ok.Width + 8 };
                var buttons = new Panel { Dock = DockStyle.Bottom, Height = ok.Height + 8 };
                buttons.Controls.AddRange(new Control[] { ok, cancel });
                form.Controls.AddRange(new Control[] { text, buttons });
                form.AcceptButton = ok;
                form.CancelButton = cancel;
                return form.ShowDialog() == DialogResult.OK && text.Text.Trim().Length > 0 ? text.Text.Trim() : null;
            }
        }
    }
}
