/*
 * Wraps a COM find-and-replace component that drives two result panes, which are tool windows in
 * the Visual Studio automation model (EnvDTE). The constructor stores the host objects,
 * initialises two marker engines and a window-activation listener, and reads the last active pane
 * from a per-user setting. CreateWindows then builds the COM object, hands it those objects and
 * fetches its two windows. Public methods either forward to the COM object, often creating it
 * first on demand, or act on the stored windows directly. COM events are re-raised or turned into
 * a context-menu popup, window activation keeps the last-active pane in a static field and the
 * "P2" setting, and Shutdown releases the listener and the COM object.
 */
using System;
using System.Linq;

namespace SyvoRix.CodeSMART2008_2K5.ExtFind
{
    public class ExtendedFind
    {

        /// <summary>
        /// Settings section for the "P2" key, which holds the last active pane.
        /// m_wndEvents_WindowActivated writes the same section as a literal string, so the two must
        /// be changed together.
        /// </summary>
        private const string S_FIND_REG_KEY = "ExtendedFindReplace";

        /// <summary>
        /// Two marker engines set up in the constructor with distinct marker types (FindAndReplace
        /// and FindAndReplace2). Both are passed by ref into the COM object's Init, so they must
        /// exist before CreateWindows runs.
        /// </summary>
        private SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine markerServerOne;
        private SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine markerServerTwo;

        /// <summary>
        /// Kept from the constructor argument; both marker engines are initialised with it.
        /// </summary>
        private CvaServer.TextDocumentAssist _textDocumentAssist;

        private EnvDTE.Window m_wndFind1;
        private EnvDTE.Window m_wndFind2;
        private EnvDTE.DTE m_dteMain;
        private EnvDTE.AddIn m_addinMain;
        private CyvaTor.CAppSettings m_oAppSettings_HKCU;
        private CyvaTor.CAppSettings m_oAppSettings_HKLM;


        private DAO.Workspace m_oWorkspace;

        /// <summary>
        /// Static, so it is shared by every instance of this class. It is seeded as 1 or 2 in the
        /// constructor and updated on window activation. It is passed by ref to SearchLocally and
        /// ColorResultPaneIsChanged, so the COM side may change it.
        /// </summary>
        private static short m_LastActivePaneWindow;

        private const string S_WND_ONE_GUID = "{951EF9ED-6AE7-4be4-9DD9-977452BA7A97}";
        private const string S_WND_TWO_GUID = "{B83811BD-7CCC-41ec-AD46-23FD73739E2B}";

        private void CreateCommandbars()
        {
        }

        /// <summary>
        /// Assigning null, as the constructor, a failed CreateWindows and Shutdown do, detaches all
        /// three handlers, so the released COM object no longer calls back into this class.
        /// </summary>
        private ObteVio.CExtFind m_oExtFindCOM
        {
            get { return _m_oExtFindCOM; }
            set
            {
                // WithEvents: the handlers move to the new object.
                if (_m_oExtFindCOM != null)
                {
                    _m_oExtFindCOM.FindMenuPopupAsked -= m_oExtFindCOM_FindMenuPopupAsked;
                    _m_oExtFindCOM.SelectInCode -= m_oExtFindCOM_SelectInCode;
                    _m_oExtFindCOM.OperationCompleted -= m_oExtFindCOM_OperationCompleted;
                }
                _m_oExtFindCOM = value;
                if (_m_oExtFindCOM != null)
                {
                    _m_oExtFindCOM.FindMenuPopupAsked += m_oExtFindCOM_FindMenuPopupAsked;
                    _m_oExtFindCOM.SelectInCode += m_oExtFindCOM_SelectInCode;
                    _m_oExtFindCOM.OperationCompleted += m_oExtFindCOM_OperationCompleted;
                }
            }
        }
        [System.Runtime.CompilerServices.AccessedThroughProperty("m_oExtFindCOM")]
        private ObteVio.CExtFind _m_oExtFindCOM;

        /// <summary>
        /// Does nothing until the COM object exists. Unlike ShowResults, it does not create the
        /// object on demand.
        /// </summary>
        public void MarkAllInActiveTextDocument()
        {
            if (m_oExtFindCOM != null)
            {
                m_oExtFindCOM.MarkAllInActiveTextDocument();
            }
        }
        /// <summary>
        /// A null document returns at once. A document passed before CreateWindows has succeeded is
        /// ignored.
        /// </summary>
        public void MarkAllInTextDocument(EnvDTE.TextDocument tdX)
        {
            if (tdX == null)
            {
                return;
            }

            if (m_oExtFindCOM != null)
            {
                m_oExtFindCOM.MarkAllInTextDocument(tdX);
            }
        }

