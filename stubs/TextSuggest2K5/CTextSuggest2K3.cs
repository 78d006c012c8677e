// Stand-in for the VS 2003 edition's text suggest COM component (AxCsTextSuggestNet2K3.CTextSuggestClass, declared
// in 090), which can't be had; ComStandIns (stubs/ole32) creates it for 090's SubsystemTextSuggest, which 016's
// keyboard hook hands each key typed in a code document. A key that ends an AutoText alias (ProcessKey given the
// alias and its body) shows the body in the 2K5 edition's AutoText tip window (CAutoText.cs), unless the HKCU
// setting TextSuggest\EnableTextSuggestList is 0. Visible tells whether the tip is up; while it is, the hook hands
// the keys here: Tab, Space, Enter or a punctuation key replaces the alias before the caret by its body (its {SB},
// {SE} and {C} markers placing the selection, its lines indented as the alias's line, as 016's HandleAutoText) and
// is swallowed; Up, Down, PageUp and PageDown leave the tip (one item); any other key, Hide and Shutdown take it away.
// ShowManager shows the SmartComplete manager window (ManagerWindows.cs), whose OK saves that setting.
using System;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using EnvDTE;

namespace TextSuggest2K5StandIn
{
    [Guid("6F3A8C05-D1E2-47B9-A0C4-85E9B7D21F6C"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CTextSuggest2K3 : AxCsTextSuggestNet2K3.CTextSuggest
    {
        private readonly CAutoText tip = new CAutoText();
        private bool enabled;
        private SolvaRen.CAppSettings settings;
        private DTE dte;
        private string alias = "", body = "";

        public void Init(EnvDTE.DTE DTEObject, EnvDTE.AddIn AddInObject, SolvaRen.CAppSettings AppSettings_HKCU, SolvaRen.CAppSettings AppSettings_HKLM, DAO.Database PersDBObject)
        {
            string section = "TextSuggest", key = "EnableTextSuggestList";
            object defaultValue = 1;
            enabled = Convert.ToString(AppSettings_HKCU.GetSetting(ref section, ref key, ref defaultValue)) != "0";
            tip.Init(DTEObject);
            dte = DTEObject;
            settings = AppSettings_HKCU;
        }

        public void ShowManager()
        {
            ManagerWindows.ShowSmartCompleteManager(enabled, on =>
            {
                string section = "TextSuggest", key = "EnableTextSuggestList";
                object value = on ? 1 : 0;
                settings.SaveSetting(ref section, ref key, ref value);
                enabled = on;
            });
        }

        public void ProcessKey(ref short KeyCode, ref short Shift, string AutoTextAlias, string AutoTextBody)
        {
            if (enabled && !string.IsNullOrEmpty(AutoTextBody))
            {
                alias = AutoTextAlias;
                body = AutoTextBody;
                tip.ShowTipWindow(AutoTextBody, "0" + AutoTextAlias, 0);
                return;
            }
            if (tip.Visible && (KeyCode == 38 || KeyCode == 40 || KeyCode == 33 || KeyCode == 34))
                return;
            bool accepting = (Shift == 0 && (KeyCode == 9 || KeyCode == 13 || KeyCode == 32))
                || (KeyCode >= 186 && KeyCode <= 192) || (KeyCode >= 219 && KeyCode <= 222) || (Shift == 1 && KeyCode >= 48 && KeyCode <= 57);
            if (tip.Visible && accepting && Expand())
                KeyCode = 0;
            tip.HideTipWindow();
        }

        private bool Expand()
        {
            TextSelection selection;
            try
            {
                selection = ((TextDocument)dte.ActiveWindow.Document.Object("TextDocument")).Selection;
            }
            catch (Exception)
            {
                return false;
            }
            EditPoint point = selection.ActivePoint.CreateEditPoint(), lineStart = point.CreateEditPoint();
            lineStart.StartOfLine();
            string before = lineStart.GetText(point);
            if (!before.EndsWith(alias, StringComparison.OrdinalIgnoreCase))
                return false;
            string text = body.Replace("\r\n", "\r\n" + Regex.Replace(before.Substring(0, before.Length - alias.Length), "[^ \t]", " "));
            string head = text, marked = "", tail = "";
            int begin = text.IndexOf("{SB}", StringComparison.Ordinal), end;
            if (begin >= 0)
            {
                text = text.Replace("{SB}", "").Replace("{C}", "");
                end = text.LastIndexOf("{SE}", StringComparison.Ordinal);
                if (end >= 0)
                {
                    text = text.Substring(0, end).Replace("{SE}", "") + text.Substring(end);
                    end = text.LastIndexOf("{SE}", StringComparison.Ordinal);
                    text = text.Replace("{SE}", "");
                }
                else
                    end = text.Length;
                head = text.Substring(0, begin);
                marked = text.Substring(begin, end - begin);
                tail = text.Substring(end);
            }
            else
            {
                text = text.Replace("{SE}", "");
                begin = end = text.IndexOf("{C}", StringComparison.Ordinal);
                text = head = text.Replace("{C}", "");
                if (begin >= 0)
                {
                    head = text.Substring(0, begin);
                    marked = text.Substring(begin);
                }
            }
            point.Delete(-alias.Length);
            if (point.GetText(2) == "()")
                point.Delete(2);
            EditPoint start = point.CreateEditPoint();
            point.Insert(head);
            if (begin < 0)
                return true;
            EditPoint selectionStart = point.CreateEditPoint();
            point.Insert(marked);
            EditPoint selectionEnd = point.CreateEditPoint();
            point.Insert(tail);
            start.SmartFormat(point);
            selection.MoveToPoint(selectionStart, false);
            if (begin < end)
                selection.MoveToPoint(selectionEnd, true);
            return true;
        }

        public bool Visible => tip.Visible;

        public void Hide() => tip.HideTipWindow();

        public void CodeWindowMessageEx(int MsgVal, int wParam, int lParam, ref int lplRetVal, ref int msghkHwnd)
        {
        }

        public void Shutdown() => tip.Shutdown();
    }
}
