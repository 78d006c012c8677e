/*
 * Drives a designer-layout analysis through the Visual Studio automation model. It owns the
 * analyzer object that hosts the results pane, turns pane command names into numeric command IDs,
 * and walks a chosen scope of forms and user controls, running a set of optional rules over each
 * one. DoAnalysis is the entry point: it creates the analyzer on demand, loads the team option
 * rows from the DAO database, runs Analyze or Refresh between PrepareOperation and
 * FinishOperation, and writes the options back afterwards. Each rule reports problems through an
 * Issue event, which is forwarded to ProblemFound on the analyzer. The rule objects, the stop flag
 * and the status bar are instance state reset per designer or per run, while the DTE, add-in,
 * settings and database handles live in static Globals set by the constructor.
 */
using System;
using System.Linq;
using System.Collections;
using System.ComponentModel.Design;
using System.ComponentModel;
using EnvDTE;
using DAO;
using LorleRel;
using SolvaRen;
using System.Drawing.Design;
using System.Drawing;
using SyvoRix.CodeSMART2008_2K3.Globals;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public partial class CDesigner
    {
        /// <summary>
        /// Prefix of the status bar label during scans. Callers append the item name and "...", as
        /// in S_PROCESSING + "Form1.cs" + "...". Analyze spells out the same text literally instead
        /// of using this constant.
        /// </summary>
        private const string S_PROCESSING = "Processing, please wait or press <Ctrl+C> to cancel; current item: ";
        /// <summary>
        /// Command IDs shared with the analyzer object. Each is converted to a short before it goes
        /// to ExecuteCommand, PrepareOperation or FinishOperation, and the analyzer raises
        /// OperationAsked with these IDs too. GroupByThisField and RemoveGroup are bases to which a
        /// field index is added, so a sum such as 100 + 3 lands outside the 1 to 13 range used by
        /// the plain commands.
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
        //
        private EScope m_Scope = EScope.CurrentComponent;
        /// <summary>
        /// Analyzer object that owns the results grid. It is null until CreateWindow assigns it and
        /// null again after Shutdown. Clear, GetOption and most HandleCommand cases use it
        /// directly, while DoAnalysis and ShowResults create it on demand.
        /// </summary>
        private CDesignerAnalyzer m_analyzerCOM = null;
        /// <summary>
        /// Results tool window returned by the analyzer. It can remain null even after the analyzer
        /// is created, so every member that reads a window property first checks it.
        /// </summary>
        private Window m_windowResults = null;
        //
        private CEnvStatusBar m_statusBar = null;
        /// <summary>
        /// Set by ProcessProjectItem when a stop is requested. ProcessProject and
        /// ProcessProjectItems check it to abandon the walk, and Analyze and the refresh path reset
        /// it before starting.
        /// </summary>
        private bool m_bOperationStopped = false;
        //
        private RuleFormCaption m_oRuleFormCaption = null;
        /// <summary>
        /// Rule instances for the designer currently being processed. CreateAllObjectRules fills
        /// only those whose option is on, and DestroyAllObjectRules clears all of them after each
        /// designer. A null field therefore means the rule is skipped for that designer.
        /// </summary>
        private RuleDefaultCancel m_oRuleDefaultCancel = null;
        private RuleStartPos m_oRuleStartPos = null;
        private RuleAllCaps m_oRuleAllCaps = null;
        private RuleEmptyCaption m_oRuleEmptyCaption = null;
        private RuleHotkeys m_oRuleHotKeys = null;
        private RuleOkCancel m_oRuleOkCancel = null;
        private RuleStdHotKey m_oRuleStdHotKey = null;
        private RuleTabOrder m_oRuleTabOrder = null;
        private RuleDesignerMargins m_oRuleDesignerMargins = null;
        private RuleDifferentSize m_oRuleDifferentSize = null;
        private RuleNotAligned m_oRuleNotAligned = null;
        private RuleFont m_oRuleFont = null;
        private RuleColor m_oRuleColor = null;
        private RuleSizableFormsMinSize m_oRuleSizableForms = null;

        // ---------------------------------------------------------------------
        // Creation, initialization
        // ---------------------------------------------------------------------
        public CDesigner(DTE oDTE, AddIn AddinObject, CAppSettings oAppHKCU, CAppSettings oAppHKLM, DAO.Workspace oWorkspace, DAO.Database dbTeam)
        {
            // The host objects are stored in static Globals rather than in fields. CreateWindow,
            // the status bar, the option table code and the scope walks all read them from there,
            // so every instance shares them, and Shutdown calls Globals.ShutdownStaticObjects.
            Globals.DteMain = oDTE;
            Globals.oAppHKCU = oAppHKCU;
            Globals.oAppHKLM = oAppHKLM;
            Globals.addin = AddinObject;
            Globals.workspace = oWorkspace;
            Globals.dbTeam = dbTeam;
        }
        // -----------------------------------------------------------------------
        // Public methods
        // -----------------------------------------------------------------------
        // Clear
        public void Clear()
        {
            // The saved refresh scope is dropped together with the grid contents. Like most public
            // members, this needs m_analyzerCOM to exist already.
            Utils.ClearRefreshData();
            m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.Clear));
        }
        // Handle command
        public bool HandleCommand(string CmdName)
        {
            // Maps a command name to an action and returns true when the name is one of the listed
            // ones; for any other name nothing happens and false is returned. Apart from the two
            // analysis commands, every case needs m_analyzerCOM to exist already.
            switch (CmdName)
            {
                case "DesignerAnalyzer":
                    {
                        // A fresh analysis: DoAnalysis creates the analyzer if needed, and
                        // PerformAnalysis asks for options before scanning.
                        DoAnalysis(false);
                        break;
                    }
                case "ResultPane_BrowseInCode":
                    {
                        m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.BrowseInCode));
                        break;
                    }
                case "ResultPane_Clear":
                    {
                        m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.Clear));
                        Utils.ClearRefreshData();
                        break;
                    }
                case "ResultPane_GroupBy":
                    {
                        m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.GroupBy));
                        break;
                    }
                case "ResultPane_GrouByBox":
                    {
                        m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.GroupByBox));
                        break;
                    }
                case "ResultPane_GroupByField":
                    {
                        // The tag is a one-letter prefix followed by a field index. A tag starting
                        // with "C" adds the index to GroupByThisField and any other letter adds it
                        // to RemoveGroup, so "C3" gives 100 + 3 = 103 and "R2" gives 200 + 2 =
                        // 202. The rest of the tag must parse as a short, otherwise
                        // Convert.ToInt16 throws out of this method.
                        string sTag = SyvoRix.CodeSMART2008_2K3.Globals.ResultPanes.GroupByFieldTag;
                        short n;
                        if (sTag.StartsWith("C"))
                            n = Convert.ToInt16(ECommands.GroupByThisField);
                        else
                            n = Convert.ToInt16(ECommands.RemoveGroup);
                        // The + operator yields an int, so the sum is converted back to short for
                        // ExecuteCommand.
                        n = Convert.ToInt16(n + Convert.ToInt16(sTag.Substring(1)));
                        m_analyzerCOM.ExecuteCommand(n);
                        break;
                    }
                case "ResultPane_Hide":
                    {
                        m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.Hide));
                        break;
                    }
                case "ResultPane_LoadFile":
                    {
                        m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.LoadFile));
                        // After a file is loaded the saved refresh scope is dropped, as it is for
                        // Clear.
                        Utils.ClearRefreshData();
                        break;
                    }
                case "ResultPane_Print":
                    {
                        m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.PrintPreview));
                        break;
                    }
                case "ResultPane_Refresh":
                    {
                        // Refresh replays the scope saved by the last Analyze instead of asking
                        // for options again.
                        DoAnalysis(true);
                        break;
                    }
                case "ResultPane_SaveFile":
                    {
                        m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.SaveFile));
                        break;
                    }
                case "ResultPane_ShowFields":
                    {
                        m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.ShowFileds));
                        break;
                    }
                case "ResultPane_SortBy":
                    {
                        m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.Sort));
                        break;
                    }
                default:
                    {
                        return false;
                    }
            }
            return true;
        }
        public void CloseWindow()
        {
            if (m_windowResults != null)
            {
                // Closes the tool window, answering yes to any save prompt, and then also sets it
                // hidden. The field itself is not cleared here.
                m_windowResults.Close(vsSaveChanges.vsSaveChangesYes);
                m_windowResults.Visible = false;
            }
        }
        // Create window
        public void CreateWindow(bool emptyGrid)
        {
            // Create commandbars
            CreateCommandbars();
            // The command bars and the face copier run before and outside the try, so they are set
            // up even if creating the analyzer below fails.
            SyvoRix.CodeSMART2008_2K3.Globals.CbrButtonInitializer.CommandbarFaceCopierEngine_Process();
            // Create COM objects
            try
            {
                // Construction, Init with the shared Globals handles, event hookup and the window
                // lookup all sit in one try, so any failure is reported through ExceptionMessage
                // instead of escaping. emptyGrid is passed through to Init unchanged.
                m_analyzerCOM = new CDesignerAnalyzer();
                m_analyzerCOM.Init(Globals.DteMain, Globals.addin, Globals.oAppHKCU, Globals.oAppHKLM, Globals.workspace, Globals.dbTeam, emptyGrid);
                // Hooked up right after Init and before the window is fetched; Shutdown calls
                // DisconnectFromCOMEvents before it releases the analyzer.
                ConnectToCOMEvents();
                //
                m_windowResults = m_analyzerCOM.WindowObject();
                if (m_windowResults != null)
                {
                    // Set picture to window, if available
                    try
                    {
                        // The tab picture has its own try, so a failure here is reported while the
                        // analyzer and window just obtained stay in place.
                        SyvoRix.CodeSMART2008_2K3.Globals.CbrButtonInitializer.SetWindowTabPicture(m_windowResults, SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciDesignerAnalyzer);
                    }
                    catch (Exception eXc)
                    {
                        SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Exception while setting the 'Designer Analyzer' tab image.", eXc);
                    }
                }
            }
            catch (Exception eXc)
            {
                SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Exception while creating the 'Designer Analyzer' objects.", eXc);
            }
        }
        public bool IsCreated()
        {
            // True once an analyzer object has been assigned, even if a later step of CreateWindow
            // then failed.
            return m_analyzerCOM != null;
        }
        public bool IsVisible()
        {
            // Returns false when no window is held, so callers need not check the field first.
            return m_windowResults != null && m_windowResults.Visible;
        }
        // Reset captions
        public void ResetCaptions()
        {
            if (m_windowResults != null)
            {
                // Sets a fixed caption on the held window and does nothing before the window
                // exists.
                m_windowResults.Caption = "Designer Analyzer Results - by CodeSMART";
            }
        }
        // Properties, get
        #region " Properties "
        //
        public bool AutoHides
        {
            get
            {
                // Reads false and ignores writes while no window is held.
                return m_windowResults != null && m_windowResults.AutoHides;
            }
            set
            {
                if (m_windowResults != null)
                {
                    m_windowResults.AutoHides = value;
                }
            }
        }
        public Window Window
        {
            get
            {
                return m_windowResults;
            }
            set
            {
                // The setter replaces the held window without touching the analyzer, so IsVisible,
                // CloseWindow, ResetCaptions and AutoHides then act on the assigned window.
                m_windowResults = value;
            }
        }
        #endregion
        // Show results
        public void ShowResults(bool emptyGrid)
        {
            // The analyzer is created on first use. The second check is needed because
            // CreateWindow reports failures instead of throwing, which can leave the field null.
            if (m_analyzerCOM == null)
            {
                CreateWindow(emptyGrid);
            }
            if (m_analyzerCOM != null)
            {
                // When creation failed, the call does nothing.
                m_analyzerCOM.ShowResults();
            }
        }
        #region " Events; DesignerAnalyzer "
        // Events; DesignerAnalyzer
        private void m_analyzerCOM_BrowseInCodeDiffSize(ProjectItem oProjectItem, string ControlName1, string ControlName2)
        {
            // Analyzer event for a finding that involves two controls; it forwards to
            // BrowseInCodeDiffSize, which selects both named controls at once.
            BrowseInCodeDiffSize(oProjectItem, ControlName1, ControlName2);
        }
        // Browse in code one component having different size
        private void BrowseInCodeDiffSize(ProjectItem oProjectItem, string ControlName1, string ControlName2)
        {
            // A null item ends the call without any message.
            if (oProjectItem == null)
            {
                return;
            }
            // Opens and activates the item's window with the same view-kind GUID the scan code
            // uses, then wraps it to reach the designer host.
            Window windowRes = oProjectItem.Open("{7651A702-06E5-11D1-8EBD-00A0C90F26EA}");
            windowRes.Activate();
            //
            DesignerWrapper designerWrapper = new DesignerWrapper(windowRes, oProjectItem);
            SelectComponents(designerWrapper, ControlName1, ControlName2);
        }
        private void m_analyzerCOM_BrowseInCodeAsked(ProjectItem oProjectItem, string controlName)
        {
            BrowseInCode(oProjectItem, controlName);
        }
        //
        private void m_analyzerCOM_OperationAsked(short CommandID, string AdditionalData)
        {
            // Only the NewSearch and Refresh IDs are acted on; any other ID raised by the analyzer
            // is ignored. A new search first requires an open project, while a refresh relies on
            // PerformAnalysis checking Utils.CanRefresh.
            if (CommandID == Convert.ToInt16(ECommands.NewSearch))
            {
                if (!SyvoRix.CodeSMART2008_2K3.Globals.Utils.IsProjectOpen(Globals.DteMain, false))
                {
                    return;
                }
                DoAnalysis(false);
            }
            else if (CommandID == Convert.ToInt16(ECommands.Refresh))
            {
                DoAnalysis(true);
            }
        }
        #endregion
        /// <summary>
        /// Public entry for both a new search and a refresh. It creates the analyzer with emptyGrid
        /// false when none exists, and skips the work if creation left the field null.
        /// </summary>
        public void DoAnalysis(bool isRefresh)
        {
            if (m_analyzerCOM == null)
            {
                CreateWindow(false);
            }
            if (m_analyzerCOM != null)
            {
                PerformAnalysis(isRefresh);
            }
        }
        /// <summary>
        /// Brackets each run with PrepareOperation and FinishOperation, using the NewSearch ID on
        /// both paths. A new search runs only when GetOption reports validated options; a refresh
        /// runs only when Utils.CanRefresh allows it. Exceptions from either path are reported
        /// rather than rethrown.
        /// </summary>
        private void PerformAnalysis(bool isRefresh)
        {
            // Records whether LoadAnalysisTeamOptions ran to completion, so the finally block
            // writes the options back only then. When GetOption is declined or no refresh is
            // possible, nothing is saved.
            bool bOptionsLoaded = false;
            try
            {
                if (!isRefresh)
                {
                    // When validated, GetOption fills Options and m_Scope. The team rows loaded
                    // next are then passed to Options.SetOption after those values.
                    if (GetOption())
                    {
                        LoadAnalysisTeamOptions();
                        bOptionsLoaded = true;
                        m_analyzerCOM.PrepareOperation(Convert.ToInt16(ECommands.NewSearch));
                        Analyze();
                        m_analyzerCOM.FinishOperation(Convert.ToInt16(ECommands.NewSearch));
                    }
                }
                else
                {
                    // If Utils.CanRefresh is false, the refresh does nothing and no options are
                    // loaded or saved.
                    if (Utils.CanRefresh)
                    {
                        LoadAnalysisTeamOptions();
                        bOptionsLoaded = true;
                        // Analyze clears this flag itself, but the refresh path has to clear it
                        // here; otherwise a stop from the previous run would end the refresh at
                        // once.
                        m_bOperationStopped = false;
                        m_analyzerCOM.PrepareOperation(Convert.ToInt16(ECommands.NewSearch));
                        // Refresh uses m_Scope as left by the last GetOption, because no options
                        // are requested on this path.
                        Refresh();
                        m_analyzerCOM.FinishOperation(Convert.ToInt16(ECommands.NewSearch));
                    }
                }
            }
            catch (Exception eXc)
            {
                SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Exception while analyzing designers.", eXc);
            }
            finally
            {
                // Runs even when the analysis threw or was cancelled, so the team options table is
                // brought up to date whenever the options were loaded.
                if (bOptionsLoaded)
                {
                    try
                    {
                        SaveAnalysisTeamOptions();
                    }
                    catch (Exception eXc)
                    {
                        SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Exception while saving the analysis options.", eXc);
                    }
                }
                // The status text is reset after every run, whether it finished, was stopped or
                // threw.
                Globals.DteMain.StatusBar.Text = "Ready";
            }
        }
        /// <summary>
        /// Replays the saved scope from Utils. CurrentComponent and AllOpenDesigners both replay
        /// the single saved project item, while the project and solution scopes walk again from the
        /// saved project or from the solution. ShutdownStatusBar runs once after whichever branch
        /// was taken.
        /// </summary>
        private void Refresh()
        {
            switch (m_Scope)
            {
                case EScope.CurrentComponent:
                    RefreshProjectItem();
                    break;
                case EScope.AllOpenDesigners:
                    RefreshProjectItem();
                    break;
                case EScope.CurrentProject:
                    RefreshProject();
                    break;
                case EScope.EntireSolution:
                    RefreshSolution();
                    break;
            }
            ShutdownStatusBar();
        }
        private void RefreshSolution()
        {
            // The solution is walked afresh rather than from a saved list, so the project set is
            // whatever the solution holds at refresh time.
            ProcessProjects(Globals.DteMain.Solution.Projects);
        }
        private void RefreshProject()
        {
            // Project saved by Utils.SaveRefreshData during the last Analyze. A null or
            // unsupported project makes the refresh do nothing.
            Project prjX = Utils.GetRefreshData_Project();
            if (CanProcessProject(prjX))
            {
                // The bar's maximum is the estimated item count. ProcessProjectItems later
                // replaces the label with the per-item text as it steps the bar.
                InitStatusBar(EstimateProject(prjX), "Estimating...");
                ProcessProject(prjX);
            }
        }
        private void RefreshProjectItem()
        {
            // Project item saved at the last Analyze. It must still pass CanProcessProjectItem,
            // which opens it in a designer window as part of the check.
            ProjectItem pItemX = Utils.GetRefreshData_ProjectItem();
            if (CanProcessProjectItem(pItemX))
            {
                // A single item, so the bar has a maximum of 1 and is stepped once after
                // processing.
                InitStatusBar(1, S_PROCESSING + pItemX.Name + "...");
                ProcessProjectItem(pItemX);
                IncrementStatusBar(1, S_PROCESSING + pItemX.Name + "...");
            }
        }
        /// <summary>
        /// Raised when the analyzer asks for the context menu. The button visibility for the
        /// "DesignerAnalyzer" pane is set before the popup is shown, and failures are reported
        /// rather than thrown.
        /// </summary>
        private void m_analyzerCOM_MenuPopupAsked(float X, float Y, bool Docked, bool GroupByBoxVisible, int RowCount, bool IsRowSelected, bool CanRefresh, string HitExtraInfo)
        {
            try
            {
                SyvoRix.CodeSMART2008_2K3.Globals.ResultPanes.SetNewButtonsVisibility(Globals.DteMain, Globals.addin, "DesignerAnalyzer");
                SyvoRix.CodeSMART2008_2K3.Globals.ResultPanes.ShowPopup(Globals.DteMain, Globals.addin, 0, Docked, GroupByBoxVisible, RowCount, IsRowSelected, CanRefresh, HitExtraInfo);
            }
            catch (Exception eXc)
            {
                SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Exception while opening the 'Result Pane' popup menu.", eXc);
            }
        }
        /// <summary>
        /// Opens the project item in its designer and selects one named control, or the root
        /// component when the name is empty. A null item is ignored.
        /// </summary>
        private void BrowseInCode(ProjectItem oProjectItem, string controlName)
        {
            if (oProjectItem == null)
            {
                return;
            }
            Window windowRes = oProjectItem.Open("{7651A702-06E5-11D1-8EBD-00A0C90F26EA}");
            windowRes.Activate();
            //
            DesignerWrapper designerWrapper = new DesignerWrapper(windowRes, oProjectItem);
            SelectComponent(designerWrapper, controlName);
        }
        private void SelectComponent(DesignerWrapper designerWrapper, string controlName)
        {
            // Get objects, check them
            if (designerWrapper == null)
            {
                return;
            }
            // Resolves the selection service type by its name in the System assembly and asks the
            // designer host for it; the result is cast directly to ISelectionService.
            ISelectionService svcSel = (ISelectionService)designerWrapper.DesignerHost.GetService(Type.GetType("System.ComponentModel.Design.ISelectionService,System"));
            //
            if (controlName.Length > 0)
            {
                // The control is looked up by its designer name in the host container.
                // SelectionTypes.Replace drops whatever was selected before.
                IComponent oComponent = designerWrapper.DesignerHost.Container.Components[controlName];
                svcSel.SetSelectedComponents(new object[] { oComponent }, SelectionTypes.Replace);
            }
            else
            {
                // An empty name selects the designer's root component.
                svcSel.SetSelectedComponents(new object[] { designerWrapper.DesignerHost.RootComponent }, SelectionTypes.Replace);
            }
        }
        /// <summary>
        /// Same lookup as SelectComponent, but for two names at once, with both controls replacing
        /// the current selection together. Unlike SelectComponent, an empty name is not mapped to
        /// the root component.
        /// </summary>
        private void SelectComponents(DesignerWrapper designerWrapper, string controlName1, string controlName2)
        {
            // Get objects, check them
            if (designerWrapper == null)
            {
                return;
            }
            ISelectionService svcSel = (ISelectionService)designerWrapper.DesignerHost.GetService(Type.GetType("System.ComponentModel.Design.ISelectionService,System"));
            //
            IComponent oComponent1 = designerWrapper.DesignerHost.Container.Components[controlName1];
            IComponent oComponent2 = designerWrapper.DesignerHost.Container.Components[controlName2];
            svcSel.SetSelectedComponents(new object[] { oComponent1, oComponent2 }, SelectionTypes.Replace);
        }
        #region " Rule ProblemFound events "
        /// <summary>
        /// Builds a fresh rule object for each option that is switched on, all sharing the one
        /// DesignerWrapper, and subscribes the matching Issue handler. It runs once per designer
        /// inside ProcessProjectItem, and DestroyAllObjectRules in that method's finally block
        /// undoes every subscription. Rules therefore never carry over from one designer to the
        /// next, and an option turned off between runs leaves its field null.
        /// </summary>
        private void CreateAllObjectRules(DesignerWrapper designerWrapper)
        {
            //
            if (Options._FormCaptionDefault)
            {
                m_oRuleFormCaption = new RuleFormCaption(designerWrapper);
                m_oRuleFormCaption.Issue += new RuleFormCaption.IssueEventHandler(m_oRuleFormCaption_Issue);
            }
            if (Options._FormDefaultCancel)
            {
                m_oRuleDefaultCancel = new RuleDefaultCancel(designerWrapper);
                m_oRuleDefaultCancel.Issue += new RuleDefaultCancel.IssueEventHandler(m_oRuleDefaultCancel_Issue);
            }
            if (Options._FormSizableFormsMinsize)
            {
                m_oRuleSizableForms = new RuleSizableFormsMinSize(designerWrapper);
                m_oRuleSizableForms.Issue += new RuleSizableFormsMinSize.IssueEventHandler(m_oRuleSizableForms_Issue);
            }
            if (Options._FormStartUpPosition)
            {
                m_oRuleStartPos = new RuleStartPos(designerWrapper);
                m_oRuleStartPos.Issue += new RuleStartPos.IssueEventHandler(m_oRuleStartPos_Issue);
            }
            //
            if (Options._CtlAllCaps)
            {
                m_oRuleAllCaps = new RuleAllCaps(designerWrapper);
                m_oRuleAllCaps.Issue += new RuleAllCaps.IssueEventHandler(m_oRuleAllCaps_Issue);
            }
            if (Options._CtlEmptyCaptions)
            {
                m_oRuleEmptyCaption = new RuleEmptyCaption(designerWrapper);
                m_oRuleEmptyCaption.Issue += new RuleEmptyCaption.IssueEventHandler(m_oRuleEmptyCaption_Issue);
            }
            if (Options._CtlHotkey)
            {
                m_oRuleHotKeys = new RuleHotkeys(designerWrapper);
                m_oRuleHotKeys.Issue += new RuleHotkeys.IssueEventHandler(m_oRuleHotKeys_Issue);
            }
            if (Options._CtlOkCancel)
            {
                m_oRuleOkCancel = new RuleOkCancel(designerWrapper);
                m_oRuleOkCancel.Issue += new RuleOkCancel.IssueEventHandler(m_oRuleOkCancel_Issue);
            }
            if (Options._CtlStandardHotkeys)
            {
                m_oRuleStdHotKey = new RuleStdHotKey(designerWrapper);
                m_oRuleStdHotKey.Issue += new RuleStdHotKey.IssueEventHandler(m_oRuleStdHotKey_Issue);
            }
            if (Options._FormTabOrder)
            {
                m_oRuleTabOrder = new RuleTabOrder(designerWrapper);
                m_oRuleTabOrder.Issue += new RuleTabOrder.IssueEventHandler(m_oRuleTabOrder_Issue);
            }
            // All designer rules
            if (Options._CtlDistanceMargins)
            {
                m_oRuleDesignerMargins = new RuleDesignerMargins(designerWrapper);
                m_oRuleDesignerMargins.Issue += new RuleDesignerMargins.IssueEventHandler(m_oRuleDesignerMargins_Issue);
            }
            if (Options._CtlSameSize)
            {
                m_oRuleDifferentSize = new RuleDifferentSize(designerWrapper);
                m_oRuleDifferentSize.Issue += new RuleDifferentSize.IssueEventHandler(m_oRuleDifferentSize_Issue);
            }
            if (Options._CtlMisaligned)
            {
                m_oRuleNotAligned = new RuleNotAligned(designerWrapper);
                m_oRuleNotAligned.Issue += new RuleNotAligned.IssueEventHandler(m_oRuleNotAligned_Issue);
            }
            if (Options._OtherFont)
            {
                m_oRuleFont = new RuleFont(designerWrapper);
                m_oRuleFont.Issue += new RuleFont.IssueEventHandler(m_oRuleFont_Issue);
            }
            if (Options._OtherSystemColor)
            {
                m_oRuleColor = new RuleColor(designerWrapper);
                m_oRuleColor.Issue += new RuleColor.IssueEventHandler(m_oRuleColor_Issue);
            }
        }
        // Rule - Sizable forms min size
        private void m_oRuleSizableForms_Issue(object sender, IssueEventArgs args)
        {
            // Each Issue handler passes the event fields, in the same order, to ProblemFound and
            // turns the severity enum into its name through GetSeverity; the sender is not used.
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName,
                                       args.ProjectItemPath, args.Category,
                                       args.Text, GetSeverity(args.Severity), args.ControlName);
        }
        // Rule - Color not default Ctl Color
        private void m_oRuleColor_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName,
                                       args.ProjectItemPath, args.Category,
                                       args.Text, GetSeverity(args.Severity), args.ControlName);
        }
        // Rule - Font not default Ctl Font
        private void m_oRuleFont_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName,
                                       args.ProjectItemPath, args.Category,
                                       args.Text, GetSeverity(args.Severity), args.ControlName);
        }
        // Rule - Not aligned
        private void m_oRuleNotAligned_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName,
                                       args.ProjectItemPath, args.Category,
                                       args.Text, GetSeverity(args.Severity), args.ControlName);
        }
        // Rule - Different size
        private void m_oRuleDifferentSize_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName,
                                       args.ProjectItemPath, args.Category,
                                       args.Text, GetSeverity(args.Severity), args.ControlName);
        }
        // Rule - Standard margin distance
        private void m_oRuleDesignerMargins_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName,
                                       args.ProjectItemPath, args.Category,
                                       args.Text, GetSeverity(args.Severity), args.ControlName);
        }
        // Rule - Tab order
        private void m_oRuleTabOrder_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName,
                                       args.ProjectItemPath, args.Category,
                                       args.Text, GetSeverity(args.Severity), args.ControlName);
        }
        /// <summary>
        /// Converts a severity to the text passed to ProblemFound; a value outside the five cases
        /// yields an empty string.
        /// </summary>
        private string GetSeverity(ESeverity severity)
        {
            switch (severity)
            {
                case ESeverity.Critical:
                    return "Critical";
                case ESeverity.High:
                    return "High";
                case ESeverity.Ignore:
                    return "Ignore";
                case ESeverity.Low:
                    return "Low";
                case ESeverity.Moderate:
                    return "Moderate";
            }
            return "";
        }
        // Rule - Standard hotkeys
        private void m_oRuleStdHotKey_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName,
                                       args.ProjectItemPath, args.Category,
                                       args.Text, GetSeverity(args.Severity), args.ControlName);
        }
        // Rule - OK, CANCEL
        private void m_oRuleOkCancel_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName,
                                       args.ProjectItemPath, args.Category,
                                       args.Text, GetSeverity(args.Severity), args.ControlName);
        }
        // Rule - Hotkeys
        private void m_oRuleHotKeys_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName,
                                       args.ProjectItemPath, args.Category,
                                       args.Text, GetSeverity(args.Severity), args.ControlName);
        }
        // Rule - Empty Caption
        private void m_oRuleEmptyCaption_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName,
                                       args.ProjectItemPath, args.Category,
                                       args.Text, GetSeverity(args.Severity), args.ControlName);
        }
        // Rule - Start position
        private void m_oRuleStartPos_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName,
                                       args.ProjectItemPath, args.Category,
                                       args.Text, GetSeverity(args.Severity), args.ControlName);
        }
        // Rule - Default cancel
        private void m_oRuleDefaultCancel_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName,
                                       args.ProjectItemPath, args.Category,
                                       args.Text, GetSeverity(args.Severity), args.ControlName);
        }
        // Rule - Form Caption
        private void m_oRuleFormCaption_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName,
                                       args.ProjectItemPath, args.Category,
                                       args.Text, GetSeverity(args.Severity), args.ControlName);
        }
        // Rule - All uppercase captions
        private void m_oRuleAllCaps_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName,
                                       args.ProjectItemPath, args.Category,
                                       args.Text, GetSeverity(args.Severity), args.ControlName);
        }
        /// <summary>
        /// Unsubscribes and nulls each rule that exists. Removing with a new delegate instance
        /// works because delegates compare equal when they wrap the same method on the same object.
        /// It is called from the finally block of ProcessProjectItem, so it also runs when a rule
        /// or the rule setup throws.
        /// </summary>
        private void DestroyAllObjectRules()
        {
            // Destroy object rules, event subscription too
            if (m_oRuleAllCaps != null)
            {
                m_oRuleAllCaps.Issue -= new RuleAllCaps.IssueEventHandler(m_oRuleAllCaps_Issue);
                m_oRuleAllCaps = null;
            }
            if (m_oRuleFormCaption != null)
            {
                m_oRuleFormCaption.Issue -= new RuleFormCaption.IssueEventHandler(m_oRuleFormCaption_Issue);
                m_oRuleFormCaption = null;
            }
            if (m_oRuleSizableForms != null)
            {
                m_oRuleSizableForms.Issue -= new RuleSizableFormsMinSize.IssueEventHandler(m_oRuleSizableForms_Issue);
                m_oRuleSizableForms = null;
            }
            if (m_oRuleDefaultCancel != null)
            {
                m_oRuleDefaultCancel.Issue -= new RuleDefaultCancel.IssueEventHandler(m_oRuleDefaultCancel_Issue);
                m_oRuleDefaultCancel = null;
            }
            if (m_oRuleEmptyCaption != null)
            {
                m_oRuleEmptyCaption.Issue -= new RuleEmptyCaption.IssueEventHandler(m_oRuleEmptyCaption_Issue);
                m_oRuleEmptyCaption = null;
            }
            if (m_oRuleHotKeys != null)
            {
                m_oRuleHotKeys.Issue -= new RuleHotkeys.IssueEventHandler(m_oRuleHotKeys_Issue);
                m_oRuleHotKeys = null;
            }
            if (m_oRuleOkCancel != null)
            {
                m_oRuleOkCancel.Issue -= new RuleOkCancel.IssueEventHandler(m_oRuleOkCancel_Issue);
                m_oRuleOkCancel = null;
            }
            if (m_oRuleStartPos != null)
            {
                m_oRuleStartPos.Issue -= new RuleStartPos.IssueEventHandler(m_oRuleStartPos_Issue);
                m_oRuleStartPos = null;
            }
            if (m_oRuleStdHotKey != null)
            {
                m_oRuleStdHotKey.Issue -= new RuleStdHotKey.IssueEventHandler(m_oRuleStdHotKey_Issue);
                m_oRuleStdHotKey = null;
            }
            if (m_oRuleTabOrder != null)
            {
                m_oRuleTabOrder.Issue -= new RuleTabOrder.IssueEventHandler(m_oRuleTabOrder_Issue);
                m_oRuleTabOrder = null;
            }
            if (m_oRuleDesignerMargins != null)
            {
                m_oRuleDesignerMargins.Issue -= new RuleDesignerMargins.IssueEventHandler(m_oRuleDesignerMargins_Issue);
                m_oRuleDesignerMargins = null;
            }
            if (m_oRuleDifferentSize != null)
            {
                m_oRuleDifferentSize.Issue -= new RuleDifferentSize.IssueEventHandler(m_oRuleDifferentSize_Issue);
                m_oRuleDifferentSize = null;
            }
            if (m_oRuleNotAligned != null)
            {
                m_oRuleNotAligned.Issue -= new RuleNotAligned.IssueEventHandler(m_oRuleNotAligned_Issue);
                m_oRuleNotAligned = null;
            }
            if (m_oRuleFont != null)
            {
                m_oRuleFont.Issue -= new RuleFont.IssueEventHandler(m_oRuleFont_Issue);
                m_oRuleFont = null;
            }
            if (m_oRuleColor != null)
            {
                m_oRuleColor.Issue -= new RuleColor.IssueEventHandler(m_oRuleColor_Issue);
                m_oRuleColor = null;
            }
        }
        #endregion
        /// <summary>
        /// Copies every row of the options table whose OperationID is 2 into Options through
        /// SetOption, keyed by OptionID. The table is created first if it is missing, so a new
        /// database gives an empty snapshot and SetOption is never called.
        /// </summary>
        private void LoadAnalysisTeamOptions()
        {

            MakeSureAnalysisTeamOptionsTableExists();
            // A snapshot recordset is used because the rows are only read here;
            // SaveAnalysisTeamOptions opens the table separately to edit it.
            DAO.Recordset recOptions = SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.OpenRecordset(Globals.dbTeam, "SELECT * FROM AnalysisOptions WHERE OperationID = 2",
                                                    RecordsetTypeEnum.dbOpenSnapshot);
            if (recOptions != null)
            {
                try
                {
                    // MoveFirst on an empty recordset raises an error, which is swallowed here;
                    // EOF is then already true and the loop does not run.
                    recOptions.MoveFirst();
                }
                catch { }
                while (recOptions.EOF == false)
                {
                    // Both columns go through Convert.ToString, so a null field value reaches
                    // SetOption as an empty string.
                    string id = Convert.ToString(recOptions.Fields["OptionID"].Value);
                    string val = Convert.ToString(recOptions.Fields["OptionValue"].Value);
                    Options.SetOption(id, val);
                    recOptions.MoveNext();
                }
                recOptions.Close();
            }
            recOptions = null;
        }
        /// <summary>
        /// Scans the database's table definitions for AnalysisOptions by exact, case-sensitive name
        /// and returns as soon as it finds it. Otherwise it defines the table with an ID column, an
        /// OperationID column that the load and save code filter on, and OptionID and OptionValue
        /// text columns of 255 characters. It then adds an index on ID and appends the table to the
        /// database.
        /// </summary>
        private void MakeSureAnalysisTeamOptionsTableExists()
        {

            TableDef oTableDef = null;
            foreach (TableDef tables in Globals.dbTeam.TableDefs)
            {
                if (tables.Name.Equals("AnalysisOptions"))
                {
                    return;
                }
            }
            oTableDef = SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.CreateTableDef(Globals.dbTeam, "AnalysisOptions");
            oTableDef.ValidationRule = "";
            oTableDef.ValidationText = "";
            // ID, OperationID, OptionID and OptionValue are the columns the load and save methods
            // use; the remaining arguments are passed to DAOWrapper.CreateField as they stand.
            SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.CreateField(oTableDef, "ID", DataTypeEnum.dbLong, 4, 17, true);
            SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.CreateField(oTableDef, "OperationID", DataTypeEnum.dbLong, 4, 2, true);
            SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.CreateField(oTableDef, "OptionID", DataTypeEnum.dbText, 255, 2, true);
            SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.CreateField(oTableDef, "OptionValue", DataTypeEnum.dbText, 255, 2, true);
            SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.CreateIndex(oTableDef, "ID", DataTypeEnum.dbLong, 4, false, true);
            Globals.dbTeam.TableDefs.Append(oTableDef);
        }
        /// <summary>
        /// Accepts a project only when it has items and a code model whose language GUID is one of
        /// the three accepted here. A null project, null ProjectItems or null CodeModel gives
        /// false.
        /// </summary>
        private bool CanProcessProject(Project project)
        {
            if (project == null)
            {
                return false;
            }
            else if (project.ProjectItems == null)
            {
                return false;
            }
            else if (project.CodeModel == null)
            {
                return false;
            }
            else if (project.CodeModel.Language != "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" &&
                     project.CodeModel.Language != "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}" &&
                     project.CodeModel.Language != "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}")
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// Decides whether an item is a designer the rules can run on, and returns false on any
        /// exception. The item needs a file code model in one of the three accepted language GUIDs,
        /// a name without ".designer." after its first character, and a SubType property of "form"
        /// or "usercontrol" in any letter case. It also needs a designer window with a document and
        /// a designer host. The check opens the item's designer window and does not close it.
        /// </summary>
        private bool CanProcessProjectItem(ProjectItem projectItem)
        {
            try
            {
                if (projectItem == null)
                {
                    return false;
                }
                else if (projectItem.FileCodeModel == null)
                {
                    return false;
                }
                switch (projectItem.FileCodeModel.Language)
                {
                    case "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}":
                    case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}":
                    case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}":
                        {
                            // An IndexOf result greater than 0 filters companion files such as
                            // "Form1.Designer.cs", where the match is at index 5. A name that
                            // begins with ".designer." gives 0 and passes this test.
                            if (projectItem.Name.ToLower().IndexOf(".designer.") > 0)
                            {
                                return false;
                            }
                            EnvDTE.Property oProperty = null;
                            // The SubType property is found by case-insensitive name; an item
                            // without one is rejected.
                            foreach (EnvDTE.Property property in projectItem.Properties)
                            {
                                if (property.Name.ToLower().Equals("subtype"))
                                {
                                    oProperty = property;
                                    break;
                                }
                            }
                            if (oProperty == null)
                            {
                                return false;
                            }
                            else if (Convert.ToString(oProperty.Value).ToLower() != "form" &&
                                     Convert.ToString(oProperty.Value).ToLower() != "usercontrol")
                            {
                                return false;
                            }
                            // GetDesignerHost works on a window, so the item is opened here with
                            // the same view-kind GUID the other methods use.
                            Window oWindow = projectItem.Open("{7651A702-06E5-11D1-8EBD-00A0C90F26EA}");
                            if (oWindow == null)
                            {
                                return false;
                            }
                            else if (oWindow.Document == null)
                            {
                                return false;
                            }
                            IDesignerHost designerHost = DesignerHelper.GetDesignerHost(oWindow);
                            if (designerHost == null)
                            {
                                return false;
                            }
                            return true;
                        }
                }
            }
            catch
            {
                return false;
            }
            // Reached when the language GUID matches none of the three cases.
            return false;
        }
        /// <summary>
        /// Runs every enabled rule on one designer. It first honours a stop request, and on every
        /// tenth call it closes all designers through Utils. It then opens this item and builds the
        /// rules, running each rule in its own try so one failing rule does not prevent the rest.
        /// The rules are always destroyed at the end.
        /// </summary>
        private void ProcessProjectItem(ProjectItem projectItem)
        {
            // A stop request sets the shared flag that ProcessProject and ProcessProjectItems
            // check, so the whole walk winds down, not just this item.
            if (SyvoRix.CodeSMART2008_2K3.Globals.Utils.IsOperationStopRequested())
            {
                m_bOperationStopped = true;
                return;
            }
            // The counter is tested before it is incremented, so Utils.CloseAllDesigners runs
            // while it is 0, 10, 20 and so on. For example, the eleventh call sees 10 and closes
            // the designers before opening its own.
            if (Utils.HowManyProjectItemsOpen % 10 == 0)
            {
                Utils.CloseAllDesigners();
            }
            Utils.HowManyProjectItemsOpen++;
            //
            Window oWindow;
            DesignerWrapper designerWrapper;
            try
            {
                // If opening or wrapping the designer fails, the error is reported with the item's
                // first file name and the item is skipped. No rules exist yet at that point, so
                // there is nothing to destroy.
                oWindow = projectItem.Open("{7651A702-06E5-11D1-8EBD-00A0C90F26EA}");
                designerWrapper = new DesignerWrapper(oWindow, projectItem);
            }
            catch (Exception eXc)
            {
                SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Exception while preprocessing designer '" + projectItem.get_FileNames((short)1) + "'.", eXc);
                return;
            }
            try
            {
                // CreateAllObjectRules sits inside the outer try. An exception while building
                // rules is therefore reported as a designer-level failure, and the finally block
                // still clears any rules already built.
                CreateAllObjectRules(designerWrapper);
                if (designerWrapper != null)
                {
                    // Run rules
                    string sRuleErrorMessage = "Exception while processing rule on designer '" + projectItem.get_FileNames((short)1) + "'.";
                    // The rules run in a fixed order that differs from the order they are created
                    // in. Their findings reach the grid only through the Issue handlers subscribed
                    // by CreateAllObjectRules.
                    if (m_oRuleFormCaption != null)
                    {
                        try
                        {
                            m_oRuleFormCaption.Process();
                        }
                        catch (Exception eXc)
                        {
                            // Per-rule errors share one message naming the designer file, and the
                            // remaining rules still run.
                            SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage(sRuleErrorMessage, eXc);
                        }
                    }
                    if (m_oRuleSizableForms != null)
                    {
                        try
                        {
                            m_oRuleSizableForms.Process();
                        }
                        catch (Exception eXc)
                        {
                            SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage(sRuleErrorMessage, eXc);
                        }
                    }
                    if (m_oRuleAllCaps != null)
                    {
                        try
                        {
                            m_oRuleAllCaps.Process();
                        }
                        catch (Exception eXc)
                        {
                            SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage(sRuleErrorMessage, eXc);
                        }
                    }
                    if (m_oRuleDefaultCancel != null)
                    {
                        try
                        {
                            m_oRuleDefaultCancel.Process();
                        }
                        catch (Exception eXc)
                        {
                            SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage(sRuleErrorMessage, eXc);
                        }
                    }
                    if (m_oRuleEmptyCaption != null)
                    {
                        try
                        {
                            m_oRuleEmptyCaption.Process();
                        }
                        catch (Exception eXc)
                        {
                            SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage(sRuleErrorMessage, eXc);
                        }
                    }
                    if (m_oRuleHotKeys != null)
                    {
                        try
                        {
                            m_oRuleHotKeys.Process();
                        }
                        catch (Exception eXc)
                        {
                            SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage(sRuleErrorMessage, eXc);
                        }
                    }
                    if (m_oRuleOkCancel != null)
                    {
                        try
                        {
                            m_oRuleOkCancel.Process();
                        }
                        catch (Exception eXc)
                        {
                            SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage(sRuleErrorMessage, eXc);
                        }
                    }
                    if (m_oRuleStartPos != null)
                    {
                        try
                        {
                            m_oRuleStartPos.Process();
                        }
                        catch (Exception eXc)
                        {
                            SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage(sRuleErrorMessage, eXc);
                        }
                    }
                    if (m_oRuleStdHotKey != null)
                    {
                        try
                        {
                            m_oRuleStdHotKey.Process();
                        }
                        catch (Exception eXc)
                        {
                            SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage(sRuleErrorMessage, eXc);
                        }
                    }
                    if (m_oRuleTabOrder != null)
                    {
                        try
                        {
                            m_oRuleTabOrder.Process();
                        }
                        catch (Exception eXc)
                        {
                            SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage(sRuleErrorMessage, eXc);
                        }
                    }
                    if (m_oRuleDesignerMargins != null)
                    {
                        try
                        {
                            m_oRuleDesignerMargins.Process();
                        }
                        catch (Exception eXc)
                        {
                            SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage(sRuleErrorMessage, eXc);
                        }
                    }
                    if (m_oRuleDifferentSize != null)
                    {
                        try
                        {
                            m_oRuleDifferentSize.Process();
                        }
                        catch (Exception eXc)
                        {
                            SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage(sRuleErrorMessage, eXc);
                        }
                    }
                    if (m_oRuleNotAligned != null)
                    {
                        try
                        {
                            m_oRuleNotAligned.Process();
                        }
                        catch (Exception eXc)
                        {
                            SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage(sRuleErrorMessage, eXc);
                        }
                    }
                    if (m_oRuleFont != null)
                    {
                        try
                        {
                            m_oRuleFont.Process();
                        }
                        catch (Exception eXc)
                        {
                            SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage(sRuleErrorMessage, eXc);
                        }
                    }
                    if (m_oRuleColor != null)
                    {
                        try
                        {
                            m_oRuleColor.Process();
                        }
                        catch (Exception eXc)
                        {
                            SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage(sRuleErrorMessage, eXc);
                        }
                    }
                }
            }
            catch (Exception eXc)
            {
                SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Exception while processing designer '" + projectItem.get_FileNames((short)1) + "'.", eXc);
            }
            finally
            {
                // Always runs, so the next designer starts with no rules or subscriptions left
                // over from this one.
                DestroyAllObjectRules();
            }
        }
        /// <summary>
        /// Walks one ProjectItems collection depth first and steps the status bar once for each
        /// item visited. Nested projects are handed to ProcessProject, and an item's children are
        /// visited before the item itself is checked. The walk breaks out as soon as
        /// m_bOperationStopped is set.
        /// </summary>
        private void ProcessProjectItems(ProjectItems projectItems)
        {
            if (m_bOperationStopped)
            {
                return;
            }
            foreach (ProjectItem projectItem in projectItems)
            {
                // The bar is stepped for every item, whether or not it turns out to be a designer;
                // EstimateProjectItems likewise counts items that are not designers.
                IncrementStatusBar(1, S_PROCESSING + projectItem.ContainingProject.Name + "." + projectItem.Name + "...");
                if (projectItem.SubProject != null)
                {
                    // An item holding a nested project is processed as a project and then skipped,
                    // so its own entry is never checked as a designer.
                    ProcessProject(projectItem.SubProject);
                    if (m_bOperationStopped)
                    { break; }
                    continue;
                }
                // Children are descended into only when the item belongs to this very collection.
                // An item whose Collection is another object does not have its children walked
                // from here, though the item itself is still checked below.
                if (projectItem.Collection.Equals(projectItems))
                {
                    if (projectItem.ProjectItems != null)
                    {
                        ProcessProjectItems(projectItem.ProjectItems);
                    }
                    if (m_bOperationStopped)
                    { break; }
                }
                if (CanProcessProjectItem(projectItem))
                {
                    ProcessProjectItem(projectItem);
                    if (m_bOperationStopped)
                    { break; }
                }
            }
        }
        /// <summary>
        /// Scans every window in the environment and processes those that hold a designer host and
        /// pass CanProcessProjectItem. The bar's maximum is the total window count, so non-designer
        /// windows also count toward it.
        /// </summary>
        private void ProcessAllOpenDesigners()
        {
            int i_Designers = Globals.DteMain.Windows.Count;
            InitStatusBar(i_Designers, "Processing all open designers...");
            //
            IDesignerHost codeWrapper;
            foreach (Window window in Globals.DteMain.Windows)
            {
                try
                {
                    // Reading the project item name can throw for some windows. The error is
                    // swallowed, so the scan continues but that window gets no step.
                    IncrementStatusBar(1, S_PROCESSING + window.ProjectItem.Name + "...");
                }
                catch { }
                // Every window is asked for a designer host; windows without one are skipped
                // before CanProcessProjectItem opens anything.
                codeWrapper = DesignerHelper.GetDesignerHost(window);
                if (window != null && codeWrapper != null)
                {
                    if (CanProcessProjectItem(window.ProjectItem))
                    {
                        ProcessProjectItem(window.ProjectItem);
                    }
                }
            }
            ShutdownStatusBar();
        }
        /// <summary>
        /// Returns at once after a stop, so later projects in a solution walk are skipped.
        /// Unsupported projects are passed over without an error.
        /// </summary>
        private void ProcessProject(Project project)
        {
            if (m_bOperationStopped)
            {
                return;
            }
            if (CanProcessProject(project))
            {
                ProcessProjectItems(project.ProjectItems);
            }
        }
        /// <summary>
        /// Counts the items in every supported project of the current solution to size the status
        /// bar, then processes each project in the given collection. While the count runs, the bar
        /// shows "Estimating..." with a maximum of 0; it is then replaced by a bar sized to the
        /// total.
        /// </summary>
        private void ProcessProjects(Projects projects)
        {
            InitStatusBar(0, "Estimating...");
            int i_Items = 0;
            foreach (Project project in Globals.DteMain.Solution.Projects)
            {
                if (CanProcessProject(project))
                {
                    i_Items = i_Items + EstimateProject(project);
                }
            }
            // This label stays until the first IncrementStatusBar call replaces it with the
            // per-item text.
            InitStatusBar(i_Items, "Starting analysis");
            // Process projects
            foreach (Project project in projects)
            {
                ProcessProject(project);
            }
            ShutdownStatusBar();
        }
        /// <summary>
        /// Runs a new search over m_Scope. Utils.SaveRefreshData is called first, and the data it
        /// saves is what the GetRefreshData methods later read in Refresh; the stop flag is then
        /// cleared. After the scope walk, Utils.CloseAllDesigners is called and the status bar is
        /// removed.
        /// </summary>
        private void Analyze()
        {
            Utils.SaveRefreshData();
            m_bOperationStopped = false;
            bool isOpen = false;
            switch (m_Scope)
            {
                case EScope.CurrentComponent:
                    // The CurrentComponent scope works on the active document's project item and
                    // needs that item to pass CanProcessProjectItem.
                    if (CanProcessProjectItem(Globals.DteMain.ActiveDocument.ProjectItem))
                    {
                        InitStatusBar(1, "Processing, please wait or press <Ctrl+C> to cancel; current item: " + Globals.DteMain.ActiveDocument.ProjectItem.Name + "...");
                        ProcessProjectItem(Globals.DteMain.ActiveDocument.ProjectItem);
                        // Any error while reading the active document again is ignored; only the
                        // final step of the bar is lost.
                        try
                        {
                            IncrementStatusBar(1, "Processing, please wait or press <Ctrl+C> to cancel; current item: " + Globals.DteMain.ActiveDocument.ProjectItem.Name + "...");
                        }
                        catch { }
                        ShutdownStatusBar();
                    }
                    break;
                case EScope.AllOpenDesigners:
                    ProcessAllOpenDesigners();
                    break;
                case EScope.CurrentProject:
                    isOpen = false;
                    Project prjX = null;
                    try
                    {
                        // The project of the active document is preferred. Any failure, such as
                        // having no active document, leaves prjX null.
                        prjX = Globals.DteMain.ActiveDocument.ProjectItem.ContainingProject;
                    }
                    catch
                    {
                    }
                    if (prjX == null)
                    {
                        // Falls back to the first of the active solution projects. When that array
                        // is empty, isOpen stays false and nothing is analysed.
                        Array prjsX = (Array)Globals.DteMain.ActiveSolutionProjects;
                        if (prjsX.Length > 0)
                        {
                            isOpen = true;
                            prjX = (Project)prjsX.GetValue(0);
                        }
                    }
                    else
                    {
                        isOpen = true;
                    }
                    if (isOpen && CanProcessProject(prjX))
                    {
                        InitStatusBar(EstimateProject(prjX), "Estimating...");
                        ProcessProject(prjX);
                        ShutdownStatusBar();
                    }
                    break;
                case EScope.EntireSolution:
                    ProcessProjects(Globals.DteMain.Solution.Projects);
                    break;
            }
            // Runs after every scope, including a stopped or empty one.
            Utils.CloseAllDesigners();
            ShutdownStatusBar();
        }
        // Get options
        public bool GetOption()
        {
            // The analyzer decides whether the options were validated. Options are read and
            // m_Scope updated only then, so a declined request leaves the previous scope in place.
            bool isValidated = false;
            isValidated = m_analyzerCOM.GetOption();
            if (isValidated)
            {
                Options.GetOptions();
                m_Scope = Options.Scope;
            }
            return isValidated;
        }
        /// <summary>
        /// Writes fourteen analysis options back to the AnalysisOptions table as rows with
        /// OperationID 2. A first pass edits existing rows whose OptionID is one of the fourteen
        /// names and marks them in found; a second pass appends a row for every name not found. For
        /// example, if only _FontName and _FontSize rows exist, the first pass updates those two
        /// and the second adds the other twelve.
        /// </summary>
        private void SaveAnalysisTeamOptions()
        {
            // Maps each OptionID to a slot from 0 to 13. The same slot indexes found and selects
            // the case in both switch statements, so all three must change together when an option
            // is added.
            Hashtable htIDs = new Hashtable();
            htIDs.Add("_DefaultFormCaption", 0);
            htIDs.Add("_StdMarginDistance", 1);
            htIDs.Add("_StdDistanceToMargin", 2);
            htIDs.Add("_StdDistanceToStd", 3);
            htIDs.Add("_MisallignedDeviation", 4);
            htIDs.Add("_SizeDeviation", 5);
            htIDs.Add("_OKCaption", 6);
            htIDs.Add("_CancelCaption", 7);
            htIDs.Add("_OKHotkey", 8);
            htIDs.Add("_CancelHotkey", 9);
            htIDs.Add("_ApplyHotkey", 10);
            htIDs.Add("_HelpHotkey", 11);
            htIDs.Add("_FontName", 12);
            htIDs.Add("_FontSize", 13);
            bool[] found = new bool[14];
            //
            DAO.Recordset recOptions = SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.OpenRecordset(Globals.dbTeam, "AnalysisOptions", RecordsetTypeEnum.dbOpenTable);
            for (int i = 0; i < 14; i++)
            {
                found[i] = false;
            }
            if (recOptions != null)
            {
                try
                {
                    recOptions.MoveFirst();
                }
                catch { }
                while (recOptions.EOF == false)
                {
                    // The table recordset holds the rows of every operation, so rows with any
                    // other OperationID are left untouched.
                    if (Convert.ToInt32(recOptions.Fields["OperationID"].Value) == 2)
                    {
                        string id = Convert.ToString(recOptions.Fields["OptionID"].Value);
                        // An OptionID missing from the map gives -1, which matches no case and
                        // leaves the row as it is. If several rows share the same OptionID, each
                        // of them is updated.
                        switch (htIDs[id] == null ? -1 : (int)htIDs[id])
                        {
                            case 0:
                                recOptions.Edit();
                                recOptions.Fields["OptionValue"].Value = Options._DefaultFormCaption;
                                SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.UpdateRecordset(recOptions);
                                found[0] = true;
                                break;
                            case 1:
                                recOptions.Edit();
                                recOptions.Fields["OptionValue"].Value = Options._StdMarginDistance;
                                SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.UpdateRecordset(recOptions);
                                found[1] = true;
                                break;
                            case 2:
                                recOptions.Edit();
                                recOptions.Fields["OptionValue"].Value = Options._StdDistanceToMargin;
                                SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.UpdateRecordset(recOptions);
                                found[2] = true;
                                break;
                            case 3:
                                recOptions.Edit();
                                recOptions.Fields["OptionValue"].Value = Options._StdDistanceToStd;
                                SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.UpdateRecordset(recOptions);
                                found[3] = true;
                                break;
                            case 4:
                                recOptions.Edit();
                                recOptions.Fields["OptionValue"].Value = Options._MisallignedDeviation;
                                SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.UpdateRecordset(recOptions);
                                found[4] = true;
                                break;
                            case 5:
                                recOptions.Edit();
                                recOptions.Fields["OptionValue"].Value = Options._SizeDeviation;
                                SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.UpdateRecordset(recOptions);
                                found[5] = true;
                                break;
                            case 6:
                                recOptions.Edit();
                                recOptions.Fields["OptionValue"].Value = Options._OKCaption;
                                SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.UpdateRecordset(recOptions);
                                found[6] = true;
                                break;
                            case 7:
                                recOptions.Edit();
                                recOptions.Fields["OptionValue"].Value = Options._CancelCaption;
                                SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.UpdateRecordset(recOptions);
                                found[7] = true;
                                break;
                            case 8:
                                recOptions.Edit();
                                recOptions.Fields["OptionValue"].Value = Options._OKHotkey;
                                SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.UpdateRecordset(recOptions);
                                found[8] = true;
                                break;
                            case 9:
                                recOptions.Edit();
                                recOptions.Fields["OptionValue"].Value = Options._CancelHotkey;
                                SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.UpdateRecordset(recOptions);
                                found[9] = true;
                                break;
                            case 10:
                                recOptions.Edit();
                                recOptions.Fields["OptionValue"].Value = Options._ApplyHotkey;
                                SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.UpdateRecordset(recOptions);
                                found[10] = true;
                                break;
                            case 11:
                                recOptions.Edit();
                                recOptions.Fields["OptionValue"].Value = Options._HelpHotkey;
                                SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.UpdateRecordset(recOptions);
                                found[11] = true;
                                break;
                            case 12:
                                recOptions.Edit();
                                recOptions.Fields["OptionValue"].Value = Options._FontName;
                                SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.UpdateRecordset(recOptions);
                                found[12] = true;
                                break;
                            case 13:
                                recOptions.Edit();
                                recOptions.Fields["OptionValue"].Value = Options._FontSize;
                                SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.UpdateRecordset(recOptions);
                                found[13] = true;
                                break;
                        }
                    }
                    recOptions.MoveNext();
                }
                recOptions.Close();
                recOptions = null;
            }
            // A second table recordset is opened for the appends.
            recOptions = SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.OpenRecordset(Globals.dbTeam, "AnalysisOptions", RecordsetTypeEnum.dbOpenTable);
            for (int i = 0; i < 14; i++)
            {
                if (found[i] == false)
                {
                    recOptions.AddNew();
                    // New rows get OperationID 2, so LoadAnalysisTeamOptions reads them back on
                    // the next run.
                    recOptions.Fields["OperationID"].Value = 2;
                    switch (i)
                    {
                        case 0:
                            recOptions.Fields["OptionID"].Value = "_DefaultFormCaption";
                            recOptions.Fields["OptionValue"].Value = Options._DefaultFormCaption;
                            break;
                        case 1:
                            recOptions.Fields["OptionID"].Value = "_StdMarginDistance";
                            recOptions.Fields["OptionValue"].Value = Options._StdMarginDistance;
                            break;
                        case 2:
                            recOptions.Fields["OptionID"].Value = "_StdDistanceToMargin";
                            recOptions.Fields["OptionValue"].Value = Options._StdDistanceToMargin;
                            break;
                        case 3:
                            recOptions.Fields["OptionID"].Value = "_StdDistanceToStd";
                            recOptions.Fields["OptionValue"].Value = Options._StdDistanceToStd;
                            break;
                        case 4:
                            recOptions.Fields["OptionID"].Value = "_MisallignedDeviation";
                            recOptions.Fields["OptionValue"].Value = Options._MisallignedDeviation;
                            break;
                        case 5:
                            recOptions.Fields["OptionID"].Value = "_SizeDeviation";
                            recOptions.Fields["OptionValue"].Value = Options._SizeDeviation;
                            break;
                        case 6:
                            recOptions.Fields["OptionID"].Value = "_OKCaption";
                            recOptions.Fields["OptionValue"].Value = Options._OKCaption;
                            break;
                        case 7:
                            recOptions.Fields["OptionID"].Value = "_CancelCaption";
                            recOptions.Fields["OptionValue"].Value = Options._CancelCaption;
                            break;
                        case 8:
                            recOptions.Fields["OptionID"].Value = "_OKHotkey";
                            recOptions.Fields["OptionValue"].Value = Options._OKHotkey;
                            break;
                        case 9:

                            recOptions.Fields["OptionID"].Value = "_CancelHotkey";
                            recOptions.Fields["OptionValue"].Value = Options._CancelHotkey;
                            break;
                        case 10:
                            recOptions.Fields["OptionID"].Value = "_ApplyHotkey";
                            recOptions.Fields["OptionValue"].Value = Options._ApplyHotkey;
                            break;
                        case 11:
                            recOptions.Fields["OptionID"].Value = "_HelpHotkey";
                            recOptions.Fields["OptionValue"].Value = Options._HelpHotkey;
                            break;
                        case 12:
                            recOptions.Fields["OptionID"].Value = "_FontName";
                            recOptions.Fields["OptionValue"].Value = Options._FontName;
                            break;
                        case 13:
                            recOptions.Fields["OptionID"].Value = "_FontSize";
                            recOptions.Fields["OptionValue"].Value = Options._FontSize;
                            break;
                    }
                    SyvoRix.CodeSMART2008_2K3.Globals.DAOWrapper.UpdateRecordset(recOptions);
                }
            }
            recOptions.Close();
            recOptions = null;
        }
        // Shutdown
        public void Shutdown()
        {
            // Events are disconnected before the analyzer's own Shutdown and before the field is
            // cleared. The static cleanup below runs even when no analyzer was ever created.
            if (m_analyzerCOM != null)
            {
                DisconnectFromCOMEvents();
                m_analyzerCOM.Shutdown();
                m_analyzerCOM = null;
            }
            Utils.ShutdownStaticObjects();
            Globals.ShutdownStaticObjects();
        }
        #region " CommandBars "
        private void CreateCommandbars()
        {
        }
        #endregion
        #region " Status "
        private void InitStatusBar(int Max, string Label)
        {
            // Each call creates a new status bar object and replaces the previous one without
            // clearing it. Max and Label are passed by reference to Init.
            m_statusBar = new CEnvStatusBar();
            m_statusBar.Init(ref Globals.DteMain, ref Max, ref Label);
        }
        private void IncrementStatusBar(int Step, string Label)
        {
            // Steps are ignored while no status bar exists.
            if (m_statusBar != null)
            {
                m_statusBar.Increment(ref Step, ref Label);
            }
        }
        private void ShutdownStatusBar()
        {
            // Clears and drops the bar, and later calls find null and do nothing. That is why
            // Analyze and Refresh can call this after a walk that has already shut the bar down.
            if (m_statusBar != null)
            {
                m_statusBar.Clear();
                m_statusBar = null;
            }
        }
        /// <summary>
        /// Any exception during the count makes this return 0 for the whole project instead of
        /// propagating the error.
        /// </summary>
        private int EstimateProject(Project prjX)
        {
            try
            {
                return EstimateProjectItems(prjX.ProjectItems);
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Counts one for each item belonging to this collection, plus all its descendants. A
        /// nested project adds its own estimate but no entry for itself; for example, a folder
        /// holding two files counts 1 + 2 = 3. An error while counting one item's children is
        /// swallowed, so that subtree adds only the parent's 1.
        /// </summary>
        private int EstimateProjectItems(ProjectItems piXs)
        {
            int i_Items = 0;
            foreach (ProjectItem pItem in piXs)
            {
                if (pItem.SubProject != null)
                {
                    if (CanProcessProject(pItem.SubProject))
                    {
                        i_Items = i_Items + EstimateProject(pItem.SubProject);
                    }
                    continue;
                }
                // This is the same Collection test that ProcessProjectItems applies before
                // descending into an item's children.
                if (pItem.Collection.Equals(piXs))
                {
                    if (pItem.ProjectItems != null)
                    {
                        try
                        {
                            i_Items = i_Items + EstimateProjectItems(pItem.ProjectItems);
                        }
                        catch
                        {
                        }
                    }
                    i_Items += 1;
                }
            }
            return i_Items;
        }
        #endregion
    }
}
