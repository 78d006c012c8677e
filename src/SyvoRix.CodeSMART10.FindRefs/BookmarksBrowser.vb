' Hosts a bookmark-results browser component in an IDE tool window, creating it lazily and
' forwarding work to it. The constructor stores the IDE automation object, the add-in, two
' settings stores and a database workspace, and starts a marker engine; CreateWindow later hands
' all of these to a new CBrowser and keeps the window it exposes. Many public methods create the
' browser on first use or do nothing while it is missing. HandleCommand turns IDE command names
' into numeric browser commands, and the browser's popup and line-selection events are passed on
' to shared result-pane helpers and to this class's own SelectInCode event.
Imports DraraRen
Imports SynoLia
Imports PelveRix
Imports SyvoRix.CodeSMART10.Globals
Imports EnvDTE80
Imports EnvDTE

Public Class BookmarksBrowser

#Region "Declarations"

    Const S_BMK_REG_KEY As String = "BookmarksBrowser"

    ''' <summary>
    ''' Created once in the constructor and passed to every CBrowser that CreateWindow builds.
    ''' </summary>
    Dim m_markerServer As MarkerServer.Engine

    Private m_wndBmk As Window = Nothing
    Dim m_dteMain As DTE2
    Dim m_addinMain As AddIn
    Dim m_oAppSettings_HKCU As DraraRen.CAppSettings
    Dim m_oAppSettings_HKLM As DraraRen.CAppSettings
    Dim m_oWorkspace As DAO.Workspace

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below receive its events; Nothing means the
    ''' browser was never created, failed to create or was shut down, which is what IsCreated
    ''' reports.
    ''' </summary>
    Private WithEvents m_oBmkCOM As SynoLia.CBrowser = Nothing

#End Region

#Region "Constructor + Shutdown"

    Public Sub New(ByVal DteObject As EnvDTE80.DTE2, ByVal AddinObject As AddIn, ByVal AppSettingsObject_HKCU As CAppSettings, ByVal AppSettingsObject_HKLM As CAppSettings, ByVal WorkspaceObject As DAO.Workspace)
        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oWorkspace = WorkspaceObject
        ' The engine is initialised for the find-bookmarks marker type here, before any browser
        ' exists, because CreateWindow passes it on to CBrowser.Init.
        m_markerServer = New MarkerServer.Engine
        m_markerServer.Init(DteObject, MarkerServer.CsMarkerType.CsMarkerTypeFindBookmarks)
    End Sub


#End Region

#Region "Commandbars actions"

    Private Sub CreateCommandbars()

    End Sub


#End Region

