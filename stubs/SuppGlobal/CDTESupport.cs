// Stand-in for the VS 2003 support library's document helper (SolvaRen.CDTESupportClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New SolvaRen.CDTESupport`. FileType answers a document's kind from its
// code model language, numbered as DraraRen's EFileType (no file names SolvaRen's values). The rest of the COM
// interface throws NotImplementedException: no job reaches it.
using System;
using System.Runtime.InteropServices;
using EnvDTE;
using SolvaRen;

namespace SuppGlobalStandIn
{
    [Guid("B4941929-8096-4695-9DEE-B313763B40A6"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CDTESupport : _CDTESupport
    {
        public EFileType FileType(Document doc)
        {
            switch (doc.Language)
            {
                case "Basic": return (EFileType)DraraRen.EFileType.EFile_Basic;
                case "CSharp": return (EFileType)DraraRen.EFileType.EFile_CSharp;
                default: return (EFileType)DraraRen.EFileType.EFile_Unknown;
            }
        }

        bool _CDTESupport.IsProjLangOK(ref Project oProject, ref EDocLanguage DocLanguage, ref bool ShowMsgBox) => throw new NotImplementedException();
        string _CDTESupport.DocumentLanguage(Document docX, ref EDocLanguage DocLanguage, ref bool ShowMsgBox) => throw new NotImplementedException();
        bool _CDTESupport.IsDocLangOK(ref Document oDocument, ref EDocLanguage DocLanguage, ref bool ShowMsgBox) => throw new NotImplementedException();
        string _CDTESupport.LangLineCommentPrefix(ref Document oDocument) => throw new NotImplementedException();
        MemberInfo _CDTESupport.GetMemberInfo(ref TextDocument tdX, ref EditPoint epX) => throw new NotImplementedException();
        MemberInfo _CDTESupport.GetCurrentMemberInfo(ref DTE dteX) => throw new NotImplementedException();
        ClassInfo _CDTESupport.GetCurrentClassInfo(ref DTE dteX) => throw new NotImplementedException();
        ClassInfo _CDTESupport.GetClassInfo(ref TextDocument tdX, ref EditPoint epX) => throw new NotImplementedException();
        int _CDTESupport.MemberCount(int Scope, ref DTE dteX) => throw new NotImplementedException();
    }
}
