// Stand-ins for the VS 2003 support library's document helper and undo context (SolvaRen.CDTESupportClass,
// CUndoContextClass), which can't be had; ComStandIns (stubs/ole32) creates them for `New CDTESupport` and
// `New CUndoContext`. They hand on to the 2K5 support library's stand-ins: whether a document is in a language asked
// for, and the undo context over the IDE's own. The other members throw NotImplementedException.
using System;
using System.Runtime.InteropServices;
using EnvDTE;
using SolvaRen;

namespace SuppGlobalStandIn
{
    [Guid("B4941929-8096-4695-9DEE-B313763B40A6"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CDTESupport : _CDTESupport
    {
        public bool IsDocLangOK(ref Document oDocument, ref EDocLanguage DocLanguage, ref bool ShowMsgBox)
        {
            CyvaTor.EDocLanguage language = (CyvaTor.EDocLanguage)DocLanguage;
            return new SuppLibrary2K5StandIn.CDTESupport().IsDocLangOK(ref oDocument, ref language, ref ShowMsgBox);
        }

        public bool IsProjLangOK(ref Project oProject, ref EDocLanguage DocLanguage, ref bool ShowMsgBox) => throw new NotImplementedException();
        public string DocumentLanguage(Document docX, ref EDocLanguage DocLanguage, ref bool ShowMsgBox) => throw new NotImplementedException();
        public string LangLineCommentPrefix(ref Document oDocument) => throw new NotImplementedException();
        public EFileType FileType(Document doc) => throw new NotImplementedException();
        public MemberInfo GetMemberInfo(ref TextDocument tdX, ref EditPoint epX) => throw new NotImplementedException();
        public MemberInfo GetCurrentMemberInfo(ref DTE dteX) => throw new NotImplementedException();
        public ClassInfo GetCurrentClassInfo(ref DTE dteX) => throw new NotImplementedException();
        public ClassInfo GetClassInfo(ref TextDocument tdX, ref EditPoint epX) => throw new NotImplementedException();
        public int MemberCount(int Scope, ref DTE dteX) => throw new NotImplementedException();
    }

    [Guid("85D1770E-6137-4F75-AB93-2F6209ECC5BD"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CUndoContext : _CUndoContext
    {
        private readonly SuppLibrary2K5StandIn.CUndoContext context = new SuppLibrary2K5StandIn.CUndoContext();

        public void Init(ref DTE dteMain) => context.Init(ref dteMain);
        public void OpenContext(ref string Name, ref bool Strict) => context.OpenContext(ref Name, ref Strict);
        public void SetAborted() => context.SetAborted();
        public void CloseContext() => context.CloseContext();
    }
}
