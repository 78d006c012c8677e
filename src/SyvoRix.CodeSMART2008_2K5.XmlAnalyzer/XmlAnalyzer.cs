/*
 * Wraps a COM analyzer component and the Visual Studio tool window it supplies, forwarding pane
 * commands and events between the host and that component. The constructor only stores the host
 * objects; the COM object and its window are created on demand by CreateWindow, which Find,
 * ShowResults and ShowLastUsedPane call while no COM object exists. HandleCommand turns host
 * command names into integer codes that the COM object executes. The COM object reports back
 * through two handlers: one opens the shared result-pane popup menu, the other re-raises its line
 * selection as SelectInCode. Shutdown releases the COM object, and the next on-demand call builds
 * a fresh one.
 */
using System;
using Microsoft.VisualBasic.CompilerServices;

namespace SyvoRix.CodeSMART2008_2K5.XmlAnalyzer
{

    public class XmlAnalyzer
    {

        /// <summary>
        /// Tool window returned by the COM object; null until CreateWindow gets one, and left set
        /// after CloseWindows, so the window-based members keep using it.
        /// </summary>
        private EnvDTE.Window m_wndXML;
        private EnvDTE.DTE m_dteMain;
        private EnvDTE.AddIn m_addinMain;
        /// <summary>
        /// Host objects kept only so CreateWindow can hand them by reference to the COM object's
        /// Init.
        /// </summary>
        private CyvaTor.CAppSettings m_oAppSettings_HKCU;
        private CyvaTor.CAppSettings m_oAppSettings_HKLM;
        private DAO.Workspace m_oWorkspace;
        private DAO.Database m_oTeamDb;
        private DAO.Database m_oPersDb;

        /// <summary>
        /// Binding to the ANSI OutputDebugStringA entry in kernel32; the string is marshalled by
        /// reference as a VB-style string.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("kernel32", EntryPoint = "OutputDebugStringA", CharSet = System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        private static extern void ODS([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)] ref string lpOutputString);

        /// <summary>
        /// Backing field for the COM analyzer; null before creation, after a failed creation and
        /// after Shutdown, and IsCreated reports exactly this.
        /// </summary>
        private BribeZo.CXmlAnalyzer _m_oXMLAnalyzerCOM;
        private BribeZo.CXmlAnalyzer m_oXMLAnalyzerCOM
        {
            get
            {
                return _m_oXMLAnalyzerCOM;
            }
            set
            {
                _m_oXMLAnalyzerCOM = value;
            }
        }

        /// <summary>
        /// Integer codes passed to the COM object's ExecuteCommand. GroupByThisField and
        /// RemoveGroup act as bases to which HandleCommand adds a field number, which keeps them
        /// clear of the small codes 1 to 13.
        /// </summary>
        private enum EXMLAnalyzerCommands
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

        /// <summary>
        /// Only stores its arguments; no COM object or window exists until CreateWindow runs.
        /// </summary>
        public XmlAnalyzer(EnvDTE.DTE DteObject, EnvDTE.AddIn AddinObject, CyvaTor.CAppSettings AppSettingsObject_HKCU, CyvaTor.CAppSettings AppSettingsObject_HKLM, DAO.Workspace WorkspaceObject, DAO.Database TeamDb, DAO.Database PersDb)
        {
            m_wndXML = null;
            m_oXMLAnalyzerCOM = null;
            m_dteMain = DteObject;
            m_addinMain = AddinObject;
            m_oAppSettings_HKCU = AppSettingsObject_HKCU;
            m_oAppSettings_HKLM = AppSettingsObject_HKLM;
            m_oWorkspace = WorkspaceObject;
            m_oTeamDb = TeamDb;
            m_oPersDb = PersDb;
        }

