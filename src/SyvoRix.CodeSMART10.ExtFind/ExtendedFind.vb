' Wraps a find-and-replace engine (CExtFind) that drives two result panes hosted as tool windows
' in the development environment, creating the engine on demand and passing commands, marker
' requests and window queries to it. The constructor builds one marker engine per pane and a
' window-event handler, and reads the last active pane from per-user settings. CreateWindows then
' builds the engine, hands it both marker engines and takes its two tool windows. Window
' activation keeps the last active pane in a shared field and in settings, and two engine events
' are re-raised to callers. Shutdown releases the handler and the engine so that the next
' CreateWindows starts from scratch.
Imports AldeMex
Imports System.Runtime.InteropServices
Imports EnvDTE
Imports EnvDTE80
Imports EvveTia
Imports DraraRen
Imports GridEX20
Imports SyvoRix.CodeSMART10.Globals

Public Class ExtendedFind

#Region "Member declarations"

    ''' <summary>
    ''' Section name passed to GetSetting and SaveSetting for the "P2" value that holds the last
    ''' active pane; renaming it would lose the stored value.
    ''' </summary>
    Private Const S_FIND_REG_KEY As String = "ExtendedFindReplace"  ' do not change!

    ''' <summary>
    ''' One marker engine per result pane, each initialized with its own marker type so the two
    ''' panes' highlights stay separate; both are handed to the find engine in CreateWindows.
    ''' </summary>
    Private markerServerOne As MarkerServer.Engine
    Private markerServerTwo As MarkerServer.Engine

    ''' <summary>
    ''' Tool windows for panes 1 and 2, taken from the engine in CreateWindows; they stay Nothing
    ''' until then, or if the engine returns none, and every window-based member tests for that.
    ''' </summary>
    Private m_wndFind1 As EnvDTE.Window = Nothing
    Private m_wndFind2 As EnvDTE.Window = Nothing
    Private m_dteMain As EnvDTE80.DTE2    ' the host
    Private m_addinMain As EnvDTE.AddIn
    Private m_oAppSettings_HKCU As CAppSettings
    Private m_oAppSettings_HKLM As CAppSettings
    Private m_oWorkspace As DAO.Workspace

    ''' <summary>
    ''' Declared WithEvents so the FindMenuPopupAsked, OperationCompleted and SelectInCode handlers
    ''' below attach again to each new engine assigned in CreateWindows.
    ''' </summary>
    Private WithEvents m_oExtFindCOM As CExtFind = Nothing
    ''' <summary>
    ''' Raises WindowActivated, which is used to track which pane last had focus.
    ''' </summary>
    Private WithEvents m_wndEvents As CWindowHandler  ' for window events we need to track

    ' ...and some private variables
    Private Shared m_LastActivePaneWindow As Short
    ' couple of private constants
    Private Const S_WND_ONE_GUID As String = "{951EF9ED-6AE7-4be4-9DD9-977452BA7A97}"
    Private Const S_WND_TWO_GUID As String = "{B83811BD-7CCC-41ec-AD46-23FD73739E2B}"


#End Region

#Region "Win API"
    Private Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)
#End Region

#Region "Public methods"
    ''' <summary>
    ''' Only stores references and builds the marker engines and the event handler; the find engine
    ''' itself is not created here, so later members must cope with m_oExtFindCOM being Nothing.
    ''' </summary>
    Public Sub New(ByVal DteObject As DTE2, ByVal AddinObject As AddIn, ByVal AppSettingsObject_HKCU As CAppSettings, ByVal AppSettingsObject_HKLM As CAppSettings, ByVal WorkspaceObject As DAO.Workspace)


        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oWorkspace = WorkspaceObject
        markerServerOne = New MarkerServer.Engine
        markerServerOne.Init(DteObject, MarkerServer.CsMarkerType.CsMarkerTypeFindAndReplace)

        markerServerTwo = New MarkerServer.Engine
        markerServerTwo.Init(DteObject, MarkerServer.CsMarkerType.CsMarkerTypeFindAndReplace2)

        m_wndEvents = New CWindowHandler
        ' Hooking the handler to the host is what lets m_wndEvents_WindowActivated fire.
        m_wndEvents.Init(m_dteMain)

        ' Figure out which one of the panes was observed last
        If CInt(m_oAppSettings_HKCU.GetSetting(S_FIND_REG_KEY, "P2", 1)) = ePanes.P2 Then
            ' Only a stored value equal to P2 selects pane 2; any other value selects pane 1.
            m_LastActivePaneWindow = ePanes.P2
        Else
            m_LastActivePaneWindow = ePanes.P1

        End If


    End Sub

    ''' <summary>
    ''' Does nothing until CreateWindows has built the engine.
    ''' </summary>
    Public Sub MarkAllInActiveTextDocument()

        If Not m_oExtFindCOM Is Nothing Then
            m_oExtFindCOM.MarkAllInActiveTextDocument()
        End If

    End Sub

    ''' <summary>
    ''' A Nothing document or a missing engine is silently ignored.
    ''' </summary>
    Public Sub MarkAllInTextDocument(ByVal tdX As EnvDTE.TextDocument)

        If Not (tdX Is Nothing) Then
            If Not m_oExtFindCOM Is Nothing Then
                m_oExtFindCOM.MarkAllInTextDocument(tdX)
            End If
        End If

    End Sub

    Private Sub CreateCommandbars()
    End Sub


    ''' <summary>
    ''' Builds a new engine on every call, replacing any existing one along with its event wiring,
    ''' then fetches both pane windows and sets their tab images. A failure while setting an image
    ''' is reported and the engine is kept. A failure anywhere else is reported and the engine is
    ''' reset to Nothing.
    ''' </summary>
    Public Sub CreateWindows(Optional ByVal EmptyGrid As Boolean = False)

        ' usually called from outside, whenever a find/ replace is called.
        ' This sub decides, whether commandbars should be created, window objects as well and so forth...

        CreateCommandbars()

        Try

            m_oExtFindCOM = New CExtFind

            ' Note: due to issues with events breaking after the dll have been unloaded, new object should be created
            ' In the Shutdown part we set the pointer to nothing, so that we can destroy the class, unload the DLL from memory, 
            ' and when reloaded get the new copies 
            m_oExtFindCOM.Init(m_dteMain, _
                               m_addinMain, _
                               m_oAppSettings_HKCU, _
                               m_oAppSettings_HKLM, _
                               m_oWorkspace, _
                               EmptyGrid, _
                               markerServerOne, _
                               markerServerTwo)

            ' Windows are indexed 1 and 2, the same pane numbers used by ShowResults, IsVisible
            ' and AutoHides.
            m_wndFind1 = m_oExtFindCOM.WindowObject(1)
            If Not (m_wndFind1 Is Nothing) Then
                Try
                    m_wndFind1.SetTabPicture(CommandbarGlobals.GetResourceBitmap(EResImage.eciExtendedFind1, m_dteMain))
                Catch E As Exception
                    Utils.ExceptionMessage("Exception while setting the 'Extended Find and Replace 1' tab image.", E)
                End Try
            Else
                ' do nothing
            End If

            m_wndFind2 = m_oExtFindCOM.WindowObject(2)
            If Not (m_wndFind2 Is Nothing) Then
                Try
                    m_wndFind2.SetTabPicture(CommandbarGlobals.GetResourceBitmap(EResImage.eciExtendedFind2, m_dteMain))
                Catch E As Exception
                    Utils.ExceptionMessage("Exception while setting the 'Extended Find and Replace 2' tab image.", E)
                End Try
            Else
                ' do nothing
            End If
        Catch E As Exception
            Utils.ExceptionMessage("Exception while creating the 'Extended Find and Replace' objects.", E)
            ' With the engine back to Nothing, IsCreated reports False and the on-demand callers
            ' try to create it again on their next call.
            m_oExtFindCOM = Nothing
        End Try
    End Sub

    Public Sub ClearMarkers(ByVal tdX As EnvDTE.TextDocument)

        If Not (tdX Is Nothing) Then
            If Not m_oExtFindCOM Is Nothing Then
                m_oExtFindCOM.ClearMarkers(tdX)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sends the Clear code (5) to both panes; this call does not check for an engine, so it
    ''' requires a successful CreateWindows first.
    ''' </summary>
    Public Sub Clear()

        Me.m_oExtFindCOM.ExecuteCommand(EExtFindCommands.Clear, 1)
        Me.m_oExtFindCOM.ExecuteCommand(EExtFindCommands.Clear, 2)
    End Sub

    ''' <summary>
    ''' Like Clear, this does not check for an engine before the call.
    ''' </summary>
    Public Sub UpdateVisuals()
        m_oExtFindCOM.UpdateVisuals()
    End Sub

    ''' <summary>
    ''' Passes the request to the engine only when the engine exists.
    ''' </summary>
    Public Sub ResetHighlightSettings(ByVal bMarkersExtFind As Boolean, ByVal iPane As Short)

        If Not (m_oExtFindCOM Is Nothing) Then
            m_oExtFindCOM.ResetHighlightSettings(bMarkersExtFind, iPane)
        End If
    End Sub

    ''' <summary>
    ''' Numeric command codes for the engine's ExecuteCommand. GroupByThisField and RemoveGroup are
    ''' base values to which HandleCommand adds a field number, e.g. 100 + 3 = 103.
    ''' </summary>
    Private Enum EExtFindCommands As Integer
        BrowseInCode = 1
        NewSearch = 3
        Refresh = 4
        Clear = 5
        LoadFile = 6
        SaveFile = 7
        PrintPreview = 8
        GroupByThisField = 100
        RemoveGroup = 200
        GroupByBox = 9
        ShowFileds = 10
        GroupBy = 11
        Sort = 12
        Hide = 13
        OpenAll = 14
    End Enum

    ''' <summary>
    ''' Closes and hides the tool windows but keeps the engine, so IsCreated stays True and later
    ''' calls reuse it.
    ''' </summary>
    Public Sub CloseWindows()

        ' we just want to close it, not shutting down the CExtFind.

        If Not Me.m_wndFind1 Is Nothing Then
            Me.m_wndFind1.Close(vsSaveChanges.vsSaveChangesYes)
            Me.m_wndFind1.Visible = False
        End If
        If Not Me.m_wndFind2 Is Nothing Then
            Me.m_wndFind2.Close(vsSaveChanges.vsSaveChangesYes)
            Me.m_wndFind2.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Writes fixed captions only to windows that were obtained.
    ''' </summary>
    Public Sub ResetCaptions()

        If Not Me.m_wndFind1 Is Nothing Then
            Me.m_wndFind1.Caption = "Find & Replace 1"
        End If

        If Not Me.m_wndFind2 Is Nothing Then
            Me.m_wndFind2.Caption = "Find & Replace 2"
        End If

    End Sub

    ''' <summary>
    ''' If the engine is missing it is created first; if that creation fails, nothing is shown.
    ''' </summary>
    Public Sub ShowResults(ByVal WhichOne As Short, Optional ByVal EmptyGrid As Boolean = False)

        ' usually called from outside, whenever a find/ replace is called.
        ' This sub decides, whether commandbars should be created, window objects as well and so forth...
        If m_oExtFindCOM Is Nothing Then
            CreateWindows(EmptyGrid)
        End If

        If Not m_oExtFindCOM Is Nothing Then
            m_oExtFindCOM.ShowResults(WhichOne)
        End If
    End Sub


    ''' <summary>
    ''' WhichOne 1 addresses pane 1 and any other value addresses pane 2; a missing window reads as
    ''' False and ignores writes.
    ''' </summary>
    Default Public Property AutoHides(ByVal WhichOne As Short) As Boolean
        Get
            If WhichOne = 1 Then

                If Not m_wndFind1 Is Nothing Then
                    AutoHides = Me.m_wndFind1.AutoHides
                Else
                    AutoHides = False
                End If
            Else

                If Not m_wndFind2 Is Nothing Then
                    AutoHides = Me.m_wndFind2.AutoHides
                Else
                    AutoHides = False
                End If
            End If

        End Get
        Set(ByVal Value As Boolean)
            If WhichOne = 1 Then
                If Not m_wndFind1 Is Nothing Then
                    Me.m_wndFind1.AutoHides = Value
                End If
            Else
                If Not m_wndFind2 Is Nothing Then
                    Me.m_wndFind2.AutoHides = Value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the stored setting rather than m_LastActivePaneWindow; the field is loaded from the
    ''' same setting in the constructor, and both are written together in the activation handler.
    ''' </summary>
    Public Sub ShowLastUsedPane()

        If m_oExtFindCOM Is Nothing Then
            CreateWindows(False)
        End If

        If Not m_oExtFindCOM Is Nothing Then
            If CInt(m_oAppSettings_HKCU.GetSetting(S_FIND_REG_KEY, "P2", 1)) = ePanes.P2 Then
                Me.ShowResults(ePanes.P2, False)
            Else
                Me.ShowResults(ePanes.P1, False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Passes the color change on only for the last active pane, and only while an engine exists.
    ''' </summary>
    Public Sub ColorSettingChanged()

        If Me.IsCreated() Then
            m_oExtFindCOM.ColorResultPaneIsChanged(m_LastActivePaneWindow)
        End If

    End Sub
    ''' <summary>
    ''' Releases the event handler first, then the engine. Errors from the handler's Shutdown are
    ''' swallowed. Clearing m_oExtFindCOM means the next on-demand call creates a new engine. The
    ''' window fields are not cleared here.
    ''' </summary>
    Public Sub Shutdown()

        ' first, the events

        Try
            m_wndEvents.Shutdown()
        Catch ex As Exception
            ' wasn't initialized. nevermind
        End Try

        Try
            m_wndEvents = Nothing
        Catch ex As Exception
            ' well, hmm. what happened? why doesn't it want to be set to nothing?
            ' I guess we won't die anyway...
        End Try


        ' after that, close the class itself

        If Not m_oExtFindCOM Is Nothing Then
            m_oExtFindCOM.Shutdown()
            m_oExtFindCOM = Nothing
        End If

    End Sub

    Public Sub FindLocally(ByVal entireSol As Boolean, ByVal paneNo As Short)
        If Me.m_oExtFindCOM Is Nothing Then
            Me.CreateWindows()
        End If

        If Not Me.m_oExtFindCOM Is Nothing Then
            ' With entireSol set, the pane argument becomes -1; otherwise paneNo is passed, e.g.
            ' entireSol False and paneNo 2 give SearchUnattended(2, False).
            Me.m_oExtFindCOM.SearchUnattended(CShort(IIf(entireSol, -1, paneNo)), entireSol)
        End If
    End Sub

    Public Sub ShowFindDialog()

        ' this - not the default Visual Studio dialog, but a new CodeSMART dialog - might be shown even 
        ' when no panes have been created BEFORE this
        If Me.m_oExtFindCOM Is Nothing Then
            ' The dialog may be requested before any pane exists, so the engine is created here if
            ' needed.
            Me.CreateWindows()
        End If

        If Not Me.m_oExtFindCOM Is Nothing Then
            Me.m_oExtFindCOM.ShowFindDialog(-1)
        End If

    End Sub

    ''' <summary>
    ''' True only while an engine instance is held; CloseWindows leaves it True, while Shutdown and
    ''' a failed CreateWindows make it False.
    ''' </summary>
    Public Function IsCreated() As Boolean

        IsCreated = Not (Me.m_oExtFindCOM Is Nothing)

    End Function

    ''' <summary>
    ''' Pane numbers other than 1 or 2, and panes whose window was never obtained, report False.
    ''' </summary>
    Public Function IsVisible(ByVal WhichOne As Short) As Boolean

        Select Case WhichOne
            Case 1
                If Not m_wndFind1 Is Nothing Then
                    IsVisible = Me.m_wndFind1.Visible
                Else
                    IsVisible = False
                End If
            Case 2
                If Not m_wndFind2 Is Nothing Then
                    IsVisible = Me.m_wndFind2.Visible
                Else
                    IsVisible = False
                End If
            Case Else
                IsVisible = False
        End Select

    End Function


    ''' <summary>
    ''' Before the engine's context menu is shown, button visibility is set for the pane's command
    ''' set: pane 1 uses FindAndReplace1 and any other pane uses FindAndReplace2. The hit-test code
    ''' is converted to Integer for ShowPopup, which does not receive ActivePane.
    ''' </summary>
    Private Sub m_oExtFindCOM_FindMenuPopupAsked(ByRef iHitTest As jgexHitTestConstants, ByRef ActivePane As Short, ByRef Docked As Boolean, ByRef GroupByBoxVisible As Boolean, ByRef RowCount As Integer, ByRef IsRowSelected As Boolean, ByRef CanRefresh As Boolean, ByRef HitExtraInfo As String) Handles m_oExtFindCOM.FindMenuPopupAsked

        If ActivePane = 1 Then
            ResultPanes.SetNewButtonsVisibility(m_dteMain, m_addinMain, "FindAndReplace1")
        Else
            ResultPanes.SetNewButtonsVisibility(m_dteMain, m_addinMain, "FindAndReplace2")
        End If
        ResultPanes.ShowPopup(m_dteMain, m_addinMain, CInt(iHitTest), Docked, GroupByBoxVisible, RowCount, IsRowSelected, CanRefresh, HitExtraInfo)

    End Sub

    ''' <summary>
    ''' Maps a command name to an engine code for the given pane. It returns True when the name is
    ''' recognized and False otherwise, without touching the engine. Recognized names call the
    ''' engine without checking that it exists.
    ''' </summary>
    Public Function HandleCommand(ByVal CmdName As String, ByVal iPaneID As Short) As Boolean


        Select Case CmdName
            Case "FindAndReplace1", "FindAndReplace2"
                m_oExtFindCOM.ExecuteCommand(EExtFindCommands.NewSearch, iPaneID)
            Case "ResultPane_BrowseInCode"
                m_oExtFindCOM.ExecuteCommand(EExtFindCommands.BrowseInCode, iPaneID)
            Case "ResultPane_Clear"
                m_oExtFindCOM.ExecuteCommand(EExtFindCommands.Clear, iPaneID)
            Case "ResultPane_GroupBy"
                m_oExtFindCOM.ExecuteCommand(EExtFindCommands.GroupBy, iPaneID)
            Case "ResultPane_GrouByBox"        'old one
                m_oExtFindCOM.ExecuteCommand(EExtFindCommands.GroupByBox, iPaneID)
            Case "ResultPane_GroupByField"

                Dim iVal As Integer ' 100 or 200
                Dim sGroupByFieldTag As String = SyvoRix.CodeSMART10.Globals.ResultPanes.GroupByFieldTag

                ' The tag is a letter followed by a field number: a leading C in either case
                ' selects grouping, any other letter removes it. For example "c4" gives 100 + 4 =
                ' 104 and "R2" gives 200 + 2 = 202. An empty tag makes Substring throw, and a
                ' non-numeric remainder makes CInt throw.
                If sGroupByFieldTag.ToUpper.StartsWith("C") Then
                    iVal = EExtFindCommands.GroupByThisField
                Else
                    iVal = EExtFindCommands.RemoveGroup
                End If

                iVal = iVal + CInt(sGroupByFieldTag.Substring(1))
                m_oExtFindCOM.ExecuteCommand(iVal, iPaneID)

            Case "ResultPane_Hide"
                m_oExtFindCOM.ExecuteCommand(EExtFindCommands.Hide, iPaneID)
            Case "ResultPane_LoadFile"
                m_oExtFindCOM.ExecuteCommand(EExtFindCommands.LoadFile, iPaneID)
            Case "ResultPane_Print"
                m_oExtFindCOM.ExecuteCommand(EExtFindCommands.PrintPreview, iPaneID)
            Case "ResultPane_Refresh"
                m_oExtFindCOM.ExecuteCommand(EExtFindCommands.Refresh, iPaneID)
            Case "ResultPane_SaveFile"
                m_oExtFindCOM.ExecuteCommand(EExtFindCommands.SaveFile, iPaneID)
            Case "ResultPane_ShowFields"
                m_oExtFindCOM.ExecuteCommand(EExtFindCommands.ShowFileds, iPaneID)
            Case "ResultPane_SortBy"
                m_oExtFindCOM.ExecuteCommand(EExtFindCommands.Sort, iPaneID)
            Case "ResultPane_OpenAll"
                m_oExtFindCOM.ExecuteCommand(EExtFindCommands.OpenAll, iPaneID)
            Case Else
                HandleCommand = False
                Exit Function
        End Select

        HandleCommand = True

    End Function

    ''' <summary>
    ''' The setters replace the references used for visibility, captions, auto-hide and activation
    ''' tracking, without involving the engine.
    ''' </summary>
    Public Property Window1() As EnvDTE.Window
        Get
            Return m_wndFind1
        End Get
        Set(ByVal Value As EnvDTE.Window)
            m_wndFind1 = Value
        End Set
    End Property

    Public Property Window2() As EnvDTE.Window
        Get
            Return m_wndFind2
        End Get
        Set(ByVal Value As EnvDTE.Window)
            m_wndFind2 = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Only activations of the two pane windows count; other windows leave the last pane unchanged.
    ''' The pane goes into the shared field, which all instances see and ColorSettingChanged uses,
    ''' and into the "P2" setting, which ShowLastUsedPane and the next constructor read.
    ''' </summary>
    Private Sub m_wndEvents_WindowActivated(ByVal GotFocus As EnvDTE.Window, ByVal LostFocus As EnvDTE.Window) Handles m_wndEvents.WindowActivated

        ' check which was the last active window
        If GotFocus Is m_wndFind2 Then
            m_LastActivePaneWindow = ePanes.P2
            m_oAppSettings_HKCU.SaveSetting(S_FIND_REG_KEY, "P2", ePanes.P2)
        ElseIf GotFocus Is m_wndFind1 Then
            m_LastActivePaneWindow = ePanes.P1
            m_oAppSettings_HKCU.SaveSetting(S_FIND_REG_KEY, "P2", ePanes.P1)
        End If

    End Sub
    ' and now define these two
    Public Event SelectInCode(ByVal Line As Integer)
    Public Event OperationCompleted()

    ''' <summary>
    ''' Re-raising lets callers subscribe once to this wrapper while the engine behind it is
    ''' replaced by each CreateWindows.
    ''' </summary>
    Private Sub m_oExtFindCOM_OperationCompleted() Handles m_oExtFindCOM.OperationCompleted
        RaiseEvent OperationCompleted()
    End Sub

    ''' <summary>
    ''' The engine passes Line ByRef, but it is re-raised ByVal, so changes made by subscribers do
    ''' not flow back to the engine.
    ''' </summary>
    Private Sub m_oExtFindCOM_SelectInCode(ByRef Line As Integer) Handles m_oExtFindCOM.SelectInCode
        RaiseEvent SelectInCode(Line)
    End Sub
End Class
