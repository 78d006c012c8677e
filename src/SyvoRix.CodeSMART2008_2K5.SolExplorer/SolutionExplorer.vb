' Hosts a tool window for a Visual Studio add-in by wrapping a COM explorer object
' (ObneMex.CSolutionExplorer) and the CbrsSolutionExplorer command bar helper. A constructor
' stores the DTE, add-in, settings, databases and code engine, and InsureCreated later hands them
' to the COM object's Init. Show, HandleCommand and ImageList call InsureCreated first, while most
' other members do nothing when the COM object does not exist. Events raised by the COM object
' either open popup menus through the command bar helper or are raised again to this class's
' callers. FinalProcessing_NowOrOnFirstShow runs at once if the window is visible, and otherwise
' sets a flag that the next Show consumes.
Option Strict On
Option Explicit On

Imports EnvDTE
Imports Microsoft.VisualStudio.CommandBars

Imports SyvoRix.CodeSMART2008_2K5.Globals

''' <summary>
''' Command names for the explorer's menus, grouped by menu area in the trailing comments; each
''' starts with "CodeExp_", the prefix HandleCommand requires before it forwards a command.
''' </summary>
Friend Module SpecificCommands
    Public Const GotoStart As String = "CodeExp_GotoStart"                              '  Cursor
    Public Const GotoEnd As String = "CodeExp_GotoEnd"                                  '  Cursor
    Public Const GotoDeclaration As String = "CodeExp_GotoDeclaration"                  '  Cursor (Navi)
    Public Const GotoImplementation As String = "CodeExp_GotoImplementation"            '  Cursor (Navi)
    Public Const SelectInCode As String = "CodeExp_SelectInCode"                        '  Cursor
    Public Const InsertClass As String = "CodeExp_InsertClass"                          '  Insert
    Public Const InsertAttributeClass As String = "CodeExp_InsertAttributeClass"        '  Insert
    Public Const InsertExceptionClass As String = "CodeExp_InsertExceptionClass"        '  Insert
    Public Const ImplementInterface As String = "CodeExp_ImplementInterface"            '  Insert
    Public Const ImplementObjectConstruction As String = "CodeExp_ImplementObjectConstruction"   '  Insert
    Public Const ImplementCommonOps As String = "CodeExp_ImplementCommonOps"            '  Insert
    Public Const ImplementMemberOverride As String = "CodeExp_ImplementMemberOverride"  '  Insert (Navi)
    Public Const InsertProperty As String = "CodeExp_InsertProperty"                    '  Insert (Navi)
    Public Const InsertMethod As String = "CodeExp_InsertMethod"                        '  Insert (Navi)
    Public Const Cut As String = "CodeExp_Cut"                                          '  Cut
    Public Const Copy As String = "CodeExp_Copy"                                        '  Copy
    Public Const Delete As String = "CodeExp_Delete"                                    '  Delete
    Public Const AddToWorkbench As String = "CodeExp_AddToWorkbench"                    '  Workbench
    Public Const AddToWorkbenchCW As String = "CodeExp_AddToWorkbenchCW"                '  Workbench
    Public Const Refresh As String = "CodeExp_Refresh"                                  '  File
    Public Const ClearHighlightedNode As String = "CodeExp_ClearHighlightedNode"        '  CodeFlow
    Public Const ClearHighlightedBranch As String = "CodeExp_ClearHighlightedBranch"    '  CodeFlow
    Public Const BuildCodeFlowNodes As String = "CodeExp_BuildCodeFlowNodes"            '  CodeFlow
    Public Const OpenFiles As String = "CodeExp_OpenFiles"                              '  Tree Pane
    Public Const ExcludeFiles As String = "CodeExp_ExcludeFiles"                        '  Tree Pane
    Public Const DeleteFiles As String = "CodeExp_DeleteFiles"                          '  Tree Pane
    Public Const RebuildAll As String = "CodeExp_RebuildAll"                            '  Tree Pane
    Public Const CloseSolution As String = "CodeExp_CloseSolution"                      '  Tree Pane
    Public Const ViewCode As String = "CodeExp_ViewCode"                                '  Navi Pane
    Public Const SelectInTree As String = "CodeExp_SelectInTree"                        '  Navi Pane
    Public Const MarkNode As String = "CodeExp_MarkNode"                                '  Navi Pane
    Public Const UnmarkNode As String = "CodeExp_UnmarkNode"                            '  Navi Pane
    Public Const DeleteNavi As String = "CodeExp_DeleteNavi"                            '  Navi Pane
    Public Const ClearNavi As String = "CodeExp_ClearNavi"                              '  Navi Pane
    Public Const AddToWorkbenchNavi As String = "CodeExp_AddToWorkbenchNavi"            '  Navi Pane
