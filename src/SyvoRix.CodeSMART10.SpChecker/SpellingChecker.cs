/*
 * Wraps an external checking component and its tool window for the host environment. The
 * constructor stores the host objects and initialises the marker engine. CreateWindow, called on
 * demand by ShowResults and DoSpelling, builds the component, hands it those objects and the
 * engine, and takes its window. HandleCommand turns command names into numeric codes for the
 * component. Component events are re-raised as SelectInCode or shown as a popup menu. Most public
 * calls depend on m_oSpCheckerCOM and m_wndSpell, which Shutdown and CreateWindow failures reset.
 */
using SyvoRix.CodeSMART10.MarkerServer;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;

namespace SyvoRix.CodeSMART10.SpChecker
{
	public class SpellingChecker
	{
        /// <summary>
        /// Backing delegate for the SelectInCode event; it is null while nobody subscribes and is
        /// changed only through the lock-free accessors of that event.
        /// </summary>
        private SelectInCodeEventHandler SelectInCodeEvent;

        public delegate void SelectInCodeEventHandler(int Line);

        private EnvDTE80.DTE2 m_dteMain;
        private EnvDTE.AddIn m_addinMain;

        /// <summary>
        /// The engine is created and initialised before any component exists, and CreateWindow
        /// passes this same instance by ref to each component it builds.
        /// </summary>
        private Engine markerServer = new Engine();

        //Tool Window Globals
        private EnvDTE.Window m_wndSpell = null;

        // Define enum for spell commands
        private enum ESpellCommands
        {
            /// <summary>
            /// These values are the codes passed to ExecuteCommand. GroupByThisField (100) and
            /// RemoveGroup (200) are bases that HandleCommand adds a field number to.
            /// </summary>
            BrowseInCode = 0x1,
            NewSearch = 0x2,
            Refresh = 0x3,
            Clear = 0x4,
            LoadFile = 0x5,
            SaveFile = 0x6,
            PrintPreview = 0x7,
            GroupByThisField = 0x64,
            RemoveGroup = 0xC8,
            GroupByBox = 0x8,
            ShowFileds = 0x9,
            GroupBy = 0xA,
            Sort = 0xB,
            Hide = 0xC
        }

		//CAppSettings_HKCU_10.0 'Object created outside and passed in
        private DraraRen.CAppSettings m_oAppSettings_HKCU;


        //CAppSettings_HKLM_10.0 'Object created outside and passed in
        private DraraRen.CAppSettings m_oAppSettings_HKLM;

            //CWorkspace_10.0 'Object created outside and passed in
        private DAO.Workspace m_oWorkspace;

        private ZenteNia.CSpChecker _m_oSpCheckerCOM = null;
        /// <summary>
        /// The setter moves both event subscriptions from the old component to the new one.
        /// Assigning null unhooks them, so handlers stop firing once the constructor, a failed
        /// CreateWindow or Shutdown clears it.
        /// </summary>
        private ZenteNia.CSpChecker m_oSpCheckerCOM
        {
            get
            {
                return _m_oSpCheckerCOM;
            }
            set
            {
                // The component's events reach this object's handlers, as with WithEvents.
                if (_m_oSpCheckerCOM != null)
                {
                    _m_oSpCheckerCOM.SelectInCode -= m_oSpCheckerCOM_SelectInCode;
                    _m_oSpCheckerCOM.SpellMenuPopupAsked -= oSpCheckerCOM_SpellMenuPopupAsked;
                }
                _m_oSpCheckerCOM = value;
                if (_m_oSpCheckerCOM != null)
                {
                    _m_oSpCheckerCOM.SelectInCode += m_oSpCheckerCOM_SelectInCode;
                    _m_oSpCheckerCOM.SpellMenuPopupAsked += oSpCheckerCOM_SpellMenuPopupAsked;
                }
            }
        }

        public SpellingChecker(EnvDTE80.DTE2 DteObject, EnvDTE.AddIn AddinObject, DraraRen.CAppSettings AppSettingsObject_HKCU, DraraRen.CAppSettings AppSettingsObject_HKLM, DAO.Workspace WorkspaceObject)
		{
			//Double check the window object will be nothing before something happens
			m_wndSpell = null;
			// This goes through the setter; the backing field is still null here, so there is
			// nothing to unhook.
			m_oSpCheckerCOM = null;

			m_dteMain = DteObject;
			m_addinMain = AddinObject;

            m_oAppSettings_HKCU = AppSettingsObject_HKCU;
            m_oAppSettings_HKLM = AppSettingsObject_HKLM;
            m_oWorkspace = WorkspaceObject;

            // The marker engine is tied to the host object and the spelling-checker marker type
            // before the component receives it.
            markerServer.Init(DteObject, CsMarkerType.CsMarkerTypeSpellingChecker);
        }