#Region "Window creation / update"

    ''' <summary>
    ''' EmptyGrid is handed straight to the browser's Init. If creation throws, m_oBmkCOM is reset
    ''' to Nothing so later calls treat the browser as absent and may try again; a failure while
    ''' setting the tab picture is only reported and keeps the browser.
    ''' </summary>
    Public Sub CreateWindow(Optional ByVal EmptyGrid As Boolean = False)
        CreateCommandbars()
        Try
            m_oBmkCOM = New SynoLia.CBrowser
            m_oBmkCOM.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oWorkspace, EmptyGrid, m_markerServer)
            m_wndBmk = m_oBmkCOM.WindowObject

            If m_wndBmk IsNot Nothing Then
                Try
                    m_wndBmk.SetTabPicture(CommandbarGlobals.GetResourceBitmap(EResImage.eciFindBookmarks, m_dteMain))
                Catch ex As Exception
                    Utils.ExceptionMessage("Exception while setting the 'Find Bookmarks' tab image.", ex)
                End Try
            End If
        Catch ex As Exception
            m_oBmkCOM = Nothing
            Utils.ExceptionMessage("Exception while creating the 'Find Bookmarks' objects.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The window is closed with save and then hidden; the m_wndBmk reference itself is kept.
    ''' </summary>
    Public Sub CloseWindows()
        If m_wndBmk IsNot Nothing Then
            m_wndBmk.Close(vsSaveChanges.vsSaveChangesYes)
            m_wndBmk.Visible = False
        End If
    End Sub

    Public Sub Clear()
        If m_oBmkCOM IsNot Nothing Then
            m_oBmkCOM.ExecuteCommand(EBmkCommands.Clear)
        End If
    End Sub

    ''' <summary>
    ''' Forwards without checking, so the browser must already have been created.
    ''' </summary>
    Public Sub UpdateVisuals()
        m_oBmkCOM.UpdateVisuals()
    End Sub

    Public Sub ResetCaptions()
        If m_wndBmk IsNot Nothing Then m_wndBmk.Caption = "Find Bookmarks"
    End Sub

    ''' <summary>
    ''' The second check is needed because CreateWindow leaves m_oBmkCOM as Nothing when it fails.
    ''' EmptyGrid only matters when this call is the one that creates the browser.
    ''' </summary>
    Public Sub ShowResults(Optional ByVal EmptyGrid As Boolean = False)
        If m_oBmkCOM Is Nothing Then
            CreateWindow(EmptyGrid)
        End If

        If m_oBmkCOM IsNot Nothing Then
            m_oBmkCOM.ShowResults()
        End If
    End Sub

    ''' <summary>
    ''' Reads False and ignores writes while no window has been obtained.
    ''' </summary>
    Public Property AutoHides As Boolean
        Get
            If m_wndBmk IsNot Nothing Then
                Return m_wndBmk.AutoHides
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            If m_wndBmk IsNot Nothing Then
                m_wndBmk.AutoHides = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Creates the browser with a non-empty grid if needed; the ShowResults call then skips
    ''' creation since the browser already exists.
    ''' </summary>
    Public Sub ShowLastUsedPane()
        If m_oBmkCOM Is Nothing Then
            CreateWindow()
        End If

        If m_oBmkCOM IsNot Nothing Then
            ShowResults()
        End If
    End Sub

    Public Sub Shutdown()
        If m_oBmkCOM IsNot Nothing Then
            m_oBmkCOM.Shutdown()
            m_oBmkCOM = Nothing
        End If
    End Sub

    Public Sub ResetHighlightSettings(ByVal bMarkersBookmarks As Boolean)
        If m_oBmkCOM IsNot Nothing Then
            m_oBmkCOM.ResetHighlightSettings(bMarkersBookmarks)
        End If
    End Sub

    ''' <summary>
    ''' Returns without doing anything when Utils.IsProjectOpen reports no open project.
    ''' </summary>
    Public Sub FindBookmarks()
        If Utils.IsProjectOpen(m_dteMain, False) = False Then
            Exit Sub
        End If

        If m_oBmkCOM Is Nothing Then
            CreateWindow()
        End If

        If m_oBmkCOM IsNot Nothing Then
            m_oBmkCOM.FindBookmarks()
        End If
    End Sub

    Public Function IsCreated() As Boolean
        Return (m_oBmkCOM IsNot Nothing)
    End Function

    Public Sub MarkAllInActiveTextDocument()
        If m_oBmkCOM IsNot Nothing Then
            m_oBmkCOM.MarkAllInActiveTextDocument()
        End If
    End Sub

    ''' <summary>
    ''' A Nothing document is ignored, as is the call while no browser exists.
    ''' </summary>
    Public Sub ClearMarkers(ByVal tdX As TextDocument)
        If tdX Is Nothing Then Exit Sub
        If m_oBmkCOM IsNot Nothing Then
            m_oBmkCOM.ClearMarkers(tdX)
        End If
    End Sub


    Public Sub MarkAllInTextDocument(ByVal tdX As TextDocument)
        If tdX Is Nothing Then Exit Sub
        If m_oBmkCOM IsNot Nothing Then
            m_oBmkCOM.MarkAllInTextDocument(tdX)
        End If
    End Sub


    Public Function IsVisible() As Boolean
        If m_wndBmk IsNot Nothing Then
            Return m_wndBmk.Visible
        Else
            Return False
        End If
    End Function


#End Region