End Module

''' <summary>
''' Lazily created, process-wide settings instance exposed through Value.
''' </summary>
Friend NotInheritable Class MySettings
    Inherits System.Configuration.ApplicationSettingsBase

    Private Shared m_Value As MySettings
    Private Shared m_SyncObject As New Object

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Shared ReadOnly Property Value() As MySettings
        Get
            ' The outer check skips the lock once the instance exists; the inner check stops two
            ' threads that both saw Nothing from each creating an instance.
            If m_Value Is Nothing Then
                SyncLock m_SyncObject
                    If m_Value Is Nothing Then
                        m_Value = New MySettings
                    End If
                End SyncLock
            End If
            Return m_Value
        End Get
    End Property
End Class

Public Class SolutionExplorer

    ''' <summary>
    ''' Caption used to recognize the explorer's own window, so the sync methods skip it;
    ''' ResetCaptions also writes it back to the window.
    ''' </summary>
    Private Const S_CODE_EXPLORER_WND_CAPTION As String = "Code Explorer - by CodeSMART"

    Public Event SolExpNodeClick(ByRef ceX As EnvDTE.CodeElement)
    Public Event OptionsChanged()

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses at the end of the class receive the COM object's
    ''' events; it stays Nothing until InsureCreated succeeds and again after Shutdown.
    ''' </summary>
    Private WithEvents m_oSolExpCOM As ObneMex.CSolutionExplorer = Nothing
    Private m_wndSolExp As EnvDTE.Window = Nothing
    Private m_ImageList As Object
    Private m_dteMain As DTE
    Private m_addinMain As AddIn

    Private m_oAppSettings_HKCU As CyvaTor.CAppSettings
    Private m_oAppSettings_HKLM As CyvaTor.CAppSettings

    Private m_oWorkspace As DAO.Workspace
    Private m_oPersonalDb As DAO.Database
    Private m_oTeamDb As DAO.Database

    Private m_oCodeEngine As CyvaTor.CCodeEngine
    Private m_oSolExpCommandbars As CbrsSolutionExplorer

    ''' <summary>
    ''' Set by FinalProcessing_NowOrOnFirstShow when the window is hidden; Show clears it and runs
    ''' the deferred work once.
    ''' </summary>
    Private bMustDoFinalProcessingOnFirstShow As Boolean = False


#Region "Performance Monitoring"
    'private declarations
    Private Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)
    ''' <summary>
    ''' Tick count in milliseconds, returned as a 32-bit Integer.
    ''' </summary>
    Private Declare Function GetTickCount Lib "kernel32.dll" () As Integer

    ''' <summary>
    ''' Writes only the raw tick count to the debugger output; the elapsed time must be worked out
    ''' by subtracting it from the value a later PM_MeasureMark writes.
    ''' </summary>
    Private Sub PM_SetMark()
        '    Set start time mark on the current line of code.

        Dim sTraceLine As String
        'get current tick count -- this is the time mark
        sTraceLine = CStr(GetTickCount)
        'call OutputDebugString
        ODS(sTraceLine)
    End Sub

    ''' <summary>
    ''' Does no subtraction itself: it writes the label and the current tick, for example "Load:
    ''' 123456". Any non-String argument, including Nothing, gets the label "End measure".
    ''' </summary>
    Private Sub PM_MeasureMark(ByVal vMsg As Object)
        'Set time end mark for performance measuring. Calling this method will show how many milliseconds
        'passed from the time the Mark method was called.

        Dim sTraceLine As String, sMsg As String
        'get current tick
        sTraceLine = CStr(GetTickCount)
        'OutputDebugString
        If TypeOf vMsg Is String Then
            sMsg = CStr(vMsg)
        Else
            sMsg = "End measure"
        End If
        ODS(sMsg & ": " & sTraceLine)
    End Sub

