/*
 * Hosts a COM-based code analyzer inside the IDE and connects it to the add-in's commands and the
 * editor. The constructor stores the DTE and team database in static utility classes and sets up
 * five marker engines, one per problem category. CreateWindow then builds the COM analyzer around
 * those engines and hooks its popup, operation and browse events. HandleCommand sends IDE command
 * names either to numbered COM commands or to PerformAnalysis. Each analysis run creates a fresh
 * grammar and parse wrapper, passes every reported problem to the COM grid through
 * parser_ProblemFound, and then tears both down.
 */
using System;
using System.Linq;
using SyvoRix.CodeSMART10.Globals;
using SyvoRix.CodeSMART10.MarkerServer;
using EnvDTE;
using EnvDTE80;
using System.Windows.Forms;
using Engine = SyvoRix.CodeSMART10.MarkerServer.Engine;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
    public partial class CodeAnalyzer
    {

        /// <summary>
        /// One marker engine per analysis category; each is set up in the constructor with the DTE
        /// and its own marker type, then passed by reference into the COM analyzer's Init.
        /// </summary>
        private Engine markerServerCodeComplexity;
        private Engine markerServerCodingStandards;
        private Engine markerServerDeadCode;
        private Engine markerServerPotentialProblems;
        private Engine markerServerSpeedOptimization;

        private AddIn m_addin;
        private DraraRen.CAppSettings m_appHKCU;
        private DraraRen.CAppSettings m_appHKLM;
        private DAO.Workspace m_workspace;

        /// <summary>
        /// Null until CreateWindow runs and again after Shutdown; the null checks throughout the
        /// class test this field to see whether the analyzer exists.
        /// </summary>
        private QuadaRo.CCodeAnalyzer m_analyzerCOM;
        private QuadaRo.CGrammar m_grammar;

        /// <summary>
        /// Tool window returned by the COM analyzer; the caption, visibility and auto-hide members
        /// act on it only when it is non-null.
        /// </summary>
        private EnvDTE.Window m_windowProblems;

        /// <summary>
        /// The static Utils and DataUtils assignments must happen before CreateWindow or
        /// PerformAnalysis, because both read Utils.DteMain and Utils.DBTeam instead of instance
        /// fields.
        /// </summary>
        public CodeAnalyzer(DTE2 DteObject, AddIn AddinObject, DraraRen.CAppSettings oAppHKCU, DraraRen.CAppSettings oAppHKLM, DAO.Database dbTeam, DAO.Workspace oWorkspace)
        {
            Utils.DteMain = DteObject;
            Utils.DBTeam = dbTeam;
            DataUtils.DteMain = DteObject;
            m_addin = AddinObject;
            m_appHKCU = oAppHKCU;
            m_appHKLM = oAppHKLM;
            m_workspace = oWorkspace;

            this.markerServerCodeComplexity = new Engine();
            this.markerServerCodeComplexity.Init(DteObject, CsMarkerType.CsMarkerTypeCA_CodeComplexity);

            this.markerServerCodingStandards = new Engine();
            this.markerServerCodingStandards.Init(DteObject, CsMarkerType.CsMarkerTypeCA_CodingStandards);

            this.markerServerDeadCode = new Engine();
            this.markerServerDeadCode.Init(DteObject, CsMarkerType.CsMarkerTypeCA_DeadCode);

            this.markerServerPotentialProblems = new Engine();
            this.markerServerPotentialProblems.Init(DteObject, CsMarkerType.CsMarkerTypeCA_PotentialProblems);

            this.markerServerSpeedOptimization = new Engine();
            this.markerServerSpeedOptimization.Init(DteObject, CsMarkerType.CsMarkerTypeCA_SpeedOptimizations);
        }

        /// <summary>
        /// Resets the refresh data held in DataUtils before the COM pane's Clear command runs, so
        /// both sides are emptied together.
        /// </summary>
        public void Clear()
        {
            DataUtils.ClearRefreshData();

            m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.Clear));
        }

        /// <summary>
        /// The five flags are value parameters, so the ref arguments the COM signature needs point
        /// at these local copies; any value the COM side writes back does not reach the caller.
        /// </summary>
        public void ResetHighlightSettings(bool bMarkersDeadCode, bool bMarkersCodeComplexity, bool bMarkersCodeOptimization, bool bMarkersCodingStandards, bool bMarkersPotentialProblems)
        {
            if (m_analyzerCOM != null)
            {
                m_analyzerCOM.ResetHighlightSettings(ref bMarkersDeadCode, ref bMarkersCodeComplexity,
                    ref bMarkersCodeOptimization, ref bMarkersCodingStandards, ref bMarkersPotentialProblems);
            }
        }


        /// <summary>
        /// Passes the caller's own variable by reference, so if the COM side assigns a different
        /// document, the caller sees it.
        /// </summary>
        public void ClearMarkers(ref TextDocument tdX)
        {
            if (m_analyzerCOM != null)
            {
                m_analyzerCOM.ClearMarkers(ref tdX);
            }
        }

        public void MarkAllActiveTextDocument()
        {
            if (m_analyzerCOM != null)
            {
                m_analyzerCOM.MarkAllInActiveTextDocument();
            }
        }

        /// <summary>
        /// tdX is passed by ref only to satisfy the COM signature; because it is the local
        /// parameter, the caller's variable is left as it was.
        /// </summary>
        public void MarkAllInTextDocument(TextDocument tdX)
        {
            if (m_analyzerCOM != null)
            {
                m_analyzerCOM.MarkAllInTextDocument(ref tdX);
            }
        }



        /// <summary>
        /// Returns true when the command name is one of the listed cases and false for any other
        /// name. Most cases only forward a fixed ECommands value to the COM pane.
        /// </summary>
        public bool HandleCommand(string CmdName)
        {
            switch (CmdName)
            {
                case "CodeAnalyzer":
                    PerformAnalysis(false);
                    break;

                case "ResultPane_BrowseInCode":
                    m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.BrowseInCode));
                    break;

                // Clear and LoadFile both drop the DataUtils refresh data after the pane command,
                // because the grid no longer shows the results of the last run.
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

                // The tag's first character picks the base command and the rest is a number added
                // to it. For example, "C3" gives GroupByThisField 100 + 3 = 103, and any tag not
                // starting with "C", such as "R2", gives RemoveGroup 200 + 2 = 202. A remainder
                // that is not numeric makes Convert.ToInt16 throw out of HandleCommand.
                case "ResultPane_GroupByField":
                    {
                        string sTag = ResultPanes.GroupByFieldTag;
                        short shSubCmdIndex;

                        if (sTag.StartsWith("C"))
                        {
                            shSubCmdIndex = Convert.ToInt16(ECommands.GroupByThisField);
                        }
                        else
                        {
                            shSubCmdIndex = Convert.ToInt16(ECommands.RemoveGroup);
                        }

                        shSubCmdIndex = (short)(shSubCmdIndex + Convert.ToInt16(sTag.Substring(1)));

                        m_analyzerCOM.ExecuteCommand(shSubCmdIndex);
                    }
                    break;

                case "ResultPane_Hide":
                    m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.Hide));
                    break;

                case "ResultPane_LoadFile":
                    m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.LoadFile));
                    DataUtils.ClearRefreshData();
                    break;

                case "ResultPane_Print":
                    m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.PrintPreview));
                    break;

                // Refresh reruns the analysis with isRefresh set; PerformAnalysis returns without
                // parsing if no previous project name is recorded.
                case "ResultPane_Refresh":
                    PerformAnalysis(true);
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

        /// <summary>
        /// Builds the COM analyzer from the shared handles and the five marker engines, hooks its
        /// events, and then sets the tab image on the window it returns. Any exception is reported
        /// and swallowed, so callers must test m_analyzerCOM afterwards. The tab image has its own
        /// try block so that a picture failure does not count as a failed creation.
        /// </summary>
        public void CreateWindow(bool emptyGrid)
        {
            try
            {
                m_analyzerCOM = new QuadaRo.CCodeAnalyzer();
                m_analyzerCOM.Init(Utils.DteMain,
                                     m_addin,
                                     m_appHKCU,
                                     m_appHKLM,
                                     m_workspace,
                                     Utils.DBTeam,
                                     emptyGrid,
                                     ref markerServerCodeComplexity,
                                     ref markerServerCodingStandards,
                                     ref markerServerDeadCode,
                                     ref markerServerPotentialProblems,
                                     ref markerServerSpeedOptimization);

                ConnectToCOMEvents();

                m_windowProblems = m_analyzerCOM.WindowObject();

                if (m_windowProblems != null)
                {
                    try
                    {
                        m_windowProblems.SetTabPicture(CommandbarGlobals.GetResourceBitmap(EResImage.eciCodeAnalyzer, Utils.DteMain));
                    }
                    catch (Exception ex)
                    {
                        Globals.Utils.ExceptionMessage("Exception while setting the 'Code Analyzer' tab image.", ex);
                    }
                }
            }
            catch (Exception ex)
            {
                Globals.Utils.ExceptionMessage("Exception while creating the 'Code Analyzer' objects.", ex);
            }
        }

        /// <summary>
        /// Handles the COM pane's browse request. It opens the item in the view given by the GUID,
        /// puts the caret at the line and offset, scrolls that line to the top of the pane, and
        /// raises SelectInCode. Any failure shows a warning instead. A null item fails at Open and
        /// gets the "could not be reached" text; any other failure is reported as a location that
        /// no longer exists.
        /// </summary>
        private void BrowseInCode(ProjectItem oProjectItem, int iLine, int iCol)
        {
            try
            {
                Window window = oProjectItem.Open("{7651A701-06E5-11D1-8EBD-00A0C90F26EA}");
                window.Activate();

                // Asking the document for its "TextDocument" object gives the editor text model,
                // whose Selection is used to move the caret.
                TextDocument td = (TextDocument)window.Document.Object("TextDocument");
                TextSelection txtSelection = td.Selection;

                txtSelection.MoveToLineAndOffset(iLine, iCol, false);

                txtSelection.ActivePoint.TryToShow(vsPaneShowHow.vsPaneShowTop, 0);


                // SelectInCode is raised only after navigation succeeds, so listeners never
                // receive a line that failed to open.
                OnSelectInCode(new SelectInCodeArgs(iLine));
            }
            catch
            {
                if (oProjectItem == null)
                {
                    MessageBox.Show("The document code window could not be reached.", "CodeSMART", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                else
                {
                    MessageBox.Show("The location in code does not exist anymore.", "CodeSMART", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }

            }
        }


        /// <summary>
        /// Refreshes button visibility for the "CodeAnalyzer" context before showing the popup, so
        /// the menu matches the grid state reported by the COM event (row count, selection, refresh
        /// ability).
        /// </summary>
        private void m_analyzerCOM_MenuPopupAsked(float X, float Y, bool Docked, bool GroupByBoxVisible, int RowCount, bool IsRowSelected, bool CanRefresh, string HitExtraInfo)
        {
            try
            {
                ResultPanes.SetNewButtonsVisibility(DataUtils.DteMain, m_addin, "CodeAnalyzer");
                ResultPanes.ShowPopup(DataUtils.DteMain, m_addin, 0, Docked, GroupByBoxVisible, RowCount, IsRowSelected, CanRefresh, HitExtraInfo);
            }
            catch (Exception ex)
            {
                Globals.Utils.ExceptionMessage("Exception while opening the 'Result Pane' popup menu.", ex);
            }
        }

        /// <summary>
        /// The COM pane can itself ask for a new search or a refresh. A new search is ignored when
        /// no project is open, a refresh goes straight to PerformAnalysis, and any other command ID
        /// is ignored.
        /// </summary>
        private void m_analyzerCOM_OperationAsked(short CommandID, string AdditionalData)
        {
            if (CommandID == Convert.ToInt16(ECommands.NewSearch))
            {
                if (! Globals.Utils.IsProjectOpen(DataUtils.DteMain, false))
                {
                    return;
                }

                PerformAnalysis(false);
            }
            else if (CommandID == Convert.ToInt16(ECommands.Refresh))
            {
                PerformAnalysis(true);
            }
        }
        public void UpdateVisuals()
        {
            m_analyzerCOM.UpdateVisuals();
        }

        /// <summary>
        /// Closes the window with the save-changes flag and hides it. m_windowProblems keeps its
        /// reference, so IsVisible and AutoHides still query the same object.
        /// </summary>
        public void CloseWindow()
        {
            if (m_windowProblems != null)
            {
                m_windowProblems.Close(vsSaveChanges.vsSaveChangesYes);
                m_windowProblems.Visible = false;
            }
        }

        public void ResetCaptions()
        {
            if (m_windowProblems != null)
            {
                m_windowProblems.Caption = "Code Analyzer Problems";
            }
        }

        /// <summary>
        /// Events are unhooked before the COM Shutdown so that no handler runs against a
        /// half-closed analyzer. Clearing the field makes IsCreated false and lets the next Show or
        /// analysis call create a new one. The DataUtils static shutdown runs even if the analyzer
        /// was never created.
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
        /// The second null test is needed because CreateWindow swallows its errors and can leave
        /// m_analyzerCOM null.
        /// </summary>
        public void ShowOptionDialog()
        {
            if (m_analyzerCOM == null)
            {
                CreateWindow(true);
            }

            if (m_analyzerCOM != null)
            {
                m_analyzerCOM.ShowOptionsDialog();
            }
        }

        /// <summary>
        /// Creates the analyzer on first use, passing the caller's emptyGrid flag to its Init, and
        /// then shows the results if creation worked.
        /// </summary>
        public void ShowResults(bool emptyGrid)
        {
            if (m_analyzerCOM == null)
            {
                CreateWindow(emptyGrid);
            }

            if (m_analyzerCOM != null)
            {
                m_analyzerCOM.ShowResults();
            }
        }

        /// <summary>
        /// Reads false and ignores writes while no window exists.
        /// </summary>
        public bool AutoHides
        {
            get
            {
                return m_windowProblems != null ? m_windowProblems.AutoHides : false;
            }
            set
            {
                if (m_windowProblems != null)
                {
                    m_windowProblems.AutoHides = value;
                }
            }
        }


        public bool IsCreated()
        {
            return (m_analyzerCOM != null);
        }

        public bool IsVisible()
        {
            return m_windowProblems != null ? m_windowProblems.Visible : false;
        }


        /// <summary>
        /// Creates the analyzer if needed and gives up if that fails. A refresh also gives up when
        /// no project has been analyzed yet. A normal run parses only when GetOption returns true
        /// and uses Options.Scope. A refresh always parses with scopeRefresh. Both paths reload
        /// Options from the HKCU settings and bracket the parse with PrepareOperation and
        /// FinishOperation using the NewSearch ID. Problems reach the grid through
        /// parser_ProblemFound while Parse runs.
        /// </summary>
        public void PerformAnalysis(bool isRefresh)
        {
            if (m_analyzerCOM == null)
            {
                CreateWindow(false);
            }

            if (m_analyzerCOM == null)
            {
                return;
            }
            if (isRefresh && DataUtils.LastProjectName == null)
            {
                return;
            }

            // the grammar object is created on the fly, to be certain that the last project state is loaded
            m_grammar = new QuadaRo.CGrammar();
            m_grammar.Init();

            AnalyzerWrapper piWrapper = new AnalyzerWrapper();

            // Any exception during parsing is shown. The finally block still unhooks the
            // handler, shuts the wrapper down, clears the per-run naming lists and resets the
            // status bar.
            try
            {
                // The wrapper is given this run's grammar before the handler is attached, so every
                // ProblemFound comes from a parse using the current project state.
                piWrapper.Init(m_grammar);

                piWrapper.ProblemFound += new EventHandler<ProblemFoundEventArgs>(parser_ProblemFound);

                if (!isRefresh)
                {
                    if (m_analyzerCOM.GetOption())
                    {
                        Options.GetOptions(m_appHKCU);

                        m_analyzerCOM.PrepareOperation(Convert.ToInt16(ECommands.NewSearch));

                        piWrapper.Parse(Options.Scope);

                        m_analyzerCOM.FinishOperation(Convert.ToInt16(ECommands.NewSearch));
                    }
                }
                else
                {
                    Options.GetOptions(m_appHKCU);

                    m_analyzerCOM.PrepareOperation(Convert.ToInt16(ECommands.NewSearch));

                    piWrapper.Parse(OperationScope.scopeRefresh);

                    m_analyzerCOM.FinishOperation(Convert.ToInt16(ECommands.NewSearch));
                }
            }
            catch (Exception ex)
            {
                Globals.Utils.ExceptionMessage("Exception while performing the code analysis.", ex);
            }
            finally
            {
                // Removing a new delegate instance works because delegates compare equal when they
                // have the same target and method.
                piWrapper.ProblemFound -= new EventHandler<ProblemFoundEventArgs>(parser_ProblemFound);
                piWrapper.Shutdown(); 
                piWrapper = null;

                Options.Standards.TypeNames = null;
                Options.Standards.TypeSuffixes = null;
                // Set in the finally block so the status bar goes back to "Ready" even when the
                // parse throws.
                Utils.DteMain.StatusBar.Text = "Ready";
            }

            // and shutdown the grammar object
            m_grammar.Shutdown();
            m_grammar = null;

        }

        public Window Window
        {
            get { return m_windowProblems; }
            set { m_windowProblems = value; }
        }

        /// <summary>
        /// Converts one parser problem into a COM grid row. A null problem is skipped. Newlines in
        /// the name and extra info become spaces, and each text is cut to 200 characters plus
        /// "...". A 250-character name, for example, becomes its first 200 characters followed by
        /// "...", 203 in all.
        /// </summary>
        void parser_ProblemFound(object sender, ProblemFoundEventArgs e)
        {
            if (e.problem != null)
            {
                string sName = e.problem.Name.Replace(Environment.NewLine, " ");
                if (sName.Length > 200)
                {
                    sName = sName.Substring(0, 200) + "...";
                }

                string sInfo = e.problem.AdditionalInfo.Replace(Environment.NewLine, " ");
                if (sInfo.Length > 200)
                {
                    sInfo = sInfo.Substring(0, 200) + "...";
                }

                m_analyzerCOM.ProblemFound(Convert.ToInt32(e.problem.Category), e.problem.CodeElement, e.problem.Kind, sName, e.problem.Line, e.problem.Col, e.problem.EndLine, e.problem.EndCol, sInfo);
            }
        }


        /// <summary>
        /// Raised with the target line after BrowseInCode has moved the caret.
        /// </summary>
        public event EventHandler<SelectInCodeArgs> SelectInCode;

        private void OnSelectInCode(SelectInCodeArgs e)
        {
            if (SelectInCode != null)
            {
                SelectInCode(this, e);
            }
        }

        private void m_analyzerCOM_BrowseInCodeAsked(ProjectItem oProjectItem, int iLine, int iCol)
        {
            BrowseInCode(oProjectItem, iLine, iCol);
        }

        /// <summary>
        /// Called only from CreateWindow; Shutdown undoes it through DisconnectFromCOMEvents using
        /// the same three handlers.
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

        /// <summary>
        /// Numbers understood by the COM pane's ExecuteCommand, PrepareOperation and
        /// FinishOperation, always converted to short. GroupByThisField and RemoveGroup are bases
        /// that HandleCommand adds a field number to, not commands on their own.
        /// </summary>
        private enum ECommands
        {
            BrowseInCode      = 1,
            ReplaceInThisPane = 2,
            NewSearch         = 3,
            Refresh           = 4,
            Clear             = 5,
            LoadFile          = 6,
            SaveFile          = 7,
            PrintPreview      = 8,

            GroupByThisField  = 100,
            RemoveGroup       = 200,

            GroupByBox        = 9,
            ShowFileds        = 10,
            GroupBy           = 11,
            Sort              = 12,
            Hide              = 13
        }

    }

    /// <summary>
    /// Carries the line the caret was moved to; it is a readonly field set once in the constructor.
    /// </summary>
    public class SelectInCodeArgs : EventArgs
    {
        public readonly int line;

        public SelectInCodeArgs(int line)
        {
            this.line = line;
        }
    }



}