#Region "Popup management"


    ''' <summary>
    ''' Values passed to CBrowser.ExecuteCommand. GroupByThisField and RemoveGroup are bases to
    ''' which HandleCommand adds a field number, so that number must stay below 100 for the two
    ''' ranges not to overlap.
    ''' </summary>
    Private Enum EBmkCommands
        BrowseInCode = 1
        ReplaceInThisPane = 2
        NewSearch = 3
        Refresh = 4
        [Clear] = 5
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
    End Enum

    ''' <summary>
    ''' The ByRef values describe the grid state at the click and are passed unchanged to
    ''' ResultPanes.ShowPopup after the buttons are set up for the bookmarks pane; exceptions are
    ''' reported here rather than returned to the browser.
    ''' </summary>
    Private Sub oBmkCOM_FindMenuPopupAsked(ByRef iHitTest As GridEX20.jgexHitTestConstants, ByRef Docked As Boolean, ByRef GroupByBoxVisible As Boolean, ByRef RowCount As Integer, ByRef IsRowSelected As Boolean, ByRef CanRefresh As Boolean, ByRef HitExtraInfo As String) Handles m_oBmkCOM.FindMenuPopupAsked
        Try
            ResultPanes.SetNewButtonsVisibility(m_dteMain, m_addinMain, CsCommandNames.FindBookmarks)
            ResultPanes.ShowPopup(m_dteMain, m_addinMain, iHitTest, Docked, GroupByBoxVisible, RowCount, IsRowSelected, CanRefresh, HitExtraInfo)
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while opening the 'Result Pane' popup menu.", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Returns True when the name is one of the listed commands and was forwarded, False otherwise.
    ''' The browser is used without a check, so it must exist before a listed command arrives.
    ''' </summary>
    Public Function HandleCommand(ByVal CmdName As String) As Boolean
        Select Case CmdName
            Case CsCommandNames.FindBookmarks
                m_oBmkCOM.ExecuteCommand(EBmkCommands.NewSearch)
            Case CsCommandNames.ResultPane_BrowseInCode
                m_oBmkCOM.ExecuteCommand(EBmkCommands.BrowseInCode)
            Case CsCommandNames.ResultPane_Clear
                m_oBmkCOM.ExecuteCommand(EBmkCommands.Clear)
            Case CsCommandNames.ResultPane_GroupBy
                m_oBmkCOM.ExecuteCommand(EBmkCommands.GroupBy)
            Case CsCommandNames.ResultPane_GroupByBox
                m_oBmkCOM.ExecuteCommand(EBmkCommands.GroupByBox)
            Case CsCommandNames.ResultPane_GroupByField
                Dim nFieldID As Integer
                Dim sField As String
                ' The tag is a letter followed by a number: a leading C in either case selects
                ' grouping, any other letter removes a group. For example "C3" gives 100 + 3 = 103
                ' and "R2" gives 200 + 2 = 202; CInt throws if the text after the first character
                ' is not numeric.
                sField = ResultPanes.GroupByFieldTag
                If sField.ToUpper.StartsWith("C") = True Then
                    nFieldID = EBmkCommands.GroupByThisField
                Else
                    nFieldID = EBmkCommands.RemoveGroup
                End If
                nFieldID += CInt(sField.Substring(1))
                m_oBmkCOM.ExecuteCommand(nFieldID)
            Case CsCommandNames.ResultPane_Hide
                m_oBmkCOM.ExecuteCommand(EBmkCommands.Hide)
            Case CsCommandNames.ResultPane_LoadFile
                m_oBmkCOM.ExecuteCommand(EBmkCommands.LoadFile)
            Case CsCommandNames.ResultPane_Print
                m_oBmkCOM.ExecuteCommand(EBmkCommands.PrintPreview)
            Case CsCommandNames.ResultPane_Refresh
                m_oBmkCOM.ExecuteCommand(EBmkCommands.Refresh)
            Case CsCommandNames.ResultPane_SaveFile
                m_oBmkCOM.ExecuteCommand(EBmkCommands.SaveFile)
            Case CsCommandNames.ResultPane_ShowFields
                m_oBmkCOM.ExecuteCommand(EBmkCommands.ShowFileds)
            Case CsCommandNames.ResultPane_SortBy
                m_oBmkCOM.ExecuteCommand(EBmkCommands.Sort)
            Case Else
                Return False
        End Select
        Return True
    End Function

#End Region

#Region "Properties"

    ''' <summary>
    ''' Can be replaced from outside, which changes the window that CloseWindows, ResetCaptions,
    ''' AutoHides and IsVisible act on.
    ''' </summary>
    Public Property Window() As Window
        Get
            Return m_wndBmk
        End Get
        Set(ByVal value As Window)
            m_wndBmk = value
        End Set
    End Property

#End Region

#Region "Events"
    Public Event SelectInCode(ByVal Line As Integer)

    ''' <summary>
    ''' Relays the line number chosen in the browser to subscribers of this class's SelectInCode
    ''' event.
    ''' </summary>
    Private Sub m_oBmkCOM_SelectInCode(ByVal Line As Integer) Handles m_oBmkCOM.SelectInCode
        RaiseEvent SelectInCode(Line)
    End Sub


#End Region

End Class
