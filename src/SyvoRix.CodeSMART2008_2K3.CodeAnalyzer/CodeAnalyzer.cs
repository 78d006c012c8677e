/*
 * Connects the add-in's commands to a COM object that shows code analysis problems in a
 * result-pane tool window. The constructor only stores the handles it is given, and puts the DTE
 * into static fields that Utils and DataUtils share. DoAnalysis, ShowResults and ShowOptionDialog
 * create the COM object and window through CreateWindow when m_analyzerCOM is null. HandleCommand
 * maps menu command names either to an analysis run or to an ECommands number sent to the COM
 * object. PerformAnalysis runs a parser, and each ProblemFound event it raises is trimmed and
 * pushed into the grid. Shutdown unhooks the COM events before releasing the object.
 */
namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer

{
    using System;
    using System.ComponentModel;
    using System.Windows.Forms;
    using MeldeZa;
    using SolvaRen;
    using SyvoRix.CodeSMART2008_2K3.Globals;
    using EnvDTE;
    public partial class CodeAnalyzer
    {
        /// <summary>
        /// Sent as short to ExecuteCommand, PrepareOperation and FinishOperation. GroupByThisField
        /// and RemoveGroup are bases to which HandleCommand adds a field index, so they sit apart
        /// from the 1 to 13 range.
        /// </summary>
        private enum ECommands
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
            Hide = 13
        }

        //AddIn
        private AddIn m_addin;
        /// <summary>
        /// Kept only to be passed to the COM object's Init in CreateWindow; m_appHKCU is also read
        /// by Options.GetOptions before a new analysis.
        /// </summary>
        private CAppSettings m_appHKCU;
        private CAppSettings m_appHKLM;
        private DAO.Workspace m_workspace;


        //COM+ stuff
        private CCodeAnalyzer m_analyzerCOM;


        //Graphical stuff
        private Window m_windowProblems;


        // Language utils
        private CGrammar m_grammar = null;


        /// <summary>
        /// Creates no COM object. The DTE goes into static fields, so a second instance would
        /// overwrite them for every user of Utils and DataUtils.
        /// </summary>
        public CodeAnalyzer(DTE DteObject, AddIn AddinObject, CAppSettings oAppHKCU, CAppSettings oAppHKLM, DAO.Workspace oWorkspace, DAO.Database dbTeam)
        {
            // gets the handle to the DTE COM object (note that Dte is also public as a property of
            // the AxAnalizer class)
            Utils.DteMain = DteObject;
            DataUtils.DteMain = DteObject;
            this.m_addin = AddinObject;

            //Get HKCU/SyvoRix/Code Analyzer and HKLM/SyvoRix/Code Analyzer registry keys
            m_appHKCU = oAppHKCU;
            m_appHKLM = oAppHKLM;

            //get Workspace Code Analyzer and Search database
            this.m_workspace = oWorkspace;
            Utils.DBTeam = dbTeam;
        }

        /// <summary>
        /// Resets CanRefresh and the saved scope names before emptying the grid; m_analyzerCOM must
        /// already exist, because it is used without a null check.
        /// </summary>
        public void Clear()
        {
            DataUtils.ClearRefreshData();
            m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.Clear));
        }

        /// <summary>
        /// Returns false for unknown names so the caller can try other handlers. Only
        /// "CodeAnalyzer" and "ResultPane_Refresh" can create the COM object, through DoAnalysis;
        /// the other names need it to exist already.
        /// </summary>
        public bool HandleCommand(string CmdName)
        {

            switch (CmdName)
            {
                case "CodeAnalyzer":
                    DoAnalysis(false);
                    break;
                case "ResultPane_BrowseInCode":
                    m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.BrowseInCode));
                    break;
                case "ResultPane_Clear":
                    m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.Clear));
                    // The saved refresh scope is dropped along with the grid contents, leaving
                    // CanRefresh false.
                    DataUtils.ClearRefreshData();
                    break;
                case "ResultPane_GroupBy":
                    m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.GroupBy));
                    break;
                case "ResultPane_GrouByBox":
                    m_analyzerCOM.ExecuteCommand(Convert.ToInt16(ECommands.GroupByBox));
                    break;
                case "ResultPane_GroupByField":
                    {
                        // The tag is a letter followed by a field index. A tag starting with "C"
                        // gives 100 plus the index, and any other first letter gives 200 plus the
                        // index, so "C3" sends 103 and "X3" sends 203. The text after the first
                        // character must parse as a 16-bit number, or Convert.ToInt16 throws.
                        string sCmd = ResultPanes.GroupByFieldTag;
                        short iCmd = 0;
                        //groupby operation is performed in CodeUnitComparer class, in the following indexing order:
                        //first comes element at 0 pos, then 1 etc and at 100 remove all groups  
                        if (sCmd.StartsWith("C"))
                        {
                            iCmd = Convert.ToInt16(ECommands.GroupByThisField);
                        }
                        else
                        {
                            iCmd = Convert.ToInt16(ECommands.RemoveGroup);
                        } 
                        iCmd += Convert.ToInt16(sCmd.Substring(1));
                        m_analyzerCOM.ExecuteCommand(iCmd);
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
                case "ResultPane_Refresh":
                    DoAnalysis(true);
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

        //IPC* this one is called to create the window if it's missing
        public void CreateWindow(bool emptyGrid)
        {
            CbrButtonInitializer.CommandbarFaceCopierEngine_Process();
            // Errors are reported, not thrown, so callers check m_analyzerCOM afterwards. It stays
            // null only when the constructor fails; a failure in Init or later leaves a partly
            // set-up object in place.
            try
            {
                m_analyzerCOM = new CCodeAnalyzerClass();
                m_analyzerCOM.Init(Utils.DteMain, this.m_addin, m_appHKCU, m_appHKLM, this.m_workspace, Utils.DBTeam, emptyGrid);
                // DisconnectFromCOMEvents removes these same three handlers, and Shutdown relies
                // on that pairing.
                ConnectToCOMEvents();
                m_windowProblems = m_analyzerCOM.WindowObject();
                if (m_windowProblems != null)
                {
                    // The tab picture has its own try block, so a failure there is reported and
                    // the created window is kept.
                    try
                    {
                        CbrButtonInitializer.SetWindowTabPicture(m_windowProblems, EResImage.eciCodeAnalyzer);
                    }
                    catch (Exception e)
                    {
                        SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Exception while setting the 'Code Analyzer' tab image.", e);
                    }
                }
            }
            catch (Exception ex)
            {
                SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Exception while creating the 'Code Analyzer' objects.", ex);
            }
        }
        #region Analyzer to COM+ Events

        /// <summary>
        /// Opens the item in a code view, moves the caret to iLine and iCol, and scrolls that line
        /// to the top of the pane. A null item fails on Open and gives the "could not be reached"
        /// message. Any other failure, such as a line or column no longer in the file, gives the
        /// "does not exist anymore" message.
        /// </summary>
        private void BrowseInCode(ProjectItem oProjectItem, int iLine, int iCol)
        {
            try
            {
                Window wX = oProjectItem.Open(EnvDTE.Constants.vsViewKindCode);
                wX.Activate();

                // TextSelection is a property of the Selection object
                TextDocument tdocX = wX.Document.Object("TextDocument") as TextDocument;
                TextSelection tselMyDoc = tdocX.Selection;

                // MoveToLineAndOffset is a method of the TextSelection object
                tselMyDoc.MoveToLineAndOffset(iLine, iCol, false);

                // Point the user at the resulting location
                tselMyDoc.ActivePoint.TryToShow(vsPaneShowHow.vsPaneShowTop, 0);

            }
            catch
            {
                if (oProjectItem == null)
                {
                    //oProjectItem may be Nothing, because it hasn't be anchored in DTE model 
                    MessageBox.Show("The document code window could not be reached.", "CodeSMART", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                else
                {
                    MessageBox.Show("The location in code does not exist anymore.", "CodeSMART", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
        }

        private void m_analyzerCOM_MenuPopupAsked(float X, float Y, bool Docked, bool GroupByBoxVisible, int RowCount, bool IsRowSelected, bool CanRefresh, string HitExtraInfo)
        {
            // this is called by COM+ just after Analyzer has recieved the
            // SBase.MenuID.ID_MI_POPUP event and the window is created
            try
            {
                // Updates which result-pane buttons are visible before showing the popup with the
                // pane state reported by the COM object.
                ResultPanes.SetNewButtonsVisibility(DataUtils.DteMain, this.m_addin, "CodeAnalyzer");
                ResultPanes.ShowPopup(DataUtils.DteMain, this.m_addin, 0, Docked,  GroupByBoxVisible, RowCount, IsRowSelected, CanRefresh, HitExtraInfo);
            }
            catch (Exception ex)
            {
                SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Exception while opening the 'Result Pane' popup menu.", ex);
            }
        }

        private void m_analyzerCOM_OperationAsked(short CommandID, string AdditionalData)
        {
            // this is called when a user press "Find" button in analyzer result window
            // in this case we don't open any forms and data is accumulated to COM+

            if (CommandID == Convert.ToInt16(ECommands.NewSearch))
            {
                // is a project open?  
                if (!SyvoRix.CodeSMART2008_2K3.Globals.Utils.IsProjectOpen(DataUtils.DteMain, false))
                {
                    return;
                }

                DoAnalysis(false);
                return;
            }

            if (CommandID == Convert.ToInt16(ECommands.Refresh))
                DoAnalysis(true);
        }

        private void ConnectToCOMEvents()
        {
            m_analyzerCOM.MenuPopupAsked += m_analyzerCOM_MenuPopupAsked;
            m_analyzerCOM.OperationAsked += m_analyzerCOM_OperationAsked;
            m_analyzerCOM.BrowseInCodeAsked += BrowseInCode;
        }

        private void DisconnectFromCOMEvents()
        {
            m_analyzerCOM.MenuPopupAsked -= m_analyzerCOM_MenuPopupAsked;
            m_analyzerCOM.OperationAsked -= m_analyzerCOM_OperationAsked;
            m_analyzerCOM.BrowseInCodeAsked -= BrowseInCode;
        }
        #endregion


        //IPC* this one is called when the object must die and there is no COM+ to kill
        //     e.g. when the tab shouldn't be visible at all
        public void CloseWindow()
        {
            // Closes and hides the window but keeps both references, so IsCreated still returns
            // true afterwards.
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
                m_windowProblems.Caption = "Code Analyzer Problems - by CodeSMART";
            }
        }

        public void Shutdown()
        {
            // make sure there is no reference to COM+ object
            if (m_analyzerCOM != null)
            {
                //remove event handlers, because there is a problem with late events handled in .NET 
                DisconnectFromCOMEvents();
                m_analyzerCOM.Shutdown();
                m_analyzerCOM = null;
            }
            DataUtils.ShutdownStaticObjects();
        }

        public void ShowOptionDialog()
        {
            //create windows if needed
            if (m_analyzerCOM == null)
            {
                CreateWindow(true);
            }
            // Checked again because CreateWindow swallows errors; the options dialog opens over an
            // empty grid.
            if (m_analyzerCOM != null)
            {
                m_analyzerCOM.ShowOptionsDialog();
            }
        }

        public void ShowResults(bool emptyGrid)
        {
            //create windows if needed
            if (m_analyzerCOM == null)
            {
                CreateWindow(emptyGrid);
            }
            if (m_analyzerCOM != null)
            {
                m_analyzerCOM.ShowResults();
            }
        }
        public bool AutoHides
        {
            get
            {
                if (m_windowProblems != null)
                {
                    return m_windowProblems.AutoHides;
                }
                return false;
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
            if (m_windowProblems != null)
            {
                return m_windowProblems.Visible;
            }
            return false;
        }

        /// <summary>
        /// With false, the COM object is asked for options and the chosen scope is scanned. With
        /// true, the scope saved earlier is re-scanned without asking. Nothing runs if creation
        /// left m_analyzerCOM null.
        /// </summary>
        public void DoAnalysis(bool isRefresh)
        {
            //create windows if needed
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
        /// A new grammar and parser are built for each run and torn down at the end, so no parser
        /// state carries over between analyses. In both modes PrepareOperation and FinishOperation
        /// bracket the parse with the NewSearch ID.
        /// </summary>
        private void PerformAnalysis(bool isRefresh)
        {
            m_grammar = new CGrammarClass();
            m_grammar.Init();

            AnalyzerWrapper parser = new AnalyzerWrapper();
            try
            {
                parser.Init(m_grammar);

                parser.ProblemFound += new AnalyzerWrapper.ProblemFoundDelegate(parser_ProblemFound);

                if (!isRefresh)
                {
                    // When GetOption returns false, nothing is scanned or prepared. Otherwise
                    // options are reloaded from m_appHKCU before Options.Scope is read.
                    if (m_analyzerCOM.GetOption())
                    {
                        Options.GetOptions(m_appHKCU);
                        m_analyzerCOM.PrepareOperation(System.Convert.ToInt16(ECommands.NewSearch));
                        parser.Parse(Options.Scope);
                        m_analyzerCOM.FinishOperation(System.Convert.ToInt16(ECommands.NewSearch));
                    }
                }
                else
                {
                    m_analyzerCOM.PrepareOperation(System.Convert.ToInt16(ECommands.NewSearch));
                    parser.Parse(OperationScope.scopeRefresh);
                    m_analyzerCOM.FinishOperation(System.Convert.ToInt16(ECommands.NewSearch));
                }
            }
            catch (Exception ex)
            {
                SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Exception while performing the code analysis.", ex);
            }
            finally
            {
                // Runs even after an exception. A new delegate for the same method matches the one
                // added, so the handler really is removed. The naming-standard lists in Options
                // are also cleared.
                parser.ProblemFound -= new AnalyzerWrapper.ProblemFoundDelegate(parser_ProblemFound);
                parser.Shutdown();
                parser = null;
                Options.Standards.TypeNames = null;
                Options.Standards.TypeSuffixes = null;
                Utils.DteMain.StatusBar.Text = "Ready";
            }
            m_grammar.Shutdown();
            m_grammar = null;
        }

        /// <summary>
        /// Setting this changes the window that CloseWindow, ResetCaptions, AutoHides and IsVisible
        /// act on.
        /// </summary>
        public Window Window
        {
            get
            {
                return m_windowProblems;
            }
            set
            {
                m_windowProblems = value;
            }
        }

        /// <summary>
        /// Null problems are dropped. Line breaks become spaces, and name and extra info are cut to
        /// 200 characters plus "...": a 250-character name becomes its first 200 characters
        /// followed by "...", 203 in all, while a 200-character name is kept whole.
        /// </summary>
        private void parser_ProblemFound(object sender, ProblemFoundEventArgs e)
        {
            if (e.problem != null)
            {
                //*iop grid data is limited to 256 chars  
                string sProblemName = e.problem.Name.Replace(Environment.NewLine, " ");
                if (sProblemName.Length > 200)
                {
                    sProblemName = sProblemName.Substring(0, 200) + "...";
                }
                string sAdditionalInfo = e.problem.AdditionalInfo.Replace(Environment.NewLine, " ");
                if (sAdditionalInfo.Length > 200)
                {
                    sAdditionalInfo = sAdditionalInfo.Substring(0, 200) + "...";
                }

                m_analyzerCOM.ProblemFound(Convert.ToInt32(e.problem.Category), e.problem.CodElement, e.problem.Kind, sProblemName, e.problem.Line, e.problem.Col, sAdditionalInfo);
            }
        }
    }
}
