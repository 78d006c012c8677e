// Stand-in for the tab order designer of the product's COM component (WelsaZo.CTabOrderDesignerClass), which can't be
// had; ComStandIns (stubs/ole32) creates it for `New CTabOrderDesigner`. It lists the controls added, in the order of
// their tab index (the one added with the text "###" is the one selected on the designer), in a dialog whose Up and
// Down buttons move the selected control; Apply raises ApplyOrder, after which GetNewOrder gives each position's
// control, its new tab index (its place in the list) and whether it is a tab stop. The dialog has no filters, so it
// never raises ReloadControls, nor SelectControl.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using WelsaZo;

namespace TabOrderStandIn
{
    [Guid("33127E62-EBD7-4187-9B4F-007279A273EC"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CTabOrderDesigner : _CTabOrderDesigner, __CTabOrderDesigner_Event
    {
        private sealed class Item
        {
            public string Name, Text;
            public short Index;
            public bool TabStop;

            public override string ToString()
            {
                return Name + " (" + Text + ")";
            }
        }

        private string designerName;
        private List<Item> items = new List<Item>();
        private string selected;
        private Form dialog;
        private ListBox list;

        public event __CTabOrderDesigner_SelectControlEventHandler SelectControl;
        public event __CTabOrderDesigner_ReloadControlsEventHandler ReloadControls;
        public event __CTabOrderDesigner_ApplyOrderEventHandler ApplyOrder;

        public bool HasNoControls { get; private set; }

        public void Init(ref EnvDTE80.DTE2 oDTE, ref DraraRen.CAppSettings AppSettingsObject_HKCU, ref string DesignerName)
        {
            designerName = DesignerName;
        }

        public void AddItemToList(ref bool TabStop, ref bool NoTabIndex, ref string Name, ref string SignificantProperty, ref short Index, ref int Left, ref int Top)
        {
            if (SignificantProperty == "###")
                selected = Name;
            else
                items.Add(new Item { Name = Name, Text = SignificantProperty, Index = Index, TabStop = TabStop });
        }

        public void FinishedAdding()
        {
            items = items.OrderBy(i => i.Index).ToList();
            HasNoControls = items.Count == 0;
        }

        public bool GetOption()
        {
            list = new ListBox { Name = "lstOrder", Dock = DockStyle.Fill };
            list.Items.AddRange(items.ToArray());
            list.SelectedIndex = Math.Max(0, items.FindIndex(i => i.Name == selected));
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 32 };
            buttons.Controls.Add(Button("btnUp", "&Up", (s, e) => Move(-1)));
            buttons.Controls.Add(Button("btnDown", "&Down", (s, e) => Move(1)));
            buttons.Controls.Add(Button("btnApply", "&Apply", (s, e) =>
            {
                items = list.Items.Cast<Item>().ToList();
                ApplyOrder?.Invoke();
            }));
            buttons.Controls.Add(Button("btnClose", "&Close", (s, e) => dialog.Close()));
            dialog = new Form { Name = "TabOrderDesigner", Text = "Tab Order Designer - " + designerName };
            dialog.Controls.Add(list);
            dialog.Controls.Add(buttons);
            dialog.ShowDialog();
            return true;
        }

        private static Button Button(string name, string text, EventHandler click)
        {
            var button = new Button { Name = name, Text = text };
            button.Click += click;
            return button;
        }

        private void Move(int by)
        {
            int from = list.SelectedIndex, to = from + by;
            if (from < 0 || to < 0 || to >= list.Items.Count)
                return;
            object item = list.Items[from];
            list.Items.RemoveAt(from);
            list.Items.Insert(to, item);
            list.SelectedIndex = to;
        }

        public short ListCount()
        {
            return (short)items.Count;
        }

        public void GetNewOrder(ref short Position, ref string ControlName, ref short Index, ref bool TabStop)
        {
            Item item = items[Position - 1];
            ControlName = item.Name;
            Index = (short)(Position - 1);
            TabStop = item.TabStop;
        }

        public void Shutdown()
        {
            dialog?.Dispose();
            dialog = null;
        }
    }
}