#End Region

    ''' <summary>
    ''' Leaves settings, databases, workspace and code engine as Nothing, so InsureCreated passes
    ''' Nothing for all of them to Init.
    ''' </summary>
    Public Sub New(ByVal DteObject As DTE, ByVal AddinObject As AddIn)
        m_dteMain = DteObject
        m_addinMain = AddinObject
    End Sub

    ''' <summary>
    ''' DbServerObject must not be Nothing, because its database fields are read straight away.
    ''' </summary>
    Public Sub New( _
        ByVal DteObject As DTE, ByVal AddinObject As AddIn, _
        ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings, _
        ByVal DbServerObject As SyvoRix.CodeSMART2008_2K5.Globals.DbServer, ByVal WorkspaceObject As DAO.Workspace, _
        ByVal CodeEngineObject As CyvaTor.CCodeEngine)

        m_dteMain = DteObject
        m_addinMain = AddinObject

        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM

        m_oPersonalDb = DbServerObject.gDbCode
        m_oTeamDb = DbServerObject.gDbTeam

        m_oWorkspace = WorkspaceObject

        m_oCodeEngine = CodeEngineObject
    End Sub

    Public Sub UISetup_AddCommandbars()

        'initial CommandBar setup
        Dim oCbrs As CbrsSolutionExplorer
        ' Uses a short-lived helper that is shut down right after the setup call; it is separate
        ' from the m_oSolExpCommandbars instance kept by InsureCreated.
        oCbrs = New CbrsSolutionExplorer(m_dteMain, m_addinMain)
        oCbrs.UISetup_AddCommandbars()
        oCbrs.Shutdown()
        oCbrs = Nothing

    End Sub

    Public Sub UISetup_AddCommands()

        'initial Commands setup
        Dim oCbrs As CbrsSolutionExplorer
        oCbrs = New CbrsSolutionExplorer(m_dteMain, m_addinMain)
        oCbrs.UISetup_AddCommands()
        oCbrs.Shutdown()
        oCbrs = Nothing

    End Sub

    Public Property Window() As EnvDTE.Window
        Get
            Return m_wndSolExp
        End Get
        Set(ByVal Value As EnvDTE.Window)
            m_wndSolExp = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the command bar helper before the COM object, so popup requests from the COM object
    ''' find a helper to show menus. Init must run before WindowObject and ImageList are read.
    ''' </summary>
    Public Sub InsureCreated()

        ' Static locals belong to each instance in VB, so every SolutionExplorer object creates
        ' its COM object at most once.
        Static bCreated As Boolean

        ' bCreated is set after the Try block even when creation throws, so a failure is never
        ' retried. IsCreated tests the COM object instead, so the two can disagree.
        If bCreated Then Exit Sub

        Try

            m_oSolExpCommandbars = New CbrsSolutionExplorer(m_dteMain, m_addinMain)
            m_oSolExpCommandbars.Create()

            m_oSolExpCOM = New ObneMex.CSolutionExplorerClass()

            Call m_oSolExpCOM.Init( _
                m_dteMain, m_addinMain, _
                m_oAppSettings_HKCU, m_oAppSettings_HKLM, _
                m_oPersonalDb, m_oTeamDb, m_oWorkspace, m_oCodeEngine)

            m_wndSolExp = m_oSolExpCOM.WindowObject()

            Try

                ' A failure while setting the tab picture is caught here so the rest of the setup
                ' still runs.
                CbrButtonInitializer.SetWindowTabPicture(m_wndSolExp, EResImage.eciCodeExplorer)

            Catch ex As Exception

                Utils.ExceptionMessage("Exception while initializing the 'Code Explorer' tab image.", ex)

            End Try

            ' Called after the tab picture is set and before the first explorer command is sent.
            CbrButtonInitializer.CommandbarFaceCopierEngine_Process()

            'populate the AreaItems nodes at the start (avoids some flicker)
            Call m_oSolExpCOM.ExecuteCommand(2, Nothing)

            'this initializes some code flow related AppSettings values, which use CSolExpForm() functions!
            'note: the next event handler method is probably invoked at this point, causing the control to be created, then the CSolExpForm() functions to be used
            Call m_oSolExpCOM_OptionsChanged()

            ' Cached for ImageList(); it stays Nothing if an exception occurred before this step.
            m_ImageList = m_oSolExpCOM.ImageList()

        Catch ex As Exception

            'I want to make sure that if an exception ocurs the object will be "created" anyway, in order to not retry again,
            'so, no "Finally bCreated = false" in this try-catch block

            Utils.ExceptionMessage("Exception while creating the extended solution explorer objects.", ex)

        End Try

        bCreated = True

    End Sub

    Public Sub CloseWindow()

        '(expect nothing from this code before calling CSolutionExplorer.ManageTheFollowingEvents() )

        If m_wndSolExp Is Nothing Then Exit Sub

        ' Closes the window, saving any changes, and then also marks it hidden.
        Call m_wndSolExp.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes)
        m_wndSolExp.Visible = False

    End Sub

    Public Sub ResetCaptions()
        ' Does nothing until a window has been obtained from the COM object or assigned through
        ' the Window property.
        If m_wndSolExp Is Nothing = False Then
            m_wndSolExp.Caption = S_CODE_EXPLORER_WND_CAPTION
        End If
    End Sub

    ''' <summary>
    ''' Releases the command bar helper first, then shuts down the COM object with all errors
    ''' ignored, then drops the reference. Because bCreated stays True, a later Show or
    ''' HandleCommand does not create the objects again.
    ''' </summary>
    Public Sub Shutdown()

        If Not m_oSolExpCommandbars Is Nothing Then

            Call m_oSolExpCommandbars.Shutdown()
            m_oSolExpCommandbars = Nothing

        End If

        Try

            'this releases all objects
            If Not m_oSolExpCOM Is Nothing Then
                Call m_oSolExpCOM.Shutdown()
            End If

        Catch
        End Try

        Try
            m_oSolExpCOM = Nothing
        Catch
        End Try

    End Sub

    Public Property AutoHides() As Boolean
        Get
            ' AndAlso short-circuits, so with no window the property returns False without
            ' touching m_wndSolExp.
            AutoHides = Not m_wndSolExp Is Nothing AndAlso m_wndSolExp.AutoHides
        End Get
        Set(ByVal Value As Boolean)
            If Not m_wndSolExp Is Nothing Then
                m_wndSolExp.AutoHides = Value
            End If
        End Set
    End Property

    Public Function IsCreated() As Boolean
        ' True once the COM object exists, even if later setup steps in InsureCreated failed.
        IsCreated = Not (Me.m_oSolExpCOM Is Nothing)
    End Function

    Public Sub Show()
        InsureCreated()
        If Not Me.m_oSolExpCOM Is Nothing Then
            Call Me.m_oSolExpCOM.ShowWindow()
            ' The flag is cleared before the call, so the deferred processing runs only on the
            ' first Show after it was requested.
            If bMustDoFinalProcessingOnFirstShow Then
                bMustDoFinalProcessingOnFirstShow = False
                FinalProcessing_NowOrOnFirstShow()
            End If
        End If
    End Sub

    Public Function HandleCommand(ByVal CommandName As String) As Boolean

        ' Case-sensitive prefix check; other add-in commands return False without triggering
        ' creation of the explorer.
        If CommandName.StartsWith("CodeExp_") = False Then
            Return False
        End If

        InsureCreated()

        ' Creation may have failed inside InsureCreated, in which case the command is reported as
        ' not handled.
        If Me.m_oSolExpCOM Is Nothing Then Return False

        Return Me.m_oSolExpCOM.HandleCommand(CommandName)

    End Function

    Public Function IsVisible() As Boolean
        Return Not m_wndSolExp Is Nothing AndAlso m_wndSolExp.Visible = True
    End Function

    Public Sub Rebuild(ByVal RefreshOperation As Boolean)
        If Not Me.m_oSolExpCOM Is Nothing Then
            Call Me.m_oSolExpCOM.Rebuild(RefreshOperation)
        End If
    End Sub

    Public Sub FinalProcessing_NowOrOnFirstShow()

        ' Checks visibility now; if the window is hidden, the rebuild and selection sync are left
        ' for Show.
        If IsVisible Then '(just in case it's already visible, do it now)
            Rebuild(False)
            SyncSelection = True
            ForceSyncSelection(Nothing)
        Else
            bMustDoFinalProcessingOnFirstShow = True
        End If

    End Sub

    Public Sub SynchronizeView()
        If Not Me.m_oSolExpCOM Is Nothing Then
            ' Hands command ID 1 to the COM object, which interprets it; nothing happens before
            ' creation.
            Call Me.m_oSolExpCOM.ExecuteCommand(1, Nothing)    'execute command "ID_PICTURELINE"
        End If
    End Sub

    Public Sub SyncronizeWithCodeWindow(ByRef wndX As EnvDTE.Window)

        If Me.m_oSolExpCOM Is Nothing Then Exit Sub

        ' Nothing counts as a valid code window, and so does a window whose caption cannot be
        ' read. Only the explorer's own window, matched by its exact caption, is skipped, so the
        ' explorer is never synced to itself.
        Dim bValidCodeWindow As Boolean = False
        If wndX Is Nothing Then
            bValidCodeWindow = True
        Else
            Try
                bValidCodeWindow = Not wndX.Caption.Equals(S_CODE_EXPLORER_WND_CAPTION)
            Catch
                bValidCodeWindow = True
            End Try
        End If

        If bValidCodeWindow Then
            Me.m_oSolExpCOM.SyncronizeWithCodeWindow(wndX)
        End If

    End Sub

    Public Function ImageList() As Object
        InsureCreated()
        ' Creates the explorer if needed, so callers get the image list without calling Show
        ' first.
        Return m_ImageList
    End Function

    Public Property SyncSelection() As Boolean
        Get
            ' Reads the COM object's setting and returns False before it is created.
            Return Not m_oSolExpCOM Is Nothing AndAlso m_oSolExpCOM.SyncSelection
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Public Sub ForceSyncSelection(ByVal wndX As EnvDTE.Window)

        If Me.m_oSolExpCOM Is Nothing Then Exit Sub

        ' Uses the same window check as SyncronizeWithCodeWindow: Nothing or an unreadable caption
        ' is accepted, and the explorer's own caption is rejected.
        Dim bValidCodeWindow As Boolean = False
        If wndX Is Nothing Then
            bValidCodeWindow = True
        Else
            Try
                bValidCodeWindow = Not wndX.Caption.Equals(S_CODE_EXPLORER_WND_CAPTION)
            Catch
                bValidCodeWindow = True
            End Try
        End If

        If bValidCodeWindow Then
            Call m_oSolExpCOM.ForceSyncSelection()
        End If

        Dim oProjItem As EnvDTE.ProjectItem = Nothing
        Try
            ' With no active document, ActiveDocument is Nothing and the exception is caught, so
            ' command 7 then receives Nothing.
            oProjItem = m_dteMain.ActiveDocument.ProjectItem
        Catch
            oProjItem = Nothing
        End Try

        ' Runs whether or not the window check passed, sending the active document's project item
        ' to the COM object.
        ExecuteCommand(7, oProjItem)

    End Sub

    ''' <summary>
    ''' Command IDs and the meaning of Data are defined by the COM object; the call is dropped
    ''' silently before creation.
    ''' </summary>
    Public Sub ExecuteCommand(ByVal CommandID As Short, Optional ByVal Data As Object = Nothing)
        If Not Me.m_oSolExpCOM Is Nothing Then
            Call Me.m_oSolExpCOM.ExecuteCommand(CommandID, Data)
        End If
    End Sub

    '------------------------------------------------
    '  for COM object events
    '------------------------------------------------
    Private Sub m_oSolExpCOM_EmptyAreaMenuAsked() Handles m_oSolExpCOM.EmptyAreaMenuAsked
        ' m_oSolExpCommandbars is Nothing after Shutdown or a failed creation; On Error Resume
        ' Next turns a popup request in that state into a no-op.
        On Error Resume Next
        m_oSolExpCommandbars.ShowEmptyAreaPopup()
    End Sub

    Private Sub m_oSolExpCOM_NaviAreaMenuAsked( _
        ByVal bIsNode As Boolean, ByVal Pane As Short, _
        ByVal NodeType As Short, ByVal IsNodeMarked As Boolean, ByVal PaneNodes As Short) _
        Handles m_oSolExpCOM.NaviAreaMenuAsked
        On Error Resume Next
        ' Passes the click context straight through so the helper can choose which navigation pane
        ' menu to show.
        m_oSolExpCommandbars.ShowNaviPanePopup(bIsNode, Pane, NodeType, IsNodeMarked, PaneNodes)
    End Sub

    Private Sub m_oSolExpCOM_SolExpNodeClick(ByRef ceX As EnvDTE.CodeElement) _
        Handles m_oSolExpCOM.SolExpNodeClick
        ' Raised again with the same ByRef element, so a handler that replaces ceX affects the
        ' value seen by the COM object's caller.
        RaiseEvent SolExpNodeClick(ceX)
    End Sub

    Private Sub m_oSolExpCOM_OptionsChanged() _
        Handles m_oSolExpCOM.OptionsChanged
        ' Also invoked directly by InsureCreated, so OptionsChanged subscribers are notified
        ' during creation.
        RaiseEvent OptionsChanged()
    End Sub

    Public Sub CodeSMART2007Beta2Update(ByVal cbMain As CommandBar)
        Dim oCbrs As CbrsSolutionExplorer
        ' Follows the same pattern as the UISetup methods: a temporary helper updates the given
        ' command bar and is shut down at once.
        oCbrs = New CbrsSolutionExplorer(m_dteMain, m_addinMain)
        oCbrs.CodeSMART2007Beta2Update(cbMain)
        oCbrs.Shutdown()
        oCbrs = Nothing
    End Sub

End Class
