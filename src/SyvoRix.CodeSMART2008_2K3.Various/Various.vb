' Wraps a COM-backed code library tool window for a Visual Studio add-in. CodeLibrary creates the
' AlveNex manager lazily, passing it the DTE, add-in, both settings stores, the database handles
' and the DAO workspace. It then forwards commands, refreshes and insertions to that manager and
' relays its events. CodeLibraryCommandbars registers the named commands and places them on the
' explorer's command bar, and the popup handler later shows, hides and recaptions those same
' controls. SpecificCommands holds the command and bar names as constants, while the other classes
' repeat them as literals, so a rename must be made everywhere.
#Region "Imports"

Imports System.Runtime.InteropServices

#End Region

#Region "Class CodeLibrary"
Public Class CodeLibrary

#Region "Vars"

	''' <summary>
	''' Declared WithEvents so the Handles clauses below bind to it; stays Nothing until
	''' CreateWindow succeeds and is cleared again by Shutdown.
	''' </summary>
	Private WithEvents m_oCodeLibraryCOM As AlveNex.CCodeLibraryManager = Nothing
	''' <summary>
	''' Set to True after the first CreateWindow attempt whether or not it succeeded, so it means
	''' "attempted"; IsCreated reports whether the manager actually exists.
	''' </summary>
	Public WindowCreated As Boolean = False
	Private m_dteMain As EnvDTE.DTE
	Private m_addinMain As EnvDTE.AddIn
	Private m_oAppSettings_HKCU As SolvaRen.CAppSettings
	Private m_oAppSettings_HKLM As SolvaRen.CAppSettings
	''' <summary>
	''' Only the six-argument constructor sets this, and CreateWindow and RefreshContents read its
	''' gDbCode and gDbTeam handles.
	''' </summary>
	Private m_oDbServer As SyvoRix.CodeSMART2008_2K3.Globals.DbServer
	Private m_oWorkspace As DAO.Workspace
	Private m_wndCodeLibrary As EnvDTE.Window = Nothing

	''' <summary>
	''' Declares the ANSI OutputDebugString entry of kernel32, which sends a string to an attached
	''' debugger.
	''' </summary>
	Private Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" ( ByVal lpOutputString As String )

#End Region

#Region "Events"

	''' <summary>
	''' Re-raised from the manager's event of the same name; listeners receive the node key by
	''' value.
	''' </summary>
	Public Event InsertIterativeCodeAsked( ByVal NodeKey As String )

#End Region

