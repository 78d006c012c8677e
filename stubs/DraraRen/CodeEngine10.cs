// Stand-in for the support library's code engine (DraraRen.CCodeEngineClass), which can't be had; ComStandIns
// (stubs/ole32) creates it for `New CCodeEngine` in 049's start. It hands each call on to the 2K5 stand-in
// (CodeEngine2K5.cs), which reads its switches through the HKCU settings given here. Members that no job calls throw
// NotImplementedException; it raises no events.
using System;
using System.Runtime.InteropServices;
using DraraRen;
using EnvDTE;

namespace DraraRenStandIn
{
    [Guid("9FDA0834-3E78-458E-8AD4-B5D1E42B4FA0"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CCodeEngine10 : _CCodeEngine, CCodeEngine
    {
        private readonly CCodeEngine2K5 engine = new CCodeEngine2K5();

        public event __CCodeEngine_ElementAddedEventHandler ElementAdded { add { } remove { } }
        public event __CCodeEngine_ElementChangedEventHandler ElementChanged { add { } remove { } }
        public event __CCodeEngine_ElementRemovedEventHandler ElementRemoved { add { } remove { } }
        public event __CCodeEngine_DocumentRefreshedEventHandler DocumentRefreshed { add { } remove { } }

        public void Init(EnvDTE80.DTE2 oDTE, AddIn oAddin, DraraRen.CAppSettings oAppHKCU, DraraRen.CAppSettings oAppHKLM, object oData)
        {
            engine.Init((section, key) =>
            {
                object value = 1;
                return Convert.ToInt32(oAppHKCU.GetSetting(ref section, ref key, ref value)) != 0;
            });
        }

        public bool Suspended
        {
            get { return engine.Suspended; }
            set { engine.Suspended = value; }
        }

        public void Refresh(Document oDocument) => engine.Refresh(oDocument);
        public void OptionsChanged() => engine.OptionsChanged();
        public void Clear(Document oDocument) => engine.Clear(oDocument);
        public void ClearAll() => engine.ClearAll();
        public void Shutdown() => engine.Shutdown();

        public CCodeEl GetElementObjectFromLine(TextDocument tdX, int iLine) => throw new NotImplementedException();
        public CodeElement GetCodeElementFromLine(TextDocument tdX, int iLine) => throw new NotImplementedException();
        public void GetMemberInformation(TextDocument tdX, int iLine, ref string MemberName, ref string MemberScope, ref string MemberType, ref string MemberReturnType) => throw new NotImplementedException();
        public CodeElement GetCodeElementFromLineAndType(TextDocument tdX, int iLine, ref short depth) => throw new NotImplementedException();
        public CCodeEls GetCodeElementCollection(Document docX, ref string Language) => throw new NotImplementedException();
    }
}
