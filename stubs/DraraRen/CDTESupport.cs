// Stand-in for the support library's DTE helper (DraraRen.CDTESupportClass), which can't be had; ComStandIns
// (stubs/ole32) creates it for `New CDTESupport`. It tells the code model language of a document (VB, C# or C++ by
// the document's language) and whether that is one of those asked for, and a document's file type. The other members throw
// NotImplementedException.
using System;
using System.Windows.Forms;
using DraraRen;
using EnvDTE;

namespace DraraRenStandIn
{
    [System.Runtime.InteropServices.Guid("EC3287D9-CFEC-4E43-AB86-370004902214"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class CDTESupport : _CDTESupport
    {
        /// <summary>The code model language of the document, or "" when it isn't one of those asked for.</summary>
        public string DocumentLanguage(Document docX, ref EDocLanguage DocLanguage, ref bool ShowMsgBox)
        {
            string language;
            bool accepted;
            switch (docX == null ? "" : docX.Language)
            {
                case "Basic":
                    language = CodeModelLanguageConstants.vsCMLanguageVB;
                    accepted = DocLanguage == EDocLanguage.dlVb || DocLanguage == EDocLanguage.dlVbOrCsharp || DocLanguage == EDocLanguage.dlVBOrCsharpOrCpp;
                    break;
                case "CSharp":
                    language = CodeModelLanguageConstants.vsCMLanguageCSharp;
                    accepted = DocLanguage == EDocLanguage.dlCsharp || DocLanguage == EDocLanguage.dlVbOrCsharp || DocLanguage == EDocLanguage.dlVBOrCsharpOrCpp;
                    break;
                case "C/C++":
                    language = CodeModelLanguageConstants.vsCMLanguageVC;
                    accepted = DocLanguage == EDocLanguage.dlCpp || DocLanguage == EDocLanguage.dlVBOrCsharpOrCpp;
                    break;
                default:
                    language = "";
                    accepted = false;
                    break;
            }
            if (accepted)
                return language;
            if (ShowMsgBox)
                MessageBox.Show("This tool doesn't work on this kind of document.", "CodeSMART", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            return "";
        }

        public bool IsDocLangOK(ref Document oDocument, ref EDocLanguage DocLanguage, ref bool ShowMsgBox)
        {
            return DocumentLanguage(oDocument, ref DocLanguage, ref ShowMsgBox).Length > 0;
        }

        public EFileType FileType(Document doc)
        {
            switch (doc == null ? "" : doc.Language)
            {
                case "Basic": return EFileType.EFile_Basic;
                case "CSharp": return EFileType.EFile_CSharp;
                default: return EFileType.EFile_Unknown;
            }
        }

        bool DraraRen._CDTESupport.IsProjLangOK(ref EnvDTE.Project oProject, ref DraraRen.EDocLanguage DocLanguage, ref bool ShowMsgBox) { throw new NotImplementedException(); }
        string DraraRen._CDTESupport.LangLineCommentPrefix(ref EnvDTE.Document oDocument) { throw new NotImplementedException(); }
        DraraRen.MemberInfo DraraRen._CDTESupport.GetMemberInfo(ref EnvDTE.TextDocument tdX, ref EnvDTE.EditPoint epX) { throw new NotImplementedException(); }
        DraraRen.MemberInfo DraraRen._CDTESupport.GetCurrentMemberInfo(ref EnvDTE80.DTE2 dteX) { throw new NotImplementedException(); }
        DraraRen.ClassInfo DraraRen._CDTESupport.GetCurrentClassInfo(ref EnvDTE80.DTE2 dteX) { throw new NotImplementedException(); }
        DraraRen.ClassInfo DraraRen._CDTESupport.GetClassInfo(ref EnvDTE.TextDocument tdX, ref EnvDTE.EditPoint epX) { throw new NotImplementedException(); }
        int DraraRen._CDTESupport.MemberCount(int Scope, ref EnvDTE80.DTE2 dteX) { throw new NotImplementedException(); }
    }
}
