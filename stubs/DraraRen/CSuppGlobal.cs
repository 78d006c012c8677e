// Stand-in for the support library's global object (DraraRen.CSuppGlobalClass), which can't be had; ComStandIns
// (stubs/ole32) creates it for `new CSuppGlobalClass()`. It answers the add-in's folders: MyCsDocsFolder (the
// add-in's folder in the user's documents) and AppDataFolder (its folder in the user's application data), each
// with the trailing backslash its callers join file names to; and over the IDE it is handed: the code element at a
// point (CEFP, from the document's code model) and whether a document may be changed. Errors are reported on the
// error output (and in a message box unless asked not to). It has no help system. The other members throw
// NotImplementedException.
using System;
using System.IO;
using System.Runtime.InteropServices;
using EnvDTE;
using DraraRen;
using System.Windows.Forms;

namespace DraraRenStandIn
{
    [Guid("C99D1520-536A-45CC-BFE5-68676BF5C40B"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CSuppGlobal : DraraRen.CSuppGlobal
    {
        private const string Folder = "CodeSMART 10";

        string DraraRen._CSuppGlobal.MyCsDocsFolder
        {
            get { return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), Folder) + "\\"; }
        }

        string DraraRen._CSuppGlobal.AppDataFolder
        {
            get { return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Folder) + "\\"; }
        }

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

        /// <summary>No source control stands here to check the file out: a document may be changed unless it is read-only.</summary>
        public bool InsureDocumentIsModifiable(EnvDTE80.DTE2 DTEObject, Document docX)
        {
            return !docX.ReadOnly;
        }

        public void ProcessError(ref string sErrDesc, ref string sLocation, ref int iLine, ref bool bNoMsgBox)
        {
            Console.Error.WriteLine(sErrDesc + (string.IsNullOrEmpty(sLocation) ? "" : " (" + sLocation + ", " + iLine + ")"));
            if (!bNoMsgBox)
                MessageBox.Show(sErrDesc, "CodeSMART", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        DraraRen.CHtmlHelp DraraRen._CSuppGlobal.htmlhelp { get { throw new NotImplementedException(); } }
        AxVisualLogger.VisualLogger DraraRen._CSuppGlobal.VLogger { get { throw new NotImplementedException(); } }
        string DraraRen._CSuppGlobal.STANDARD_SCC_MESSAGE { get { throw new NotImplementedException(); } }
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
        EnvDTE.CodeElement DraraRen._CSuppGlobal.CEFP_FirstBelow(ref EnvDTE.Document docX, ref bool IsEnclosing_Out, ref EnvDTE.TextPoint tpX, ref DraraRen.CEFP_MaxDepth MaxDepth) { throw new NotImplementedException(); }
        string DraraRen._CSuppGlobal.GetStatusName(ref EnvDTE.ProjectItem piX) { throw new NotImplementedException(); }
        string DraraRen._CSuppGlobal.GetGridVisibleColumns(ref object oGrid) { throw new NotImplementedException(); }
        short DraraRen._CSuppGlobal.GetStdAsciiCode(ref short HookedKeyCode) { throw new NotImplementedException(); }
        void DraraRen._CSuppGlobal.ShowWarningT(ref string DetailText, ref short T) { throw new NotImplementedException(); }
        void DraraRen._CSuppGlobal.ShowWarning(ref string DetailText) { throw new NotImplementedException(); }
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
}
