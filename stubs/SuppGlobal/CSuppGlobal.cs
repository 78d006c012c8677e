// Stand-in for the support library's global object (SolvaRen.CSuppGlobalClass) of the VS 2003 edition, which can't
// be had; ComStandIns (stubs/ole32) creates it for `New SolvaRen.CSuppGlobal`. Only the members that the jobs call do
// work: MyCsDocsFolder (the user's CodeSMART documents folder, which holds the Databases folder), AppDataFolder (the
// user's CodeSMART application data folder), ProcessError (writes the error to Errors.log in the documents folder and
// shows it in a message box unless bNoMsgBox is set), ShowWarning (the evaluation version's warning in a message box), and the code element at or first below a point and whether a document
// may be changed, handed on to the 2K5 support library's stand-in (the help viewer isn't rebuilt: InitHtmlHelp has nothing
// to prepare, and htmlhelp, CHtmlHelp.cs, names the topic asked). The rest of the COM interface throws NotImplementedException: a class can't implement an interface in
// part.
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using EnvDTE;
using SolvaRen;

namespace SuppGlobalStandIn
{
    [Guid("372842B7-9AD7-4923-8A55-3E1825426EF8"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CSuppGlobal : _CSuppGlobal
    {
        private readonly SuppLibrary2K5StandIn.CSuppGlobal support = new SuppLibrary2K5StandIn.CSuppGlobal();

        public bool CanModifySingleDocument(ref Document docX, ref bool DisplayMessage) => support.CanModifySingleDocument(ref docX, ref DisplayMessage);
        public bool InsureDocumentIsModifiable(DTE DTEObject, Document docX) => support.InsureDocumentIsModifiable(DTEObject, docX);
        public void InitHtmlHelp()
        {
        }

        public CodeElement CEFP(ref Document docX, ref TextPoint tpX, ref CEFP_MaxDepth MaxDepth)
        {
            CyvaTor.CEFP_MaxDepth depth = (CyvaTor.CEFP_MaxDepth)MaxDepth;
            return support.CEFP(ref docX, ref tpX, ref depth);
        }

        public string MyCsDocsFolder
        {
            get { return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "CodeSMART") + Path.DirectorySeparatorChar; }
        }

        public string AppDataFolder
        {
            get { return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "CodeSMART") + Path.DirectorySeparatorChar; }
        }

        public void ProcessError(ref string sErrDesc, ref string sLocation, ref int iLine, ref bool bNoMsgBox)
        {
            string text = sErrDesc + (!string.IsNullOrEmpty(sLocation) ? Environment.NewLine + "Location: " + sLocation + (iLine > 0 ? ", line " + iLine : "") : "");
            Directory.CreateDirectory(MyCsDocsFolder);
            File.AppendAllText(MyCsDocsFolder + "Errors.log", DateTime.Now.ToString("s") + " " + text + Environment.NewLine);
            if (!bNoMsgBox)
                MessageBox.Show(text, "CodeSMART", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        /// <summary>The evaluation version's warning, with the caller's detail under it.</summary>
        public void ShowWarning(ref string DetailText)
        {
            MessageBox.Show("This feature is not available in the evaluation version." + (string.IsNullOrEmpty(DetailText) ? "" : Environment.NewLine + DetailText), "CodeSMART", MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }

        short _CSuppGlobal.CreatePath(string completeDirectory) => throw new NotImplementedException();
        bool _CSuppGlobal.AreGraphicsVisible() => throw new NotImplementedException();
        /// <summary>The first code element on or below the point's line, else the enclosing one (as the 2K5 stand-in).</summary>
        public CodeElement CEFP_FirstBelow(ref Document docX, ref bool IsEnclosing_Out, ref TextPoint tpX, ref CEFP_MaxDepth MaxDepth)
        {
            var depth = (CyvaTor.CEFP_MaxDepth)MaxDepth;
            return new SuppLibrary2K5StandIn.CSuppGlobal().CEFP_FirstBelow(ref docX, ref IsEnclosing_Out, ref tpX, ref depth);
        }

        void _CSuppGlobal.DebugLog(ref string EventDescription) => throw new NotImplementedException();
        string _CSuppGlobal.DoHL(ref string Text) => throw new NotImplementedException();
        void _CSuppGlobal.DrawGrip(ref int ClientHwnd, ref int ClientHDC) => throw new NotImplementedException();
        int _CSuppGlobal.EstimateProjectItems(ref ProjectItems piXs) => throw new NotImplementedException();
        int _CSuppGlobal.EstimateSolutionItems(ref DTE DTEObject) => throw new NotImplementedException();
        void _CSuppGlobal.FillScopeCombo(ref object ComboBoxObject, ref DTE DTEObject, ref bool AllOpenDocuments, ref bool FilterByActiveProjectLang, ref bool CurrentMember, ref bool CurrentClass) => throw new NotImplementedException();
        ScopeCombo _CSuppGlobal.GetScopeFromCombo(ref object ComboBoxObject) => throw new NotImplementedException();
        int _CSuppGlobal.get_hMainWnd() => throw new NotImplementedException();
        void _CSuppGlobal.set_hMainWnd(ref int p0) => throw new NotImplementedException();
        void _CSuppGlobal.set_FileVersion(ref string p0) => throw new NotImplementedException();
        void _CSuppGlobal.InitSuppLibrary(ref CAppSettings AppSettings_HKCU) => throw new NotImplementedException();
        bool _CSuppGlobal.InsureFileIsModifiable(ref DTE DTEObject, ref string FileName) => throw new NotImplementedException();
        bool _CSuppGlobal.IsGrayColor() => throw new NotImplementedException();
        bool _CSuppGlobal.IsInClass(ref Document docX, ref VirtualPoint vpX) => throw new NotImplementedException();
        bool _CSuppGlobal.IsInInterface(ref Document docX, ref VirtualPoint vpX) => throw new NotImplementedException();
        bool _CSuppGlobal.IsInMethod(ref Document docX, ref VirtualPoint vpX) => throw new NotImplementedException();
        bool _CSuppGlobal.IsInNamespace(ref Document docX, ref VirtualPoint vpX) => throw new NotImplementedException();
        bool _CSuppGlobal.IsInType(ref Document docX, ref VirtualPoint vpX) => throw new NotImplementedException();
        void _CSuppGlobal.SetWindowOntop(ref int hWindow) => throw new NotImplementedException();
        void _CSuppGlobal.ShutdownHtmlHelp() => throw new NotImplementedException();
        string _CSuppGlobal.GetStatusName(ref ProjectItem piX) => throw new NotImplementedException();
        string _CSuppGlobal.GetGridVisibleColumns(ref object oGrid) => throw new NotImplementedException();
        short _CSuppGlobal.GetStdAsciiCode(ref short HookedKeyCode) => throw new NotImplementedException();
        void _CSuppGlobal.ShowWarningT(ref string DetailText, ref short T) => throw new NotImplementedException();
        string _CSuppGlobal.get_FileVersion() => throw new NotImplementedException();
        string _CSuppGlobal.get_VSVersion() => throw new NotImplementedException();
        void _CSuppGlobal.set_VSVersion(ref string p0) => throw new NotImplementedException();
        string _CSuppGlobal.get_VSEdition() => throw new NotImplementedException();
        void _CSuppGlobal.set_VSEdition(ref string p0) => throw new NotImplementedException();
        SolvaRen.CHtmlHelp _CSuppGlobal.htmlhelp { get; } = new CHtmlHelp();
        AxVisualLogger.VisualLogger _CSuppGlobal.VLogger => throw new NotImplementedException();
        string _CSuppGlobal.STANDARD_SCC_MESSAGE => throw new NotImplementedException();
    }
}
