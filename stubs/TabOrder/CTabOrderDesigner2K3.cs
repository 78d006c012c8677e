// Stand-in for the tab order designer of the VS 2003 edition (RenvaRel.CTabOrderDesignerClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New RenvaRel.CTabOrderDesigner`. It hands its calls on to WelsaZo's
// stand-in (CTabOrderDesigner.cs) and raises that one's events as its own.
using System.Runtime.InteropServices;
using RenvaRel;

namespace TabOrderStandIn
{
    [Guid("27CB6303-8D58-4795-836A-D93BCE8E5846"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CTabOrderDesigner2K3 : _CTabOrderDesigner, __CTabOrderDesigner_Event
    {
        private readonly CTabOrderDesigner designer = new CTabOrderDesigner();

        public event __CTabOrderDesigner_SelectControlEventHandler SelectControl;
        public event __CTabOrderDesigner_ReloadControlsEventHandler ReloadControls;
        public event __CTabOrderDesigner_ApplyOrderEventHandler ApplyOrder;

        public CTabOrderDesigner2K3()
        {
            designer.SelectControl += (ref string Name) => SelectControl?.Invoke(ref Name);
            designer.ReloadControls += (ref bool OnlyWithTabStop, ref bool ShowLabels) => ReloadControls?.Invoke(ref OnlyWithTabStop, ref ShowLabels);
            designer.ApplyOrder += () => ApplyOrder?.Invoke();
        }

        public void Init(ref EnvDTE.DTE oDTE, ref SolvaRen.CAppSettings AppSettingsObject_HKCU, ref string DesignerName)
        {
            var dte = (EnvDTE80.DTE2)oDTE;
            DraraRen.CAppSettings settings = null;
            designer.Init(ref dte, ref settings, ref DesignerName);
        }

        public void AddItemToList(ref bool TabStop, ref bool NoTabIndex, ref string Name, ref string SignificantProperty, ref short Index, ref int Left, ref int Top)
        {
            designer.AddItemToList(ref TabStop, ref NoTabIndex, ref Name, ref SignificantProperty, ref Index, ref Left, ref Top);
        }

        public void FinishedAdding() { designer.FinishedAdding(); }

        public bool GetOption() { return designer.GetOption(); }

        public short ListCount() { return designer.ListCount(); }

        public void GetNewOrder(ref short Position, ref string ControlName, ref short Index, ref bool TabStop)
        {
            designer.GetNewOrder(ref Position, ref ControlName, ref Index, ref TabStop);
        }

        public void Shutdown() { designer.Shutdown(); }
    }
}
