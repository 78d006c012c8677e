// Stand-in for the VS 2003 support library's document helper (SolvaRen.CDTESupportClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New CDTESupport`. It hands on to the 2K5 support library's stand-in:
// whether a document is in a language asked for, and its file type. The other members throw NotImplementedException. (The undo context
// is stubs/SuppLibrary2K5's SuppLibrary2K3.cs.)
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
        public EFileType FileType(Document doc) => (EFileType)new SuppLibrary2K5StandIn.CDTESupport().FileType(doc);
        public MemberInfo GetMemberInfo(ref TextDocument tdX, ref EditPoint epX) => throw new NotImplementedException();
        public MemberInfo GetCurrentMemberInfo(ref DTE dteX) => throw new NotImplementedException();
        public ClassInfo GetCurrentClassInfo(ref DTE dteX) => throw new NotImplementedException();
        public ClassInfo GetClassInfo(ref TextDocument tdX, ref EditPoint epX) => throw new NotImplementedException();
        public int MemberCount(int Scope, ref DTE dteX) => throw new NotImplementedException();
    }
}