		/// <summary>
		/// Returns true only when the name matched a case and its code was sent. Unknown names
		/// return false without touching the component. Every matched case calls m_oSpCheckerCOM
		/// without a null check, so the component must have been created first.
		/// </summary>
		public bool HandleCommand(string CmdName)
		{
			bool bCommandResult = false;
			int intCommand;

			switch (CmdName)
			{
				case "SpellingChecker":
				{
					intCommand = (int)ESpellCommands.NewSearch;
					m_oSpCheckerCOM.ExecuteCommand(ref intCommand);
						break;
					}
				case "ResultPane_BrowseInCode":
				{
					intCommand = (int)ESpellCommands.BrowseInCode;
					m_oSpCheckerCOM.ExecuteCommand(ref intCommand);
					break;
					}
				case "ResultPane_Clear":
				{
					intCommand = (int)ESpellCommands.Clear;
					m_oSpCheckerCOM.ExecuteCommand(ref intCommand);
					break;
					}
				case "ResultPane_GroupBy":
				{
					intCommand = (int)ESpellCommands.GroupBy;
					m_oSpCheckerCOM.ExecuteCommand(ref intCommand);
					break;
					}
				case "ResultPane_GrouByBox":
				{
					intCommand = (int)ESpellCommands.GroupByBox;
					m_oSpCheckerCOM.ExecuteCommand(ref intCommand);
					break;
					}
				case "ResultPane_GroupByField":
				{
					string sGroupByField;

					// The tag's first letter chooses the base and the rest is the field number.
					// For example, "c3" upper-cases to start with C, giving 100 + 3 = 103, and
					// "R2" gives 200 + 2 = 202. A null or empty tag, a remainder that does not
					// convert, or an overflowing sum throws.
					sGroupByField = Globals.ResultPanes.GroupByFieldTag;

					if (sGroupByField.ToUpper().StartsWith("C"))
					{
						intCommand = (int)ESpellCommands.GroupByThisField;
					}
					else
					{
						intCommand = (int)ESpellCommands.RemoveGroup;
					}

					intCommand = checked(intCommand + Conversions.ToInteger(sGroupByField.Substring(1)));

					m_oSpCheckerCOM.ExecuteCommand(ref intCommand);
					break;
					}
				case "ResultPane_Hide":
				{
					intCommand = (int)ESpellCommands.Hide;
					m_oSpCheckerCOM.ExecuteCommand(ref intCommand);
					break;
					}
				case "ResultPane_LoadFile":
				{
					intCommand = (int)ESpellCommands.LoadFile;
					m_oSpCheckerCOM.ExecuteCommand(ref intCommand);
					break;
					}
				case "ResultPane_Print":
				{
					intCommand = (int)ESpellCommands.PrintPreview;
					m_oSpCheckerCOM.ExecuteCommand(ref intCommand);
					break;
					}
				case "ResultPane_Refresh":
				{
					intCommand = (int)ESpellCommands.Refresh;
					m_oSpCheckerCOM.ExecuteCommand(ref intCommand);
					break;
					}
				case "ResultPane_SaveFile":
				{
					intCommand = (int)ESpellCommands.SaveFile;
					m_oSpCheckerCOM.ExecuteCommand(ref intCommand);
					break;
					}
				case "ResultPane_ShowFields":
				{
					intCommand = (int)ESpellCommands.ShowFileds;
					m_oSpCheckerCOM.ExecuteCommand(ref intCommand);
					break;
					}
				case "ResultPane_SortBy":
				{
					intCommand = (int)ESpellCommands.Sort;
					m_oSpCheckerCOM.ExecuteCommand(ref intCommand);
					break;
					}
				default:
				{
					bCommandResult = false;
					return bCommandResult;
					}
			}

			// Only the matched cases reach this point, by breaking out of the switch.
			bCommandResult = true;

			return bCommandResult;
		}

		/// <summary>
		/// Empty body; CreateWindow still calls it before building the component.
		/// </summary>
		private void CreateCommandbars()
		{
		}