        /// <summary>
        /// Stores the host objects but creates neither the COM object nor the windows. That waits
        /// for CreateWindows or one of its on-demand callers: ShowResults, ShowLastUsedPane,
        /// FindLocally or ShowFindDialog.
        /// </summary>
        public ExtendedFind(EnvDTE.DTE DteObject, EnvDTE.AddIn AddinObject, CyvaTor.CAppSettings AppSettingsObject_HKCU, CyvaTor.CAppSettings AppSettingsObject_HKLM, DAO.Workspace WorkspaceObject, CvaServer.TextDocumentAssist TextDocumentAssistObject)
        {

            m_wndFind1 = null;
            m_wndFind2 = null;

            // Goes through the property setter; with no previous object there is nothing to
            // detach.
            m_oExtFindCOM = null;

            m_dteMain = DteObject;
            m_addinMain = AddinObject;
            m_oAppSettings_HKCU = AppSettingsObject_HKCU;
            m_oAppSettings_HKLM = AppSettingsObject_HKLM;

            m_oWorkspace = WorkspaceObject;

            _textDocumentAssist = TextDocumentAssistObject;
				
			markerServerOne = new SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine();
            markerServerOne.Init(DteObject, TextDocumentAssistObject, SyvoRix.CodeSMART2008_2K5.MarkerServer.CsMarkerType.CsMarkerTypeFindAndReplace);

            markerServerTwo = new SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine();
            markerServerTwo.Init(DteObject, TextDocumentAssistObject, SyvoRix.CodeSMART2008_2K5.MarkerServer.CsMarkerType.CsMarkerTypeFindAndReplace2);

            // Assigning through the m_wndEvents property attaches WindowActivated before Init, so
            // activations are tracked from the start.
            m_wndEvents = new PelvoRio.CWindowHandlerClass();
            m_wndEvents.Init(ref m_dteMain);

            // GetSetting defaults to 1 when the key is missing. Only a stored 2 selects pane 2; a
            // stored 1, 3 or a missing key all give pane 1. A stored value that Convert.ToInt32
            // cannot parse throws out of the constructor.
            if (Convert.ToInt32(m_oAppSettings_HKCU.GetSetting(S_FIND_REG_KEY, "P2", 1)) == 2)
            {
                m_LastActivePaneWindow = 2;
            }
            else
            {
                m_LastActivePaneWindow = 1;
            }


        }

        /// <summary>
        /// EmptyGrid reaches Init by ref. ShowResults forwards its own flag, and the other callers
        /// use the default false. A direct call while an object exists builds a fresh one, and the
        /// setter moves the handlers to it.
        /// </summary>
        public void CreateWindows(bool EmptyGrid = false)
        {
            CreateCommandbars();
            // These calls sit outside the try, so an exception from them reaches the caller
            // instead of being reported.
            Globals.CbrButtonInitializer.CommandbarFaceCopierEngine_Process();
            // Any failure while creating or initialising the COM object is reported rather than
            // rethrown, and m_oExtFindCOM is cleared, so IsCreated is false and the next call
            // creates it again.
            try
            {
                m_oExtFindCOM = new ObteVio.CExtFindClass();
                m_oExtFindCOM.Init(ref m_dteMain, ref m_addinMain, ref m_oAppSettings_HKCU, ref m_oAppSettings_HKLM, ref m_oWorkspace, ref  EmptyGrid, ref markerServerOne, ref markerServerTwo);

                // WindowObject may return null for either pane. That pane then gets no tab
                // picture, and the methods that act on that window do nothing for it.
                m_wndFind1 = m_oExtFindCOM.WindowObject(1);
                if (m_wndFind1 != null)
                {
                    // A failed tab image is reported on its own and does not undo creation, so the
                    // COM object stays set.
                    try
                    {
                        Globals.CbrButtonInitializer.SetWindowTabPicture(m_wndFind1, Globals.EResImage.eciExtendedFind1);
                    }
                    catch (Exception ex)
                    {
                        Globals.Utils.ExceptionMessage("Exception while setting the 'Extended Find and Replace 1' tab image.", ex);
                    }

                }

                m_wndFind2 = m_oExtFindCOM.WindowObject(2);
                if (m_wndFind2 != null)
                {
                    try
                    {
                        Globals.CbrButtonInitializer.SetWindowTabPicture(m_wndFind2, Globals.EResImage.eciExtendedFind2);
                    }
                    catch (Exception ex)
                    {
                        Globals.Utils.ExceptionMessage("Exception while setting the 'Extended Find and Replace 2' tab image.", ex);
                    }

                }



            }
            catch (Exception ex)
            {
                // Only the COM object is cleared here. m_wndFind1 and m_wndFind2 keep whatever was
                // assigned before the failure.
                m_oExtFindCOM = null;
                Globals.Utils.ExceptionMessage("Exception while creating the 'Extended Find and Replace' objects.", ex);
            }

        }