#Region "Methods"

	''' <summary>
	''' Stores every dependency the manager's Init call needs; nothing is created until CreateWindow
	''' runs.
	''' </summary>
	Public Sub New( ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, ByVal AppSettingsObject_HKLM As SolvaRen.CAppSettings, ByVal DbServerObject As SyvoRix.CodeSMART2008_2K3.Globals.DbServer, ByVal WorkspaceObject As DAO.Workspace )

		m_dteMain = DteObject
		m_addinMain = AddinObject
		m_oAppSettings_HKCU = AppSettingsObject_HKCU
		m_oAppSettings_HKLM = AppSettingsObject_HKLM
		m_oDbServer = DbServerObject
		m_oWorkspace = WorkspaceObject

	End Sub

	''' <summary>
	''' Enough for the two UISetup methods, which use only the DTE and add-in.
	''' </summary>
	Public Sub New( ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn )

		m_dteMain = DteObject
		m_addinMain = AddinObject

	End Sub

	''' <summary>
	''' Uses a short-lived helper for each call; the helper keeps no state beyond the two
	''' references, so creating a fresh one each time is harmless.
	''' </summary>
	Public Sub UISetup_AddCommands()

           Dim oCodeLibraryCommandbars As New CodeLibraryCommandbars( m_dteMain, m_addinMain )
           oCodeLibraryCommandbars.UISetup_AddCommands()
           oCodeLibraryCommandbars.Shutdown()
           oCodeLibraryCommandbars = Nothing
	End Sub

	Public Sub UISetup_AddCommandbars()

           Dim oCodeLibraryCommandbars As New CodeLibraryCommandbars( m_dteMain, m_addinMain )
           oCodeLibraryCommandbars.UISetup_AddCommandbars()
           oCodeLibraryCommandbars.Shutdown()
           oCodeLibraryCommandbars = Nothing

	End Sub

	''' <summary>
	''' Commands without the case-sensitive "CodeLibrary_" prefix return False so the caller can
	''' route them elsewhere. For "CodeLibrary_Refresh", the window is created on first use and the
	''' manager's result is returned. If creation failed, the result is False.
	''' </summary>
	Public Function HandleCommand( ByVal CommandName As String ) As Boolean

		If Not CommandName.StartsWith( "CodeLibrary_" ) Then Return False
		If WindowCreated = False Then CreateWindow()
		If m_oCodeLibraryCOM Is Nothing Then Return False
		Return m_oCodeLibraryCOM.HandleCommand( CommandName )

	End Function

	''' <summary>
	''' CreateWindow fills this from the manager's WindowObject; the setter lets callers replace the
	''' reference that the visibility, caption and close methods act on.
	''' </summary>
	Public Property Window() As EnvDTE.Window
		Get
			Return m_wndCodeLibrary
		End Get
		Set( ByVal Value As EnvDTE.Window )
			m_wndCodeLibrary = Value
		End Set
	End Property


       ''' <summary>
       ''' Init must precede Create, and WindowObject is read only after Create. A failure while
       ''' setting the tab image is caught separately so the window stays usable, while any earlier
       ''' failure drops the manager.
       ''' </summary>
       Public Sub CreateWindow()
           If WindowCreated Then Return


           Try
               m_oCodeLibraryCOM = New AlveNex.CCodeLibraryManager
               ' The database handles are read from the server object here, so it must have been
               ' supplied through the six-argument constructor.
               m_oCodeLibraryCOM.Init( m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer.gDbCode, m_oDbServer.gDbTeam, m_oWorkspace )
               m_oCodeLibraryCOM.Create()
               m_wndCodeLibrary = m_oCodeLibraryCOM.WindowObject

               'set the window tabpicture
               If Not ( m_wndCodeLibrary Is Nothing ) Then
                   ' Kept in its own Try so an image problem is reported without discarding the
                   ' manager created above.
                   Try
                       SyvoRix.CodeSMART2008_2K3.Globals.CbrButtonInitializer.SetWindowTabPicture( m_wndCodeLibrary, SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciCodeLibraryManager )
                   Catch ex As Exception
                       SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage( "Exception while setting the 'Code Library Explorer' tab image.", ex )
                   End Try
               End If

           Catch ex As Exception
               ' Clearing the manager makes IsCreated return False and makes the forwarding
               ' methods skip their calls.
               m_oCodeLibraryCOM = Nothing
               SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage( "Exception while creating the 'Code Library Explorer' objects.", ex )
           End Try

           ' Set even after a failure, so later calls return at the top and a failed creation is
           ' not retried.
           WindowCreated = True

       End Sub


       ''' <summary>
       ''' After a failed or shut-down creation, CreateWindow returns at once because WindowCreated
       ''' stays True, and nothing is shown.
       ''' </summary>
       Public Sub ShowWindow()

           If IsNothing( m_oCodeLibraryCOM ) Then CreateWindow()
           If Not IsNothing( m_oCodeLibraryCOM ) Then m_oCodeLibraryCOM.ShowToolWindow()

       End Sub

       ''' <summary>
       ''' Releases the manager and the window reference but leaves WindowCreated True, so
       ''' CreateWindow will not rebuild the manager afterwards.
       ''' </summary>
       Public Sub Shutdown()
           If Not ( m_oCodeLibraryCOM Is Nothing ) Then
               m_oCodeLibraryCOM.Shutdown()
               m_oCodeLibraryCOM = Nothing
           End If
           m_wndCodeLibrary = Nothing
       End Sub

       ''' <summary>
       ''' Closes the window, saving any changes, and then hides it; the reference itself is kept,
       ''' so IsVisible still reads it.
       ''' </summary>
       Public Sub CloseWindow()
           If Not ( m_wndCodeLibrary Is Nothing ) Then
               m_wndCodeLibrary.Close( EnvDTE.vsSaveChanges.vsSaveChangesYes )
               m_wndCodeLibrary.Visible = False
           End If
       End Sub

       ''' <summary>
       ''' Re-reads the server's databases before handing the manager the fresh gDbCode and gDbTeam
       ''' handles. This does nothing when the manager is absent, and it does not create the
       ''' manager.
       ''' </summary>
       Public Sub RefreshContents()

           If Not ( m_oCodeLibraryCOM Is Nothing ) Then
               m_oDbServer.RefreshDatabases()
               m_oCodeLibraryCOM.RefreshContents( m_oDbServer.gDbCode, m_oDbServer.gDbTeam, m_oWorkspace )
           End If

       End Sub

       Public Sub ResetCaptions()
           ' Restores the fixed caption, which is the same text used to look up the explorer's
           ' command bar.
           If Not ( m_wndCodeLibrary Is Nothing ) Then m_wndCodeLibrary.Caption = "Code Library Explorer - by CodeSMART"
       End Sub

       Public Function IsCreated() As Boolean

           Return Not ( m_oCodeLibraryCOM Is Nothing )

       End Function

       ''' <summary>
       ''' Returns False when no window exists instead of touching a null reference.
       ''' </summary>
       Public Function IsVisible() As Boolean

           If Not ( m_wndCodeLibrary Is Nothing ) Then
               Return m_wndCodeLibrary.Visible
           Else
               Return False
           End If

       End Function


       ''' <summary>
       ''' With no window, the getter falls through and returns the Boolean default, False, and the
       ''' setter is ignored.
       ''' </summary>
       Public Property AutoHides() As Boolean

           Get
               If Not ( m_wndCodeLibrary Is Nothing ) Then
                   Return m_wndCodeLibrary.AutoHides
               End If
           End Get
           Set( ByVal Value As Boolean )
               If Not ( m_wndCodeLibrary Is Nothing ) Then
                   m_wndCodeLibrary.AutoHides = Value
               End If
           End Set

       End Property


	''' <summary>
	''' Like ShowWindow, this creates the manager on first use and forwards only when creation
	''' succeeded.
	''' </summary>
	Public Sub InsertInCode( ByVal [Name] As String, ByVal Text as String )

           If IsNothing( m_oCodeLibraryCOM ) Then CreateWindow()
           If Not IsNothing( m_oCodeLibraryCOM ) Then m_oCodeLibraryCOM.InsertInCode( Name, Text )

	End Sub

#End Region

#Region "Event methods"

	''' <summary>
	''' The COM event passes the key ByRef; re-raising it by value keeps listeners from changing the
	''' caller's copy.
	''' </summary>
	Private Sub m_oCodeLibraryCOM_InsertIterativeCodeAsked( ByRef NodeKey As String ) Handles m_oCodeLibraryCOM.InsertIterativeCodeAsked

		RaiseEvent InsertIterativeCodeAsked( NodeKey )

	End Sub

	''' <summary>
	''' Finds the explorer's command bar by caption, sets each control's visibility and caption from
	''' the manager's flags by command name, and then pops the bar up. For example, if IsCCBranch
	''' and IsCodeNode are both True, NewItem reads "New Iterative Code Item", InsertInCode is
	''' hidden and InsertIterativeCode shows. So at most one of the two insert commands is visible.
	''' </summary>
	Private Sub m_oCodeLibraryCOM_MenuPopupAsked( ByVal IsCodeNode As Boolean, ByVal IsCCBranch As Boolean, ByVal IsMCPNode As Boolean, ByVal IsTest1 As Boolean, ByVal IsTest2 As Boolean, ByVal IsTest3 As Boolean ) Handles m_oCodeLibraryCOM.MenuPopupAsked

           Dim oCBar As Microsoft.VisualStudio.CommandBars.CommandBar = SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.GetCommandbar( m_dteMain, "Code Library Explorer - by CodeSMART" )
           ' With no command bar there is nothing to show, so the popup request is dropped.
           If oCBar Is Nothing Then Return

           Dim oCtl As Microsoft.VisualStudio.CommandBars.CommandBarControl

           For Each oCtl In oCBar.Controls

               ' Each control is matched by its command name rather than its caption, because
               ' captions change below.
               Dim strCName As String = SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.GetCommandNameFromControl( m_dteMain, m_addinMain, oCtl )
               Select Case strCName

                   Case "CodeLibrary_NewFolder"
                       oCtl.Visible = IsTest3

                   Case "CodeLibrary_NewItem"
                       oCtl.Visible = IsTest2
                       If IsCCBranch Then
                           oCtl.Caption = "New Iterative Code Item"
                       Else
                           oCtl.Caption = "New Item"
                       End If

                   Case "CodeLibrary_CopyToClipboard"
                       oCtl.Visible = IsCodeNode

                   Case "CodeLibrary_Rename"
                       oCtl.Visible = IsTest1

                   Case "CodeLibrary_Delete"
                       oCtl.Visible = IsTest1

                   Case "CodeLibrary_InsertInCode"
                       ' Outside an iterative branch, the caption tells a buffer node apart from
                       ' an ordinary item; inside one, the iterative command replaces this entry.
                       If IsCCBranch Then
                           oCtl.Visible = False
                       Else
                           oCtl.Visible = IsCodeNode
                           If IsMCPNode Then
                               oCtl.Caption = "Insert Buffer in Code"
                           Else
                               oCtl.Caption = "Insert Item in Code"
                           End If
                       End If

                   Case "CodeLibrary_InsertIterativeCode"
                       If IsCCBranch Then
                           oCtl.Visible = IsCodeNode
                       Else
                           oCtl.Visible = False
                       End If

                   ' Refresh, ChangeSplit and any other control are always shown.
                   Case Else
                       oCtl.Visible = True

               End Select

           Next

           ' Shown only after every control has been adjusted, so the user never sees a stale set
           ' of entries.
           oCBar.ShowPopup()

	End Sub

#End Region

End Class
#End Region

#Region "Class CodeLibraryCommandbars"
''' <summary>
''' Registers the nine "CodeLibrary_" commands and adds a button for each to the explorer's command
''' bar. HandleCommand and the popup handler rely on these same names.
''' </summary>
Friend Class CodeLibraryCommandbars

#Region "Vars"
	Private m_dteMain As EnvDTE.DTE
	Private m_addInMain As EnvDTE.AddIn
#End Region

#Region "Methods"
	Public Sub New( ByVal DteObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn )
		m_dteMain = DteObject
		m_addInMain = AddInObject
	End Sub

       ''' <summary>
       ''' Each name passed here must match a Case in the popup handler; otherwise that control
       ''' falls into Case Else and is always visible.
       ''' </summary>
       Public Sub UISetup_AddCommands()
           SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeLibrary_NewFolder", "New &Folder", "Create a new folder", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciCodeLibraryFolder, "" )
           SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeLibrary_NewItem", "New Code &Item", "Create a new code item", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciCodeLibraryItem, "" )
           SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeLibrary_InsertInCode", "&Insert Item in Code", "Insert current item in the code window", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciNone, "" )
           SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeLibrary_InsertIterativeCode", "Insert I&terative Code Item", "Opens the 'Iterative Code Inserter' dialog box", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciCodeLibraryItem, "" )
           SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeLibrary_CopyToClipboard", "&Copy to Clipboard", "Copy the current item code to Clipboard", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciNone, "" )
           SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeLibrary_Rename", "Rena&me", "Rename item", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciNone, "" )
           SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeLibrary_Delete", "&Delete", "Delete item", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciDelete, "" )
           SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeLibrary_Refresh", "&Refresh", "Refresh the code library", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciRefresh, "" )
           SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeLibrary_ChangeSplit", "Change Split St&yle", "Change Split Style", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciNone, "" )
       End Sub

       ''' <summary>
       ''' Returns silently if the explorer's command bar does not exist yet, so no buttons are
       ''' added.
       ''' </summary>
       Public Sub UISetup_AddCommandbars()

           Dim oCommandbar As Microsoft.VisualStudio.CommandBars.CommandBar = SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.GetCommandbar( m_dteMain, "Code Library Explorer - by CodeSMART" )
           If oCommandbar Is Nothing Then Return

           SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddButton(m_dteMain, m_addInMain, oCommandbar, "CodeLibrary_NewFolder", "New &Folder", "Create a new folder", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciCodeLibraryFolder, "", False, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False )
           SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddButton(m_dteMain, m_addInMain, oCommandbar, "CodeLibrary_NewItem", "New Code &Item", "Create a new item", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciCodeLibraryItem, "", False, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False )
           SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddButton(m_dteMain, m_addInMain, oCommandbar, "CodeLibrary_InsertInCode", "&Insert Item in Code", "Insert current item in the code window", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciNone, "", True, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False )
           SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddButton(m_dteMain, m_addInMain, oCommandbar, "CodeLibrary_InsertIterativeCode", "Insert I&terative Code Item", "Opens the 'Iterative Code Inserter' dialog box", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciCodeLibraryItem, "", False, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False )
           SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddButton(m_dteMain, m_addInMain, oCommandbar, "CodeLibrary_CopyToClipboard", "&Copy to Clipboard", "Copy the current item code to Clipboard", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciNone, "", False, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False )
           SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddButton(m_dteMain, m_addInMain, oCommandbar, "CodeLibrary_Rename", "Rena&me", "Rename item", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciNone, "", True, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False )
           SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddButton(m_dteMain, m_addInMain, oCommandbar, "CodeLibrary_Delete", "&Delete", "Delete item", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciDelete, "", False, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False )
           SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddButton(m_dteMain, m_addInMain, oCommandbar, "CodeLibrary_Refresh", "&Refresh", "Refresh the code library", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciRefresh, "", True, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False )
           SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddButton(m_dteMain, m_addInMain, oCommandbar, "CodeLibrary_ChangeSplit", "Change Split St&yle", "Change Split Style", SyvoRix.CodeSMART2008_2K3.Globals.EResImage.eciNone, "", True, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False )

       End Sub

	''' <summary>
	''' Holds nothing to release, yet CodeLibrary still calls it after each setup step.
	''' </summary>
	Public Sub Shutdown()

		'Do nothing

	End Sub

#End Region

End Class
#End Region

#Region "Class SpecificCommands"
''' <summary>
''' These constants repeat the literals used in the classes above, so both must change together.
''' </summary>
Friend Module SpecificCommands

#Region "CommandBars"

	''' <summary>
	''' Serves both as the command bar name looked up by GetCommandbar and as the caption set by
	''' ResetCaptions.
	''' </summary>
	Public Const CMB_CodeLibrary As String = "Code Library Explorer - by CodeSMART"

#End Region

#Region "Code Library commands"

	Public Const NewFolder As String = "CodeLibrary_NewFolder"
	Public Const NewItem As String = "CodeLibrary_NewItem"
	Public Const InsertInCode As String = "CodeLibrary_InsertInCode"
	Public Const InsertIterativeCode As String = "CodeLibrary_InsertIterativeCode"
	Public Const CopyToClipboard As String = "CodeLibrary_CopyToClipboard"
	Public Const Rename As String = "CodeLibrary_Rename"
	Public Const Delete As String = "CodeLibrary_Delete"
	Public Const Refresh As String = "CodeLibrary_Refresh"
	Public Const ChangeSplit As String = "CodeLibrary_ChangeSplit"

#End Region

End Module
#End Region