		/// <summary>
		/// Any failure is reported and swallowed, and the checking component is then left null;
		/// callers test it before use.
		/// </summary>
		public void CreateWindow(bool EmptyGrid = false)
		{
            CreateCommandbars();

			try
			{
				// Assigning through the property hooks the new component's events before Init
				// runs.
				m_oSpCheckerCOM = new ZenteNia.CSpCheckerClass();
				// Init receives the host objects, the settings, the workspace, the grid flag and
				// the marker engine, all by ref.
				m_oSpCheckerCOM.Init(ref m_dteMain, ref m_addinMain, ref m_oAppSettings_HKCU, ref m_oAppSettings_HKLM, ref m_oWorkspace, ref EmptyGrid, ref markerServer);

				// A failure while setting the tab image is caught on its own, so the component and
				// window stay in place and only the image is lost.
				m_wndSpell = m_oSpCheckerCOM.WindowObject();
                if (m_wndSpell != null)
                {
                    try
                    {
                        m_wndSpell.SetTabPicture(Globals.CommandbarGlobals.GetResourceBitmap(Globals.EResImage.eciSpellingChecker, m_dteMain));
                    }
                    catch (Exception ex)
                    {
                        Globals.Utils.ExceptionMessage("Exception while setting the 'Spelling Checker' tab image.", ex);
                    }
                }
			}
			catch (Exception ex)
			{
				Globals.Utils.ExceptionMessage("Exception while creating the 'Spelling Checker' objects.", ex);
				// Clearing through the setter unhooks the events, and callers that test for null
				// will then retry creation.
				m_oSpCheckerCOM = null;
			}
		}

		public void Clear()
		{
			int intCommand = (int)ESpellCommands.Clear;
			// Unlike most members here, this does not test for a missing component.
			m_oSpCheckerCOM.ExecuteCommand(ref intCommand);
		}

		public void CloseWindow()
		{
			//close the window itself
			if (!(m_wndSpell == null))
			{
				// The window is closed and then hidden. m_wndSpell keeps its reference, so
				// IsVisible and AutoHides still query it afterwards.
				m_wndSpell.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes);
				m_wndSpell.Visible = false;
			}
		}

		public void UpdateVisuals()
		{
			// This calls the component without testing it for null.
			m_oSpCheckerCOM.UpdateVisuals();
		}

		public void ResetCaptions()
		{
			if (m_wndSpell != null)
			{
				m_wndSpell.Caption = "Spelling Checker Results";
			}
		}

		public void Shutdown()
		{
			if (!(m_oSpCheckerCOM == null))
			{
				m_oSpCheckerCOM.Shutdown();
				// Setting null through the property unhooks the events. The window reference is
				// left as it is.
				m_oSpCheckerCOM = null;
			}
		}

		/// <summary>
		/// EmptyGrid matters only when this call creates the component; when the component already
		/// exists, the flag is ignored.
		/// </summary>
		public void ShowResults(bool EmptyGrid = false)
		{
            //Create the Tool Window if needed
			if (m_oSpCheckerCOM == null)
			{
				// If creation fails the component stays null and Show is skipped. The error has
				// already been reported inside CreateWindow.
				CreateWindow(EmptyGrid);
			}

			//Show the window itself
			if (!(m_oSpCheckerCOM == null))
			{
				m_oSpCheckerCOM.Show();
			}
		}

		/// <summary>
		/// With no window this reads false, and assignments are silently dropped.
		/// </summary>
		public bool AutoHides
		{
			get
			{
				if (m_wndSpell != null)
				{
					return m_wndSpell.AutoHides;
				}
				else
				{
					return false;
				}
			}

			set
			{
				if (m_wndSpell != null)
				{
					m_wndSpell.AutoHides = value;
				}
			}
		}

        //Start the spell check call
		public void DoSpelling()
		{
            //Create the Tool Window if needed
			if (m_oSpCheckerCOM == null)
			{
				// Creation here always uses the default empty-grid flag of false.
				CreateWindow();
			}

			if (!(m_oSpCheckerCOM == null))
			{
				bool bIsOptions;

				bIsOptions = false;

				// A false flag is passed by ref to the check call.
				m_oSpCheckerCOM.DoSpellingCheck(ref bIsOptions);
			}
		}

