// Stand-in for the support library's global object (DraraRen.CSuppGlobalClass), which can't be had; ComStandIns
// (stubs/ole32) creates it for `new CSuppGlobalClass()`. It answers the add-in's folders: MyCsDocsFolder (the
// add-in's folder in the user's documents) and AppDataFolder (its folder in the user's application data), each
// with the trailing backslash its callers join file names to; ProcessError appends the error to Errors.log in the
// first and shows it in a message box unless bNoMsgBox is set; the code element at a point of a document (CEFP, from
// the document's code model), whether a document may be changed and a project item's name for the status bar. The
// other members throw NotImplementedException.
using System;
using System.IO;
using System.Runtime.InteropServices;

namespace DraraRenStandIn
{
    [Guid("C99D1520-536A-45CC-BFE5-68676BF5C40B"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CSuppGlobal : DraraRen.CSuppGlobal
    {
        private const string Folder = "CodeSMART 10";

        // The code element kinds at each depth: CEFP gives the innermost element at the point that is no deeper than
        // the depth asked for.
        private static readonly Tuple<DraraRen.CEFP_MaxDepth, EnvDTE.vsCMElement>[] Scopes =
        {
            Tuple.Create(DraraRen.CEFP_MaxDepth.depthFields, EnvDTE.vsCMElement.vsCMElementVariable),
            Tuple.Create(DraraRen.CEFP_MaxDepth.depthMethods, EnvDTE.vsCMElement.vsCMElementFunction),
            Tuple.Create(DraraRen.CEFP_MaxDepth.depthMethods, EnvDTE.vsCMElement.vsCMElementProperty),
            Tuple.Create(DraraRen.CEFP_MaxDepth.depthTypes, EnvDTE.vsCMElement.vsCMElementEnum),
            Tuple.Create(DraraRen.CEFP_MaxDepth.depthTypes, EnvDTE.vsCMElement.vsCMElementStruct),
            Tuple.Create(DraraRen.CEFP_MaxDepth.depthTypes, EnvDTE.vsCMElement.vsCMElementInterface),
            Tuple.Create(DraraRen.CEFP_MaxDepth.depthTypes, EnvDTE.vsCMElement.vsCMElementModule),
            Tuple.Create(DraraRen.CEFP_MaxDepth.depthClasses, EnvDTE.vsCMElement.vsCMElementClass),
            Tuple.Create(DraraRen.CEFP_MaxDepth.depthNamespaces, EnvDTE.vsCMElement.vsCMElementNamespace),
        };

        /// <summary>The code element at the point (the document's caret when none is given).</summary>
        public EnvDTE.CodeElement CEFP(ref EnvDTE.Document docX, ref EnvDTE.TextPoint tpX, ref DraraRen.CEFP_MaxDepth MaxDepth)
        {
            EnvDTE.TextPoint point = tpX ?? ((EnvDTE.TextDocument)docX.Object("TextDocument")).Selection.ActivePoint;
            EnvDTE.CodeElement innermost = null;
            foreach (var scope in Scopes)
            {
                if (scope.Item1 > MaxDepth)
                    continue;
                EnvDTE.CodeElement element = null;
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

        private static bool Contains(EnvDTE.CodeElement outer, EnvDTE.CodeElement inner)
        {
            return inner.StartPoint.AbsoluteCharOffset >= outer.StartPoint.AbsoluteCharOffset && inner.EndPoint.AbsoluteCharOffset <= outer.EndPoint.AbsoluteCharOffset;
        }

        /// <summary>The item's name as the status bar and the output pane show it: its project's name and its own.</summary>
        public string GetStatusName(ref EnvDTE.ProjectItem piX)
        {
            return piX.ContainingProject.Name + "\\" + piX.Name;
        }

        /// <summary>Whether the document may be changed: it isn't read-only (there is no source control here).</summary>
        public bool InsureDocumentIsModifiable(EnvDTE80.DTE2 DTEObject, EnvDTE.Document docX)
        {
            return !docX.ReadOnly;
        }

        string DraraRen._CSuppGlobal.MyCsDocsFolder
        {
            get { return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), Folder) + "\\"; }
        }

        string DraraRen._CSuppGlobal.AppDataFolder
        {
            get { return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Folder) + "\\"; }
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
        bool DraraRen._CSuppGlobal.CanModifySingleDocument(ref EnvDTE.Document docX, ref bool DisplayMessage) { throw new NotImplementedException(); }
        void DraraRen._CSuppGlobal.DebugLog(ref string EventDescription) { throw new NotImplementedException(); }
        string DraraRen._CSuppGlobal.DoHL(ref string Text) { throw new NotImplementedException(); }
        void DraraRen._CSuppGlobal.DrawGrip(ref int ClientHwnd, ref int ClientHDC) { throw new NotImplementedException(); }
        int DraraRen._CSuppGlobal.EstimateProjectItems(ref EnvDTE.ProjectItems piXs) { throw new NotImplementedException(); }
        int DraraRen._CSuppGlobal.EstimateSolutionItems(ref EnvDTE80.DTE2 DTEObject) { throw new NotImplementedException(); }
        void DraraRen._CSuppGlobal.FillScopeCombo(ref object ComboBoxObject, ref EnvDTE80.DTE2 DTEObject, ref bool AllOpenDocuments, ref bool FilterByActiveProjectLang, ref bool CurrentMember, ref bool CurrentClass) { throw new NotImplementedException(); }
        DraraRen.ScopeCombo DraraRen._CSuppGlobal.GetScopeFromCombo(ref object ComboBoxObject) { throw new NotImplementedException(); }
        void DraraRen._CSuppGlobal.InitHtmlHelp() { throw new NotImplementedException(); }
        void DraraRen._CSuppGlobal.InitSuppLibrary(ref DraraRen.CAppSettings AppSettings_HKCU) { throw new NotImplementedException(); }
        bool DraraRen._CSuppGlobal.InsureFileIsModifiable(ref EnvDTE80.DTE2 DTEObject, ref string FileName) { throw new NotImplementedException(); }
        bool DraraRen._CSuppGlobal.IsGrayColor() { throw new NotImplementedException(); }
        bool DraraRen._CSuppGlobal.IsInClass(ref EnvDTE.Document docX, ref EnvDTE.VirtualPoint vpX) { throw new NotImplementedException(); }
        bool DraraRen._CSuppGlobal.IsInInterface(ref EnvDTE.Document docX, ref EnvDTE.VirtualPoint vpX) { throw new NotImplementedException(); }
        bool DraraRen._CSuppGlobal.IsInMethod(ref EnvDTE.Document docX, ref EnvDTE.VirtualPoint vpX) { throw new NotImplementedException(); }
        bool DraraRen._CSuppGlobal.IsInNamespace(ref EnvDTE.Document docX, ref EnvDTE.VirtualPoint vpX) { throw new NotImplementedException(); }
        bool DraraRen._CSuppGlobal.IsInType(ref EnvDTE.Document docX, ref EnvDTE.VirtualPoint vpX) { throw new NotImplementedException(); }
        /// <summary>
        /// Appends the error to Errors.log in MyCsDocsFolder and shows it unless bNoMsgBox is set.
        /// </summary>
        void DraraRen._CSuppGlobal.ProcessError(ref string sErrDesc, ref string sLocation, ref int iLine, ref bool bNoMsgBox)
        {
            string folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), Folder);
            string text = sErrDesc + (!string.IsNullOrEmpty(sLocation) ? Environment.NewLine + "Location: " + sLocation + (iLine > 0 ? ", line " + iLine : "") : "");
            Directory.CreateDirectory(folder);
            File.AppendAllText(Path.Combine(folder, "Errors.log"), DateTime.Now.ToString("s") + " " + text + Environment.NewLine);
            if (!bNoMsgBox)
                System.Windows.Forms.MessageBox.Show(text, "CodeSMART", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
        }
        void DraraRen._CSuppGlobal.SetWindowOntop(ref int hWindow) { throw new NotImplementedException(); }
        void DraraRen._CSuppGlobal.ShutdownHtmlHelp() { throw new NotImplementedException(); }
        EnvDTE.CodeElement DraraRen._CSuppGlobal.CEFP_FirstBelow(ref EnvDTE.Document docX, ref bool IsEnclosing_Out, ref EnvDTE.TextPoint tpX, ref DraraRen.CEFP_MaxDepth MaxDepth) { throw new NotImplementedException(); }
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