        /// <summary>
        /// Returns true when the name matched one of the handled commands and false otherwise, so
        /// the caller can pass unmatched names on. Every branch except the first calls the COM
        /// object directly, so they expect CreateWindow to have succeeded already; a null COM
        /// object there ends in a NullReferenceException.
        /// </summary>
        public bool HandleCommand(string CmdName)
        {
            bool functionReturnValue = false;
            int iXMLAnalyzerCommand = 0;
            string sGroupByFieldTag = null;

            // Unlike the other commands, this one goes through Find, which checks for an open
            // project and creates the pane when needed.
            if (string.CompareOrdinal(CmdName, "CodeCommentingAnalyzer") == 0)
            {
                Find();
            }
            else if (string.CompareOrdinal(CmdName, "ResultPane_BrowseInCode") == 0)
            {
                {
                    iXMLAnalyzerCommand = (int)XmlAnalyzer.EXMLAnalyzerCommands.BrowseInCode;
                    m_oXMLAnalyzerCOM.ExecuteCommand(ref iXMLAnalyzerCommand);
                }
            }
            else if (string.CompareOrdinal(CmdName, "ResultPane_Clear") == 0)
            {
                {
                    iXMLAnalyzerCommand = (int)XmlAnalyzer.EXMLAnalyzerCommands.Clear;
                    m_oXMLAnalyzerCOM.ExecuteCommand(ref iXMLAnalyzerCommand);
                }
            }
            else if (string.CompareOrdinal(CmdName, "ResultPane_GroupBy") == 0)
            {
                {
                    iXMLAnalyzerCommand = (int)XmlAnalyzer.EXMLAnalyzerCommands.GroupBy;
                    m_oXMLAnalyzerCOM.ExecuteCommand(ref iXMLAnalyzerCommand);
                }
            }
            else if (string.CompareOrdinal(CmdName, "ResultPane_GrouByBox") == 0)
            {
                {
                    iXMLAnalyzerCommand = (int)XmlAnalyzer.EXMLAnalyzerCommands.GroupByBox;
                    m_oXMLAnalyzerCOM.ExecuteCommand(ref iXMLAnalyzerCommand);
                }
            }
            else if (string.CompareOrdinal(CmdName, "ResultPane_GroupByField") == 0)
            {
                // The tag is a letter followed by a field number: a leading C in either case
                // selects grouping by that field, any other letter removes a group. For example
                // "c3" gives 100 + 3 = 103, while "R2" gives 200 + 2 = 202.
                sGroupByFieldTag = SyvoRix.CodeSMART2008_2K5.Globals.ResultPanes.GroupByFieldTag;
                if (sGroupByFieldTag.ToUpper().StartsWith("C"))
                {
                    iXMLAnalyzerCommand = (int)XmlAnalyzer.EXMLAnalyzerCommands.GroupByThisField;
                }
                else
                {
                    iXMLAnalyzerCommand = (int)XmlAnalyzer.EXMLAnalyzerCommands.RemoveGroup;
                }
                // Substring(1) throws on an empty tag, ToInteger throws on a non-numeric suffix,
                // and checked arithmetic throws OverflowException if the sum exceeds int.MaxValue.
                iXMLAnalyzerCommand = checked(iXMLAnalyzerCommand + Conversions.ToInteger(sGroupByFieldTag.Substring(1)));
                m_oXMLAnalyzerCOM.ExecuteCommand(ref iXMLAnalyzerCommand);
            }
            else if (string.CompareOrdinal(CmdName, "ResultPane_Hide") == 0)
            {
                {
                    iXMLAnalyzerCommand = (int)XmlAnalyzer.EXMLAnalyzerCommands.Hide;
                    m_oXMLAnalyzerCOM.ExecuteCommand(ref iXMLAnalyzerCommand);
                }
            }
            else if (string.CompareOrdinal(CmdName, "ResultPane_LoadFile") == 0)
            {
                {
                    iXMLAnalyzerCommand = (int)XmlAnalyzer.EXMLAnalyzerCommands.LoadFile;
                    m_oXMLAnalyzerCOM.ExecuteCommand(ref iXMLAnalyzerCommand);
                }
            }
            else if (string.CompareOrdinal(CmdName, "ResultPane_Print") == 0)
            {
                {
                    iXMLAnalyzerCommand = (int)XmlAnalyzer.EXMLAnalyzerCommands.PrintPreview;
                    m_oXMLAnalyzerCOM.ExecuteCommand(ref iXMLAnalyzerCommand);
                }
            }
            else if (string.CompareOrdinal(CmdName, "ResultPane_Refresh") == 0)
            {
                {
                    iXMLAnalyzerCommand = (int)XmlAnalyzer.EXMLAnalyzerCommands.Refresh;
                    m_oXMLAnalyzerCOM.ExecuteCommand(ref iXMLAnalyzerCommand);
                }
            }
            else if (string.CompareOrdinal(CmdName, "ResultPane_SaveFile") == 0)
            {
                {
                    iXMLAnalyzerCommand = (int)XmlAnalyzer.EXMLAnalyzerCommands.SaveFile;
                    m_oXMLAnalyzerCOM.ExecuteCommand(ref iXMLAnalyzerCommand);
                }
            }
            else if (string.CompareOrdinal(CmdName, "ResultPane_ShowFields") == 0)
            {
                {
                    iXMLAnalyzerCommand = (int)XmlAnalyzer.EXMLAnalyzerCommands.ShowFileds;
                    m_oXMLAnalyzerCOM.ExecuteCommand(ref iXMLAnalyzerCommand);
                }
            }
            else if (string.CompareOrdinal(CmdName, "ResultPane_SortBy") == 0)
            {
                {
                    iXMLAnalyzerCommand = (int)XmlAnalyzer.EXMLAnalyzerCommands.Sort;
                    m_oXMLAnalyzerCOM.ExecuteCommand(ref iXMLAnalyzerCommand);
                }
            }
            else
            {
                return functionReturnValue;
            }

            functionReturnValue = true;
            return functionReturnValue;
        }