		public void ResetHighlightSettings(bool bMarkersSpellChecker)
		{
			if (m_oSpCheckerCOM != null)
			{
				m_oSpCheckerCOM.ResetHighlightSettings(ref bMarkersSpellChecker);
			}
		}

		public void ClearMarkers(EnvDTE.TextDocument tdX)
		{
			if ((tdX != null) && (m_oSpCheckerCOM != null))
			{
				m_oSpCheckerCOM.ClearMarkers(ref tdX); // This calles the COM to clear all the markers
			}
		}

		public void MarkAllInActiveTextDocument()
		{
			if (m_oSpCheckerCOM != null)
			{
				m_oSpCheckerCOM.MarkAllInActiveTextDocument();
			}
		}

		public void MarkAllInTextDocument(EnvDTE.TextDocument tdX)
		{
			if ((tdX != null) && (m_oSpCheckerCOM != null))
			{
				m_oSpCheckerCOM.MarkAllInTextDocument(ref tdX);
			}
		}

		/// <summary>
		/// This reports only whether the component exists, not whether its window was obtained.
		/// </summary>
		public bool IsCreated()
		{
			return (m_oSpCheckerCOM != null);
		}

		public bool IsVisible()
		{
			if (m_wndSpell != null)
			{
				return m_wndSpell.Visible;
			}
			else
			{
				return false;
			}
		}

        public event SelectInCodeEventHandler SelectInCode
        {
            add
            {
                // Each accessor reads the delegate, builds the combined or reduced delegate, and
                // swaps it in only if the field still holds what was read. Otherwise it retries
                // with the new value, so concurrent subscribe and unsubscribe calls are not lost.
                SelectInCodeEventHandler tmpEvent = SelectInCodeEvent;
                SelectInCodeEventHandler tmpDelegate;
                do
                {
                    tmpDelegate = tmpEvent;
                    SelectInCodeEventHandler combinedDelegate = (SelectInCodeEventHandler)System.Delegate.Combine(tmpDelegate, value);
                    tmpEvent = System.Threading.Interlocked.CompareExchange<SelectInCodeEventHandler>(ref SelectInCodeEvent, combinedDelegate, tmpDelegate);
                } while ((tmpEvent != tmpDelegate));
            }
            remove
            {
                SelectInCodeEventHandler tmpEvent = SelectInCodeEvent;
                SelectInCodeEventHandler tmpDelegate;
                do
                {
                    tmpDelegate = tmpEvent;
                    SelectInCodeEventHandler postRemoval = (SelectInCodeEventHandler)System.Delegate.Remove(tmpDelegate, value);
                    tmpEvent = System.Threading.Interlocked.CompareExchange<SelectInCodeEventHandler>(ref SelectInCodeEvent, postRemoval, tmpDelegate);
                } while ((tmpEvent != tmpDelegate));
            }
        }

        /// <summary>
        /// Hooked to the component by the m_oSpCheckerCOM setter; it passes the component's line
        /// number on to SelectInCode subscribers.
        /// </summary>
        private void m_oSpCheckerCOM_SelectInCode(int Line)
        {
            if (SelectInCodeEvent != null)
            {
                SelectInCodeEvent(Line);
            }
        }

        /// <summary>
        /// Button visibility for this pane is set before the popup is shown. Any failure is
        /// reported here rather than propagated back into the component's event call.
        /// </summary>
        protected virtual void oSpCheckerCOM_SpellMenuPopupAsked(ref GridEX20.jgexHitTestConstants iHitTest, ref bool Docked, ref bool GroupByBoxVisible, ref int RowCount, ref bool IsRowSelected, ref bool CanRefresh, ref string HitExtraInfo)
        {
            try
            {
                Globals.ResultPanes.SetNewButtonsVisibility(m_dteMain, m_addinMain, "SpellingChecker");
                Globals.ResultPanes.ShowPopup(m_dteMain, m_addinMain, (int)iHitTest, Docked, GroupByBoxVisible, RowCount, IsRowSelected, CanRefresh, HitExtraInfo);
            }
            catch (Exception ex)
            {
                Globals.Utils.ExceptionMessage("Exception while opening the 'Result Pane' popup menu.", ex);
            }
        }

        /// <summary>
        /// The setter replaces the window reference without touching the component or its own
        /// window.
        /// </summary>
        public EnvDTE.Window Window
        {
            get
            {
                return m_wndSpell;
            }
            set
            {
                m_wndSpell = value;
            }
        }
    }
}
