/*
 * Connects the add-in's commands and a COM results pane to a set of rules that check form and
 * user-control designers. A command reaches HandleCommand or the results component's operation
 * callback, then goes to DoAnalysis. DoAnalysis creates the pane on first use, and PerformAnalysis
 * then reads options, loads team options from the DAO database and walks the chosen scope. For
 * each eligible designer, ProcessProjectItem creates the enabled rule objects, runs them and
 * releases them. Their Issue events become rows through ProblemFound. The constructor must run
 * before CreateWindow, because CreateWindow reads the static Globals values the constructor
 * stores.
 */
using System;
using EnvDTE;
using EnvDTE80;
using System.Diagnostics;
using ValdeTro;
using System.ComponentModel.Design;
using CyvaTor;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.ComponentModel;

using DAO;
using OSWindow = EnvDTE.Window;
using CsGlobals = SyvoRix.CodeSMART2008_2K5.Globals;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
	[ComVisible( false )]
	public partial class CDesigner
	{
		// Objects
		private RuleFormCaption m_oRuleFormCaption;
		/// <summary>
		/// The rule fields exist only for one ProcessProjectItem call. CreateAllObjectRules sets
		/// them and DestroyAllObjectRules returns them to null. A null field means the rule is
		/// disabled in the options, so ProcessProjectItem skips it.
		/// </summary>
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
		/// This stays null until CreateWindow succeeds. IsCreated, ShowResults and DoAnalysis test
		/// it to decide whether to create the pane, and Shutdown sets it back to null.
		/// </summary>
		private CDesignerAnalyzer m_analyzerCOM;
		/// <summary>
		/// Comes from the results component's WindowObject and can stay null. For that reason every
		/// window accessor below checks it before use.
		/// </summary>
		private OSWindow m_windowResults;
		/// <summary>
		/// Each InitStatusBar call replaces this with a new bar, and ShutdownStatusBar clears it
		/// and sets it to null. While it is null, IncrementStatusBar does nothing, so a second
		/// ShutdownStatusBar call is harmless.
		/// </summary>
		private CEnvStatusBar m_statusBar;

		/// <summary>
		/// These values are sent as shorts to ExecuteCommand, PrepareOperation and FinishOperation,
		/// and compared with the CommandID in the operation callback. GroupByThisField and
		/// RemoveGroup are base values: HandleCommand adds a column number to them, so 100 + 3
		/// gives 103.
		/// </summary>
		private enum ECommands
		{
			BrowseInCode			= 1,
			ReplaceInThisPane		= 2,

			NewSearch				= 3,
			Refresh					= 4,
			Clear					= 5,
			LoadFile				= 6,
			SaveFile				= 7,
			PrintPreview			= 8,
			GroupByThisField		= 100,
			RemoveGroup				= 200,
			GroupByBox				= 9,
			ShowFileds				= 10,
			GroupBy					= 11,
			Sort					= 12,
			Hide					= 13
		};

		// Constants
		private const string S_PROCESSING = "Processing, please wait or press <Ctrl+C> to cancel; current item: ";

		// Fields
		private		EScope			m_Scope = EScope.CurrentComponent;
		/// <summary>
		/// ProcessProjectItem sets this flag when a stop is requested. ProcessProject and
		/// ProcessProjectItems check it to unwind the recursive walk. Analyze clears it, and so
		/// does the refresh branch of PerformAnalysis. The scope field above stays CurrentComponent
		/// until GetOption copies a new scope from Options.
		/// </summary>
		private		bool			m_bOperationStopped;

		/// <summary>
		/// Stores everything in static Globals fields instead of instance fields. CreateWindow
		/// later passes these same values to the results component's Init. Constructing a second
		/// instance overwrites the values the first one uses.
		/// </summary>
		public CDesigner( EnvDTE.DTE oDTE, AddIn AddinObject, CAppSettings oAppHKCU, CAppSettings oAppHKLM, DAO.Workspace oWorkspace, DAO.Database dbTeam )
		{
			Globals.DteMain = oDTE;
			Globals.oAppHKCU = oAppHKCU;
			Globals.oAppHKLM = oAppHKLM;
		
			Globals.addin = AddinObject;

			Globals.workspace = oWorkspace;
			Globals.dbTeam = dbTeam;
		}

		/// <summary>
		/// Discards the saved refresh target, then tells the results component to empty its grid.
		/// m_analyzerCOM must already exist, so call this only after CreateWindow.
		/// </summary>
		public void Clear()
		{
			Utils.ClearRefreshData();
			m_analyzerCOM.ExecuteCommand( Convert.ToInt16( ECommands.Clear ) );
		}

		/// <summary>
		/// Returns true when the command name is one of the names below, and false so the caller
		/// can pass the command elsewhere. Every case except "DesignerAnalyzer" calls m_analyzerCOM
		/// directly, so those cases expect the pane to exist already. "DesignerAnalyzer" creates
		/// the pane itself through DoAnalysis.
		/// </summary>
		public bool HandleCommand( string CmdName )
		{
			switch( CmdName )
			{
				case "DesignerAnalyzer":
					DoAnalysis( false );
					break;
				case "ResultPane_BrowseInCode":
					m_analyzerCOM.ExecuteCommand( Convert.ToInt16( ECommands.BrowseInCode ) );
					break;
				// Besides clearing the grid, this discards the refresh data that Analyze saved at
				// the start of the last run.
				case "ResultPane_Clear":
					m_analyzerCOM.ExecuteCommand( Convert.ToInt16( ECommands.Clear ) );
					Utils.ClearRefreshData();
					break;
				case "ResultPane_GroupBy":
					m_analyzerCOM.ExecuteCommand( Convert.ToInt16( ECommands.GroupBy ) );
					break;
				case "ResultPane_GrouByBox":
					m_analyzerCOM.ExecuteCommand( Convert.ToInt16( ECommands.GroupByBox ) );
					break;
				case "ResultPane_GroupByField":
					{
						// The tag's first character picks the base value: "C" picks
						// GroupByThisField (100), and anything else picks RemoveGroup (200). The
						// rest of the tag is parsed as a number and added to the base, so "C3"
						// gives 103 and "R2" gives 202. A tag whose rest is not numeric makes
						// Convert.ToInt16 throw.
						string Tag = CsGlobals.ResultPanes.GroupByFieldTag;
						short cmdID;
						if ( Tag.StartsWith( "C" ) ) cmdID = Convert.ToInt16( ECommands.GroupByThisField );
						else cmdID = Convert.ToInt16( ECommands.RemoveGroup );
						cmdID += Convert.ToInt16( Tag.Substring( 1 ) );
						m_analyzerCOM.ExecuteCommand( cmdID );
					}
					break;
				case "ResultPane_Hide":
					m_analyzerCOM.ExecuteCommand( Convert.ToInt16( ECommands.Hide ) );
					break;
				// Discards refresh data after loading, as the Clear command does.
				case "ResultPane_LoadFile":
					m_analyzerCOM.ExecuteCommand( Convert.ToInt16( ECommands.LoadFile ) );
					Utils.ClearRefreshData();
					break;
				case "ResultPane_Print":
					m_analyzerCOM.ExecuteCommand( Convert.ToInt16( ECommands.PrintPreview ) );
					break;
				case "ResultPane_Refresh":
					// The menu's Refresh command only shows a warning. A Refresh request from the
					// results component's operation callback still goes through DoAnalysis(true).
					CSuppGlobal oSuppGlobal = new CSuppGlobalClass();
					string sMsg = "The 'Refresh' function is not available in the evaluation version. Please re-execute the operation manually.";
					oSuppGlobal.ShowWarning( ref sMsg );
					break;
				case "ResultPane_SaveFile":
					m_analyzerCOM.ExecuteCommand( Convert.ToInt16( ECommands.SaveFile ) );
					break;
				case "ResultPane_ShowFields":
					m_analyzerCOM.ExecuteCommand( Convert.ToInt16( ECommands.ShowFileds ) );
					break;
				case "ResultPane_SortBy":
					m_analyzerCOM.ExecuteCommand( Convert.ToInt16( ECommands.Sort ) );
					break;
				default:
					return false;
			}
			return true;
		}

		/// <summary>
		/// Closes the pane, saving changes, and then hides it. Neither field is set to null, so
		/// IsCreated still returns true and the Window property still returns the old reference.
		/// </summary>
		public void CloseWindow()
		{
			if ( m_windowResults != null )
			{
				m_windowResults.Close( vsSaveChanges.vsSaveChangesYes );
				m_windowResults.Visible = false;
			}
		}

		/// <summary>
		/// The order matters here. Command bars and button faces come first. The COM component is
		/// created and initialised from Globals, its events are connected, and only then is its
		/// window read. Errors are reported through ExceptionMessage instead of being thrown, so
		/// callers such as DoAnalysis and ShowResults check m_analyzerCOM afterwards.
		/// </summary>
		public void CreateWindow( bool emptyGrid )
		{
			CreateCommandbars();
			CsGlobals.CbrButtonInitializer.CommandbarFaceCopierEngine_Process();

			try
			{
				m_analyzerCOM = new CDesignerAnalyzerClass();
				m_analyzerCOM.Init( Globals.DteMain, Globals.addin, Globals.oAppHKCU, Globals.oAppHKLM, Globals.workspace, Globals.dbTeam, emptyGrid );
				ConnectToCOMEvents();

				m_windowResults = m_analyzerCOM.WindowObject();

				// The tab picture has its own try block, so a failure there is reported without
				// abandoning a pane that was created successfully.
				if ( m_windowResults != null )
				{
					try
					{
						CsGlobals.CbrButtonInitializer.SetWindowTabPicture( m_windowResults, CsGlobals.EResImage.eciDesignerAnalyzer );
					}
					catch ( Exception exc )
					{
						CsGlobals.Utils.ExceptionMessage( "Exception while setting the 'Designer Analyzer' tab image.", exc );
					}
				}
			}
			catch ( Exception exc )
			{
				CsGlobals.Utils.ExceptionMessage( "Exception while creating the 'Designer Analyzer' objects.", exc );
			}
		}

		/// <summary>
		/// A created pane may still be hidden or closed; IsVisible reports that separately.
		/// </summary>
		public bool IsCreated()
		{
			return ( m_analyzerCOM != null );
		}

		/// <summary>
		/// Returns false when no window was obtained, instead of throwing.
		/// </summary>
		public bool IsVisible()
		{
			return ( ( m_windowResults != null ) ? m_windowResults.Visible : false );
		}

		/// <summary>
		/// Does nothing before a window exists; otherwise it restores the pane's fixed caption.
		/// </summary>
		public void ResetCaptions()
		{
			if ( m_windowResults != null )
				m_windowResults.Caption = "Designer Analyzer Results - by CodeSMART";
		}

		/// <summary>
		/// Before a window exists, reading returns false and setting does nothing.
		/// </summary>
		public bool AutoHides
		{
			get { return ( m_windowResults != null ) ? m_windowResults.AutoHides : false; }
			set
			{
				if ( m_windowResults != null ) m_windowResults.AutoHides = value;
			}
		}

		/// <summary>
		/// The setter replaces the reference that IsVisible, AutoHides, ResetCaptions and
		/// CloseWindow act on.
		/// </summary>
		public OSWindow Window
		{
			get { return m_windowResults; }
			set { m_windowResults = value; }
		}

		/// <summary>
		/// Creates the pane on first use. If creation failed, m_analyzerCOM is still null and
		/// nothing is shown.
		/// </summary>
		public void ShowResults( bool emptyGrid )
		{
			if ( m_analyzerCOM == null )
				CreateWindow( emptyGrid );
			if ( m_analyzerCOM != null ) m_analyzerCOM.ShowResults();
		}

		/// <summary>
		/// Passes its arguments unchanged to BrowseInCodeDiffSize.
		/// </summary>
		private void m_analyzerCOM_BrowseInCodeDiffSize( ProjectItem oProjectItem, string ControlName1, string ControlName2 )
		{
			BrowseInCodeDiffSize( oProjectItem, ControlName1, ControlName2 );
		}

		/// <summary>
		/// A null item is ignored. Otherwise the method opens the item in designer view and
		/// activates it, so the selection below happens in the window the user sees. It then
		/// selects both named controls together.
		/// </summary>
		private void BrowseInCodeDiffSize( ProjectItem oProjectItem, string ControlName1, string ControlName2 )
		{
			if ( oProjectItem == null ) return;

			EnvDTE.Window designerWindow = oProjectItem.Open( EnvDTE.Constants.vsViewKindDesigner );
			designerWindow.Activate();
			DesignerWrapper oWrapper = new DesignerWrapper( designerWindow, oProjectItem );
			SelectComponents( oWrapper, ControlName1, ControlName2 );
		}

		/// <summary>
		/// Passes its arguments unchanged to BrowseInCode.
		/// </summary>
		private void m_analyzerCOM_BrowseInCodeAsked( ProjectItem oProjectItem, string controlName )
		{
			BrowseInCode( oProjectItem, controlName );
		}

		/// <summary>
		/// A new search first checks that a project is open and stops without a message if not. A
		/// refresh goes straight to DoAnalysis(true). Any other command ID is ignored.
		/// </summary>
		private void m_analyzerCOM_OperationAsked( short CommandID, string AdditionalData )
		{
			if ( CommandID == Convert.ToInt16( ECommands.NewSearch ) )
			{
				if ( !CsGlobals.Utils.IsProjectOpen( Globals.DteMain, false ) ) return;
				DoAnalysis( false );
			}
			else if ( CommandID == Convert.ToInt16( ECommands.Refresh ) )
			{
				DoAnalysis( true );
			}
		}

		/// <summary>
		/// Entry point for both a new search and a refresh. If the pane cannot be created, no
		/// analysis runs.
		/// </summary>
		public void DoAnalysis( bool isRefresh )
		{
			if ( m_analyzerCOM == null )
				CreateWindow( false );
			if ( m_analyzerCOM != null )
				PerformAnalysis( isRefresh );
		}

		/// <summary>
		/// A new search shows the options dialog and runs only if the user confirms it. A refresh
		/// skips the dialog, reuses the scope from the last GetOption call, and runs only when
		/// Utils.CanRefresh allows it. Team options load after GetOption, so values from the
		/// database override what Options.GetOptions read. Both branches use the NewSearch ID for
		/// PrepareOperation and FinishOperation.
		/// </summary>
		private void PerformAnalysis( bool isRefresh )
		{
			bool bOptionsLoaded = false;
			try
			{
				if ( !isRefresh )
				{
					if ( GetOption() )
					{
						LoadAnalysisTeamOptions();
						bOptionsLoaded = true;
						m_analyzerCOM.PrepareOperation( Convert.ToInt16( ECommands.NewSearch ) );
						Analyze();
						m_analyzerCOM.FinishOperation( Convert.ToInt16( ECommands.NewSearch ) );
					}
				}
				else
				{
					// Refresh does not go through Analyze, which is where the stop flag is
					// normally cleared, so this branch clears it itself.
					if ( Utils.CanRefresh )
					{
						LoadAnalysisTeamOptions();
						bOptionsLoaded = true;
						m_bOperationStopped = false;
						m_analyzerCOM.PrepareOperation( Convert.ToInt16( ECommands.NewSearch ) );
						Refresh();
						m_analyzerCOM.FinishOperation( Convert.ToInt16( ECommands.NewSearch ) );
					}
				}
			}
			catch ( Exception exc )
			{
				CsGlobals.Utils.ExceptionMessage( "Exception while analyzing designers.", exc );
			}
			finally
			{
				// This runs in finally, so team options that were loaded are written back even
				// when the analysis failed or the user stopped it. The status bar is also reset here.
				if ( bOptionsLoaded ) SaveAnalysisTeamOptions();
				// Sets the DTE status bar text directly, because m_statusBar may already have been
				// shut down.
				Globals.DteMain.StatusBar.Text = "Ready";
			}
		}

		/// <summary>
		/// Uses the target Analyze saved, not the active document or selection. CurrentComponent
		/// and AllOpenDesigners both refresh just the one saved item.
		/// </summary>
		private void Refresh()
		{
			switch ( m_Scope )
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
			ShutdownStatusBar();
		}

		/// <summary>
		/// Gets the saved project and checks that it is a solution folder, either directly or
		/// through its parent item's containing project. The parent lookup throws for projects that
		/// have no parent item; that is swallowed, and the method returns quietly when neither
		/// check finds a folder.
		/// </summary>
		private void RefreshSolutionFolder()
		{
			Project prjTarget = Utils.GetRefreshData_Project();
			SolutionFolder mySolFolder = prjTarget.Object as SolutionFolder;
			if ( mySolFolder == null )
			{
				try
				{ mySolFolder = prjTarget.ParentProjectItem.ContainingProject.Object as SolutionFolder; }
				catch
				{ ; }

				if ( mySolFolder == null ) return;
			}

			if ( CanProcessProject( prjTarget ) )
			{
				InitStatusBar( EstimateProject( prjTarget ), "Estimating..." );
				ProcessProject( prjTarget );
			}
		}

		/// <summary>
		/// Walks the whole current solution; this scope needs no saved target.
		/// </summary>
		private void RefreshSolution()
		{
			ProcessProjects( Globals.DteMain.Solution.Projects );
		}

		/// <summary>
		/// Sizes the bar from a fresh estimate and re-walks the saved project. An unusable project
		/// skips the work quietly.
		/// </summary>
		private void RefreshProject()
		{
			Project prjTarget = Utils.GetRefreshData_Project();
			if ( CanProcessProject( prjTarget ) )
			{
				InitStatusBar( EstimateProject( prjTarget ), "Estimating..." );
				ProcessProject( prjTarget );
			}
		}

		/// <summary>
		/// The bar is sized to one step, so the single increment after processing fills it.
		/// </summary>
		private void RefreshProjectItem()
		{
			ProjectItem itemTarget = Utils.GetRefreshData_ProjectItem();
			if ( CanProcessProjectItem( itemTarget ) )
			{
				InitStatusBar( 1, S_PROCESSING + itemTarget.Name + "..." );
				ProcessProjectItem( itemTarget );
				IncrementStatusBar( 1, S_PROCESSING + itemTarget.Name + "..." );
			}
		}

		/// <summary>
		/// Sets the result-pane buttons for this tool first, then shows the shared popup using the
		/// grid state the pane reported. Any failure is shown as a message instead of being thrown
		/// back into the COM caller.
		/// </summary>
		private void m_analyzerCOM_MenuPopupAsked( float X, float Y, bool Docked, bool GroupByBoxVisible, int RowCount,
			bool IsRowSelected, bool CanRefresh, string HitExtraInfo )
		{
			try
			{
				//--------------------------------------
				//-- Set the visibility of the buttons
				//-- according to the 'operation mode'.
				//--------------------------------------

				// Show the result pane buttons with state according to the 'mode' in hand
				CsGlobals.ResultPanes.SetNewButtonsVisibility( Globals.DteMain, Globals.addin,
					"DesignerAnalyzer" );

				// Show the popup commandbar
				CsGlobals.ResultPanes.ShowPopup( Globals.DteMain, Globals.addin, 0, Docked, GroupByBoxVisible,
					RowCount, IsRowSelected, CanRefresh, HitExtraInfo );
			}
			catch ( Exception ex )
			{
				CsGlobals.Utils.ExceptionMessage( "Exception while opening the 'Result Pane' popup menu.",
					ex );
			}
		} // m_analyzerCOM_MenuPopupAsked

		/// <summary>
		/// Same steps as BrowseInCodeDiffSize, but selects a single control.
		/// </summary>
		private void BrowseInCode( ProjectItem oProjectItem, string controlName )
		{
			if ( oProjectItem == null ) return;

			EnvDTE.Window designerWindow = oProjectItem.Open( EnvDTE.Constants.vsViewKindDesigner );
			designerWindow.Activate();
			DesignerWrapper oWrapper = new DesignerWrapper( designerWindow, oProjectItem );
			SelectComponent( oWrapper, controlName );
		}

		/// <summary>
		/// Gets the selection service from the designer host by its assembly-qualified type name.
		/// An empty controlName selects the root component; any other name selects the component
		/// stored under that name in the host's container. controlName must not be null.
		/// </summary>
		private void SelectComponent( DesignerWrapper designerWrapper, string controlName )
		{
			if ( designerWrapper == null ) return;

			ISelectionService SelectionService = ( ISelectionService )designerWrapper.DesignerHost.GetService( Type.GetType( "System.ComponentModel.Design.ISelectionService,System" ) );
			if ( controlName.Length > 0 )
			{
				IComponent Component = designerWrapper.DesignerHost.Container.Components[controlName];
				SelectionService.SetSelectedComponents( new object[] {Component},
					SelectionTypes.Replace );
			}
			else
				SelectionService.SetSelectedComponents(
					new object[] {designerWrapper.DesignerHost.RootComponent},
					SelectionTypes.Replace );
		}

		/// <summary>
		/// Both components go in one Replace call, so the pair ends up selected together and
		/// replaces any earlier selection.
		/// </summary>
		private void SelectComponents( DesignerWrapper designerWrapper, string controlName1, string controlName2 )
		{
			if ( designerWrapper == null ) return;

			ISelectionService SelectionService = ( ISelectionService )designerWrapper.DesignerHost.GetService( Type.GetType( "System.ComponentModel.Design.ISelectionService,System" ) );
			IComponent Component1 =
				( designerWrapper.DesignerHost.Container.Components[controlName1] as IComponent );
			IComponent Component2 =
				( designerWrapper.DesignerHost.Container.Components[controlName2] as IComponent );

			SelectionService.SetSelectedComponents( new object[] {Component1, Component2},
				SelectionTypes.Replace );
		}

		/// <summary>
		/// Creates the rule objects enabled in the options for the given designer.
		/// </summary>
		/// <param name="designerWrapper">The designer the rules work on.</param>
		private void CreateAllObjectRules( DesignerWrapper designerWrapper )
		{
			//----------------------------------------------
			//-- Object    : CDesigner
			//-- Procedure : CreateAllObjectRules
			//-- Purpose   : create all object rules if needed
			//-- Arguments : designerWrapper
			//-- Returns   : nothing
			//----------------------------------------------

			if ( Options._FormCaptionDefault )
			{
				// Expects DestroyAllObjectRules to have set every rule field to null after the
				// previous item, so a disabled option leaves its field null. Each enabled rule
				// gets the same wrapper, and its Issue event is wired to a handler that passes it
				// to the results pane.
				m_oRuleFormCaption = new RuleFormCaption( designerWrapper );
				m_oRuleFormCaption.Issue += new RuleFormCaption.IssueEventHandler( m_oRuleFormCaption_Issue );
			}

			if ( Options._FormDefaultCancel )
			{
				m_oRuleDefaultCancel = new RuleDefaultCancel( designerWrapper );
				m_oRuleDefaultCancel.Issue +=
					new RuleDefaultCancel.IssueEventHandler( m_oRuleDefaultCancel_Issue );
			}

			if ( Options._FormSizableFormsMinsize )
			{
				m_oRuleSizableForms = new RuleSizableFormsMinSize( designerWrapper );
				m_oRuleSizableForms.Issue +=
					new RuleSizableFormsMinSize.IssueEventHandler( m_oRuleSizableForms_Issue );
			}

			if ( Options._FormStartUpPosition )
			{
				m_oRuleStartPos = new RuleStartPos( designerWrapper );
				m_oRuleStartPos.Issue += new RuleStartPos.IssueEventHandler( m_oRuleStartPos_Issue );
			}

			if ( Options._CtlAllCaps )
			{
				m_oRuleAllCaps = new RuleAllCaps( designerWrapper );
				m_oRuleAllCaps.Issue += new RuleAllCaps.IssueEventHandler( m_oRuleAllCaps_Issue );
			}

			if ( Options._CtlEmptyCaptions )
			{
				m_oRuleEmptyCaption = new RuleEmptyCaption( designerWrapper );
				m_oRuleEmptyCaption.Issue += new RuleEmptyCaption.IssueEventHandler( m_oRuleEmptyCaption_Issue );
			}

			if ( Options._CtlHotkey )
			{
				m_oRuleHotKeys = new RuleHotkeys( designerWrapper );
				m_oRuleHotKeys.Issue += new RuleHotkeys.IssueEventHandler( m_oRuleHotKeys_Issue );
			}

			if ( Options._CtlOkCancel )
			{
				m_oRuleOkCancel = new RuleOkCancel( designerWrapper );
				m_oRuleOkCancel.Issue += new RuleOkCancel.IssueEventHandler( m_oRuleOkCancel_Issue );
			}

			if ( Options._CtlStandardHotkeys )
			{
				m_oRuleStdHotKey = new RuleStdHotKey( designerWrapper );
				m_oRuleStdHotKey.Issue += new RuleStdHotKey.IssueEventHandler( m_oRuleStdHotKey_Issue );
			}

			if ( Options._FormTabOrder )
			{
				m_oRuleTabOrder = new RuleTabOrder( designerWrapper );
				m_oRuleTabOrder.Issue += new RuleTabOrder.IssueEventHandler( m_oRuleTabOrder_Issue );
			}

			if ( Options._CtlDistanceMargins )
			{
				m_oRuleDesignerMargins = new RuleDesignerMargins( designerWrapper );
				m_oRuleDesignerMargins.Issue +=
					new RuleDesignerMargins.IssueEventHandler( m_oRuleDesignerMargins_Issue );
			}

			if ( Options._CtlSameSize )
			{
				m_oRuleDifferentSize = new RuleDifferentSize( designerWrapper );
				m_oRuleDifferentSize.Issue += new RuleDifferentSize.IssueEventHandler( m_oRuleDifferentSize_Issue );
			}

			if ( Options._CtlMisaligned )
			{
				m_oRuleNotAligned = new RuleNotAligned( designerWrapper );
				m_oRuleNotAligned.Issue += new RuleNotAligned.IssueEventHandler( m_oRuleNotAligned_Issue );
			}

			if ( Options._OtherFont )
			{
				m_oRuleFont = new RuleFont( designerWrapper );
				m_oRuleFont.Issue += new RuleFont.IssueEventHandler( m_oRuleFont_Issue );
			}

			if ( Options._OtherSystemColor )
			{
				m_oRuleColor = new RuleColor( designerWrapper );
				m_oRuleColor.Issue += new RuleColor.IssueEventHandler( m_oRuleColor_Issue );
			}
		}

		/// <summary>
		/// Every Issue handler here does the same thing. It passes the rule's project, item, path,
		/// category, text and control name to ProblemFound, with the severity first turned into
		/// text by GetSeverity.
		/// </summary>
		private void m_oRuleSizableForms_Issue( object sender, IssueEventArgs args )
		{
			m_analyzerCOM.ProblemFound( args.ProjectName, args.ProjectItemName, args.ProjectItemPath,
										args.Category, args.Text, GetSeverity( args.Severity ),
										args.ControlName );
		}

		private void m_oRuleColor_Issue( object sender, IssueEventArgs args )
		{
			m_analyzerCOM.ProblemFound( args.ProjectName, args.ProjectItemName, args.ProjectItemPath,
										args.Category, args.Text, GetSeverity( args.Severity ),
										args.ControlName );
		}

		private void m_oRuleFont_Issue( object sender, IssueEventArgs args )
		{
			m_analyzerCOM.ProblemFound( args.ProjectName, args.ProjectItemName, args.ProjectItemPath,
										args.Category, args.Text, GetSeverity( args.Severity ),
										args.ControlName );
		}

		private void m_oRuleNotAligned_Issue( object sender, IssueEventArgs args )
		{
			m_analyzerCOM.ProblemFound( args.ProjectName, args.ProjectItemName, args.ProjectItemPath,
										args.Category, args.Text, GetSeverity( args.Severity ),
										args.ControlName );
		}

		private void m_oRuleDifferentSize_Issue( object sender, IssueEventArgs args )
		{
			m_analyzerCOM.ProblemFound( args.ProjectName, args.ProjectItemName, args.ProjectItemPath,
										args.Category, args.Text, GetSeverity( args.Severity ),
										args.ControlName );
		}

		private void m_oRuleDesignerMargins_Issue( object sender, IssueEventArgs args )
		{
			m_analyzerCOM.ProblemFound( args.ProjectName, args.ProjectItemName, args.ProjectItemPath,
										args.Category, args.Text, GetSeverity( args.Severity ),
										args.ControlName );
		}

		private void m_oRuleTabOrder_Issue( object sender, IssueEventArgs args )
		{
			m_analyzerCOM.ProblemFound( args.ProjectName, args.ProjectItemName, args.ProjectItemPath,
										args.Category, args.Text, GetSeverity( args.Severity ),
										args.ControlName );
		}

		/// <summary>
		/// Turns a severity value into the text the results pane shows. Any value not listed
		/// becomes an empty string.
		/// </summary>
		private string GetSeverity( ESeverity severity )
		{
			switch ( severity )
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
				default:
					return "";
			}
		}

		/// <summary>
		/// Same pass-through as the other Issue handlers.
		/// </summary>
		private void m_oRuleStdHotKey_Issue( object sender, IssueEventArgs args )
		{
			m_analyzerCOM.ProblemFound( args.ProjectName, args.ProjectItemName, args.ProjectItemPath,
										args.Category, args.Text, GetSeverity( args.Severity ),
										args.ControlName );
		}

		private void m_oRuleOkCancel_Issue( object sender, IssueEventArgs args )
		{
			m_analyzerCOM.ProblemFound( args.ProjectName, args.ProjectItemName, args.ProjectItemPath,
										args.Category, args.Text, GetSeverity( args.Severity ),
										args.ControlName );
		}

		private void m_oRuleHotKeys_Issue( object sender, IssueEventArgs args )
		{
			m_analyzerCOM.ProblemFound( args.ProjectName, args.ProjectItemName, args.ProjectItemPath,
										args.Category, args.Text, GetSeverity( args.Severity ),
										args.ControlName );
		}

		private void m_oRuleEmptyCaption_Issue( object sender, IssueEventArgs args )
		{
			m_analyzerCOM.ProblemFound( args.ProjectName, args.ProjectItemName, args.ProjectItemPath,
										args.Category, args.Text, GetSeverity( args.Severity ),
										args.ControlName );
		}

		private void m_oRuleStartPos_Issue( object sender, IssueEventArgs args )
		{
			m_analyzerCOM.ProblemFound( args.ProjectName, args.ProjectItemName, args.ProjectItemPath,
										args.Category, args.Text, GetSeverity( args.Severity ),
										args.ControlName );
		}

		private void m_oRuleDefaultCancel_Issue( object sender, IssueEventArgs args )
		{
			m_analyzerCOM.ProblemFound( args.ProjectName, args.ProjectItemName, args.ProjectItemPath,
										args.Category, args.Text, GetSeverity( args.Severity ),
										args.ControlName );
		}

		private void m_oRuleFormCaption_Issue( object sender, IssueEventArgs args )
		{
			m_analyzerCOM.ProblemFound( args.ProjectName, args.ProjectItemName, args.ProjectItemPath,
										args.Category, args.Text, GetSeverity( args.Severity ),
										args.ControlName );
		}

		private void m_oRuleAllCaps_Issue( object sender, IssueEventArgs args )
		{
			m_analyzerCOM.ProblemFound( args.ProjectName, args.ProjectItemName, args.ProjectItemPath,
										args.Category, args.Text, GetSeverity( args.Severity ),
										args.ControlName );
		}

		/// <summary>
		/// Runs in ProcessProjectItem's finally block, so each item starts with no rules, even
		/// after an exception. Unsubscribing with a new delegate works because delegates compare
		/// equal when they have the same target and method.
		/// </summary>
		private void DestroyAllObjectRules()
		{
			//----------------------------------------------
			//-- Object    : CDesigner
			//-- Procedure : DestroyAllObjectRules
			//-- Purpose   : destroy all created rule objects
			//-- Arguments : none
			//-- Returns   : nothing
			//----------------------------------------------

			//-- destroy all existing rules
			if ( m_oRuleAllCaps != null )
			{
				// Unhooking before dropping the reference means a rule that is still referenced
				// elsewhere can no longer add rows.
				m_oRuleAllCaps.Issue -= new RuleAllCaps.IssueEventHandler( m_oRuleAllCaps_Issue );
				m_oRuleAllCaps = null;
			}

			if ( m_oRuleFormCaption != null )
			{
				m_oRuleFormCaption.Issue -= new RuleFormCaption.IssueEventHandler( m_oRuleFormCaption_Issue );
				m_oRuleFormCaption = null;
			}

			if ( m_oRuleDefaultCancel != null )
			{
				m_oRuleDefaultCancel.Issue -=
					new RuleDefaultCancel.IssueEventHandler( m_oRuleDefaultCancel_Issue );
				m_oRuleDefaultCancel = null;
			}

			if ( m_oRuleSizableForms != null )
			{
				m_oRuleSizableForms.Issue -=
					new RuleSizableFormsMinSize.IssueEventHandler( m_oRuleSizableForms_Issue );
				m_oRuleSizableForms = null;
			}

			if ( m_oRuleEmptyCaption != null )
			{
				m_oRuleEmptyCaption.Issue -= new RuleEmptyCaption.IssueEventHandler( m_oRuleEmptyCaption_Issue );
				m_oRuleEmptyCaption = null;
			}

			if ( m_oRuleHotKeys != null )
			{
				m_oRuleHotKeys.Issue -= new RuleHotkeys.IssueEventHandler( m_oRuleHotKeys_Issue );
				m_oRuleHotKeys = null;
			}

			if ( m_oRuleOkCancel != null )
			{
				m_oRuleOkCancel.Issue -= new RuleOkCancel.IssueEventHandler( m_oRuleOkCancel_Issue );
				m_oRuleOkCancel = null;
			}

			if ( m_oRuleStartPos != null )
			{
				m_oRuleStartPos.Issue -= new RuleStartPos.IssueEventHandler( m_oRuleStartPos_Issue );
				m_oRuleStartPos = null;
			}

			if ( m_oRuleStdHotKey != null )
			{
				m_oRuleStdHotKey.Issue -= new RuleStdHotKey.IssueEventHandler( m_oRuleStdHotKey_Issue );
				m_oRuleStdHotKey = null;
			}

			if ( m_oRuleTabOrder != null )
			{
				m_oRuleTabOrder.Issue -= new RuleTabOrder.IssueEventHandler( m_oRuleTabOrder_Issue );
				m_oRuleTabOrder = null;
			}

			if ( m_oRuleDesignerMargins != null )
			{
				m_oRuleDesignerMargins.Issue -=
					new RuleDesignerMargins.IssueEventHandler( m_oRuleDesignerMargins_Issue );
				m_oRuleDesignerMargins = null;
			}

			if ( m_oRuleDifferentSize != null )
			{
				m_oRuleDifferentSize.Issue -=
					new RuleDifferentSize.IssueEventHandler( m_oRuleDifferentSize_Issue );
				m_oRuleDifferentSize = null;
			}

			if ( m_oRuleNotAligned != null )
			{
				m_oRuleNotAligned.Issue -= new RuleNotAligned.IssueEventHandler( m_oRuleNotAligned_Issue );
				m_oRuleNotAligned = null;
			}

			if ( m_oRuleFont != null )
			{
				m_oRuleFont.Issue -= new RuleFont.IssueEventHandler( m_oRuleFont_Issue );
				m_oRuleFont = null;
			}

			if ( m_oRuleColor != null )
			{
				m_oRuleColor.Issue -= new RuleColor.IssueEventHandler( m_oRuleColor_Issue );
				m_oRuleColor = null;
			}
		}

		//////////////////////////////////////////////////////////////////////
		//-- Object    : CDesigner
		//-- Procedure : LoadAnalysisTeamOptions
		//-- Purpose   : handle settings not depending on the user
		//-- Arguments : none
		//-- Returns   : nothing
		private void LoadAnalysisTeamOptions()
		{
			// Makes sure the options table exists, opens a read-only snapshot of the rows whose
			// OperationID is 2, and passes each OptionID and OptionValue pair to
			// Options.SetOption. Rows for other operation IDs are not read.
			MakeSureAnalysisTeamOptionsTableExists();
			Recordset rst =
				CsGlobals.DAOWrapper.OpenRecordset( Globals.dbTeam,
				                                  "SELECT * FROM AnalysisOptions WHERE OperationID = 2",
				                                  RecordsetTypeEnum.dbOpenSnapshot );

			if ( rst != null )
			{
				// MoveFirst raises an error on an empty recordset. The error is swallowed, and EOF
				// then ends the loop at once.
				try
				{ rst.MoveFirst(); }
				catch
				{ ; }

				while ( !rst.EOF )
				{
					// Both values are cast straight to string, so each row is expected to have
					// text in both columns.
					string sOptionID = ( string )rst.Fields["OptionID"].Value;
					string sOptionValue = ( string )rst.Fields["OptionValue"].Value;
					Options.SetOption( sOptionID, sOptionValue );
					rst.MoveNext();
				} // while !rst.EOF

				rst.Close();
			} // rst != null

			rst = null;
		} // LoadAnalysisTeamOptions

		// ////////////////////////////////////////////////////////////////////
		// Object    : CDesigner
		// Procedure : MakeSureAnalysisTeamOptionsTableExists
		// Purpose   : for existing projects and teams, the database
		//				may have to be converted
		// Arguments : none
		// Returns   : nothing
		private void MakeSureAnalysisTeamOptionsTableExists()
		{
			// Looks for a table named exactly "AnalysisOptions", using a case-sensitive Equals. If
			// the table is missing, the method creates it with an ID, OperationID, OptionID and
			// OptionValue field and an index on ID, so older team databases can be read and
			// written by the methods here.
			TableDef tdf = null;
			foreach ( TableDef tdfX in Globals.dbTeam.TableDefs )
				if ( tdfX.Name.Equals( "AnalysisOptions" ) ) return; // No need for converting
				
			tdf = CsGlobals.DAOWrapper.CreateTableDef( Globals.dbTeam, "AnalysisOptions" );
			tdf.ValidationRule = "";
			tdf.ValidationText = "";

			CsGlobals.DAOWrapper.CreateField( tdf, "ID", DataTypeEnum.dbLong, 4, 0x11, true );
			CsGlobals.DAOWrapper.CreateField( tdf, "OperationID", DataTypeEnum.dbLong, 4, 2, true );
			CsGlobals.DAOWrapper.CreateField( tdf, "OptionID", DataTypeEnum.dbText, 255, 2, true );
			CsGlobals.DAOWrapper.CreateField( tdf, "OptionValue", DataTypeEnum.dbText, 255, 2, true );
			CsGlobals.DAOWrapper.CreateIndex( tdf, "ID", DataTypeEnum.dbLong, 4, false, true );

			//-- add table to tableDefs collection
			Globals.dbTeam.TableDefs.Append( tdf );
		} // MakeSureAnalysisTeamOptionsTableExists

		// ////////////////////////////////////////////////////////////////////
		// Object    : CDesigner
		// Procedure : CanProcessProject
		// Purpose   : Test on whether this analysis can work on the project
		// Arguments : Project
		// Returns   : boolean
		private bool CanProcessProject( Project prjX )
		{
			// A null project is rejected. Reading CodeModel can throw for some project kinds, so
			// any exception is treated as having no code model. A project passes if its code-model
			// language is one of the three GUIDs that CanProcessProjectItem accepts. A solution
			// folder that is not hidden also passes, so the walk can go into the projects it
			// contains.
			if ( prjX == null ) return false;

			CodeModel codeModel = null;
			try
			{ codeModel = prjX.CodeModel; }
			catch
			{ ; }
			if ( codeModel != null )
			{
				if ( codeModel.Language.Equals( "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" ) ) return true;
				if ( codeModel.Language == "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}" ) return true;
				if ( codeModel.Language == "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}" ) return true;
			}
			if ( prjX.Object is SolutionFolder && ( !( ( SolutionFolder )prjX.Object ).Hidden ) )
				return true;

			return false;
		} // CanProcessProject

		// ////////////////////////////////////////////////////////////////////
		// Object    : CDesigner
		// Procedure : CanProcessProjectItem
		// Purpose   : Test on whether this analysis can work on the projectitem
		// Arguments : ProjectItem
		// Returns   : Boolean
		private bool CanProcessProjectItem( ProjectItem projectItem )
		{
			// Checks each condition in turn: the item has a file code model in an accepted
			// language, the file name has no ".designer." part, the SubType property is "form" or
			// "usercontrol" (any case), and opening the designer gives a designer host. Any
			// exception counts as "no".
			try
			{
				if ( projectItem == null ) return false;
				if ( projectItem.FileCodeModel == null ) return false;

				switch ( projectItem.FileCodeModel.Language )
				{
					case "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}": // Visual Basic
						break;
					case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}": // Visual C#
						break;
					case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}": // Visual J#
						break;
					default:
						return false;
				}
				// For example, "Form1.Designer.cs" contains ".designer." at index 5, so it is
				// rejected. "Form1.cs" passes this check.
				if ( projectItem.Name.ToLower().IndexOf( ".designer." ) > 0 ) return false;
				EnvDTE.Property propertySubType = null;
				// The properties are searched one by one for a name equal to "subtype" in any
				// case. An item without that property is rejected.
				foreach ( EnvDTE.Property propTest in projectItem.Properties )
				{
					if ( propTest.Name.ToLower().Equals( "subtype" ) )
					{
						propertySubType = propTest;
						break;
					}
				}
				if ( propertySubType == null ) return false;
				if ( propertySubType.Value.ToString().ToLower() != "form" &&
				     propertySubType.Value.ToString().ToLower() != "usercontrol" ) return false;

				// This opens the designer as a side effect and leaves it open. Those windows are
				// closed later, ten at a time or all at the end of Analyze.
				OSWindow desWindow = projectItem.Open( Constants.vsViewKindDesigner );
				if ( desWindow == null ) return false;
				if ( desWindow.Document == null ) return false;
				IDesignerHost designerHost = DesignerHelper.GetDesignerHost( desWindow );
				if ( designerHost == null ) return false;

				return true;
			}
			catch
			{
				return false;
			}
		} // CanProcessProjectItem

		// ////////////////////////////////////////////////////////////////////
		// Object    : CDesigner
		// Procedure : ProcessProjectItem
		// Purpose   : Process a single item
		// Arguments : ProjectItem
		// Returns   : Nothing
		private void ProcessProjectItem( ProjectItem projectItem )
		{
			// Checks for a stop request before any work. Setting the flag lets ProcessProjectItems
			// and ProcessProject break out of every recursion level.
			if ( CsGlobals.Utils.IsOperationStopRequested() )
			{
				m_bOperationStopped = true;
				return;
			}

			// The counter is checked before it is incremented, so the designers are closed
			// whenever the count is 0, 10, 20 and so on. For example, at count 10 all designers
			// are closed, then the count becomes 11 and the item is opened.
			if ( ( Utils.HowManyProjectItemsOpen % 10 ) == 0 ) Utils.CloseAllDesigners();
			Utils.HowManyProjectItemsOpen++;

			OSWindow designerWindow;
			DesignerWrapper testWrapper;

			// If opening or wrapping fails, the error is reported and the item is skipped before
			// any rules are created, so the finally block below does not run.
			try
			{
				designerWindow = projectItem.Open( Constants.vsViewKindDesigner );
				testWrapper = new DesignerWrapper( designerWindow, projectItem );
			}
			catch ( Exception exc )
			{
				CsGlobals.Utils.ExceptionMessage( "Exception while preprocessing designer '" +
				                                projectItem.Name + "'.", exc );
				return;
			}

			try
			{
				// Each enabled rule runs inside its own try, so one rule that throws is reported
				// and the rest still run, in the fixed order below. Results reach the pane only
				// through the Issue handlers.
				CreateAllObjectRules( testWrapper );

				if ( testWrapper != null )
				{
					string messageText = "Exception while processing rule on designer '" +
					                     projectItem.Name + "'.";
					if ( m_oRuleFormCaption != null )
					{
						try
						{ m_oRuleFormCaption.Process(); }
						catch ( Exception exc )
						{ CsGlobals.Utils.ExceptionMessage( messageText, exc ); }
					}
					if ( m_oRuleSizableForms != null )
					{
						try
						{ m_oRuleSizableForms.Process(); }
						catch ( Exception exc )
						{ CsGlobals.Utils.ExceptionMessage( messageText, exc ); }
					}
					if ( m_oRuleAllCaps != null )
					{
						try
						{ m_oRuleAllCaps.Process(); }
						catch ( Exception exc )
						{ CsGlobals.Utils.ExceptionMessage( messageText, exc ); }
					}
					if ( m_oRuleDefaultCancel != null )
					{
						try
						{ m_oRuleDefaultCancel.Process(); }
						catch ( Exception exc )
						{ CsGlobals.Utils.ExceptionMessage( messageText, exc ); }
					}
					if ( m_oRuleEmptyCaption != null )
					{
						try
						{ m_oRuleEmptyCaption.Process(); }
						catch ( Exception exc )
						{ CsGlobals.Utils.ExceptionMessage( messageText, exc ); }
					}
					if ( m_oRuleHotKeys != null )
					{
						try
						{ m_oRuleHotKeys.Process(); }
						catch ( Exception exc )
						{ CsGlobals.Utils.ExceptionMessage( messageText, exc ); }
					}
					if ( m_oRuleOkCancel != null )
					{
						try
						{ m_oRuleOkCancel.Process(); }
						catch ( Exception exc )
						{ CsGlobals.Utils.ExceptionMessage( messageText, exc ); }
					}
					if ( m_oRuleStartPos != null )
					{
						try
						{ m_oRuleStartPos.Process(); }
						catch ( Exception exc )
						{ CsGlobals.Utils.ExceptionMessage( messageText, exc ); }
					}
					if ( m_oRuleStdHotKey != null )
					{
						try
						{ m_oRuleStdHotKey.Process(); }
						catch ( Exception exc )
						{ CsGlobals.Utils.ExceptionMessage( messageText, exc ); }
					}
					if ( m_oRuleTabOrder != null )
					{
						try
						{ m_oRuleTabOrder.Process(); }
						catch ( Exception exc )
						{ CsGlobals.Utils.ExceptionMessage( messageText, exc ); }
					}
					if ( m_oRuleDesignerMargins != null )
					{
						try
						{ m_oRuleDesignerMargins.Process(); }
						catch ( Exception exc )
						{ CsGlobals.Utils.ExceptionMessage( messageText, exc ); }
					}
					if ( m_oRuleDifferentSize != null )
					{
						try
						{ m_oRuleDifferentSize.Process(); }
						catch ( Exception exc )
						{ CsGlobals.Utils.ExceptionMessage( messageText, exc ); }
					}
					if ( m_oRuleNotAligned != null )
					{
						try
						{ m_oRuleNotAligned.Process(); }
						catch ( Exception exc )
						{ CsGlobals.Utils.ExceptionMessage( messageText, exc ); }
					}
					if ( m_oRuleFont != null )
					{
						try
						{ m_oRuleFont.Process(); }
						catch ( Exception exc )
						{ CsGlobals.Utils.ExceptionMessage( messageText, exc ); }
					}
					if ( m_oRuleColor != null )
					{
						try
						{ m_oRuleColor.Process(); }
						catch ( Exception exc )
						{ CsGlobals.Utils.ExceptionMessage( messageText, exc ); }
					}
				}
			}
			catch ( Exception exc )
			{
				CsGlobals.Utils.ExceptionMessage( "Exception while processing designer '" +
				                                projectItem.Name + "'.", exc );
			}
			finally
			{
				// This always runs once rules may exist, so nothing carries over to the next item.
				DestroyAllObjectRules();
				// Don't close the designer window that we ourselves opened. It causes the
				// whole 'save changes?' bruhaha. Instead, we'll close all opened designers in one
				// shot at the end of the operation, and close a set of 10 at a time as a
				// memory resource conservation technique.
			}
		} // ProcessProjectItem

		// ////////////////////////////////////////////////////////////////////
		// Object    : CDesigner
		// Procedure : ProcessProjectItems
		// Purpose   : Process projectitems from a project
		// Arguments : ProjectItems
		// Returns   : Nothing
		private void ProcessProjectItems( ProjectItems projectItems )
		{
			// Walks one collection. The status bar moves on by one for every item visited, before
			// the code decides whether the item is analyzed.
			if ( m_bOperationStopped ) return;
			foreach ( ProjectItem projItem in projectItems )
			{
				IncrementStatusBar( 1, S_PROCESSING + projItem.ContainingProject.Name + "." + projItem.Name +
				                      "..." );
				// A subproject goes back through ProcessProject, which checks CanProcessProject
				// first. This is how the walk goes into projects inside solution folders.
				if ( projItem.SubProject != null )
				{
					// A subproject within this project - go in depth
					ProcessProject( projItem.SubProject );
					if ( m_bOperationStopped ) break;
				}
				else
				{
					// A regular project item
					if ( projItem.Collection.Equals( projectItems ) )
					{
						if ( projItem.ProjectItems != null )
						{
							// A nested projectitem - scan it
							ProcessProjectItems( projItem.ProjectItems );
						}
						if ( m_bOperationStopped ) break;
					}
					// else just another collection representing the project, and not counting

					if ( CanProcessProjectItem( projItem ) )
					{
						// Each break after a recursive call or an item stops this level as soon as
						// a stop is requested. The enclosing levels see the same flag and stop
						// too.
						ProcessProjectItem( projItem );
						if ( m_bOperationStopped ) break;
					}
				}
			} // for
		} // ProcessProjectItems

		// ////////////////////////////////////////////////////////////////////
		// Object    : CDesigner
		// Procedure : ProcessAllOpenDesigners
		// Purpose   : Process all open designers
		// Arguments : Nothing
		// Returns   : Nothing
		private void ProcessAllOpenDesigners()
		{
			// The bar is sized to the total number of DTE windows, not just designers, and each
			// window moves it on by one. Windows without a project item throw on the label, and
			// that is swallowed. Only windows that have a designer host and pass
			// CanProcessProjectItem are analyzed. Each ProcessProjectItem call checks for a stop
			// request itself.
			int nOpenWindowCount = Globals.DteMain.Windows.Count;
			InitStatusBar( nOpenWindowCount, "Processing all open designers..." );

			foreach ( OSWindow windowX in Globals.DteMain.Windows )
			{
				try
				{ IncrementStatusBar( 1, S_PROCESSING + windowX.ProjectItem.Name + "..." ); }
				catch
				{ ; }
				IDesignerHost designerHost = DesignerHelper.GetDesignerHost( windowX );
				if ( windowX != null && designerHost != null && CanProcessProjectItem( windowX.ProjectItem ) )
					ProcessProjectItem( windowX.ProjectItem );
			}
			ShutdownStatusBar();
		} // ProcessAllOpenDesigners

		// ////////////////////////////////////////////////////////////////////
		// Object    : CDesigner
		// Procedure : ProcessProject
		// Purpose   : Process a single project
		// Arguments : Project
		// Returns   : Nothing
		private void ProcessProject( Project project )
		{
			// Once a stop is requested, this returns at once, which keeps sibling projects from
			// being entered.
			if ( m_bOperationStopped ) return;

			if ( CanProcessProject( project ) )
				ProcessProjectItems( project.ProjectItems );
		} // ProcessProject

		// ////////////////////////////////////////////////////////////////////
		// Object    : CDesigner
		// Procedure : ProcessProjects
		// Purpose   : Process a set of opened projects
		// Arguments : Projects
		// Returns   : Nothing
		private void ProcessProjects( Projects projects )
		{
			//----------------------
			//-- Estimate the amount
			//----------------------
			InitStatusBar( 0, "Estimating..." );

			// For example, two eligible projects that estimate 12 and 5 items give a bar of 17
			// steps.
			int nTotalInProjectWalk = 0;
			foreach ( Project prjX in Globals.DteMain.Solution.Projects )
				if ( CanProcessProject( prjX ) ) nTotalInProjectWalk += EstimateProject( prjX );

			// ----------------------
			// -- Perform analysis --
			// ----------------------
			InitStatusBar( nTotalInProjectWalk, "Starting analysis" );

			foreach ( Project projectX in projects ) ProcessProject( projectX );
			ShutdownStatusBar();
		} // ProcessProjects

		// ////////////////////////////////////////////////////////////////////
		// Object    : CDesigner
		// Procedure : Analyze
		// Purpose   : Start the analysis
		// Arguments : None
		// Returns   : Nothing
		private void Analyze()
		{
			// Saves the current target first, so a later refresh repeats the same run. Clears the
			// stop flag, runs the walk for the selected scope, then closes every designer the run
			// left open and clears the status bar.
			Utils.SaveRefreshData();

			m_bOperationStopped = false;
			switch ( m_Scope )
			{
				case EScope.CurrentComponent:
					// Needs an active document. Without one, this access throws and the catch in
					// PerformAnalysis reports it.
					if ( CanProcessProjectItem( Globals.DteMain.ActiveDocument.ProjectItem ) )
					{
						InitStatusBar( 1,
						               S_PROCESSING + Globals.DteMain.ActiveDocument.ProjectItem.Name + "..." );
						ProcessProjectItem( Globals.DteMain.ActiveDocument.ProjectItem );
						// The label reads the active document again after processing, so a failure
						// there is swallowed and the bar is still cleared.
						try
						{ IncrementStatusBar( 1, S_PROCESSING + Globals.DteMain.ActiveDocument.ProjectItem.Name + "..." ); }
						catch
						{ ; }
						ShutdownStatusBar();
					}
					break;
				case EScope.AllOpenDesigners:
					ProcessAllOpenDesigners();
					break;
				case EScope.CurrentProject:
					// Uses the project of the active document first. If that fails, it uses the
					// first project selected in Solution Explorer. isActive records whether either
					// source gave a project.
					Project prjActive = null;
					bool isActive = false;
					try
					{ prjActive = Globals.DteMain.ActiveDocument.ProjectItem.ContainingProject; }
					catch
					{ ; }
					if ( prjActive == null )
					{
						// In solution explorer
						Array activePrjArray =
							( Array )Globals.DteMain.ActiveSolutionProjects;
						if ( activePrjArray.Length > 0 )
						{
							isActive = true;
							prjActive = ( Project )activePrjArray.GetValue( 0 );
						}
					}
					else isActive = true;
					if ( isActive && CanProcessProject( prjActive ) )
					{
						InitStatusBar( EstimateProject( prjActive ), "Estimating..." );
						ProcessProject( prjActive );
						ShutdownStatusBar();
					}
					break;
				case EScope.SolutionFolder:
					// Uses the first selected project. If nothing is selected, prjSolFolder stays
					// null, CanProcessProject rejects it, and the scope does nothing.
					Project prjSolFolder = null;
					Array prjArray =
						( Array )Globals.DteMain.ActiveSolutionProjects;
					if ( prjArray.Length > 0 ) prjSolFolder = ( Project )prjArray.GetValue( 0 );
					if ( CanProcessProject( prjSolFolder ) )
					{
						InitStatusBar( EstimateProject( prjSolFolder ), "Estimating..." );
						ProcessProject( prjSolFolder );
						ShutdownStatusBar();
					}
					break;
				case EScope.EntireSolution:
					ProcessProjects( Globals.DteMain.Solution.Projects );
					break;
			}
			// Closes all designers at once at the end, because ProcessProjectItem leaves the
			// windows it opened still open.
			Utils.CloseAllDesigners();
			ShutdownStatusBar();
		} // Analyze

		// ////////////////////////////////////////////////////////////////////
		// Object    : CDesigner
		// Procedure : GetOption
		// Purpose   : Have the options dialog shown
		// Arguments : None
		// Returns   : Boolean
		public bool GetOption()
		{
			// Shows the options dialog through the results component, so m_analyzerCOM must exist.
			// On confirm, the method reloads Options and copies its scope. On cancel, the previous
			// scope stays for later refreshes.
			bool bResults = false;

			bResults = m_analyzerCOM.GetOption();
			if ( bResults )
			{
				Options.GetOptions();
				m_Scope = Options.Scope;
			}
			return bResults;
		} // GetOption

		// ////////////////////////////////////////////////////////////////////
		// Object    : CDesigner
		// Procedure : SaveAnalysisTeamOptions
		// Purpose   : Save team options to the db
		// Arguments : none
		// Returns   : nothing
		private void SaveAnalysisTeamOptions()
		{
			// Writes the fourteen team options under OperationID 2 in two passes. The first pass
			// updates every row that already exists and marks the option's index. The second adds
			// a row for each index left unmarked. For example, if only _OKCaption and _FontName
			// rows exist, indices 6 and 12 are marked and twelve rows are added. Each name must
			// use the same index in both switches.
			bool[] arrAllHandled = new bool[14];
			Recordset rstChecker = CsGlobals.DAOWrapper.OpenRecordset( Globals.dbTeam, "AnalysisOptions",
			                                                         RecordsetTypeEnum.dbOpenTable );

			for ( int nIndex = 0; nIndex < 14; nIndex++ ) arrAllHandled[nIndex] = false;

			// First handle existing items
			if ( rstChecker != null )
			{
				try
				{ rstChecker.MoveFirst(); }
				catch
				{ ; }

				while ( !rstChecker.EOF )
				{
					// Rows for other operations are left alone. If duplicate rows share an
					// OptionID, each of them is updated.
					if ( ( ( int )rstChecker.Fields["OperationID"].Value ) == 2 )
					{
						switch ( ( ( string )rstChecker.Fields["OptionID"].Value ) )
						{
							case "_DefaultFormCaption":
								rstChecker.Edit();
								rstChecker.Fields["OptionValue"].Value = Options._DefaultFormCaption;
								CsGlobals.DAOWrapper.UpdateRecordset( rstChecker );
								arrAllHandled[0] = true;
								break;
							case "_StdMarginDistance":
								rstChecker.Edit();
								rstChecker.Fields["OptionValue"].Value = Options._StdMarginDistance;
								CsGlobals.DAOWrapper.UpdateRecordset( rstChecker );
								arrAllHandled[1] = true;
								break;
							case "_StdDistanceToMargin":
								rstChecker.Edit();
								rstChecker.Fields["OptionValue"].Value = Options._StdDistanceToMargin;
								CsGlobals.DAOWrapper.UpdateRecordset( rstChecker );
								arrAllHandled[2] = true;
								break;
							case "_StdDistanceToStd":
								rstChecker.Edit();
								rstChecker.Fields["OptionValue"].Value = Options._StdDistanceToStd;
								CsGlobals.DAOWrapper.UpdateRecordset( rstChecker );
								arrAllHandled[3] = true;
								break;
							case "_MisallignedDeviation":
								rstChecker.Edit();
								rstChecker.Fields["OptionValue"].Value = Options._MisallignedDeviation;
								CsGlobals.DAOWrapper.UpdateRecordset( rstChecker );
								arrAllHandled[4] = true;
								break;
							case "_SizeDeviation":
								rstChecker.Edit();
								rstChecker.Fields["OptionValue"].Value = Options._SizeDeviation;
								CsGlobals.DAOWrapper.UpdateRecordset( rstChecker );
								arrAllHandled[5] = true;
								break;
							case "_OKCaption":
								rstChecker.Edit();
								rstChecker.Fields["OptionValue"].Value = Options._OKCaption;
								CsGlobals.DAOWrapper.UpdateRecordset( rstChecker );
								arrAllHandled[6] = true;
								break;
							case "_CancelCaption":
								rstChecker.Edit();
								rstChecker.Fields["OptionValue"].Value = Options._CancelCaption;
								CsGlobals.DAOWrapper.UpdateRecordset( rstChecker );
								arrAllHandled[7] = true;
								break;
							case "_OKHotkey":
								rstChecker.Edit();
								rstChecker.Fields["OptionValue"].Value = Options._OKHotkey;
								CsGlobals.DAOWrapper.UpdateRecordset( rstChecker );
								arrAllHandled[8] = true;
								break;
							case "_CancelHotkey":
								rstChecker.Edit();
								rstChecker.Fields["OptionValue"].Value = Options._CancelHotkey;
								CsGlobals.DAOWrapper.UpdateRecordset( rstChecker );
								arrAllHandled[9] = true;
								break;
							case "_ApplyHotkey":
								rstChecker.Edit();
								rstChecker.Fields["OptionValue"].Value = Options._ApplyHotkey;
								CsGlobals.DAOWrapper.UpdateRecordset( rstChecker );
								arrAllHandled[10] = true;
								break;
							case "_HelpHotkey":
								rstChecker.Edit();
								rstChecker.Fields["OptionValue"].Value = Options._HelpHotkey;
								CsGlobals.DAOWrapper.UpdateRecordset( rstChecker );
								arrAllHandled[11] = true;
								break;
							case "_FontName":
								rstChecker.Edit();
								rstChecker.Fields["OptionValue"].Value = Options._FontName;
								CsGlobals.DAOWrapper.UpdateRecordset( rstChecker );
								arrAllHandled[12] = true;
								break;
							case "_FontSize":
								rstChecker.Edit();
								rstChecker.Fields["OptionValue"].Value = Options._FontSize;
								CsGlobals.DAOWrapper.UpdateRecordset( rstChecker );
								arrAllHandled[13] = true;
								break;
						}
					}
					rstChecker.MoveNext();
				} // while !rstChecker.EOF

				rstChecker.Close();
				rstChecker = null;
			} // rstChecker != null

			// Then insert the items not found
			rstChecker = CsGlobals.DAOWrapper.OpenRecordset( Globals.dbTeam,
			                                               "AnalysisOptions",
			                                               RecordsetTypeEnum.dbOpenTable );

			for ( int nOpenIndex = 0; nOpenIndex < 14; nOpenIndex++ )
			{
				if ( !arrAllHandled[nOpenIndex] )
				{
					// Not found in Recordset - need to insert it
					rstChecker.AddNew();
					// OperationID 2 is the same value LoadAnalysisTeamOptions filters on, so the
					// rows added here are read back on the next load.
					rstChecker.Fields["OperationID"].Value = 2;

					switch ( nOpenIndex )
					{
						case 0:
							rstChecker.Fields["OptionID"].Value = "_DefaultFormCaption";
							rstChecker.Fields["OptionValue"].Value = Options._DefaultFormCaption;
							break;
						case 1:
							rstChecker.Fields["OptionID"].Value = "_StdMarginDistance";
							rstChecker.Fields["OptionValue"].Value = Options._StdMarginDistance;
							break;
						case 2:
							rstChecker.Fields["OptionID"].Value = "_StdDistanceToMargin";
							rstChecker.Fields["OptionValue"].Value = Options._StdDistanceToMargin;
							break;
						case 3:
							rstChecker.Fields["OptionID"].Value = "_StdDistanceToStd";
							rstChecker.Fields["OptionValue"].Value = Options._StdDistanceToStd;
							break;
						case 4:
							rstChecker.Fields["OptionID"].Value = "_MisallignedDeviation";
							rstChecker.Fields["OptionValue"].Value = Options._MisallignedDeviation;
							break;
						case 5:
							rstChecker.Fields["OptionID"].Value = "_SizeDeviation";
							rstChecker.Fields["OptionValue"].Value = Options._SizeDeviation;
							break;
						case 6:
							rstChecker.Fields["OptionID"].Value = "_OKCaption";
							rstChecker.Fields["OptionValue"].Value = Options._OKCaption;
							break;
						case 7:
							rstChecker.Fields["OptionID"].Value = "_CancelCaption";
							rstChecker.Fields["OptionValue"].Value = Options._CancelCaption;
							break;
						case 8:
							rstChecker.Fields["OptionID"].Value = "_OKHotkey";
							rstChecker.Fields["OptionValue"].Value = Options._OKHotkey;
							break;
						case 9:
							rstChecker.Fields["OptionID"].Value = "_CancelHotkey";
							rstChecker.Fields["OptionValue"].Value = Options._CancelHotkey;
							break;
						case 10:
							rstChecker.Fields["OptionID"].Value = "_ApplyHotkey";
							rstChecker.Fields["OptionValue"].Value = Options._ApplyHotkey;
							break;
						case 11:
							rstChecker.Fields["OptionID"].Value = "_HelpHotkey";
							rstChecker.Fields["OptionValue"].Value = Options._HelpHotkey;
							break;
						case 12:
							rstChecker.Fields["OptionID"].Value = "_FontName";
							rstChecker.Fields["OptionValue"].Value = Options._FontName;
							break;
						case 13:
							rstChecker.Fields["OptionID"].Value = "_FontSize";
							rstChecker.Fields["OptionValue"].Value = Options._FontSize;
							break;
					}
					CsGlobals.DAOWrapper.UpdateRecordset( rstChecker );
				}
			}
			rstChecker.Close();
			rstChecker = null;
		} // SaveAnalysisTeamOptions

		// ////////////////////////////////////////////////////////////////////
		// Object    : CDesigner
		// Procedure : Shutdown
		// Purpose   : Release the analyzer objects
		// Arguments : None
		// Returns   : Nothing
		public void Shutdown()
		{
			// Disconnects the event handlers before shutting down the component and setting it to
			// null. The static clean-up runs even when the pane was never created.
			if ( m_analyzerCOM != null )
			{
				DisconnectFromCOMEvents();
				m_analyzerCOM.Shutdown();
				m_analyzerCOM = null;
			}

			Utils.ShutdownStaticObjects();
			Globals.ShutdownStaticObjects();
		} // Shutdown

		private void CreateCommandbars()
		{
		}

		/// <summary>
		/// Each call builds a new bar sized to Max steps and replaces the previous one. The
		/// arguments go through locals because Init and Increment take ref parameters.
		/// </summary>
		private void InitStatusBar( int Max, string Label )
		{
			m_statusBar = new CEnvStatusBarClass();
			m_statusBar.Init( ref Globals.DteMain, ref Max, ref Label );
		}

		/// <summary>
		/// Does nothing when no bar is active, so callers can report progress without checking
		/// first.
		/// </summary>
		private void IncrementStatusBar( int Step, string Label )
		{
			if ( m_statusBar != null ) m_statusBar.Increment( ref Step, ref Label );
		}

		/// <summary>
		/// Clears the bar and sets the field to null, so calling this twice in a row, as Analyze
		/// does, is harmless.
		/// </summary>
		private void ShutdownStatusBar()
		{
			if ( m_statusBar != null )
			{
				m_statusBar.Clear();
				m_statusBar = null;
			}
		}

		/// <summary>
		/// Any exception during the estimate gives 0, so the bar is still created, just without a
		/// useful range.
		/// </summary>
		private int EstimateProject( Project prjX )
		{
			try
			{ return EstimateProjectItems( prjX.ProjectItems ); }
			catch
			{ return 0; }
		} // EstimateProject

		/// <summary>
		/// Counts each item in this collection plus, recursively, its child items. Subprojects are
		/// counted through EstimateProject only when CanProcessProject accepts them. For example,
		/// Form1.cs with children Form1.Designer.cs and Form1.resx counts 2 + 1 = 3.
		/// </summary>
		private int EstimateProjectItems( ProjectItems piXs )
		{
			int nItemCount = 0;
			foreach ( ProjectItem prjItemX in piXs )
			{
				if ( prjItemX.SubProject != null )
				{
					if ( CanProcessProject( prjItemX.SubProject ) ) nItemCount += EstimateProject( prjItemX.SubProject );
				}
				else
				{
					if ( prjItemX.Collection.Equals( piXs ) )
					{
						// Not just another collection representing the project, and not counting
						if ( prjItemX.ProjectItems != null )
						{
							// A failure while counting children is swallowed, and the parent still
							// counts as one.
							try
							{ nItemCount += EstimateProjectItems( prjItemX.ProjectItems ); }
							catch
							{ ; }
						}
						nItemCount++;
					}
				}
			} // foreach
			return nItemCount;
		} // EstimateProjectItems		
	}
}
