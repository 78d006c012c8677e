// Stand-in for the product's support library COM component (DraraRen's CSuppGlobalClass and CDTESupportClass), which
// can't be had; ComStandIns (stubs/ole32) creates it for `New CSuppGlobal` and `New CDTESupport`. It answers over the
// IDE it is handed: the code element at a point (CEFP, from the document's code model), whether a document may be
// changed, the language and file type of a document, the add-in's folders (MyCsDocsFolder in the user's documents,
// AppDataFolder in the user's application data, each with the trailing backslash its callers join file names to);
// errors are reported on the error output and in Errors.log in MyCsDocsFolder (and in a message box unless asked
// not to); the unregistered version's warning is a message box. Its help viewer (htmlhelp, CHtmlHelp.cs) names the topic asked. The members that no job calls throw NotImplementedException.
using System;
using System.Linq;
using System.Windows.Forms;
using DraraRen;
using EnvDTE;

namespace DraraRenStandIn
{
    [System.Runtime.InteropServices.Guid("C99D1520-536A-45CC-BFE5-68676BF5C40B"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class CSuppGlobal : DraraRen.CSuppGlobal
    {
        private const string Folder = "CodeSMART 10";

        // The code element kinds at each depth, deepest first: CEFP gives the innermost element at the point
        // that is no deeper than the depth asked for.
        private static readonly Tuple<CEFP_MaxDepth, vsCMElement>[] Scopes =
        {
            Tuple.Create(CEFP_MaxDepth.depthFields, vsCMElement.vsCMElementVariable),
            Tuple.Create(CEFP_MaxDepth.depthMethods, vsCMElement.vsCMElementFunction),
            Tuple.Create(CEFP_MaxDepth.depthMethods, vsCMElement.vsCMElementProperty),
            Tuple.Create(CEFP_MaxDepth.depthMethods, vsCMElement.vsCMElementEvent),
            Tuple.Create(CEFP_MaxDepth.depthTypes, vsCMElement.vsCMElementDelegate),
            Tuple.Create(CEFP_MaxDepth.depthTypes, vsCMElement.vsCMElementEnum),
            Tuple.Create(CEFP_MaxDepth.depthTypes, vsCMElement.vsCMElementStruct),
            Tuple.Create(CEFP_MaxDepth.depthTypes, vsCMElement.vsCMElementInterface),
            Tuple.Create(CEFP_MaxDepth.depthTypes, vsCMElement.vsCMElementModule),
            Tuple.Create(CEFP_MaxDepth.depthClasses, vsCMElement.vsCMElementClass),
            Tuple.Create(CEFP_MaxDepth.depthNamespaces, vsCMElement.vsCMElementNamespace),
        };

        private readonly CHtmlHelp help = new CHtmlHelp();

        public void InitHtmlHelp()
        {
        }

        public void ShutdownHtmlHelp()
        {
        }

        /// <summary>The code element at the point (the document's caret when none is given).</summary>
        public CodeElement CEFP(ref Document docX, ref TextPoint tpX, ref CEFP_MaxDepth MaxDepth)
        {
            TextPoint point = tpX ?? ((TextDocument)docX.Object("TextDocument")).Selection.ActivePoint;
            CodeElement innermost = null;
            foreach (var scope in Scopes)
            {
                if (scope.Item1 > MaxDepth)
                    continue;
                CodeElement element = null;
                try
                {
                    element = point.get_CodeElement(scope.Item2);
                }
                catch (Exception)
                {
                }
                if (element != null && (innermost == null || Contains(innermost, element)))
                    innermost = element;
            }
            return innermost;
        }

        private static bool Contains(CodeElement outer, CodeElement inner)
        {
            return inner.StartPoint.AbsoluteCharOffset >= outer.StartPoint.AbsoluteCharOffset && inner.EndPoint.AbsoluteCharOffset <= outer.EndPoint.AbsoluteCharOffset;
        }

        public bool CanModifySingleDocument(ref Document docX, ref bool DisplayMessage)
        {
            if (!docX.ReadOnly)
                return true;
            if (DisplayMessage)
                MessageBox.Show("The document " + docX.Name + " is read-only.", "CodeSMART", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            return false;
        }

        /// <summary>
        /// The first element, no deeper than the depth asked for, that starts on the point's line or below it, among
        /// those that the innermost element holding the point holds (the file's elements at the top); where none
        /// does, the element that holds the point, which IsEnclosing_Out then says.
        /// </summary>
        public CodeElement CEFP_FirstBelow(ref Document docX, ref bool IsEnclosing_Out, ref TextPoint tpX, ref CEFP_MaxDepth MaxDepth)
        {
            TextPoint point = tpX ?? ((TextDocument)docX.Object("TextDocument")).Selection.ActivePoint;
            CodeElements elements = docX.ProjectItem.FileCodeModel.CodeElements;
            CodeElement holder = null;
            while (elements != null)
            {
                CodeElement inside = null;
                foreach (CodeElement element in elements)
                {
                    CEFP_MaxDepth depth = MaxDepth;
                    if (!Scopes.Any(s => s.Item2 == element.Kind && s.Item1 <= depth))
                        continue;
                    if (element.StartPoint.Line >= point.Line)
                    {
                        IsEnclosing_Out = false;
                        return element;
                    }
                    if (element.EndPoint.AbsoluteCharOffset >= point.AbsoluteCharOffset)
                    {
                        inside = element;
                        break;
                    }
                }
                holder = inside ?? holder;
                elements = inside?.Children;
            }
            IsEnclosing_Out = holder != null;
            return holder;
        }

        /// <summary>A document may be changed when it isn't read-only (the stand-in IDE has no source control to ask).</summary>
        public bool InsureDocumentIsModifiable(EnvDTE80.DTE2 DTEObject, Document docX)
        {
            return !docX.ReadOnly;
        }

        public string STANDARD_SCC_MESSAGE
        {
            get { return "The document can't be changed: it is read-only, or under source control and not checked out."; }
        }

        /// <summary>The item's name as the status bar and the output pane show it: its project's name and its own.</summary>
        public string GetStatusName(ref ProjectItem piX)
        {
            return piX.ContainingProject.Name + "\\" + piX.Name;
        }

        /// <summary>Appends the error to Errors.log in MyCsDocsFolder and shows it unless bNoMsgBox is set.</summary>
        public void ProcessError(ref string sErrDesc, ref string sLocation, ref int iLine, ref bool bNoMsgBox)
        {
            Console.Error.WriteLine(sErrDesc + (string.IsNullOrEmpty(sLocation) ? "" : " (" + sLocation + ", " + iLine + ")"));
            string folder = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), Folder);
            string text = sErrDesc + (!string.IsNullOrEmpty(sLocation) ? Environment.NewLine + "Location: " + sLocation + (iLine > 0 ? ", line " + iLine : "") : "");
            System.IO.Directory.CreateDirectory(folder);
            System.IO.File.AppendAllText(System.IO.Path.Combine(folder, "Errors.log"), DateTime.Now.ToString("s") + " " + text + Environment.NewLine);
            if (!bNoMsgBox)
                MessageBox.Show(text, "CodeSMART", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        string DraraRen._CSuppGlobal.MyCsDocsFolder
        {
            get { return System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), Folder) + "\\"; }
        }

        string DraraRen._CSuppGlobal.AppDataFolder
        {
            get { return System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Folder) + "\\"; }
        }

        DraraRen.CHtmlHelp DraraRen._CSuppGlobal.htmlhelp { get { return help; } }
        AxVisualLogger.VisualLogger DraraRen._CSuppGlobal.VLogger { get { throw new NotImplementedException(); } }
        int DraraRen._CSuppGlobal.hMainWnd { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        string DraraRen._CSuppGlobal.FileVersion { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        string DraraRen._CSuppGlobal.VSVersion { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        string DraraRen._CSuppGlobal.VSEdition { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        short DraraRen._CSuppGlobal.CreatePath(string completeDirectory) { throw new NotImplementedException(); }
        bool DraraRen._CSuppGlobal.AreGraphicsVisible() { throw new NotImplementedException(); }
        void DraraRen._CSuppGlobal.DebugLog(ref string EventDescription) { throw new NotImplementedException(); }
        string DraraRen._CSuppGlobal.DoHL(ref string Text) { throw new NotImplementedException(); }
        void DraraRen._CSuppGlobal.DrawGrip(ref int ClientHwnd, ref int ClientHDC) { throw new NotImplementedException(); }
        int DraraRen._CSuppGlobal.EstimateProjectItems(ref EnvDTE.ProjectItems piXs) { throw new NotImplementedException(); }
        int DraraRen._CSuppGlobal.EstimateSolutionItems(ref EnvDTE80.DTE2 DTEObject) { throw new NotImplementedException(); }
        void DraraRen._CSuppGlobal.FillScopeCombo(ref object ComboBoxObject, ref EnvDTE80.DTE2 DTEObject, ref bool AllOpenDocuments, ref bool FilterByActiveProjectLang, ref bool CurrentMember, ref bool CurrentClass) { throw new NotImplementedException(); }
        DraraRen.ScopeCombo DraraRen._CSuppGlobal.GetScopeFromCombo(ref object ComboBoxObject) { throw new NotImplementedException(); }
        void DraraRen._CSuppGlobal.InitSuppLibrary(ref DraraRen.CAppSettings AppSettings_HKCU) { throw new NotImplementedException(); }
        bool DraraRen._CSuppGlobal.InsureFileIsModifiable(ref EnvDTE80.DTE2 DTEObject, ref string FileName) { throw new NotImplementedException(); }
        bool DraraRen._CSuppGlobal.IsGrayColor() { throw new NotImplementedException(); }
        bool DraraRen._CSuppGlobal.IsInClass(ref EnvDTE.Document docX, ref EnvDTE.VirtualPoint vpX) { throw new NotImplementedException(); }
        bool DraraRen._CSuppGlobal.IsInInterface(ref EnvDTE.Document docX, ref EnvDTE.VirtualPoint vpX) { throw new NotImplementedException(); }
        bool DraraRen._CSuppGlobal.IsInMethod(ref EnvDTE.Document docX, ref EnvDTE.VirtualPoint vpX) { throw new NotImplementedException(); }
        bool DraraRen._CSuppGlobal.IsInNamespace(ref EnvDTE.Document docX, ref EnvDTE.VirtualPoint vpX) { throw new NotImplementedException(); }
        bool DraraRen._CSuppGlobal.IsInType(ref EnvDTE.Document docX, ref EnvDTE.VirtualPoint vpX) { throw new NotImplementedException(); }
        void DraraRen._CSuppGlobal.SetWindowOntop(ref int hWindow) { throw new NotImplementedException(); }
        string DraraRen._CSuppGlobal.GetGridVisibleColumns(ref object oGrid) { throw new NotImplementedException(); }
        short DraraRen._CSuppGlobal.GetStdAsciiCode(ref short HookedKeyCode) { throw new NotImplementedException(); }
        void DraraRen._CSuppGlobal.ShowWarningT(ref string DetailText, ref short T) { throw new NotImplementedException(); }
        /// <summary>The product isn't registered: the warning that the feature is not available.</summary>
        void DraraRen._CSuppGlobal.ShowWarning(ref string DetailText)
        {
            MessageBox.Show(("This feature is not available in the unregistered version. " + DetailText).Trim(), "CodeSMART", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }
        bool DraraRen._CSuppGlobal.IsPosInString(ref string Line, ref int pos) { throw new NotImplementedException(); }
        bool DraraRen._CSuppGlobal.IsEPInString(ref EnvDTE.EditPoint epX) { throw new NotImplementedException(); }
        short DraraRen._CSuppGlobal.StrCount(ref string Line, ref string substring) { throw new NotImplementedException(); }
        bool DraraRen._CSuppGlobal.IsEPInComment(ref EnvDTE.EditPoint epX, string Language) { throw new NotImplementedException(); }
        bool DraraRen._CSuppGlobal.IsPosInInlineComment(string Line, int pos, string CommentPrefix) { throw new NotImplementedException(); }
        bool DraraRen._CSuppGlobal.IsEPInBlockComment(EnvDTE.EditPoint epX) { throw new NotImplementedException(); }
        bool DraraRen._CSuppGlobal.IsVS11(ref EnvDTE.DTE DTEObject) { throw new NotImplementedException(); }
        void DraraRen._CSuppGlobal.UpdateGridVisuals(ref object grid) { throw new NotImplementedException(); }
        void DraraRen._CSuppGlobal.UpdateXtremeCommandbarVisuals(ref object xcbr) { throw new NotImplementedException(); }
        void DraraRen._CSuppGlobal.UpdateFormVisuals(ref object f, ref string exceptions) { throw new NotImplementedException(); }
    }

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
