/*
 * Connects the add-in to a COM code-analysis component and a COM grammar parser. CodeAnalyzer
 * builds five marker engines when it is constructed. It creates the COM result window on first
 * need, through DoAnalysis, ShowResults or ShowOptionDialog, and hooks that window's popup,
 * operation and browse events until Shutdown detaches them. An analysis run parses the chosen
 * scope and pushes every problem the parser reports into the COM grid. Grammar is a static facade
 * over one COM grammar object that walks a parse tree by integer node ids, with 0 meaning no node.
 * Grammar needs Init and then SetGrammarFile before any parse or search.
 */
#region Using directives

using System;
using EnvDTE;
using System.Collections.Generic;

#endregion

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
    #region Classes

    #region SelectInCodeArgs

    /// <summary>
    /// Event data raised when a problem location has been opened in the editor; it carries the line
    /// the caret was moved to.
    /// </summary>
    public class SelectInCodeArgs : System.EventArgs
    {
        /// <summary>
        /// One-based editor line that BrowseInCode passed to MoveToLineAndOffset.
        /// </summary>
        public readonly int line;

        public SelectInCodeArgs(int line)
        {
            this.line = line;
        }
    }

    #endregion

    #region CodeAnalyzer

    public partial class CodeAnalyzer
    {
        #region Private Members

        /// <summary>
        /// Five marker engines, one per problem category, each set up in the constructor with its
        /// own marker type. They are passed by ref into the COM analyzer's Init in CreateWindow, so
        /// they must exist before the window is created.
        /// </summary>
        private SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine markerServerCodeComplexity;
        private SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine markerServerCodingStandards;
        private SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine markerServerDeadCode;
        private SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine markerServerPotentialProblems;
        private SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine markerServerSpeedOptimization;
        /// <summary>
        /// Text-document helper given to each marker engine's Init; this class only stores it.
        /// </summary>
        private SyvoRix.CodeSMART2008_2K5.CvaServer.TextDocumentAssist _textDocumentAssist;

        /// <summary>
        /// Add-in, settings stores and DAO workspace captured in the constructor and forwarded to
        /// the COM analyzer when CreateWindow runs.
        /// </summary>
        private AddIn m_addin;
        private CyvaTor.CAppSettings m_appHKCU;
        private CyvaTor.CAppSettings m_appHKLM;
        private DAO.Workspace m_workspace;

        /// <summary>
        /// COM analyzer that owns the result grid. It is null until CreateWindow succeeds and again
        /// after Shutdown, and IsCreated reports exactly this.
        /// </summary>
        private LordaRex.CCodeAnalyzer m_analyzerCOM;
        /// <summary>
        /// Grammar object created fresh for each analysis run in PerformAnalysis and shut down and
        /// cleared when the run ends.
        /// </summary>
        private LordaRex.CGrammar m_grammar;
        /// <summary>
        /// Tool window returned by the COM analyzer. It stays null if creation failed or returned
        /// no window, and every window-facing member checks for that.
        /// </summary>
        private EnvDTE.Window m_windowProblems;

        #endregion

        #region Constructor

        /// <summary>
        /// Publishes the DTE and team database to the static Utils and DataUtils holders, which
        /// later code reads in place of these parameters. It then creates one marker engine per
        /// category. The COM analyzer itself is not created here.
        /// </summary>
        public CodeAnalyzer(DTE DteObject, AddIn AddinObject, CyvaTor.CAppSettings oAppHKCU, CyvaTor.CAppSettings oAppHKLM, DAO.Database dbTeam, DAO.Workspace oWorkspace, CvaServer.TextDocumentAssist oTextDocumentAssist)
        {
            Utils.DteMain = DteObject;
            Utils.DBTeam = dbTeam;
            DataUtils.DteMain = DteObject;
            m_addin = AddinObject;
            m_appHKCU = oAppHKCU;
            m_appHKLM = oAppHKLM;
            m_workspace = oWorkspace;

            _textDocumentAssist = oTextDocumentAssist;

            // Each engine is initialised with the same DTE and text-document helper and differs
            // only in the marker type it draws.
            markerServerCodeComplexity = new MarkerServer.Engine();
            if (markerServerCodeComplexity != null)
                markerServerCodeComplexity.Init(DteObject, oTextDocumentAssist, MarkerServer.CsMarkerType.CsMarkerTypeCA_CodeComplexity);

            markerServerCodingStandards = new MarkerServer.Engine();
            if (markerServerCodingStandards != null)
                markerServerCodingStandards.Init(DteObject, oTextDocumentAssist, MarkerServer.CsMarkerType.CsMarkerTypeCA_CodingStandards);

            markerServerDeadCode = new MarkerServer.Engine();
            if (markerServerDeadCode != null)
                markerServerDeadCode.Init(DteObject, oTextDocumentAssist, MarkerServer.CsMarkerType.CsMarkerTypeCA_DeadCode);

            markerServerPotentialProblems = new MarkerServer.Engine();
            if (markerServerPotentialProblems != null)
                markerServerPotentialProblems.Init(DteObject, oTextDocumentAssist, MarkerServer.CsMarkerType.CsMarkerTypeCA_PotentialProblems);

            markerServerSpeedOptimization = new MarkerServer.Engine();
            if (markerServerSpeedOptimization != null)
                markerServerSpeedOptimization.Init(DteObject, oTextDocumentAssist, MarkerServer.CsMarkerType.CsMarkerTypeCA_SpeedOptimizations);
        }

        #endregion

        #region Clear, ResetHighlightSettings, ClearMarkers, MarkXXX

        /// <summary>
        /// Clears the cached refresh data first and then tells the COM grid to clear itself.
        /// </summary>
        public void Clear()
        {
            DataUtils.ClearRefreshData();
            m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.Clear));
        }

        /// <summary>
        /// Forwards the five per-category highlight switches to the COM analyzer. Nothing happens
        /// if the window has not been created yet.
        /// </summary>
        public void ResetHighlightSettings(bool bMarkersDeadCode, bool bMarkersCodeComplexity, bool bMarkersCodeOptimization, bool bMarkersCodingStandards, bool bMarkersPotentialProblems)
        {
            if (m_analyzerCOM != null)
                m_analyzerCOM.ResetHighlightSettings(ref bMarkersDeadCode, ref bMarkersCodeComplexity, ref bMarkersCodeOptimization, ref bMarkersCodingStandards, ref bMarkersPotentialProblems);
        }

        /// <summary>
        /// Removes this analyzer's markers from one document. The document is passed by ref because
        /// the COM method takes it that way. Nothing happens before the window exists.
        /// </summary>
        public void ClearMarkers(ref EnvDTE.TextDocument tdX)
        {
            if (m_analyzerCOM != null)
                m_analyzerCOM.ClearMarkers(ref tdX);
        }

        public void MarkAllActiveTextDocument()
        {
            if (m_analyzerCOM != null)
                m_analyzerCOM.MarkAllInActiveTextDocument();
        }

        public void MarkAllInTextDocument(EnvDTE.TextDocument tdX)
        {
            if (m_analyzerCOM != null)
                m_analyzerCOM.MarkAllInTextDocument(ref tdX);
        }

        #endregion

        #region HandleCommand

        /// <summary>
        /// Maps a command name from the result-pane menu to a numeric command for the COM grid. It
        /// returns true when the name was recognised and false for any other name, so callers can
        /// pass unknown names on to other handlers.
        /// </summary>
        public bool HandleCommand(string CmdName)
        {
            switch (CmdName)
            {
                case "CodeAnalyzer":
                    // A fresh run, not a refresh. DoAnalysis creates the window first if needed.
                    DoAnalysis(false);
                    break;
                case "ResultPane_BrowseInCode":
                    m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.BrowseInCode));
                    break;
                // The grid is cleared before the cached refresh data; Clear() does the same two
                // steps in the opposite order.
                case "ResultPane_Clear":
                    m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.Clear));
                    DataUtils.ClearRefreshData();
                    break;
                case "ResultPane_GroupBy":
                    m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.GroupBy));
                    break;
                case "ResultPane_GrouByBox":
                    m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.GroupByBox));
                    break;

                // The field tag is a one-letter prefix followed by a field number. A tag starting
                // with "C" maps to GroupByThisField (100) plus the number, and any other prefix
                // maps to RemoveGroup (200) plus the number. For example, "C3" gives 103 and "R2"
                // gives 202.
                case "ResultPane_GroupByField":
                    {
                        string tag = SyvoRix.CodeSMART2008_2K5.Globals.ResultPanes.GroupByFieldTag;
                        short iCmd;
                        if (tag.StartsWith("C"))
                            iCmd = Convert.ToInt16(ECommands.GroupByThisField);
                        else
                            iCmd = Convert.ToInt16(ECommands.RemoveGroup);
                        // Substring(1) must hold only a number, or Convert.ToInt16 throws; a tag
                        // of one character yields an empty string and also throws.
                        iCmd += Convert.ToInt16(tag.Substring(1));
                        m_analyzerCOM.ExecuteCommand(iCmd);
                    }
                    break;

                case "ResultPane_Hide":
                    m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.Hide));
                    break;
                // Loading a file replaces the grid contents, so the cached refresh data no longer
                // matches and is cleared.
                case "ResultPane_LoadFile":
                    m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.LoadFile));
                    DataUtils.ClearRefreshData();
                    break;
                case "ResultPane_Print":
                    m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.PrintPreview));
                    break;
                // Refresh does not reach the COM grid; it only shows the warning text through the
                // support component.
                case "ResultPane_Refresh":
                    {
                        CyvaTor.CSuppGlobal cs = new CyvaTor.CSuppGlobalClass();
                        string sMesaj = "The 'Refresh' function is not available in the evaluation version. Please re-execute the operation manually.";
                        cs.ShowWarning(ref sMesaj);
                    }
                    break;
                case "ResultPane_SaveFile":
                    m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.SaveFile));
                    break;
                case "ResultPane_ShowFields":
                    m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.ShowFileds));
                    break;
                case "ResultPane_SortBy":
                    m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.Sort));
                    break;
                default:
                    return false;
            }

            return true;
        }

        #endregion

        #region CreateWindow

        /// <summary>
        /// Creates the COM analyzer, hands it the stored settings, database and the five marker
        /// engines, attaches its events, and takes its tool window. emptyGrid is forwarded to the
        /// COM Init. Any failure is reported and leaves m_analyzerCOM in whatever state it reached,
        /// so callers check it for null afterwards.
        /// </summary>
        public void CreateWindow(bool emptyGrid)
        {
            // Runs the command-bar face copier before the COM objects are built; this class does
            // nothing else with it.
            SyvoRix.CodeSMART2008_2K5.Globals.CbrButtonInitializer.CommandbarFaceCopierEngine_Process();

            try
            {
                m_analyzerCOM = new LordaRex.CCodeAnalyzerClass();

                m_analyzerCOM.Init(Utils.DteMain, m_addin, m_appHKCU, m_appHKLM, m_workspace, Utils.DBTeam, emptyGrid, ref markerServerCodeComplexity, ref markerServerCodingStandards, ref markerServerDeadCode, ref markerServerPotentialProblems, ref markerServerSpeedOptimization);
                // Events are attached before WindowObject is read. If a later step throws, the
                // handlers are already attached, and Shutdown detaches them only when
                // m_analyzerCOM is not null.
                ConnectToCOMEvents();

                m_windowProblems = m_analyzerCOM.WindowObject();
                if (m_windowProblems != null)
                {
                    // A failure while setting the tab image is reported on its own and does not
                    // undo the created analyzer or window.
                    try
                    {
                        SyvoRix.CodeSMART2008_2K5.Globals.CbrButtonInitializer.SetWindowTabPicture(m_windowProblems, SyvoRix.CodeSMART2008_2K5.Globals.EResImage.eciCodeAnalyzer);
                    }
                    catch (Exception e)
                    {
                        SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while setting the 'Code Analyzer' tab image.", e);
                    }
                }
            }
            catch (Exception e)
            {
                SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while creating the 'Code Analyzer' objects.", e);
            }
        }

        #endregion

        #region BrowseInCode

        /// <summary>
        /// Opens the project item in a code view, moves the caret to the given line and column,
        /// scrolls that point to the top of the pane, and then raises SelectInCode. Any failure
        /// falls to the catch, which can only tell a missing item from a stale location.
        /// </summary>
        private void BrowseInCode(EnvDTE.ProjectItem oProjectItem, int iLine, int iCol)
        {
            try
            {
                EnvDTE.Window oWindow;
                oWindow = oProjectItem.Open("{7651A701-06E5-11D1-8EBD-00A0C90F26EA}");
                oWindow.Activate();

                EnvDTE.TextDocument oTextDocument = oWindow.Document.Object("TextDocument") as EnvDTE.TextDocument;
                EnvDTE.TextSelection oSelection = oTextDocument.Selection;
                // The final argument false moves the caret without extending the selection.
                oSelection.MoveToLineAndOffset(iLine, iCol, false);

                // vsPaneShowTop scrolls the pane so the target line appears at the top of the
                // view.
                oSelection.ActivePoint.TryToShow(EnvDTE.vsPaneShowHow.vsPaneShowTop, 0);

                // Raised only after the caret has moved, so listeners see the final position.
                OnSelectInCode(new SelectInCodeArgs(iLine));
            }
            catch
            {
                // A null item makes Open throw and lands here. Any other failure, such as a line
                // past the end of the file, is reported as a location that no longer exists.
                if (oProjectItem == null)
                    System.Windows.Forms.MessageBox.Show("The document code window could not be reached.", "CodeSMART",
                        System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                else
                    System.Windows.Forms.MessageBox.Show("The location in code does not exist anymore.", "CodeSMART",
                        System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// COM callback for a double-click or browse request in the grid; it goes through the same
        /// path as any other navigation.
        /// </summary>
        private void m_analyzerCOM_BrowseInCodeAsked(EnvDTE.ProjectItem oProjectItem, int iLine, int iCol)
        {
            BrowseInCode(oProjectItem, iLine, iCol);
        }

        #endregion

        #region m_analyzerCOM_MenuPopupAsked

        /// <summary>
        /// Refreshes which popup buttons are visible for the Code Analyzer pane and then shows the
        /// shared result-pane popup with the grid state the COM side reports. X and Y are not used;
        /// 0 is passed in their place.
        /// </summary>
        private void m_analyzerCOM_MenuPopupAsked(float X, float Y, bool Docked, bool GroupByBoxVisible, int RowCount, bool IsRowSelected, bool CanRefresh, string HitExtraInfo)
        {
            try
            {
                SyvoRix.CodeSMART2008_2K5.Globals.ResultPanes.SetNewButtonsVisibility(DataUtils.DteMain, m_addin, "CodeAnalyzer");
                SyvoRix.CodeSMART2008_2K5.Globals.ResultPanes.ShowPopup(DataUtils.DteMain, m_addin, 0, Docked, GroupByBoxVisible, RowCount, IsRowSelected, CanRefresh, HitExtraInfo);
            }
            catch (Exception e)
            {
                SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while opening the 'Result Pane' popup menu.", e);
            }
        }

        #endregion

        #region m_analyzerCOM_OperationAsked

        /// <summary>
        /// Handles operations started from inside the COM grid. Only NewSearch and Refresh are
        /// acted on; any other id is ignored.
        /// </summary>
        private void m_analyzerCOM_OperationAsked(short CommandID, string AdditionalData)
        {
            if (CommandID == Convert.ToInt16(ECommands.NewSearch))
            {
                // A new search needs an open project. Without one the request is dropped silently
                // and no warning is shown.
                if (!SyvoRix.CodeSMART2008_2K5.Globals.Utils.IsProjectOpen(DataUtils.DteMain, false))
                    return;
                DoAnalysis(false);
            }
            else if (CommandID == Convert.ToInt16(ECommands.Refresh))
            {
                // Shows the same warning as the menu's ResultPane_Refresh command.
                CyvaTor.CSuppGlobal cs = new CyvaTor.CSuppGlobalClass();
                string sMesaj = "The 'Refresh' function is not available in the evaluation version. Please re-execute the operation manually.";
                cs.ShowWarning(ref sMesaj);
            }
        }

        #endregion

        #region CloseWindow, ResetCaptions

        /// <summary>
        /// Closes the tool window, choosing to save on close, and then also marks it invisible.
        /// m_windowProblems is left set, so IsVisible may still query the closed window.
        /// </summary>
        public void CloseWindow()
        {
            if (m_windowProblems != null)
            {
                m_windowProblems.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes);
                m_windowProblems.Visible = false;
            }
        }

        public void ResetCaptions()
        {
            if (m_windowProblems != null)
                m_windowProblems.Caption = "Code Analyzer Problems - by CodeSMART";
        }

        #endregion

        #region Shutdown, ShowXXX

        /// <summary>
        /// Detaches events before shutting the COM object down, so no callback arrives while it
        /// tears down. The null assignment lets IsCreated report false and allows a later
        /// CreateWindow. The static DataUtils objects are released even when no window was ever
        /// created.
        /// </summary>
        public void Shutdown()
        {
            if (m_analyzerCOM != null)
            {
                DisconnectFromCOMEvents();
                m_analyzerCOM.Shutdown();
                m_analyzerCOM = null;
            }
            DataUtils.ShutdownStaticObjects();
        }

        /// <summary>
        /// Creates the window with an empty grid if needed, because the options dialog belongs to
        /// the COM analyzer. It stays silent if creation failed.
        /// </summary>
        public void ShowOptionDialog()
        {
            if (m_analyzerCOM == null)
                CreateWindow(true);
            if (m_analyzerCOM != null)
                m_analyzerCOM.ShowOptionsDialog();
        }

        /// <summary>
        /// emptyGrid is used only when the window does not exist yet; an existing grid keeps its
        /// contents.
        /// </summary>
        public void ShowResults(bool emptyGrid)
        {
            if (m_analyzerCOM == null)
                CreateWindow(emptyGrid);
            if (m_analyzerCOM != null)
                m_analyzerCOM.ShowResults();
        }

        #endregion

        #region AutoHides, IsCreated, IsVisible

        /// <summary>
        /// Reads and writes the tool window's auto-hide flag. It reads as false and ignores writes
        /// while no window exists.
        /// </summary>
        public bool AutoHides
        {
            get
            {
                return (m_windowProblems != null ? m_windowProblems.AutoHides : false);
            }
            set
            {
                if (m_windowProblems != null)
                    m_windowProblems.AutoHides = value;
            }
        }

        public bool IsCreated()
        {
            return (m_analyzerCOM != null);
        }

        public bool IsVisible()
        {
            return (m_windowProblems != null ? m_windowProblems.Visible : false);
        }
        #endregion

        #region DoAnalysis

        /// <summary>
        /// isRefresh is passed on unchanged; nothing runs if the window could not be created.
        /// </summary>
        public void DoAnalysis(bool isRefresh)
        {
            // create the 'Code Analyzer' window
            if (m_analyzerCOM == null)
                CreateWindow(false);
            if (m_analyzerCOM != null)
                PerformAnalysis(isRefresh);
        }

        #endregion

        #region PerformAnalysis

        /// <summary>
        /// Runs one parse with a new grammar and parser. For a normal run the COM side is first
        /// asked for options; if it returns false, nothing is parsed. A refresh skips that step and
        /// parses the refresh scope. Each parse is framed by PrepareOperation and FinishOperation
        /// with the NewSearch id.
        /// </summary>
        private void PerformAnalysis(bool isRefresh)
        {
            // A refresh needs a project from an earlier run. If DataUtils has no last project
            // name, it returns before any grammar is created.
            if (isRefresh && DataUtils.LastProjectName == null)
                return;

            m_grammar = new LordaRex.CGrammarClass();
            m_grammar.Init();

            AnalyzerWrapper parser = new AnalyzerWrapper();
            // Errors from parsing are shown. The finally block still detaches the handler,
            // shuts the parser down, clears the per-run naming lists and resets the status bar, so
            // a failed run leaves no handler attached for the next run.
            try
            {
                parser.Init(m_grammar);
                parser.ProblemFound += new EventHandler<ProblemFoundEventArgs>(parser_ProblemFound);
                if (!isRefresh)
                {
                    // GetOption appears to gate the run on the COM options step. A false result
                    // ends the run with no parse but still goes through the finally cleanup.
                    if (m_analyzerCOM.GetOption())
                    {
                        // Options are loaded from the per-user settings only after the options
                        // step, so they reflect what was just chosen; Options.Scope is then read
                        // from them.
                        Options.GetOptions(m_appHKCU);
                        m_analyzerCOM.PrepareOperation(Convert.ToInt16(ECommands.NewSearch));
                        parser.Parse(Options.Scope);
                        m_analyzerCOM.FinishOperation(Convert.ToInt16(ECommands.NewSearch));
                    }
                }
                else
                {
                    Options.GetOptions(m_appHKCU);
                    m_analyzerCOM.PrepareOperation(Convert.ToInt16(ECommands.NewSearch));
                    parser.Parse(OperationScope.scopeRefresh);
                    m_analyzerCOM.FinishOperation(Convert.ToInt16(ECommands.NewSearch));
                }
            }
            catch (Exception ex)
            {
                SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while performing the code analysis.", ex);
            }
            finally
            {
                // A new delegate over the same method compares equal to the one added, so this
                // removes the subscription.
                parser.ProblemFound -= new EventHandler<ProblemFoundEventArgs>(parser_ProblemFound);
                parser.Shutdown();
                parser = null;
                // Naming lists kept in the static Options are cleared so the next run starts
                // without them.
                Options.Standards.TypeNames = null;
                Options.Standards.TypeSuffixes = null;
                Utils.DteMain.StatusBar.Text = "Ready";
            }

            // Reached only after the try/catch. The catch handles every exception, so the grammar
            // is shut down on both success and failure.
            m_grammar.Shutdown();
            m_grammar = null;
        }

        #endregion

        #region Window

        public EnvDTE.Window Window
        {
            get { return m_windowProblems; }
            set { m_windowProblems = value; }
        }

        #endregion
        
        #region parser_ProblemFound

        /// <summary>
        /// Adds one parser problem to the COM grid. Newlines in the name and extra info are turned
        /// into spaces, and each text over 200 characters is cut to its first 200 plus "...". For
        /// example, a 250-character name becomes 203 characters. A null problem is ignored.
        /// </summary>
        private void parser_ProblemFound(object sender, ProblemFoundEventArgs e)
        {
            if (e.problem != null)
            {
                string s = e.problem.Name.Replace(System.Environment.NewLine," ");
                if (s.Length>200)
                    s=s.Substring(0,200)+"...";

                // AdditionalInfo must not be null here, or Replace throws inside the event.
                string t = e.problem.AdditionalInfo.Replace(System.Environment.NewLine, " ");
                if (t.Length>200)
                    t=t.Substring(0,200)+"...";

                // The category enum is sent as its integer value; positions are passed through as
                // the parser gave them.
                m_analyzerCOM.ProblemFound(Convert.ToInt32(e.problem.Category),
                        e.problem.CodElement, e.problem.Kind, s, e.problem.Line, e.problem.Col,
                        e.problem.EndLine, e.problem.EndCol, t);
            }
        }

        #endregion

        #region SelectInCode

        /// <summary>
        /// Raised by BrowseInCode after the editor caret has been moved to a problem location.
        /// </summary>
        public event EventHandler<SelectInCodeArgs> SelectInCode;

        /// <summary>
        /// The null check skips raising the event when no handler is attached.
        /// </summary>
        private void OnSelectInCode(SelectInCodeArgs e)
        {
            if (SelectInCode != null)
                SelectInCode(this, e);
        }
        #endregion

        #region ConnectToCOMEvents, DisconnectFromCOMEvents

        /// <summary>
        /// Pairs with DisconnectFromCOMEvents. Each handler is added once per CreateWindow, so
        /// calling CreateWindow again without Shutdown would attach a second set.
        /// </summary>
        private void ConnectToCOMEvents()
        {
            m_analyzerCOM.MenuPopupAsked += m_analyzerCOM_MenuPopupAsked;
            m_analyzerCOM.OperationAsked += m_analyzerCOM_OperationAsked;
            m_analyzerCOM.BrowseInCodeAsked += m_analyzerCOM_BrowseInCodeAsked;
        }

        private void DisconnectFromCOMEvents()
        {
            m_analyzerCOM.MenuPopupAsked -= m_analyzerCOM_MenuPopupAsked;
            m_analyzerCOM.OperationAsked -= m_analyzerCOM_OperationAsked;
            m_analyzerCOM.BrowseInCodeAsked -= m_analyzerCOM_BrowseInCodeAsked;
        }

        #endregion

        #region ECommands

        /// <summary>
        /// Numeric command ids shared with the COM grid. GroupByThisField and RemoveGroup are base
        /// values that a field number is added to in HandleCommand, so field numbers must keep the
        /// sums clear of each other.
        /// </summary>
        private enum ECommands : int
        {
            BrowseInCode = 1,
            ReplaceInThisPane = 2,
            NewSearch = 3,
            Refresh = 4,
            Clear = 5,
            LoadFile = 6,
            SaveFile = 7,
            PrintPreview = 8,
            GroupByThisField = 100,
            RemoveGroup = 200,
            GroupByBox = 9,
            ShowFileds = 10,
            GroupBy = 11,
            Sort = 12,
            Hide = 13,
        }

        #endregion
    }

    #endregion

    #region Grammar

    // 'wrapper' class for grammar functions
    static class Grammar
    {
        #region Private members

        /// <summary>
        /// Shared by every caller in the process. Only one grammar can be active at a time, and it
        /// is null until Init and after Shutdown.
        /// </summary>
        private static LordaRex.CGrammar m_grammar = null;
        /// <summary>
        /// Language id from the last SetGrammarFile call. GetQualifiedString uses it to choose the
        /// C# or VB rules and returns "" for any other value.
        /// </summary>
        private static string m_language = "";

        #endregion

        #region Init
        /// <summary>
        /// Stores the grammar and calls its Init. Every other member except Shutdown dereferences
        /// m_grammar without a check.
        /// </summary>
        public static void Init(LordaRex.CGrammar _grammar)
        {
            m_grammar = _grammar;
            m_grammar.Init();
        }
        #endregion

        #region Shutdown
        /// <summary>
        /// Safe to call more than once: the second call finds m_grammar null and does nothing.
        /// </summary>
        public static void Shutdown()
        {
            if (m_grammar != null)
            {
                m_grammar.Shutdown();
                m_grammar = null;
            }
        }
        #endregion

        #region SetGrammarFile

        /// <summary>
        /// Selects the grammar for a language id and loads the matching symbol-id table. An id that
        /// matches neither case still reaches SetGrammar, but no symbol table is loaded.
        /// </summary>
        public static void SetGrammarFile(string _language)
        {
            m_language = _language;
            m_grammar.SetGrammar(m_language);

            switch (m_language)
            {
                // The id that loads CSharp_SymbolID; GetQualifiedString routes the same id to the
                // C# rules.
                case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}":
                    CSharp_SymbolID.InitData();
                    break;
                case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}":
                    VB_SymbolID.InitData();
                    break;
            }
        }

        #endregion

        #region Parse

        /// <summary>
        /// Parses one code element with the current grammar and returns the COM result unchanged.
        /// </summary>
        public static int Parse(EnvDTE.CodeElement ceX)
        {
            return m_grammar.Parse(ceX);
        }

        #endregion

        #region FindAll, Count

        /// <summary>
        /// Collects every node matching a symbol name. StartSearch returns a starting node and
        /// FindNext is called until it returns 0, which ends the loop. The 0 is not added, so no
        /// matches gives an empty list.
        /// </summary>
        public static List<int> FindAll(string symbolName)
        {
            List<int> symbolNodes = new List<int>();
            int iNode = StartSearch(symbolName);
            int nextNode = 0;
            do
            {
                nextNode = FindNext(iNode);
                if (nextNode != 0)
                    symbolNodes.Add(nextNode);
            } while (nextNode != 0);
            return symbolNodes;
        }

        #endregion

        #region GetParent, GetGrandParent, GetValue, GetChild

        public static int GetParent(int iNode)
        {
            return m_grammar.GetParent(iNode);
        }

        public static int GetGrandParent(int iNode)
        {
            return m_grammar.GetGrandParent(iNode);
        }

        public static string GetValue(int iNode)
        {
            return m_grammar.GetValue(iNode);
        }

        /// <summary>
        /// Without an index this returns child 1, so child indexes here start at 1.
        /// </summary>
        public static int GetChild(int iNode)
        {
            return m_grammar.GetChild(iNode, 1);
        }

        public static int GetChild(int iNode, int iChildIndex)
        {
            return m_grammar.GetChild(iNode, iChildIndex);
        }

        #endregion

        #region GetDirectChild, GetDirectParent

        /// <summary>
        /// Follows first children downward from iNode until a node with the wanted symbol id is
        /// found. It returns that node, or 0 if the chain ends first. Only first children are
        /// followed, so a match on a sibling branch is not found.
        /// </summary>
        public static int GetDirectChild(int iNode, int iChildSymbolID)
        {
            int childNodeID = GetChild(iNode);
            while (GetNodeSymbolID(childNodeID) != iChildSymbolID)
            {
                childNodeID = GetChild(childNodeID);
                if (childNodeID == 0)
                    break;
            }
            return childNodeID;
        }

        /// <summary>
        /// Walks up the parent chain until a node with the wanted symbol id is found. It returns
        /// that node, or 0 once the root's parent is reached.
        /// </summary>
        public static int GetDirectParent(int iNode, int iParentSymbolID)
        {
            int parentNodeID = GetParent(iNode);
            while (GetNodeSymbolID(parentNodeID) != iParentSymbolID)
            {
                parentNodeID = GetParent(parentNodeID);
                if (parentNodeID == 0)
                    break;
            }
            return parentNodeID;
        }

        #endregion

        #region GetNumChildren, GetSymbolID, GetNodeSymbolID, GetSymbolName

        public static int GetNumChildren(int iNode)
        {
            return m_grammar.GetNumChildren(iNode);
        }

        public static int GetSymbolID(string SymbolName)
        {
            return m_grammar.GetSymbolID(SymbolName);
        }
        
        /// <summary>
        /// Node 0 stands for no node and maps to symbol id 0 without calling COM, which keeps the
        /// search loops above safe when they reach 0.
        /// </summary>
        public static int GetNodeSymbolID(int iNode)
        {
            if (iNode == 0)
                return 0;
            return m_grammar.GetNodeSymbolID(iNode);
        }

        public static string GetSymbolName(int iNode)
        {
            return m_grammar.GetSymbolName(iNode);
        }

        #endregion

        #region FindAllChildren

        /// <summary>
        /// Filters symbolNodes down to those inside iNode's subtree. This relies on node ids being
        /// numbered so a subtree's nodes lie between iNode and the next node that follows the
        /// subtree. iNextNode is that bound when the caller knows it, or 0 to compute it. For
        /// example, with iNode 10, next sibling 25 and nodes {5, 12, 20, 30}, the result is {12,
        /// 20}.
        /// </summary>
        public static List<int> FindAllChildren(int iNode, int iNextNode, List<int> symbolNodes)
        {
            List<int> children = new List<int>();
            if (symbolNodes.Count == 0)
                return children;

            // determine when to stop searching for childs
            int iSearchUntilNode = iNextNode;

            // The bound is the nearest following sibling of iNode or of one of its ancestors. This
            // is the first node after the subtree.
            if (iSearchUntilNode == 0)
            {
                iSearchUntilNode = iNode;
                do
                {
                    if (GetNextSibling(iSearchUntilNode) != 0)
                    {
                        iSearchUntilNode = GetNextSibling(iSearchUntilNode);
                        break;
                    }
                    iSearchUntilNode = GetParent(iSearchUntilNode);
                } while (iSearchUntilNode != 0);

                // No following node exists anywhere up to the root, so a large fixed bound is used
                // and every listed node after iNode is taken.
                if (iSearchUntilNode == 0)
                    iSearchUntilNode = 10000000;
            }

            // Both bounds are exclusive, so iNode itself and the bound node are never included.
            // The order of symbolNodes is kept.
            foreach (int node in symbolNodes)
                if (iNode < node && node < iSearchUntilNode)
                    children.Add(node);

            return children;
        }

        #endregion

        #region GetLine, GetCol, GetEndCol, GetEndLine

        public static int GetLine(int iNode)
        {
            return m_grammar.GetLine(iNode);
        }
        public static int GetCol(int iNode)
        {
            return m_grammar.GetCol(iNode);
        }
        public static int GetEndCol(int iNode)
        {
            return m_grammar.GetEndCol(iNode);
        }

        public static int GetEndLine(int iNode)
        {
            return m_grammar.GetEndLine(iNode);
        }

        #endregion

        #region GetNextSibling, GetPrevSibling

        public static int GetNextSibling(int iNode)
        {
            return m_grammar.GetNextSibling(iNode);
        }

        public static int GetPrevSibling(int iNode)
        {
            return m_grammar.GetPrevSibling(iNode);
        }

        #endregion

        #region StartSearch, FindNext

        public static int StartSearch(string ClauseName)
        {
            return m_grammar.StartSearch(ClauseName);
        }
        public static int FindNext(int iNode)
        {
            return m_grammar.FindNext(iNode);
        }

        /// <summary>
        /// Runs a full FindAll search just to count its results.
        /// </summary>
        public static int Count(string symbol)
        {
            return FindAll(symbol).Count;
        }

        #endregion

        #region GetQualifiedString

        /// <summary>
        /// Returns the text written before a member access, such as the object part of a qualified
        /// reference, using the rules of the current language. Any other language gives "".
        /// </summary>
        public static string GetQualifiedString(int NodeID)
        {
            switch (m_language)
            {
                case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}":
                    return GetQualifiedString_VB(NodeID);
                case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}":
                    return GetQualifiedString_CSharp(NodeID);
            }
            return "";
        }

        /// <summary>
        /// Climbs from the parent of the node. At the first qualified-reference term it returns the
        /// value of that term's previous sibling. Reaching a qualified expression or a statement
        /// first gives "".
        /// </summary>
        private static string GetQualifiedString_CSharp(int NodeID)
        {
            // look backwards for the symbolID, starting on the parent of the given node
            for (int iCurrentNodeID = Grammar.GetParent(NodeID); iCurrentNodeID != 0; iCurrentNodeID = Grammar.GetParent(iCurrentNodeID))
            {
                int iSymbolID = Grammar.GetNodeSymbolID(iCurrentNodeID);
                if (iSymbolID == CSharp_SymbolID.QualRefTerm)
                    return Grammar.GetValue(Grammar.GetPrevSibling(iCurrentNodeID));

                // stop searching if a qualified expression or a statement is reached
                if (iSymbolID == CSharp_SymbolID.QualRefExpression || iSymbolID == CSharp_SymbolID.Statement)
                    break;
            }
            return "";
        }

        /// <summary>
        /// Same climb as the C# version with the VB symbol ids. When a qualified expression is
        /// reached before a term, the result is "*" if its text starts with "." and "" otherwise.
        /// </summary>
        private static string GetQualifiedString_VB(int NodeID)
        {
            for (int iCurrentNodeID = Grammar.GetParent(NodeID); iCurrentNodeID != 0; iCurrentNodeID = GetParent(iCurrentNodeID))
            {
                int iSymbolID = Grammar.GetNodeSymbolID(iCurrentNodeID);
                if (iSymbolID == VB_SymbolID.QualRefTerm)
                    return Grammar.GetValue(Grammar.GetPrevSibling(iCurrentNodeID));
                if (iSymbolID == VB_SymbolID.QualRefExpression)
                {
                    if (Grammar.GetValue(iCurrentNodeID).StartsWith("."))
                        return "*"; // symbol from an unknown class (i.e. .Close)
                    return "";
                }
                if (iSymbolID == VB_SymbolID.Statement)
                    break;
            }

            return "";
        }
        #endregion

        #region IsChildOf

        /// <summary>
        /// True when any ancestor of the node, starting from its parent, has the given symbol id.
        /// The loop ends with iCurrentNodeID 0 only when no match was found.
        /// </summary>
        public static bool IsChildOf(int NodeID, int SearchedParentSymbolID)
        {
            int iCurrentNodeID = Grammar.GetParent(NodeID);
            for (; iCurrentNodeID != 0; iCurrentNodeID = GetParent(iCurrentNodeID))
            {
                int iSymbolID = Grammar.GetNodeSymbolID(iCurrentNodeID);
                if (iSymbolID == SearchedParentSymbolID)
                    break;
            }

            return (iCurrentNodeID != 0);
        }

        /// <summary>
        /// True only when an ancestor with SearchedParentSymbolID is found and a higher ancestor
        /// above it has SearchedGrandSymbolID. A grand symbol met below the first parent match does
        /// not count.
        /// </summary>
        public static bool IsChildOf(int NodeID, int SearchedParentSymbolID, int SearchedGrandSymbolID)
        {
            bool bSearchedParent = false;
            bool bSearchedGrand = false;
            for (int iCurrentNodeID = GetParent(NodeID); iCurrentNodeID != 0; iCurrentNodeID = GetParent(iCurrentNodeID))
            {
                int iSymbolID = GetNodeSymbolID(iCurrentNodeID);
                // The same node is never tested for both ids: a node that matches the parent id
                // only sets the flag, and the grand id is checked from the next ancestor up.
                if (!bSearchedParent)
                {
                    if (iSymbolID == SearchedParentSymbolID)
                        bSearchedParent = true;
                }
                else
                {
                    if (iSymbolID == SearchedGrandSymbolID)
                        bSearchedGrand = true;
                }
                if (bSearchedGrand)
                    break;
            }
            return bSearchedGrand;
        }

        #endregion
    }
    #endregion
        #endregion
}