        /// <summary>
        /// Empty; CreateWindow still calls it before anything else.
        /// </summary>
        private void CreateCommandbars()
        {
        }

        public EnvDTE.Window Window
        {
            get { return m_wndXML; }
            set { m_wndXML = value; }
        }

        /// <summary>
        /// Any failure while building or initialising the COM object leaves it null, so IsCreated
        /// stays false and the next Find or ShowResults tries again. Event handlers are attached
        /// before Init, and Init receives every argument by reference, including a local copy of
        /// EmptyGrid.
        /// </summary>
        public void CreateWindow(bool EmptyGrid = false)
        {
            CreateCommandbars();
            SyvoRix.CodeSMART2008_2K5.Globals.CbrButtonInitializer.CommandbarFaceCopierEngine_Process();
            try
            {
                m_oXMLAnalyzerCOM = new BribeZo.CXmlAnalyzerClass();
                m_oXMLAnalyzerCOM.FindMenuPopupAsked += oXMLAnalyzerCOM_FindMenuPopupAsked;
                m_oXMLAnalyzerCOM.SelectInCode += m_oXMLAnalyzerCOM_SelectInCode;
                m_oXMLAnalyzerCOM.Init(ref m_dteMain, ref m_addinMain, ref m_oAppSettings_HKCU, ref m_oAppSettings_HKLM, ref m_oWorkspace, ref m_oTeamDb, ref m_oPersDb, ref EmptyGrid);
                m_wndXML = m_oXMLAnalyzerCOM.WindowObject();

                // A failure while setting the tab image is reported on its own and keeps the
                // already created COM object and window.
                if (m_wndXML != null)
                {
                    try
                    {
                        SyvoRix.CodeSMART2008_2K5.Globals.CbrButtonInitializer.SetWindowTabPicture(m_wndXML, SyvoRix.CodeSMART2008_2K5.Globals.EResImage.eciXMLAnalyzer);
                    }
                    catch (Exception ex)
                    {
                        SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while setting the 'Code Commenting Analyzer' tab image.", ex);
                    }
                }

            }
            catch (Exception ex)
            {
                m_oXMLAnalyzerCOM = null;
                SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while creating the 'Code Commenting Analyzer' objects.", ex);
            }
        }

        public void Clear()
        {
            int iXMLAnalyzerCommand = (int)XmlAnalyzer.EXMLAnalyzerCommands.Clear;
            m_oXMLAnalyzerCOM.ExecuteCommand(ref iXMLAnalyzerCommand);
        }

        /// <summary>
        /// Closes the window with a save request and then hides it, but keeps both the window
        /// reference and the COM object.
        /// </summary>
        public void CloseWindows()
        {
            if (m_wndXML != null)
            {
                m_wndXML.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes);
                m_wndXML.Visible = false;
            }
        }

        public void ResetCaptions()
        {
            if (m_wndXML != null)
            {
                m_wndXML.Caption = "Code Commenting Analyzer - by CodeSMART";
            }
        }