        /// <summary>
        /// Same guard pattern as MarkAllInTextDocument: it returns on a null document and is a
        /// no-op before creation.
        /// </summary>
        public void ClearMarkers(EnvDTE.TextDocument tdX)
        {
            if (tdX == null)
            {
                return;
            }

            if (m_oExtFindCOM != null)
            {
                m_oExtFindCOM.ClearMarkers(tdX);
            }
        }
        public void Clear()
        {

            // Clear is sent to pane 1 and then to pane 2. Unlike most other methods,
            // there is no null check, so calling this before CreateWindows throws.
            m_oExtFindCOM.ExecuteCommand((int)EExtFindCommands.Clear, 1);
            m_oExtFindCOM.ExecuteCommand((int)EExtFindCommands.Clear, 2);

        }

        /// <summary>
        /// Forwards both arguments unchanged and does nothing until the COM object exists.
        /// </summary>
        public void ResetHighlightSettings(bool bMarkersExtFind, short iPane)
        {
            if (m_oExtFindCOM != null)
            {
                m_oExtFindCOM.ResetHighlightSettings(bMarkersExtFind, iPane);
            }
        }
        /// <summary>
        /// Each existing window is closed with vsSaveChangesYes and then hidden. The fields keep
        /// their references afterwards, so IsVisible and the AutoHides indexer still query those
        /// window objects.
        /// </summary>
        public void CloseWindows()
        {
            if (!(m_wndFind1 == null))
            {
                m_wndFind1.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes);
                m_wndFind1.Visible = false;

            }
            if (!(m_wndFind2 == null))
            {
                m_wndFind2.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes);
                m_wndFind2.Visible = false;
            }
        }

        /// <summary>
        /// Restores fixed captions, only on windows that were obtained.
        /// </summary>
        public void ResetCaptions()
        {
            if (!(m_wndFind1 == null))
            {
                m_wndFind1.Caption = "Find & Replace 1 - by CodeSMART";
            }
            if (!(m_wndFind2 == null))
            {
                m_wndFind2.Caption = "Find & Replace 2 - by CodeSMART";
            }
        }

        /// <summary>
        /// Creates the COM object on demand, passing EmptyGrid through. If creation fails,
        /// CreateWindows has already reported the error and nothing is shown. WhichOne is passed on
        /// unchecked.
        /// </summary>
        public void ShowResults(short WhichOne, bool EmptyGrid = false)
        {
            if (m_oExtFindCOM == null)
            {
                CreateWindows(EmptyGrid);
            }

            if (!(m_oExtFindCOM == null))
            {
                m_oExtFindCOM.ShowResults(WhichOne);
            }
        }

        /// <summary>
        /// IndexerName makes this indexer appear as AutoHides instead of the default Item to
        /// callers that use the metadata name. Any WhichOne other than 1 addresses pane 2, so 0 or
        /// 3 act on window 2. A missing window reads as false, and setting it is ignored.
        /// </summary>
        [System.Runtime.CompilerServices.IndexerName("AutoHides")]
        public bool this[short WhichOne]
        {
            get
            {
                bool functionReturnValue = default;
                functionReturnValue = false;
                if (WhichOne == 1)
                {
                    if (!(m_wndFind1 == null))
                    {
                        functionReturnValue = m_wndFind1.AutoHides;
                    }
                }
                else
                {
                    if (!(m_wndFind2 == null))
                    {
                        functionReturnValue = m_wndFind2.AutoHides;
                    }
                }
                return functionReturnValue;
            }
            set
            {
                if (WhichOne == 1)
                {
                    if (!(m_wndFind1 == null))
                    {
                        m_wndFind1.AutoHides = value;
                    }
                }
                else
                {
                    if (!(m_wndFind2 == null))
                    {
                        m_wndFind2.AutoHides = value;
                    }
                }
            }
        }

        /// <summary>
        /// Reads the persisted setting again instead of m_LastActivePaneWindow, with the same
        /// mapping: a stored 2 shows pane 2 and anything else shows pane 1. EmptyGrid is left at
        /// false.
        /// </summary>
        public void ShowLastUsedPane()
        {
            if (m_oExtFindCOM == null)
            {
                CreateWindows();
            }


            if (!(m_oExtFindCOM == null))
            {
                if (Convert.ToInt32(m_oAppSettings_HKCU.GetSetting(S_FIND_REG_KEY, "P2", 1)) == 2)
                {
                    ShowResults(2);
                }
                else
                {
                    ShowResults(1);
                }
            }
        }


        /// <summary>
        /// Runs only after successful creation. The shared pane number is passed by ref.
        /// </summary>
        public void ColorSettingChanged()
        {
            if (IsCreated())
            {
                m_oExtFindCOM.ColorResultPaneIsChanged(ref m_LastActivePaneWindow);
            }
        }

        /// <summary>
        /// The listener is shut down first and then set to null, which detaches WindowActivated;
        /// the COM object is shut down last. Listener errors are swallowed so the COM shutdown
        /// still runs. On a second call, the exception from the null listener is swallowed and the
        /// COM object is already null, so nothing more happens.
        /// </summary>
        public void Shutdown()
        {
            try
            {
                m_wndEvents.Shutdown();
            }
            catch (Exception ex)
            {

            }
            try
            {
                m_wndEvents = null;

            }
            catch (Exception ex)
            {
            }

            if (m_oExtFindCOM != null)
            {
                m_oExtFindCOM.Shutdown();
                m_oExtFindCOM = null;
            }
        }

        /// <summary>
        /// Creates the COM object on demand, then searches using the last active pane, which the
        /// call may update through ref.
        /// </summary>
        public void FindLocally()
        {
            if (m_oExtFindCOM == null)
            {
                CreateWindows();
            }
            if (m_oExtFindCOM != null)
            {
                m_oExtFindCOM.SearchLocally(ref m_LastActivePaneWindow);
            }
        }

        /// <summary>
        /// Creates the COM object on demand before opening the dialog. If creation failed, nothing
        /// happens.
        /// </summary>
        public void ShowFindDialog()
        {
            if (m_oExtFindCOM == null)
            {
                CreateWindows();
            }

            if (m_oExtFindCOM != null)
            {
                m_oExtFindCOM.ShowFindDialog(-1);
            }
        }

        /// <summary>
        /// True from a successful CreateWindows until Shutdown or a failed re-creation clears the
        /// object.
        /// </summary>
        public bool IsCreated()
        {
            bool functionReturnValue = default;
            functionReturnValue = !(m_oExtFindCOM == null);
            return functionReturnValue;
        }

        /// <summary>
        /// Only 1 and 2 are recognised, and any other value returns false. This differs from the
        /// AutoHides indexer, which maps every value other than 1 to pane 2.
        /// </summary>
        public bool IsVisible(short WhichOne)
        {
            bool functionReturnValue = default;
            functionReturnValue = false;
            switch (WhichOne)
            {
                case 1:
                    {
                        if (!(m_wndFind1 == null))
                        {
                            functionReturnValue = m_wndFind1.Visible;
                        }

                        break;
                    }

                case 2:
                    {
                        if (!(m_wndFind2 == null))
                        {
                            functionReturnValue = m_wndFind2.Visible;
                        }

                        break;
                    }
            }
            return functionReturnValue;
        }

        /// <summary>
        /// Raised by the COM object for a context menu. ActivePane 1 selects the "FindAndReplace1"
        /// button set and any other value "FindAndReplace2". The popup then gets the hit-test value
        /// cast to int and the grid state. The ref parameters are only read here.
        /// </summary>
        private void m_oExtFindCOM_FindMenuPopupAsked(ref GridEX20.jgexHitTestConstants iHitTest, ref short ActivePane, ref bool Docked, ref bool GroupByBoxVisible, ref int RowCount, ref bool IsRowSelected, ref bool CanRefresh, ref string HitExtraInfo)
        {
            if (ActivePane == 1)
            {
                Globals.ResultPanes.SetNewButtonsVisibility(m_dteMain, m_addinMain, "FindAndReplace1");
            }
            else
            {
                Globals.ResultPanes.SetNewButtonsVisibility(m_dteMain, m_addinMain, "FindAndReplace2");
            }
            Globals.ResultPanes.ShowPopup(m_dteMain, m_addinMain, (int)iHitTest, Docked, GroupByBoxVisible, RowCount, IsRowSelected, CanRefresh, HitExtraInfo);
        }

        /// <summary>
        /// String switch cases match exactly and are case-sensitive, so labels must equal the names
        /// the sender uses character for character. Null becomes an empty string and falls to
        /// default, which returns false. Every matched name returns true. "FindAndReplace1" and
        /// "FindAndReplace2" both send NewSearch to iPaneID, so the pane comes from the argument,
        /// not the name.
        /// </summary>
        public bool HandleCommand(string CmdName, short iPaneID)
        {
            EExtFindCommands eCommandId;
            string sTag;
            CyvaTor.CSuppGlobal oSuppGlobal;

            switch (CmdName ?? "")
            {
                case "FindAndReplace1":
                case "FindAndReplace2":
                    {
                        m_oExtFindCOM.ExecuteCommand((int)EExtFindCommands.NewSearch, iPaneID);
                        break;
                    }

                case "ResultPane_BrowseInCode":
                    {
                        m_oExtFindCOM.ExecuteCommand((int)EExtFindCommands.BrowseInCode, iPaneID);
                        break;
                    }

                case "ResultPane_Clear":
                    {
                        m_oExtFindCOM.ExecuteCommand((int)EExtFindCommands.Clear, iPaneID);
                        break;
                    }

                case "ResultPane_GroupBy":
                    {
                        m_oExtFindCOM.ExecuteCommand((int)EExtFindCommands.GroupBy, iPaneID);
                        break;
                    }

                case "ResultPane_GrouByBox":
                    {
                        m_oExtFindCOM.ExecuteCommand((int)EExtFindCommands.GroupByBox, iPaneID);
                        break;
                    }

                case "ResultPane_GroupByField":
                    {
                        sTag = Globals.ResultPanes.GroupByFieldTag;
                        if (sTag.ToUpper().StartsWith("C"))
                        {
                            eCommandId = EExtFindCommands.GroupByThisField;
                        }
                        else
                        {
                            eCommandId = EExtFindCommands.RemoveGroup;
                        }

                        // The tag's first character picks the base: a tag starting with "C"
                        // (either case) selects GroupByThisField (100), anything else RemoveGroup
                        // (200). The rest of the tag is parsed as an integer field index and
                        // added, so "C3" gives command 103 and "R2" gives 202. A tag shorter than
                        // two characters or with a non-numeric tail throws here.
                        eCommandId += Convert.ToInt32(sTag.Substring(1));
                        m_oExtFindCOM.ExecuteCommand((int)eCommandId, iPaneID);
                        break;
                    }

                case "ResultPane_Hide":
                    {
                        m_oExtFindCOM.ExecuteCommand((int)EExtFindCommands.Hide, iPaneID);
                        break;
                    }

                case "ResultPane_LoadFile":
                    {
                        m_oExtFindCOM.ExecuteCommand((int)EExtFindCommands.LoadFile, iPaneID);
                        break;
                    }

                case "ResultPane_Print":
                    {
                        m_oExtFindCOM.ExecuteCommand((int)EExtFindCommands.PrintPreview, iPaneID);
                        break;
                    }

                // Shows a warning through a new support object instead of calling the COM object,
                // and still returns true.
                case "ResultPane_Refresh":
                    {
                        oSuppGlobal = new CyvaTor.CSuppGlobalClass();
                        oSuppGlobal.ShowWarning("The 'Refresh' function is not available in the evaluation version. Please re-execute the operation manually.");
                        break;
                    }

                case "ResultPane_SaveFile":
                    {
                        m_oExtFindCOM.ExecuteCommand((int)EExtFindCommands.SaveFile, iPaneID);
                        break;
                    }

                case "ResultPane_ShowFields":
                    {
                        m_oExtFindCOM.ExecuteCommand((int)EExtFindCommands.ShowFileds, iPaneID);
                        break;
                    }

                case "ResultPane_SortBy":
                    {
                        m_oExtFindCOM.ExecuteCommand((int)EExtFindCommands.Sort, iPaneID);
                        break;
                    }

                case "ResultPane_OpenAll":
                    {
                        m_oExtFindCOM.ExecuteCommand((int)EExtFindCommands.OpenAll, iPaneID);
                        break;
                    }

                default:
                    {
                        return false;
                    }
            }

            return true;
        }

        // enumeration of CodeSMART.ExtendedFindAndReplace command names
        private enum EExtFindCommands : int
        {
            BrowseInCode = 1,
            NewSearch = 3,
            Refresh = 4,
            Clear = 5,
            LoadFile = 6,
            SaveFile = 7,
            PrintPreview = 8,
            /// <summary>
            /// Base values for the group-by commands, to which HandleCommand adds a field index.
            /// With a large index the ranges meet: "C100" gives 200, the same value as RemoveGroup.
            /// </summary>
            GroupByThisField = 100,
            RemoveGroup = 200,
            GroupByBox = 9,
            ShowFileds = 10,
            GroupBy = 11,
            Sort = 12,
            Hide = 13,
            OpenAll = 14
        }

        /// <summary>
        /// The activation handler compares focus against these fields, so assigning a different
        /// window changes which window updates the last active pane.
        /// </summary>
        public EnvDTE.Window Window1
        {
            get
            {
                return m_wndFind1;
            }
            set
            {
                m_wndFind1 = value;
            }
        }

        public EnvDTE.Window Window2
        {
            get
            {
                return m_wndFind2;
            }
            set
            {
                m_wndFind2 = value;
            }

        }

        /// <summary>
        /// Setting this to null in Shutdown detaches WindowActivated from the old listener.
        /// </summary>
        private PelvoRio.CWindowHandler m_wndEvents
        {
            get { return _m_wndEvents; }
            set
            {
                // WithEvents: the handler moves to the new object.
                if (_m_wndEvents != null)
                    _m_wndEvents.WindowActivated -= m_wndEvents_WindowActivated;
                _m_wndEvents = value;
                if (_m_wndEvents != null)
                    _m_wndEvents.WindowActivated += m_wndEvents_WindowActivated;
            }
        }
        [System.Runtime.CompilerServices.AccessedThroughProperty("m_wndEvents")]
        private PelvoRio.CWindowHandler _m_wndEvents;


        /// <summary>
        /// The handler uses reference equality. Focus moving to window 2 or window 1 updates the
        /// shared pane number and saves it to the user settings at once, where ShowLastUsedPane and
        /// the next constructor read it. Focus on any other window changes neither.
        /// </summary>
        private void m_wndEvents_WindowActivated(EnvDTE.Window GotFocus, EnvDTE.Window LostFocus)
        {
            string sSection;
            string sKey;
            object settingValue;

            if (GotFocus == m_wndFind2)
            {
                m_LastActivePaneWindow = 2;
                sSection = "ExtendedFindReplace";
                sKey = "P2";
                settingValue = 2;
                m_oAppSettings_HKCU.SaveSetting(sSection, sKey, settingValue);
            }
            else if (GotFocus == m_wndFind1)
            {
                m_LastActivePaneWindow = 1;
                sSection = "ExtendedFindReplace";
                sKey = "P2";
                settingValue = 1;
                m_oAppSettings_HKCU.SaveSetting(sSection, sKey, settingValue);
            }

        }


        /// <summary>
        /// Re-raised from the COM object's SelectInCode with the line passed by value.
        /// </summary>
        public delegate void SelectInCodeEventHandler(int Line);
        public event SelectInCodeEventHandler SelectInCode;

        public delegate void OperationCompletedEventHandler();
        public event OperationCompletedEventHandler OperationCompleted;

        /// <summary>
        /// The delegate is copied to a local before the null check, so a subscriber removed between
        /// check and call cannot cause a null invocation.
        /// </summary>
        private void m_oExtFindCOM_OperationCompleted()
        {
            var handler = OperationCompleted;
            if (handler != null)
            {
                handler();
            }

        }

        /// <summary>
        /// The COM event supplies Line by ref, but it is forwarded by value, so a subscriber cannot
        /// change the value seen by the COM side.
        /// </summary>
        private void m_oExtFindCOM_SelectInCode(ref int Line)
        {
            var handler = SelectInCode;
            if (handler != null)
            {
                handler(Line);
            }
        }

        /// <summary>
        /// VBByRefStr marshals the string as an ANSI buffer and copies any change made by the
        /// callee back into the caller's string.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("kernel32", EntryPoint = "OutputDebugStringA", ExactSpelling = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, SetLastError = true)]
        static extern void ODS([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)] ref string lpOutputString);

    }

}
