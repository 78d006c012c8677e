/*
 * Runs design-time checks on form and user-control designers through the Visual Studio automation
 * model and shows what it finds in a COM results pane held in m_analyzerCOM. Menu commands and
 * pane events arrive through HandleCommand and the m_analyzerCOM_ handlers and lead into
 * DoAnalysis. DoAnalysis loads team options from a DAO database and walks the chosen scope: the
 * active item, open designers, a project, a solution folder or the whole solution. For each
 * qualifying item it opens the designer, runs the enabled rule objects and forwards every Issue
 * event to the pane through ProblemFound. The recursive walk shares a status-bar progress object
 * and the m_bOperationStopped flag, options are written back afterwards, and the pane must exist
 * (created directly or on demand) before most pane commands.
 */
using System;
using SyvoRix.CodeSMART10.Globals;
using SharedGlobals = SyvoRix.CodeSMART10.Globals;
using EnvDTE;
using EnvDTE80;
using DraraRen;
using EvriVel;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
    [System.Runtime.InteropServices.ComVisible(false)]
    public partial class CDesigner
    {
        /// <summary>
        /// Prefix of the status-bar label while items are processed; callers append the item name
        /// (or project and item name joined by a dot) and "...".
        /// </summary>
        const string S_PROCESSING = "Processing, please wait or press <Ctrl+C> to cancel; current item: ";

        /// <summary>
        /// Rule objects exist only while one project item is processed: CreateAllObjectRules sets
        /// those whose option is on, ProcessProjectItem runs the non-null ones, and
        /// DestroyAllObjectRules unhooks and clears them again. A field left null means that rule
        /// is switched off for this item.
        /// </summary>
        private RuleFormCaption m_oRuleFormCaption;
        private RuleDefaultCancel m_oRuleDefaultCancel;
        private RuleStartPos m_oRuleStartPos;
        private RuleAllCaps m_oRuleAllCaps;
        private RuleEmptyCaption m_oRuleEmptyCaption;
        private RuleHotkeys m_oRuleHotKeys;
        private RuleOkCancel m_oRuleOkCancel;
        private RuleStdHotKey m_oRuleStdHotKey;
        private RuleTabOrder m_oRuleTabOrder;
        private RuleDesignerMargins m_oRuleDesignerMargins;
        private RuleDifferentSize m_oRuleDifferentSize;
        private RuleNotAligned m_oRuleNotAligned;
        private RuleFont m_oRuleFont;
        private RuleColor m_oRuleColor;
        private RuleSizableFormsMinSize m_oRuleSizableForms;
        /// <summary>
        /// Results pane object. It is null until CreateWindow runs and again after Shutdown, and
        /// IsCreated, ShowResults and DoAnalysis test it to build the pane on demand.
        /// </summary>
        private CDesignerAnalyzer m_analyzerCOM;
        /// <summary>
        /// Tool window that hosts the results pane, taken from the analyzer in CreateWindow. Every
        /// window member here does nothing or returns a default while it is null.
        /// </summary>
        private Window m_windowResults;
        /// <summary>
        /// Progress bar for the current walk. InitStatusBar replaces it, ShutdownStatusBar clears
        /// it and sets it to null, and IncrementStatusBar is skipped while it is null.
        /// </summary>
        private CEnvStatusBar m_statusBar;
        /// <summary>
        /// ProcessProjectItem sets this flag when a stop is requested, and ProcessProject and
        /// ProcessProjectItems test it after each step, so one cancel unwinds the whole recursive
        /// walk. Analyze and the refresh path reset it before they start.
        /// </summary>
        private bool m_bOperationStopped;
        /// <summary>
        /// Scope of the last accepted options request. GetOption overwrites it, and Refresh reuses
        /// it without asking again, so a refresh repeats the previous scope.
        /// </summary>
        private EScope m_Scope = EScope.CurrentComponent;

        /// <summary>
        /// Stores the automation objects, settings and DAO handles in static Globals fields.
        /// CreateWindow passes them on to the analyzer, and the option methods read dbTeam. Because
        /// the fields are static, a second instance would replace the values the first one sees.
        /// </summary>
        public CDesigner(DTE2 oDTE, AddIn AddinObject, CAppSettings oAppHKCU, CAppSettings oAppHKLM, DAO.Workspace oWorkspace, DAO.Database dbTeam)
        {
            Globals.DteMain = oDTE;
            Globals.oAppHKCU = oAppHKCU;
            Globals.oAppHKLM = oAppHKLM;
            Globals.addin = AddinObject;
            Globals.workspace = oWorkspace;
            Globals.dbTeam = dbTeam;
        }

        /// <summary>
        /// Drops the saved refresh data, then empties the grid. There is no null check here, so the
        /// pane must already have been created by CreateWindow, ShowResults or DoAnalysis.
        /// </summary>
        public void Clear()  
        {
            Utils.ClearRefreshData();
            m_analyzerCOM.ExecuteCommand((short)ECommands.Clear);
        }

        /// <summary>
        /// Maps a command name to a pane action. It returns true when the command was handled and
        /// false for any unknown name, so the caller can route that name elsewhere. Every branch
        /// except the two analysis ones calls m_analyzerCOM directly, so those branches need the
        /// pane to exist.
        /// </summary>
        public bool HandleCommand(string CmdName)
        {
            switch (CmdName)
            {
                case "DesignerAnalyzer":
                    DoAnalysis(false);
                    break;

                case "ResultPane_BrowseInCode":
                    m_analyzerCOM.ExecuteCommand((short)ECommands.BrowseInCode);
                    break;

                // Clearing the grid also drops the saved refresh data, so the results and the
                // target a refresh would repeat are discarded together.
                case "ResultPane_Clear":
                    m_analyzerCOM.ExecuteCommand((short)ECommands.Clear);
                    Utils.ClearRefreshData();
                    break;

                case "ResultPane_GroupBy":
                    m_analyzerCOM.ExecuteCommand((short)ECommands.GroupBy);
                    break;

                case "ResultPane_GrouByBox":
                    m_analyzerCOM.ExecuteCommand((short)ECommands.GroupByBox);
                    break;

                case "ResultPane_GroupByField":
                    // The tag holds a one-letter prefix followed by a field number. A tag starting
                    // with "C" adds the number to GroupByThisField, and any other prefix adds it
                    // to RemoveGroup. For example, "C3" sends 100 + 3 = 103 and "R2" sends 200 + 2
                    // = 202.
                    string sTag = ResultPanes.GroupByFieldTag;
                    short iCommand;
                    // GroupByThisField.. To..
                    if (sTag.StartsWith("C"))
                        iCommand = (short)ECommands.GroupByThisField;
                    // RemoveGroup.. from..
                    else
                        iCommand = (short)ECommands.RemoveGroup;
                    // Convert.ToInt16 throws on an empty or non-numeric remainder, and that
                    // exception is not caught in this method.
                    iCommand = (short)(iCommand + Convert.ToInt16(sTag.Substring(1)));
                    m_analyzerCOM.ExecuteCommand(iCommand);
                    break;

                case "ResultPane_Hide":
                    m_analyzerCOM.ExecuteCommand((short)ECommands.Hide);
                    break;

                // After the load, the refresh data from the last live analysis is dropped, as with
                // ResultPane_Clear.
                case "ResultPane_LoadFile":
                    m_analyzerCOM.ExecuteCommand((short)ECommands.LoadFile);
                    Utils.ClearRefreshData();
                    break;

                case "ResultPane_Print":
                    m_analyzerCOM.ExecuteCommand((short)ECommands.PrintPreview);
                    break;

                // Refresh reruns the stored scope without the options request, whereas
                // "DesignerAnalyzer" above asks for options first.
                case "ResultPane_Refresh":
                    DoAnalysis(true);
                    break;

                case "ResultPane_SaveFile":
                    m_analyzerCOM.ExecuteCommand((short)ECommands.SaveFile);
                    break;

                case "ResultPane_ShowFields":
                    m_analyzerCOM.ExecuteCommand((short)ECommands.ShowFileds);
                    break;

                case "ResultPane_SortBy":
                    m_analyzerCOM.ExecuteCommand((short)ECommands.Sort);
                    break;

                default:
                    return false;
            }
            return true;
        }

        /// <summary>
        /// Passes straight through to the pane; like the other pass-through commands, it needs the
        /// pane to exist.
        /// </summary>
        public void UpdateVisuals()
        {
            m_analyzerCOM.UpdateVisuals();
        }

        /// <summary>
        /// Closes the results window with vsSaveChangesYes and then also hides it. Nothing happens
        /// if no window was obtained.
        /// </summary>
        public void CloseWindow()
        {
            if (m_windowResults != null)
            {
                m_windowResults.Close(vsSaveChanges.vsSaveChangesYes);
                m_windowResults.Visible = false;
            }
        }

        /// <summary>
        /// Builds the results pane: it creates the analyzer, initialises it with the objects the
        /// constructor stored in Globals, hooks its events, then fetches its tool window and sets
        /// the tab image. emptyGrid is passed to Init unchanged.
        /// </summary>
        public void CreateWindow(bool emptyGrid)
        {
            CreateCommandbars();

            // Any failure in this block is reported and swallowed. If Init or a later step throws,
            // m_analyzerCOM already holds the new object, so IsCreated reports true while the
            // window field may still be null.
            try
            {
                m_analyzerCOM = new CDesignerAnalyzerClass();
                m_analyzerCOM.Init(
                    Globals.DteMain,
                    Globals.addin,
                    Globals.oAppHKCU,
                    Globals.oAppHKLM,
                    Globals.workspace,
                    Globals.dbTeam,
                    emptyGrid);

                // Events are hooked right after Init and before the window is fetched, and
                // Shutdown unhooks them before the analyzer is released.
                ConnectToCOMEvents();

                m_windowResults = m_analyzerCOM.WindowObject();
                if (m_windowResults != null)
                {
                    // The tab image has its own handler, so a failure there is only reported and
                    // the pane stays usable.
                    try
                    {
                        m_windowResults.SetTabPicture(SharedGlobals.CommandbarGlobals.GetResourceBitmap(SharedGlobals.EResImage.eciDesignerAnalyzer, Globals.DteMain));
                    }
                    catch (System.Exception ex)
                    {
                        // ignore error, only log
                        SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Exception while setting the 'Designer Analyzer' tab image.", ex);
                    }
                }
            }
            catch (System.Exception ex)
            {
                SharedGlobals.Utils.ExceptionMessage("Exception while creating the 'Designer Analyzer' objects.", ex);
            }
        }

        public bool IsCreated()
        {
            return (m_analyzerCOM != null);
        }

        /// <summary>
        /// Returns false while there is no window, so callers need no null check of their own.
        /// </summary>
        public bool IsVisible()
        {
            return ((m_windowResults != null) && m_windowResults.Visible);
        }

        /// <summary>
        /// Restores the fixed window title; skipped while no window exists.
        /// </summary>
        public void ResetCaptions()
        {
            if (m_windowResults != null)
                m_windowResults.Caption = "Designer Analyzer Results";
        }

        /// <summary>
        /// Reads false and ignores writes until a window exists.
        /// </summary>
        public bool AutoHides
        {
            get { return (m_windowResults != null) && m_windowResults.AutoHides; }
            set { if (m_windowResults != null) { m_windowResults.AutoHides = value; } }
        }

        /// <summary>
        /// Direct access to the results window. Setting it replaces what CreateWindow stored, and
        /// every window member here then works on the new value.
        /// </summary>
        public Window Window
        {
            get { return m_windowResults; }
            set { m_windowResults = value; }
        }

        /// <summary>
        /// Creates the pane on first use, passing emptyGrid to it, so emptyGrid only matters on
        /// that first call. If creation failed, nothing is shown and CreateWindow has already
        /// reported the error.
        /// </summary>
        public void ShowResults(bool emptyGrid = false)
        {
            if (m_analyzerCOM == null)
                CreateWindow(emptyGrid);

            if (m_analyzerCOM != null)
                m_analyzerCOM.ShowResults();
        }

        /// <summary>
        /// Pane event for an issue that involves two controls; it opens the designer and selects
        /// both controls.
        /// </summary>
        private void m_analyzerCOM_BrowseInCodeDiffSize(EnvDTE.ProjectItem oProjectItem, string ControlName1, string ControlName2)
        {
            BrowseInCodeDiffSize(oProjectItem, ControlName1, ControlName2);
        }

        /// <summary>
        /// Opens the item in the designer view, brings it to the front and selects the two named
        /// controls together. A null item does nothing.
        /// </summary>
        private void BrowseInCodeDiffSize(ProjectItem oProjectItem, string ControlName1, string ControlName2)
        {
            if (oProjectItem == null)
                return;

            Window oWindow = oProjectItem.Open("{7651A702-06E5-11D1-8EBD-00A0C90F26EA}");
            oWindow.Activate();

            DesignerWrapper designerWrapper = new DesignerWrapper(oWindow, oProjectItem);

            SelectComponents(designerWrapper, ControlName1, ControlName2);
        }

        private void m_analyzerCOM_BrowseInCodeAsked(EnvDTE.ProjectItem oProjectItem, string controlName)
        {
            BrowseInCode(oProjectItem, controlName);
        }

        /// <summary>
        /// Handles requests from the pane. NewSearch first checks that a project is open and then
        /// runs a full analysis with the options request, while Refresh reruns the previous scope.
        /// Any other command ID is ignored.
        /// </summary>
        private void m_analyzerCOM_OperationAsked(short CommandID, string AdditionalData)
        {
            if (CommandID == (short)ECommands.NewSearch)
            {
                if (!SharedGlobals.Utils.IsProjectOpen(Globals.DteMain, false))
                    return;
                DoAnalysis(false);
            }
            else if (CommandID == (short)ECommands.Refresh)
            {
                DoAnalysis(true);
            }
        }

        /// <summary>
        /// Entry point for both new and repeated analyses. It creates the pane when needed and goes
        /// on only if the pane now exists.
        /// </summary>
        public void DoAnalysis(bool isRefresh)
        {
            if (m_analyzerCOM == null)
                CreateWindow(false);
            if (m_analyzerCOM != null)
                PerformAnalysis(isRefresh);
        }

        /// <summary>
        /// Runs one analysis between PrepareOperation and FinishOperation on the pane. A new search
        /// proceeds only when the options request is accepted. A refresh proceeds only when
        /// Utils.CanRefresh allows it, and it clears the stop flag itself because Refresh, unlike
        /// Analyze, does not. Team options are loaded before the walk, so the rule switches and
        /// settings in Options include the stored team values.
        /// </summary>
        private void PerformAnalysis(bool isRefresh)
        {
            bool bOptionsLoaded = false;
            try
            {
                if (!isRefresh)
                {
                    // When GetOption returns false nothing is analysed and no options are saved,
                    // but the finally block still resets the status text.
                    if (GetOption())
                    {
                        LoadAnalysisTeamOptions();
                        bOptionsLoaded = true;
                        // Both paths pass NewSearch to PrepareOperation and FinishOperation, even
                        // on a refresh.
                        m_analyzerCOM.PrepareOperation((short)ECommands.NewSearch);
                        Analyze();
                        m_analyzerCOM.FinishOperation((short)ECommands.NewSearch);
                    }
                }
                else
                    if (Utils.CanRefresh)
                    {
                        LoadAnalysisTeamOptions();
                        bOptionsLoaded = true;
                        m_bOperationStopped = false;
                        m_analyzerCOM.PrepareOperation((short)ECommands.NewSearch);
                        Refresh();
                        m_analyzerCOM.FinishOperation((short)ECommands.NewSearch);
                    }
            }
            catch (System.Exception ex)
            {
                // Exceptions from loading options, preparing the pane or walking the scope end up
                // here, and FinishOperation is then skipped for this run.
                SharedGlobals.Utils.ExceptionMessage("Exception while analyzing designers.", ex);
            }
            finally
            {
                // Options are written back when they were loaded, even when the analysis failed.
                // The status text is reset to "Ready" in every case.
                if (bOptionsLoaded)
                    SaveAnalysisTeamOptions();

                //Restore message in the footer of the main window
                Globals.DteMain.StatusBar.Text = "Ready";
            }
        }

        /// <summary>
        /// Repeats the last analysis from the data saved by Analyze and picks the walk by m_Scope.
        /// CurrentComponent and AllOpenDesigners both reprocess the one saved project item.
        /// EntireSolution walks the solution as it is now rather than any saved data.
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
                case EScope.SolutionFolder:
                    RefreshSolutionFolder();
                    break;
                case EScope.EntireSolution:
                    RefreshSolution();
                    break;
            }
            // Any branch may have created a progress bar, and clearing it here covers them all. A
            // second clear does nothing because ShutdownStatusBar checks for null.
            ShutdownStatusBar();
        }

        /// <summary>
        /// Refreshes a solution-folder scope from the saved project. When that project's own object
        /// is not a SolutionFolder, the parent item's containing project is tried instead, and if
        /// neither yields a folder nothing is refreshed.
        /// </summary>
        private void RefreshSolutionFolder()
        {
            Project project = Utils.GetRefreshData_Project();
            SolutionFolder folder = project.Object as SolutionFolder;
            if (folder == null)
            {
                try
                {
                    //As the folder was deleted the project is just like a normal project...
                    folder = project.ParentProjectItem.ContainingProject.Object as SolutionFolder;
                }
                catch { }
                if (folder == null)
                    return;
            }
            // The saved project itself is estimated and walked; the folder found above only
            // decides whether to continue.
            if (CanProcessProject(project))
            {
                InitStatusBar(EstimateProject(project), "Estimating...");
                ProcessProject(project);
            }
        }

        private void RefreshSolution()
        {
            ProcessProjects(Globals.DteMain.Solution.Projects);
        }

        /// <summary>
        /// Walks the saved project again with a progress bar sized by EstimateProject. Nothing
        /// happens if CanProcessProject rejects the project, which includes a null saved project.
        /// </summary>
        private void RefreshProject()
        {
            Project project = Utils.GetRefreshData_Project();
            if (CanProcessProject(project))
            {
                InitStatusBar(EstimateProject(project), "Estimating...");
                ProcessProject(project);
            }
        }

        /// <summary>
        /// Re-analyses the single saved item. The bar is sized 1 and stepped once after processing,
        /// so it goes from empty to full.
        /// </summary>
        private void RefreshProjectItem()
        {
            ProjectItem projectItem = Utils.GetRefreshData_ProjectItem();
            if (CanProcessProjectItem(projectItem))
            {
                InitStatusBar(1, S_PROCESSING + projectItem.Name + "...");
                ProcessProjectItem(projectItem);
                IncrementStatusBar(1, S_PROCESSING + projectItem.Name + "...");
            }
        }

        /// <summary>
        /// Pane request for its context menu. Button visibility is set first, then the popup is
        /// shown with the pane's state flags. Errors are reported here and never reach the pane.
        /// </summary>
        private void m_analyzerCOM_MenuPopupAsked(float X, float Y, bool Docked, bool GroupByBoxVisible, int RowCount, bool IsRowSelected, bool CanRefresh, string HitExtraInfo)
        {
            try
            {
                ResultPanes.SetNewButtonsVisibility(Globals.DteMain, Globals.addin, "DesignerAnalyzer");
                ResultPanes.ShowPopup(Globals.DteMain, Globals.addin, 0, Docked, GroupByBoxVisible, RowCount, IsRowSelected, CanRefresh, HitExtraInfo);
            }
            catch (System.Exception ex)
            {
                SharedGlobals.Utils.ExceptionMessage("Exception while opening the 'Result Pane' popup menu.", ex);
            }
        }

        /// <summary>
        /// Opens the item in the designer view and selects the named control, or the root component
        /// when the name is empty. A null item does nothing.
        /// </summary>
        private void BrowseInCode(ProjectItem oProjectItem, string controlName)
        {
            if (oProjectItem == null)
                return;

            Window oWindow = oProjectItem.Open("{7651A702-06E5-11D1-8EBD-00A0C90F26EA}");
            oWindow.Activate();

            DesignerWrapper designerWrapper = new DesignerWrapper(oWindow, oProjectItem);

            SelectComponent(designerWrapper, controlName);
        }

        /// <summary>
        /// Selects one component in the designer through the host's ISelectionService and replaces
        /// the current selection. The name is looked up in the host container's Components
        /// collection.
        /// </summary>
        private void SelectComponent(DesignerWrapper designerWrapper, string controlName)
        {
            if (designerWrapper == null)
                return;

            System.ComponentModel.Design.ISelectionService selectionService = (System.ComponentModel.Design.ISelectionService)designerWrapper.DesignerHost.GetService(typeof(System.ComponentModel.Design.ISelectionService));
            if (controlName.Length > 0)
            {
                System.ComponentModel.IComponent component = designerWrapper.DesignerHost.Container.Components[controlName];
                selectionService.SetSelectedComponents(new object[] { component }, System.ComponentModel.Design.SelectionTypes.Replace);
            }
            else
            {
                selectionService.SetSelectedComponents(new object[] { designerWrapper.DesignerHost.RootComponent }, System.ComponentModel.Design.SelectionTypes.Replace);
            }

        }

        /// <summary>
        /// Replaces the selection with two components looked up by name, so both show as selected
        /// at once.
        /// </summary>
        private void SelectComponents(DesignerWrapper designerWrapper, string controlName1, string controlName2)
        {
            if (designerWrapper == null)
                return;

            System.ComponentModel.Design.ISelectionService selectionService = (System.ComponentModel.Design.ISelectionService)designerWrapper.DesignerHost.GetService(typeof(System.ComponentModel.Design.ISelectionService));
            System.ComponentModel.IComponent component1 = designerWrapper.DesignerHost.Container.Components[controlName1];
            System.ComponentModel.IComponent component2 = designerWrapper.DesignerHost.Container.Components[controlName2];

            selectionService.SetSelectedComponents(new object[] { component1, component2 }, System.ComponentModel.Design.SelectionTypes.Replace);
        }


        /// <summary>
        /// Creates one rule object per enabled option, each bound to this designer, and subscribes
        /// to its Issue event. It must run before the Process calls in ProcessProjectItem and be
        /// undone by DestroyAllObjectRules before the next item, because each rule holds the
        /// wrapper of a single designer.
        /// </summary>
        private void CreateAllObjectRules(DesignerWrapper designerWrapper)
        {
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

        /// <summary>
        /// Every rule Issue handler forwards the event's project, item, path, category, text and
        /// control name to the pane unchanged and only turns the severity into text through
        /// GetSeverity.
        /// </summary>
        private void m_oRuleSizableForms_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName, args.ProjectItemPath, args.Category, args.Text, GetSeverity(args.Severity), args.ControlName);
        }

        private void m_oRuleColor_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName, args.ProjectItemPath, args.Category, args.Text, GetSeverity(args.Severity), args.ControlName);
        }

        private void m_oRuleFont_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName, args.ProjectItemPath, args.Category, args.Text, GetSeverity(args.Severity), args.ControlName);
        }

        private void m_oRuleNotAligned_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName, args.ProjectItemPath, args.Category, args.Text, GetSeverity(args.Severity), args.ControlName);
        }

        private void m_oRuleDifferentSize_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName, args.ProjectItemPath, args.Category, args.Text, GetSeverity(args.Severity), args.ControlName);
        }

        private void m_oRuleDesignerMargins_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName, args.ProjectItemPath, args.Category, args.Text, GetSeverity(args.Severity), args.ControlName);
        }

        private void m_oRuleTabOrder_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName, args.ProjectItemPath, args.Category, args.Text, GetSeverity(args.Severity), args.ControlName);
        }

        /// <summary>
        /// Turns a severity into the text shown in the pane; for example, ESeverity.High gives
        /// "High". Any value outside the five listed cases gives an empty string.
        /// </summary>
        private string GetSeverity(ESeverity severity)
        {
            switch (severity)
            {
                case ESeverity.Critical: return "Critical";
                case ESeverity.High: return "High";
                case ESeverity.Ignore: return "Ignore";
                case ESeverity.Low: return "Low";
                case ESeverity.Moderate: return "Moderate";
            }
            return "";
        }

        private void m_oRuleStdHotKey_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName, args.ProjectItemPath, args.Category, args.Text, GetSeverity(args.Severity), args.ControlName);
        }

        private void m_oRuleOkCancel_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName, args.ProjectItemPath, args.Category, args.Text, GetSeverity(args.Severity), args.ControlName);
        }


        private void m_oRuleHotKeys_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName, args.ProjectItemPath, args.Category, args.Text, GetSeverity(args.Severity), args.ControlName);
        }

        private void m_oRuleEmptyCaption_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName, args.ProjectItemPath, args.Category, args.Text, GetSeverity(args.Severity), args.ControlName);
        }

        private void m_oRuleStartPos_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName, args.ProjectItemPath, args.Category, args.Text, GetSeverity(args.Severity), args.ControlName);
        }

        private void m_oRuleDefaultCancel_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName, args.ProjectItemPath, args.Category, args.Text, GetSeverity(args.Severity), args.ControlName);
        }

        private void m_oRuleFormCaption_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName, args.ProjectItemPath, args.Category, args.Text, GetSeverity(args.Severity), args.ControlName);
        }

        private void m_oRuleAllCaps_Issue(object sender, IssueEventArgs args)
        {
            m_analyzerCOM.ProblemFound(args.ProjectName, args.ProjectItemName, args.ProjectItemPath, args.Category, args.Text, GetSeverity(args.Severity), args.ControlName);
        }

        /// <summary>
        /// Unsubscribes every rule that exists and sets its field to null, so a later item never
        /// sees rules or handlers from an earlier one. Removing with a newly built delegate works
        /// because delegates to the same method on the same target compare equal.
        /// </summary>
        private void DestroyAllObjectRules()
        {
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

            if (m_oRuleDefaultCancel != null)
            {
                m_oRuleDefaultCancel.Issue -= new RuleDefaultCancel.IssueEventHandler(m_oRuleDefaultCancel_Issue);
                m_oRuleDefaultCancel = null;
            }

            if (m_oRuleSizableForms != null)
            {
                m_oRuleSizableForms.Issue -= new RuleSizableFormsMinSize.IssueEventHandler(m_oRuleSizableForms_Issue);
                m_oRuleSizableForms = null;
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

        /// <summary>
        /// Reads every stored option row for operation 2 and passes each OptionID and OptionValue
        /// pair to Options.SetOption. The table is created first if it is missing, and the query
        /// leaves out rows for other operations.
        /// </summary>
        private void LoadAnalysisTeamOptions()
        {
            DAO.Recordset rs;

            // Make sure the table exists
            MakeSureAnalysisTeamOptionsTableExists();

            // A snapshot recordset is a read-only view of the rows; SaveAnalysisTeamOptions opens
            // the table separately when it writes.
            rs = DAOWrapper.OpenRecordset(Globals.dbTeam, "SELECT * FROM AnalysisOptions WHERE OperationID = 2", DAO.RecordsetTypeEnum.dbOpenSnapshot);

            if (rs != null)
            {
                try
                {
                    // MoveFirst raises an error on an empty recordset. That error is ignored, and
                    // the EOF test below then ends the loop at once.
                    rs.MoveFirst();
                }
                catch { }
                while (!rs.EOF)
                {
                    // Both columns are cast straight to string, so each row is expected to hold
                    // text in them.
                    string sOptionID = (string)rs.Fields["OptionID"].Value;
                    string sOptionValue = (string)rs.Fields["OptionValue"].Value;

                    Options.SetOption(sOptionID, sOptionValue);

                    rs.MoveNext();
                }
                rs.Close();
            }
            rs = null;
        }

        /// <summary>
        /// Creates the AnalysisOptions table when no table has exactly that name. The name test is
        /// a case-sensitive string compare.
        /// </summary>
        private void MakeSureAnalysisTeamOptionsTableExists()
        {
            DAO.TableDef td = null;

            foreach (DAO.TableDef tableDef in Globals.dbTeam.TableDefs)
            {
                if (tableDef.Name.Equals("AnalysisOptions"))
                    return;
            }
            // At this point the table was not found, so create it!
            td = DAOWrapper.CreateTableDef(Globals.dbTeam, "AnalysisOptions");
            td.ValidationRule = "";
            td.ValidationText = "";

            // Four columns: an auto-incremented ID, the OperationID that the load and save code
            // filter on (2 for this analysis), and OptionID and OptionValue as text of up to 255
            // characters.
            DAOWrapper.CreateField(td, "ID", DAO.DataTypeEnum.dbLong, 4, (int)(DAO.FieldAttributeEnum.dbAutoIncrField | DAO.FieldAttributeEnum.dbFixedField), true);
            DAOWrapper.CreateField(td, "OperationID", DAO.DataTypeEnum.dbLong, 4, (int)DAO.FieldAttributeEnum.dbVariableField, true);
            DAOWrapper.CreateField(td, "OptionID", DAO.DataTypeEnum.dbText, 255, (int)DAO.FieldAttributeEnum.dbVariableField, true);
            DAOWrapper.CreateField(td, "OptionValue", DAO.DataTypeEnum.dbText, 255, (int)DAO.FieldAttributeEnum.dbVariableField, true);
            DAOWrapper.CreateIndex(td, "ID", DAO.DataTypeEnum.dbLong, 4, false, true);
            // Appending the definition is the step that creates the table in the database, so the
            // fields and the index must be added before it.
            Globals.dbTeam.TableDefs.Append(td);
        }

        #region Process

        /// <summary>
        /// Accepts a project when its code model reports one of the three language GUIDs marked
        /// below, or when it is a solution folder that is not hidden. A null project gives false.
        /// </summary>
        private bool CanProcessProject(EnvDTE.Project prjX)
        {
            if (prjX == null)
                return false;

            EnvDTE.CodeModel codeModel = null;
            // Reading CodeModel can throw for some kinds of project; a failure leaves it null, and
            // then only the solution-folder test remains.
            try
            {
                codeModel = prjX.CodeModel;
            }
            catch { }

            if (codeModel != null)
            {
                if (codeModel.Language.Equals("{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"))
                    return true;                // that is for csharp
                if (codeModel.Language == "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}")
                    return true;                // that is for vb
                if (codeModel.Language == "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}")
                    return true;                // that is for vj#
            }
            EnvDTE80.SolutionFolder sfX = prjX.Object as EnvDTE80.SolutionFolder;
            if (sfX != null)
            {
                if (!sfX.Hidden)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Decides whether an item is a form or user-control designer that can be analysed. The
        /// item needs a file code model in one of the three languages, a name without ".designer."
        /// after its first character and a SubType of form or usercontrol in any case. It must also
        /// open in the designer view with a document and a designer host. Any exception counts as
        /// false.
        /// </summary>
        private bool CanProcessProjectItem(EnvDTE.ProjectItem projectItem)
        {
            bool bParse = false;
            try
            {
                if (projectItem == null)
                    return false;
                if (projectItem.FileCodeModel == null)
                    return false;

                string language = projectItem.FileCodeModel.Language;
                
                if (language != "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}")
                    if (language != "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}")
                        if (language != "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}")
                            return false;

                // IndexOf must be greater than 0. "Form1.Designer.cs" in lower case holds
                // ".designer." at index 5, so it is skipped, while "Form1.cs" gives -1 and goes
                // on.
                if (projectItem.Name.ToLower().IndexOf(".designer.") > 0)               // It is a .Designer file!
                    return false;                

                // Now examine if this item is a Form designer or something else...
                EnvDTE.Property prop = null;
                // The SubType property is found by name, ignoring case; an item without it is not
                // a designer candidate.
                foreach (EnvDTE.Property propX in projectItem.Properties)
                {
                    if (propX.Name.ToLower().Equals("subtype"))
                    {
                        prop = propX;
                        break;
                    }
                }
                if (prop == null)
                    return false;
                if ((prop.Value.ToString().ToLower() != "form") && (prop.Value.ToString().ToLower() != "usercontrol"))
                    return false;							// only defined for Form and UserControl
                
                // This test opens the designer as a side effect. The window stays open until
                // Utils.CloseAllDesigners runs, which ProcessProjectItem does every ten items and
                // Analyze does at the end.
                Window designerWindow = projectItem.Open("{7651A702-06E5-11D1-8EBD-00A0C90F26EA}");
                if (designerWindow == null)
                    return false;

                // The next statement will issue an exception if the Designer cannot be opened.
                // This means we need to trap it and ignore the failure...
                if (designerWindow.Document == null)
                    return false;
                if (DesignerHelper.GetDesignerHost(designerWindow) == null)
                    return false;

                // If we got until here then we can parse this item!
                bParse = true;
            }
            catch { }
            
            return bParse;
        }

        private void ProcessProjectItem(EnvDTE.ProjectItem projectItem)
        {
            // A stop request sets m_bOperationStopped, so the callers in the recursive walk return
            // as well.
            if (SharedGlobals.Utils.IsOperationStopRequested())
            {
                m_bOperationStopped = true;
                return;
            }

            // Limits how many designers stay open: whenever the counter is a multiple of ten, all
            // designers are closed before the next one opens. With the counter at 0 they are
            // closed before the first item, at 10 before the eleventh, and so on.
            if (Utils.HowManyProjectItemsOpen % 10 == 0)
                Utils.CloseAllDesigners();
            Utils.HowManyProjectItemsOpen++;

            DesignerWrapper designerWrapper;

            // Open the Designer Window for this ProjectItem and get the IDesignerHost interface
            try
            {
                // The wrapper bundles the window and the item for the rules. If opening fails, the
                // item is reported and skipped before any rule is created.
                Window window = projectItem.Open("{7651A702-06E5-11D1-8EBD-00A0C90F26EA}");
                designerWrapper = new DesignerWrapper(window, projectItem);
            }
            catch (System.Exception ex)
            {
                // FileNames is indexed from 1 in the automation model, so FileNames[1] is the
                // item's first file.
                SharedGlobals.Utils.ExceptionMessage("Exception while preprocessing designer '" + projectItem.FileNames[1] + "'.", ex);
                return;
            }

            try
            {
                CreateAllObjectRules(designerWrapper);

                if (designerWrapper != null)
                {
                    // One message serves every rule failure on this designer and is built only
                    // once.
                    string excMessage = "Exception while processing rule on designer '" + projectItem.FileNames[1] + "'.";

                    // Rules run in this fixed order, which differs from the creation order in
                    // CreateAllObjectRules. Each Process call raises Issue events that reach the
                    // pane through the handlers above, and each call has its own handler, so one
                    // failing rule does not stop the rest.
                    if (m_oRuleFormCaption != null)
                    {
                        try
                        {
                            m_oRuleFormCaption.Process();
                        }
                        catch (System.Exception ex)
                        {
                            SharedGlobals.Utils.ExceptionMessage(excMessage, ex);
                        }
                    }
                    if (m_oRuleSizableForms != null)
                    {
                        try
                        {
                            m_oRuleSizableForms.Process();
                        }
                        catch (System.Exception ex)
                        {
                            SharedGlobals.Utils.ExceptionMessage(excMessage, ex);
                        }
                    }

                    if (m_oRuleAllCaps != null)
                    {
                        try
                        {
                            m_oRuleAllCaps.Process();
                        }
                        catch (System.Exception ex)
                        {
                            SharedGlobals.Utils.ExceptionMessage(excMessage, ex);
                        }
                    }

                    if (m_oRuleDefaultCancel != null)
                    {
                        try
                        {
                            m_oRuleDefaultCancel.Process();
                        }
                        catch (System.Exception ex)
                        {
                            SharedGlobals.Utils.ExceptionMessage(excMessage, ex);
                        }
                    }

                    if (m_oRuleEmptyCaption != null)
                    {
                        try
                        {
                            m_oRuleEmptyCaption.Process();
                        }
                        catch (System.Exception ex)
                        {
                            SharedGlobals.Utils.ExceptionMessage(excMessage, ex);
                        }
                    }

                    if (m_oRuleHotKeys != null)
                    {
                        try
                        {
                            m_oRuleHotKeys.Process();
                        }
                        catch (System.Exception ex)
                        {
                            SharedGlobals.Utils.ExceptionMessage(excMessage, ex);
                        }
                    }

                    if (m_oRuleOkCancel != null)
                    {
                        try
                        {
                            m_oRuleOkCancel.Process();
                        }
                        catch (System.Exception ex)
                        {
                            SharedGlobals.Utils.ExceptionMessage(excMessage, ex);
                        }
                    }

                    if (m_oRuleStartPos != null)
                    {
                        try
                        {
                            m_oRuleStartPos.Process();
                        }
                        catch (System.Exception ex)
                        {
                            SharedGlobals.Utils.ExceptionMessage(excMessage, ex);
                        }
                    }

                    if (m_oRuleStdHotKey != null)
                    {
                        try
                        {
                            m_oRuleStdHotKey.Process();
                        }
                        catch (System.Exception ex)
                        {
                            SharedGlobals.Utils.ExceptionMessage(excMessage, ex);
                        }
                    }

                    if (m_oRuleTabOrder != null)
                    {
                        try
                        {
                            m_oRuleTabOrder.Process();
                        }
                        catch (System.Exception ex)
                        {
                            SharedGlobals.Utils.ExceptionMessage(excMessage, ex);
                        }
                    }

                    if (m_oRuleDesignerMargins != null)
                    {
                        try
                        {
                            m_oRuleDesignerMargins.Process();
                        }
                        catch (System.Exception ex)
                        {
                            SharedGlobals.Utils.ExceptionMessage(excMessage, ex);
                        }
                    }

                    if (m_oRuleDifferentSize != null)
                    {
                        try
                        {
                            m_oRuleDifferentSize.Process();
                        }
                        catch (System.Exception ex)
                        {
                            SharedGlobals.Utils.ExceptionMessage(excMessage, ex);
                        }
                    }

                    if (m_oRuleNotAligned != null)
                    {
                        try
                        {
                            m_oRuleNotAligned.Process();
                        }
                        catch (System.Exception ex)
                        {
                            SharedGlobals.Utils.ExceptionMessage(excMessage, ex);
                        }
                    }

                    if (m_oRuleFont != null)
                    {
                        try
                        {
                            m_oRuleFont.Process();
                        }
                        catch (System.Exception ex)
                        {
                            SharedGlobals.Utils.ExceptionMessage(excMessage, ex);
                        }
                    }

                    if (m_oRuleColor != null)
                    {
                        try
                        {
                            m_oRuleColor.Process();
                        }
                        catch (System.Exception ex)
                        {
                            SharedGlobals.Utils.ExceptionMessage(excMessage, ex);
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                SharedGlobals.Utils.ExceptionMessage("Exception while processing designer '" + projectItem.FileNames[1] + "'.", ex);
            }
            finally
            {
                // Runs even when an exception escapes the rule calls, so rule objects and
                // subscriptions never carry over to the next item.
                DestroyAllObjectRules();
            }
        }

        /// <summary>
        /// Walks one item collection depth first. Each item steps the progress bar and sub-projects
        /// go to ProcessProject. Children of an item in this collection are walked before the item
        /// itself is tested, and qualifying items are analysed. A stop request ends the walk after
        /// the current step.
        /// </summary>
        private void ProcessProjectItems(EnvDTE.ProjectItems projectItems)
        {
            if (m_bOperationStopped)
                return;

            foreach (EnvDTE.ProjectItem projectItemX in projectItems)
            {
                // The bar steps before any test, so items that are skipped still advance it.
                IncrementStatusBar(1, S_PROCESSING + projectItemX.ContainingProject.Name + "." + projectItemX.Name + "...");

                if (projectItemX.SubProject != null)
                {
                    ProcessProject(projectItemX.SubProject);
                    if (m_bOperationStopped)
                        return;
                    continue;
                }
                // Only items whose Collection is this same collection have their children walked
                // here.
                if (projectItemX.Collection.Equals(projectItems))
                {
                    if (projectItemX.ProjectItems != null)
                        ProcessProjectItems(projectItemX.ProjectItems);
                    if (m_bOperationStopped)
                        return;
                }
                // A folder item is tested too, after its children; CanProcessProjectItem rejects
                // it when it has no file code model.
                if (CanProcessProjectItem(projectItemX))
                {
                    ProcessProjectItem(projectItemX);
                    if (m_bOperationStopped)
                        return;
                }
            }
        }

        /// <summary>
        /// Analyses every open window that has a designer host and passes CanProcessProjectItem.
        /// The bar is sized by the count of all windows, including those that are not designers,
        /// and each window steps it once.
        /// </summary>
        private void ProcessAllOpenDesigners()
        {
            int iAllWindows = Globals.DteMain.Windows.Count;
            InitStatusBar(iAllWindows, "Processing all open designers...");

            foreach (Window oWindowX in Globals.DteMain.Windows)
            {
                // For windows without a project item the label cannot be built. That step is then
                // skipped, and the window still goes on to the designer test.
                try
                {
                    IncrementStatusBar(1, S_PROCESSING + oWindowX.ProjectItem.Name + "...");
                }
                catch { }
                System.ComponentModel.Design.IDesignerHost oDesignerHost = DesignerHelper.GetDesignerHost(oWindowX);
                if (oWindowX != null && oDesignerHost != null && CanProcessProjectItem(oWindowX.ProjectItem))
                {
                    ProcessProjectItem(oWindowX.ProjectItem);
                }
            }
            ShutdownStatusBar();
        }

        /// <summary>
        /// Checks the stop flag and the kind of project before walking its items; a rejected
        /// project adds nothing.
        /// </summary>
        private void ProcessProject(EnvDTE.Project project)
        {
            if (m_bOperationStopped)
                return;

            if (CanProcessProject(project))
                ProcessProjectItems(project.ProjectItems);
        }

        /// <summary>
        /// Sizes the bar by counting items in every acceptable project of the open solution, then
        /// walks each project of the given collection. Both callers pass the solution's projects,
        /// so the count and the walk cover the same set.
        /// </summary>
        private void ProcessProjects(EnvDTE.Projects projects)
        {
            #region Estimate ProjectsItem to process

            InitStatusBar(0, "Estimating...");

            int estimateItemCount = 0;
            foreach (EnvDTE.Project project in Globals.DteMain.Solution.Projects)
            {
                if (CanProcessProject(project))
                    estimateItemCount += EstimateProject(project);
            }

            #endregion

            // The bar is started again with the total, which replaces the zero-sized one used
            // while estimating.
            InitStatusBar(estimateItemCount, "Starting analysis");
            foreach (EnvDTE.Project project in projects)
                ProcessProject(project);
            
            ShutdownStatusBar();
        }

        /// <summary>
        /// Runs a new analysis over m_Scope. It saves refresh data first, so Refresh can later
        /// repeat the same target, then clears the stop flag, processes the scope and finally
        /// closes every designer the walk opened.
        /// </summary>
        private void Analyze()
        {
            // Save necessary data for the Refresh() process of this analysis
            Utils.SaveRefreshData();

            // Be ready to abort the operation...
            m_bOperationStopped = false;

            EScope eScope = m_Scope;
            switch (eScope)
            {
                case EScope.CurrentComponent:
                    {
                        // ActiveDocument must exist here; if it is null, the exception propagates
                        // to PerformAnalysis, which reports it.
                        if (CanProcessProjectItem(Globals.DteMain.ActiveDocument.ProjectItem))
                        {
                            InitStatusBar(1, S_PROCESSING + Globals.DteMain.ActiveDocument.ProjectItem.Name + "...");

                            ProcessProjectItem(Globals.DteMain.ActiveDocument.ProjectItem);

                            // A failure while reading the active document for the label is
                            // ignored, and the bar is still cleared.
                            try
                            {
                                IncrementStatusBar(1, S_PROCESSING + Globals.DteMain.ActiveDocument.ProjectItem.Name + "...");
                            }
                            catch { }
                            ShutdownStatusBar();
                        }
                    }
                    break;

                case EScope.AllOpenDesigners:
                    {
                        ProcessAllOpenDesigners();
                    }
                    break;

                // Prefers the project of the active document. When there is none, or reading it
                // throws, it falls back to the first project selected in Solution Explorer. An
                // empty selection leaves bValidProject false, and nothing is analysed.
                case EScope.CurrentProject:
                    {
                        EnvDTE.Project prjX = null;
                        bool bValidProject = false;
                        try
                        {
                            prjX = Globals.DteMain.ActiveDocument.ProjectItem.ContainingProject;
                        }
                        catch { }
                        if (prjX == null)
                        {
                            object[] oHolder = (object[])Globals.DteMain.ActiveSolutionProjects;
                            if (oHolder.Length > 0)
                            {
                                bValidProject = true;
                                prjX = (EnvDTE.Project)oHolder.GetValue(0);
                            }
                        }
                        else
                            bValidProject = true;
                        if (bValidProject && CanProcessProject(prjX))
                        {
                            InitStatusBar(EstimateProject(prjX), "Estimating...");
                            ProcessProject(prjX);
                            ShutdownStatusBar();
                        }
                    }
                    break;

                // Uses the first selected project, which may be a solution folder.
                // CanProcessProject accepts a visible folder and rejects null when nothing is
                // selected.
                case EScope.SolutionFolder:
                    {
                        EnvDTE.Project prjX = null;
                        object[] oHolder = (object[])Globals.DteMain.ActiveSolutionProjects;
                        if (oHolder.Length > 0)
                            prjX = (EnvDTE.Project)oHolder.GetValue(0);
                        if (CanProcessProject(prjX))
                        {
                            InitStatusBar(EstimateProject(prjX), "Estimating...");
                            ProcessProject(prjX);
                            ShutdownStatusBar();
                        }
                    }
                    break;

                case EScope.EntireSolution:
                    {
                        ProcessProjects(Globals.DteMain.Solution.Projects);
                    }
                    break;
            }
            // Close all Designers opened by the tool...
            Utils.CloseAllDesigners();
            ShutdownStatusBar();
        }
        /// <summary>
        /// Asks the pane for options. Only when it returns true are Options reloaded and m_Scope
        /// replaced, so a declined request keeps the previous scope.
        /// </summary>
        public bool GetOption()
        {
            bool bResult = m_analyzerCOM.GetOption();

            if (bResult)
            {
                Options.GetOptions();
                m_Scope = Options.Scope;
            }
            return bResult;
        }

        /// <summary>
        /// Writes the fourteen analysis settings back to the shared table in two passes. The first
        /// pass updates each existing operation-2 row whose OptionID is known and marks its slot in
        /// bFound. The second adds a row for each slot still unmarked. The slot numbers in both
        /// switch statements and the size 14 must stay in step whenever options are added.
        /// </summary>
        private void SaveAnalysisTeamOptions()
        {
            bool[] bFound = new bool[14];
            DAO.Recordset rs = DAOWrapper.OpenRecordset(Globals.dbTeam, "AnalysisOptions", DAO.RecordsetTypeEnum.dbOpenTable);

            for (int i = 0; i < 14; i++)
            {
                bFound[i] = false;
            }

            if (rs != null)
            {
                try
                {
                    rs.MoveFirst();
                }
                catch { }
                // If the table holds two rows with the same OptionID, both are updated. Rows for
                // other operations and rows with unknown OptionIDs are left alone.
                while (!rs.EOF)
                {
                    if ((int)rs.Fields["OperationID"].Value == 2)
                    {
                        switch ((string)rs.Fields["OptionID"].Value)
                        {
                            case "_DefaultFormCaption":
                                rs.Edit();
                                rs.Fields["OptionValue"].Value = Options._DefaultFormCaption;
                                DAOWrapper.UpdateRecordset(rs);
                                bFound[0] = true;
                                break;

                            case "_StdMarginDistance":
                                rs.Edit();
                                rs.Fields["OptionValue"].Value = Options._StdMarginDistance;
                                DAOWrapper.UpdateRecordset(rs);
                                bFound[1] = true;
                                break;

                            case "_StdDistanceToMargin":
                                rs.Edit();
                                rs.Fields["OptionValue"].Value = Options._StdDistanceToMargin;
                                DAOWrapper.UpdateRecordset(rs);
                                bFound[2] = true;
                                break;

                            case "_StdDistanceToStd":
                                rs.Edit();
                                rs.Fields["OptionValue"].Value = Options._StdDistanceToStd;
                                DAOWrapper.UpdateRecordset(rs);
                                bFound[3] = true;
                                break;

                            case "_MisallignedDeviation":
                                rs.Edit();
                                rs.Fields["OptionValue"].Value = Options._MisallignedDeviation;
                                DAOWrapper.UpdateRecordset(rs);
                                bFound[4] = true;
                                break;

                            case "_SizeDeviation":
                                rs.Edit();
                                rs.Fields["OptionValue"].Value = Options._SizeDeviation;
                                DAOWrapper.UpdateRecordset(rs);
                                bFound[5] = true;
                                break;

                            case "_OKCaption":
                                rs.Edit();
                                rs.Fields["OptionValue"].Value = Options._OKCaption;
                                DAOWrapper.UpdateRecordset(rs);
                                bFound[6] = true;
                                break;

                            case "_CancelCaption":
                                rs.Edit();
                                rs.Fields["OptionValue"].Value = Options._CancelCaption;
                                DAOWrapper.UpdateRecordset(rs);
                                bFound[7] = true;
                                break;

                            case "_OKHotkey":
                                rs.Edit();
                                rs.Fields["OptionValue"].Value = Options._OKHotkey;
                                DAOWrapper.UpdateRecordset(rs);
                                bFound[8] = true;
                                break;

                            case "_CancelHotkey":
                                rs.Edit();
                                rs.Fields["OptionValue"].Value = Options._CancelHotkey;
                                DAOWrapper.UpdateRecordset(rs);
                                bFound[9] = true;
                                break;

                            case "_ApplyHotkey":
                                rs.Edit();
                                rs.Fields["OptionValue"].Value = Options._ApplyHotkey;
                                DAOWrapper.UpdateRecordset(rs);
                                bFound[10] = true;
                                break;

                            case "_HelpHotkey":
                                rs.Edit();
                                rs.Fields["OptionValue"].Value = Options._HelpHotkey;
                                DAOWrapper.UpdateRecordset(rs);
                                bFound[11] = true;
                                break;
                            case "_FontName":
                                rs.Edit();
                                rs.Fields["OptionValue"].Value = Options._FontName;
                                DAOWrapper.UpdateRecordset(rs);
                                bFound[12] = true;
                                break;

                            case "_FontSize":
                                rs.Edit();
                                rs.Fields["OptionValue"].Value = Options._FontSize;
                                DAOWrapper.UpdateRecordset(rs);
                                bFound[13] = true;
                                break;
                        }
                    }
                    rs.MoveNext();
                }
                rs.Close();
            }
            rs = null;


            // Opened again to append. For example, with only a _FontName row present, slot 12 is
            // marked and the other thirteen settings are added as new rows.
            rs = DAOWrapper.OpenRecordset(Globals.dbTeam, "AnalysisOptions", DAO.RecordsetTypeEnum.dbOpenTable);        // to add only

            for (int i = 0; i < 14; i++)
            {
                if (!bFound[i])
                {
                    // Each new row gets OperationID 2, so LoadAnalysisTeamOptions reads it back
                    // next time.
                    rs.AddNew();
                    rs.Fields["OperationID"].Value = 2;
                    switch (i)
                    {
                        case 0:
                            rs.Fields["OptionID"].Value = "_DefaultFormCaption";
                            rs.Fields["OptionValue"].Value = Options._DefaultFormCaption;
                            break;
                        case 1:
                            rs.Fields["OptionID"].Value = "_StdMarginDistance";
                            rs.Fields["OptionValue"].Value = Options._StdMarginDistance;
                            break;
                        case 2:
                            rs.Fields["OptionID"].Value = "_StdDistanceToMargin";
                            rs.Fields["OptionValue"].Value = Options._StdDistanceToMargin;
                            break;
                        case 3:
                            rs.Fields["OptionID"].Value = "_StdDistanceToStd";
                            rs.Fields["OptionValue"].Value = Options._StdDistanceToStd;
                            break;
                        case 4:
                            rs.Fields["OptionID"].Value = "_MisallignedDeviation";
                            rs.Fields["OptionValue"].Value = Options._MisallignedDeviation;
                            break;
                        case 5:
                            rs.Fields["OptionID"].Value = "_SizeDeviation";
                            rs.Fields["OptionValue"].Value = Options._SizeDeviation;
                            break;
                        case 6:
                            rs.Fields["OptionID"].Value = "_OKCaption";
                            rs.Fields["OptionValue"].Value = Options._OKCaption;
                            break;
                        case 7:
                            rs.Fields["OptionID"].Value = "_CancelCaption";
                            rs.Fields["OptionValue"].Value = Options._CancelCaption;
                            break;
                        case 8:
                            rs.Fields["OptionID"].Value = "_OKHotkey";
                            rs.Fields["OptionValue"].Value = Options._OKHotkey;
                            break;
                        case 9:
                            rs.Fields["OptionID"].Value = "_CancelHotkey";
                            rs.Fields["OptionValue"].Value = Options._CancelHotkey;
                            break;
                        case 10:
                            rs.Fields["OptionID"].Value = "_ApplyHotkey";
                            rs.Fields["OptionValue"].Value = Options._ApplyHotkey;
                            break;
                        case 11:
                            rs.Fields["OptionID"].Value = "_HelpHotkey";
                            rs.Fields["OptionValue"].Value = Options._HelpHotkey;
                            break;
                        case 12:
                            rs.Fields["OptionID"].Value = "_FontName";
                            rs.Fields["OptionValue"].Value = Options._FontName;
                            break;
                        case 13:
                            rs.Fields["OptionID"].Value = "_FontSize";
                            rs.Fields["OptionValue"].Value = Options._FontSize;
                            break;
                    }
                    DAOWrapper.UpdateRecordset(rs);
                }
            }
            rs.Close();
            rs = null;
        }

        /// <summary>
        /// Unhooks events before shutting the pane down, then drops the reference, so IsCreated
        /// returns false and a later DoAnalysis or ShowResults builds a new pane. The static
        /// cleanup in Utils and Globals runs whether or not a pane existed.
        /// </summary>
        public void Shutdown()
        {
            if (m_analyzerCOM != null)
            {
                DisconnectFromCOMEvents();
                m_analyzerCOM.Shutdown();
                m_analyzerCOM = null;
            }
            Utils.ShutdownStaticObjects();
            Globals.ShutdownStaticObjects();
        }


        private void CreateCommandbars()
        {
        }

        /// <summary>
        /// Starts a new progress bar with Max steps. Init takes its arguments by reference, so the
        /// parameter copies Max and Label are passed rather than the callers' values.
        /// </summary>
        private void InitStatusBar(int Max, string Label)
        {
            m_statusBar = new CEnvStatusBarClass();
            m_statusBar.Init(ref Globals.DteMain, ref Max, ref Label);
        }

        private void IncrementStatusBar(int Step, string Label)
        {
            if (m_statusBar != null)
            {
                m_statusBar.Increment(ref Step, ref Label);
            }
        }

        /// <summary>
        /// Clears and releases the bar; calling it again does nothing because the field is then
        /// null.
        /// </summary>
        private void ShutdownStatusBar()
        {
            if (m_statusBar != null)
            {
                m_statusBar.Clear();
                m_statusBar = null;
            }
        }

        /// <summary>
        /// Any failure while counting gives 0 for the whole project, so the bar starts at zero but
        /// the walk still runs.
        /// </summary>
        private int EstimateProject(EnvDTE.Project prjX)
        {
            try
            {
                return EstimateProjectItems(prjX.ProjectItems);
            }
            catch { }
            return 0;
        }

        /// <summary>
        /// Counts the progress steps expected for one collection. A sub-project that
        /// CanProcessProject accepts adds its own estimate, and each item belonging to this
        /// collection counts one plus its children. For example, a folder holding two files counts
        /// 3.
        /// </summary>
        private int EstimateProjectItems(EnvDTE.ProjectItems piXs)
        {
            int iCount = 0;
            foreach (EnvDTE.ProjectItem piX in piXs)
            {
                if (piX.SubProject != null)
                {
                    if (CanProcessProject(piX.SubProject))
                        iCount += EstimateProject(piX.SubProject);
                }
                else
                {
                    if (piX.Collection.Equals(piXs))
                    {
                        if (piX.ProjectItems != null)
                        {
                            try
                            {
                                iCount += EstimateProjectItems(piX.ProjectItems);
                            }
                            catch { }
                        }
                        iCount++;
                    }
                }
            }
            return iCount;
        }

        #endregion

        /// <summary>
        /// Command numbers sent to the pane as short. GroupByThisField and RemoveGroup are bases to
        /// which HandleCommand adds a field number, so field numbers must stay below 100 to keep
        /// the two ranges apart.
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
    }
}