        /// <summary>
        /// The second null test is needed because CreateWindow may fail and leave the COM object
        /// null; in that case nothing is shown and no exception escapes.
        /// </summary>
        public void ShowResults(bool EmptyGrid = false)
        {
            if (m_oXMLAnalyzerCOM == null)
            {
                CreateWindow(EmptyGrid);
            }
            if (m_oXMLAnalyzerCOM != null)
                m_oXMLAnalyzerCOM.ShowResults();
        }

        /// <summary>
        /// Reads false and ignores writes while no window exists.
        /// </summary>
        public bool AutoHides
        {
            get
            {
                bool functionReturnValue = false;
                if (m_wndXML != null)
                    functionReturnValue = m_wndXML.AutoHides;
                return functionReturnValue;
            }
            set
            {
                if (m_wndXML != null)
                    m_wndXML.AutoHides = value;
            }
        }

        /// <summary>
        /// Creates the pane with a non-empty grid if needed, then shows results through
        /// ShowResults, which does not create it a second time.
        /// </summary>
        public void ShowLastUsedPane()
        {
            if (m_oXMLAnalyzerCOM == null)
            {
                CreateWindow();
            }
            if (m_oXMLAnalyzerCOM != null)
                this.ShowResults();
        }

        /// <summary>
        /// Calls the COM object's own Shutdown before dropping the reference; calling it again does
        /// nothing.
        /// </summary>
        public void Shutdown()
        {
            if (m_oXMLAnalyzerCOM != null)
            {
                m_oXMLAnalyzerCOM.Shutdown();
                m_oXMLAnalyzerCOM = null;
            }
        }

        /// <summary>
        /// Returns silently when the host reports no open project, before any window is created.
        /// </summary>
        public void Find()
        {
            if (!SyvoRix.CodeSMART2008_2K5.Globals.Utils.IsProjectOpen(m_dteMain, false))
                return;

            if (m_oXMLAnalyzerCOM == null)
            {
                CreateWindow();
            }

            if (m_oXMLAnalyzerCOM != null)
                m_oXMLAnalyzerCOM.Find();
        }

        public bool IsCreated()
        {
            bool functionReturnValue = false;
            functionReturnValue = !(m_oXMLAnalyzerCOM == null);
            return functionReturnValue;
        }

        public bool IsVisible()
        {
            bool functionReturnValue = false;
            if (m_wndXML != null)
                functionReturnValue = m_wndXML.Visible;
            return functionReturnValue;
        }

        public delegate void SelectInCodeEventHandler(int Line);

        private SelectInCodeEventHandler SelectInCodeEvent;


        /// <summary>
        /// Add and remove are synchronized on this instance, so concurrent subscriptions cannot
        /// lose a handler.
        /// </summary>
        public event SelectInCodeEventHandler SelectInCode
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                SelectInCodeEvent += value;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                SelectInCodeEvent -= value;
            }
        }

        /// <summary>
        /// Raised by the COM grid when it asks for its context menu; the hit-test value is cast to
        /// int and the pane state is passed through unchanged. Exceptions are reported here rather
        /// than passed back into the COM caller.
        /// </summary>
        private void oXMLAnalyzerCOM_FindMenuPopupAsked(ref GridEX20.jgexHitTestConstants iHitTest, ref bool Docked, ref bool GroupByBoxVisible, ref int RowCount, ref bool IsRowSelected, ref bool CanRefresh, ref string HitExtraInfo)
        {
            try
            {
                SyvoRix.CodeSMART2008_2K5.Globals.ResultPanes.SetNewButtonsVisibility(m_dteMain, m_addinMain, "CodeCommentingAnalyzer");
                SyvoRix.CodeSMART2008_2K5.Globals.ResultPanes.ShowPopup(m_dteMain, m_addinMain, (int)iHitTest, Docked, GroupByBoxVisible, RowCount, IsRowSelected, CanRefresh, HitExtraInfo);
            }
            catch (Exception ex)
            {
                SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while opening the 'Result Pane' popup menu.", ex);
            }
        }

        private void m_oXMLAnalyzerCOM_SelectInCode(int Line)
        {
            // Copying the delegate to a local first means an unsubscribe between the null test and
            // the call cannot make the call hit null.
            XmlAnalyzer.SelectInCodeEventHandler SelectInCodeEvent = this.SelectInCodeEvent;
            if (SelectInCodeEvent != null)
            {
                SelectInCodeEvent(Line);
            }
        }
    }
}
