' Hosts the Find Bookmarks result pane by wrapping a CBrowser object and the IDE tool window it
' supplies. The constructor only stores the host objects and starts a marker engine. The browser
' and its window are built lazily by CreateWindow the first time a search, a results display or
' the last pane is requested. HandleCommand turns menu command names into numeric browser
' commands. The browser's events are forwarded: a popup request opens the shared result-pane menu,
' and SelectInCode is raised again to the owner. After Shutdown releases the browser, the next
' request builds a new one.
Option Explicit On
Option Strict On

Imports EnvDTE

Public Class BookmarksBrowser

#Region "Constants and Enumerations"

    Private Const S_BMK_REG_KEY As String = "BookmarksBrowser"

    ''' <summary>
    ''' Values are passed to ExecuteCommand as plain integers. GroupByThisField and RemoveGroup are
    ''' bases to which HandleCommand adds a column number, so column 3 gives 103 to group and 203 to
    ''' remove the group.
    ''' </summary>
    Private Enum EBmkCommands
        BrowseInCode = 1
        ReplaceInThisPane = 2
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
    End Enum

#End Region

#Region "Access to the parent's members"

    ''' <summary>
    ''' Created and initialised in the constructor for the find-bookmarks marker type, then handed
    ''' to every browser that CreateWindow builds, so marker state outlives a Shutdown and
    ''' re-creation.
    ''' </summary>
    Private m_oMarkerServer As SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine
    Private _textDocumentAssist As SyvoRix.CodeSMART2008_2K5.CvaServer.TextDocumentAssist

#End Region

#Region "Private Member Variables"

    ''' <summary>
    ''' Taken from the browser after Init, or replaced through the Window property; CloseWindows,
    ''' ResetCaptions, AutoHides and IsVisible act only on this handle.
    ''' </summary>
    Private m_wndBmk As EnvDTE.Window = Nothing
    Private m_dteMain As EnvDTE.DTE
    Private m_addinMain As EnvDTE.AddIn
    Private m_oAppSettings_HKCU As CyvaTor.CAppSettings
    Private m_oAppSettings_HKLM As CyvaTor.CAppSettings
    Private m_oWorkspace As DAO.Workspace
    ''' <summary>
    ''' Declared WithEvents so the FindMenuPopupAsked and SelectInCode handlers attach on each
    ''' assignment and detach when it is set to Nothing.
    ''' </summary>
    Private WithEvents m_oBmkCOM As ObvaVo.CBrowser = Nothing

#End Region

#Region "Constructor(s)"

    ''' <summary>
    ''' Builds no window; the marker engine is initialised here so it already exists when
    ''' CreateWindow passes it to the browser.
    ''' </summary>
    Public Sub New(ByVal DteObject As DTE, ByVal AddinObject As AddIn, ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings, ByVal WorkspaceObject As DAO.Workspace, ByVal TextDocumentAssistObject As SyvoRix.CodeSMART2008_2K5.CvaServer.TextDocumentAssist)

        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oWorkspace = WorkspaceObject
        _textDocumentAssist = TextDocumentAssistObject

        m_oMarkerServer = New SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine
        m_oMarkerServer.Init(DteObject, TextDocumentAssistObject, SyvoRix.CodeSMART2008_2K5.MarkerServer.CsMarkerType.CsMarkerTypeFindBookmarks)
    End Sub

#End Region

    Private Sub CreateCommandbars()
    End Sub

#Region "Public Methods"

    ''' <summary>
    ''' The command-bar face copier runs before the browser is built. If building fails, the browser
    ''' field is reset to Nothing so IsCreated reports False and the next request retries. A failure
    ''' setting the tab image is caught on its own and keeps the browser that was just built.
    ''' </summary>
    Public Sub CreateWindow(Optional ByVal EmptyGrid As Boolean = False)

        CreateCommandbars()
        SyvoRix.CodeSMART2008_2K5.Globals.CbrButtonInitializer.CommandbarFaceCopierEngine_Process()
        Try
            m_oBmkCOM = New ObvaVo.CBrowser
            m_oBmkCOM.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oWorkspace, EmptyGrid, m_oMarkerServer)
            m_wndBmk = m_oBmkCOM.WindowObject()

            If Not m_wndBmk Is Nothing Then
                Try
                    SyvoRix.CodeSMART2008_2K5.Globals.CbrButtonInitializer.SetWindowTabPicture(m_wndBmk, SyvoRix.CodeSMART2008_2K5.Globals.EResImage.eciFindBookmarks)
                Catch exXcp As Exception
                    SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while setting the 'Find Bookmarks' tab image.", exXcp)
                End Try
            End If
        Catch exX As Exception
            m_oBmkCOM = Nothing
            SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while creating the 'Find Bookmarks' objects.", exX)
        End Try
    End Sub

    ''' <summary>
    ''' Closes with changes saved and then hides the window; the browser object is kept, so
    ''' IsCreated still returns True.
    ''' </summary>
    Public Sub CloseWindows()
        If Not m_wndBmk Is Nothing Then
            m_wndBmk.Close(vsSaveChanges.vsSaveChangesYes)
            m_wndBmk.Visible = False
        End If
    End Sub

    Public Sub Clear()
        If Not m_oBmkCOM Is Nothing Then
            m_oBmkCOM.ExecuteCommand(EBmkCommands.Clear)
        End If
    End Sub

    Public Sub ResetCaptions()
        If Not m_wndBmk Is Nothing Then m_wndBmk.Caption = "Find Bookmarks - by CodeSMART"
    End Sub

    Public Sub ShowResults(Optional ByVal EmptyGrid As Boolean = False)

        ' The second test is needed because CreateWindow can fail and leave the browser at
        ' Nothing.
        If m_oBmkCOM Is Nothing Then CreateWindow(EmptyGrid)
        If Not m_oBmkCOM Is Nothing Then
            m_oBmkCOM.ShowResults()
        End If
    End Sub

    ''' <summary>
    ''' Without a window the getter returns the Boolean default, False, and the setter does nothing.
    ''' </summary>
    Public Property AutoHides() As Boolean
        Get
            If Not m_wndBmk Is Nothing Then
                AutoHides = m_wndBmk.AutoHides
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Not m_wndBmk Is Nothing Then
                m_wndBmk.AutoHides = Value
            End If
        End Set
    End Property

    Public Sub ShowLastUsedPane()

        ' Builds with a non-empty grid; ShowResults then finds the browser already present and
        ' only displays it.
        If (m_oBmkCOM Is Nothing) Then CreateWindow()
        If Not m_oBmkCOM Is Nothing Then
            ShowResults()
        End If
    End Sub

    ''' <summary>
    ''' Clearing the field also detaches the event handlers; a later ShowResults or FindBookmarks
    ''' builds a fresh browser.
    ''' </summary>
    Public Sub Shutdown()
        If Not m_oBmkCOM Is Nothing Then
            m_oBmkCOM.Shutdown()
            m_oBmkCOM = Nothing
        End If
    End Sub

    Public Sub ResetHighlightSettings(ByVal bMarkersBookmarks As Boolean)
        If Not m_oBmkCOM Is Nothing Then
            m_oBmkCOM.ResetHighlightSettings(bMarkersBookmarks)
        End If
    End Sub

    Public Sub FindBookmarks()
        ' With no project open the search is skipped silently, before any window is created.
        If Not SyvoRix.CodeSMART2008_2K5.Globals.Utils.IsProjectOpen(Me.m_dteMain, False) Then Exit Sub

        If m_oBmkCOM Is Nothing Then CreateWindow()
        If Not m_oBmkCOM Is Nothing Then
            m_oBmkCOM.FindBookmarks()
        End If
    End Sub

    Public Function IsCreated() As Boolean
        IsCreated = (Not m_oBmkCOM Is Nothing)
    End Function

    Public Sub MarkAllInActiveTextDocument()
        If Not m_oBmkCOM Is Nothing Then
            m_oBmkCOM.MarkAllInActiveTextDocument()
        End If
    End Sub

    Public Sub ClearMarkers(ByVal tdX As EnvDTE.TextDocument)
        If tdX Is Nothing Then Exit Sub

        If Not m_oBmkCOM Is Nothing Then
            m_oBmkCOM.ClearMarkers(tdX)
        End If
    End Sub

    Public Sub MarkAllInTextDocument(ByVal tdX As EnvDTE.TextDocument)

        If tdX Is Nothing Then Exit Sub

        If Not m_oBmkCOM Is Nothing Then
            m_oBmkCOM.MarkAllInTextDocument(tdX)
        End If
    End Sub

    Public Function IsVisible() As Boolean

        If Not m_wndBmk Is Nothing Then
            IsVisible = m_wndBmk.Visible
        Else
            IsVisible = False
        End If
    End Function

    ''' <summary>
    ''' The ByRef arguments are passed straight on to ShowPopup, with the hit-test value converted
    ''' to Integer. Button visibility is set for "FindBookmarks" first, so the shared menu matches
    ''' this pane. Exceptions are reported and not passed back to the raising browser.
    ''' </summary>
    Private Sub oBmkCOM_FindMenuPopupAsked(ByRef iHitTest As GridEX20.jgexHitTestConstants, ByRef Docked As Boolean, ByRef GroupByBoxVisible As Boolean, ByRef RowCount As Integer, ByRef IsRowSelected As Boolean, ByRef CanRefresh As Boolean, ByRef HitExtraInfo As String) Handles m_oBmkCOM.FindMenuPopupAsked

        Try
            SyvoRix.CodeSMART2008_2K5.Globals.ResultPanes.SetNewButtonsVisibility(Me.m_dteMain, Me.m_addinMain, "FindBookmarks")
            SyvoRix.CodeSMART2008_2K5.Globals.ResultPanes.ShowPopup(Me.m_dteMain, Me.m_addinMain, CType(iHitTest, Integer), Docked, GroupByBoxVisible, RowCount, IsRowSelected, CanRefresh, HitExtraInfo)

        Catch exX As Exception
            SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while opening the 'Result Pane' popup menu.", exX)

        End Try
    End Sub

    ''' <summary>
    ''' Returns True for every name listed, including Refresh, which only shows a warning. Any other
    ''' name returns False so the caller can route it elsewhere.
    ''' </summary>
    Public Function HandleCommand(ByVal CmdName As String) As Boolean

        Select Case CmdName
            Case "FindBookmarks"            ' --- Find Bookmarks
                m_oBmkCOM.ExecuteCommand(EBmkCommands.NewSearch)

            Case "ResultPane_BrowseInCode"  ' --- BrowseInCode
                m_oBmkCOM.ExecuteCommand(EBmkCommands.BrowseInCode)

            Case "ResultPane_Clear"         '     Clear
                m_oBmkCOM.ExecuteCommand(EBmkCommands.Clear)

            Case "ResultPane_GroupBy"       '     Group By this field
                m_oBmkCOM.ExecuteCommand(EBmkCommands.GroupBy)

            Case "ResultPane_GrouByBox"     '     Show Group By box
                m_oBmkCOM.ExecuteCommand(EBmkCommands.GroupByBox)

            Case "ResultPane_GroupByField"  '     Group by this field / Remove this group
                Dim iCmd As Integer
                Dim sGroupByFieldTag As String

                ' The tag's first character, in either case, chooses the action: "C" groups and
                ' anything else removes the group. The remaining characters are converted with
                ' CInt, so "C3" gives 103 and "R2" gives 202; a non-numeric remainder throws here.
                sGroupByFieldTag = SyvoRix.CodeSMART2008_2K5.Globals.ResultPanes.GroupByFieldTag
                If (sGroupByFieldTag.ToUpper.StartsWith("C")) Then
                    iCmd = CInt(EBmkCommands.GroupByThisField)
                Else
                    iCmd = CInt(EBmkCommands.RemoveGroup)
                End If
                iCmd = iCmd + CInt(sGroupByFieldTag.Substring(1))
                m_oBmkCOM.ExecuteCommand(iCmd)

            Case "ResultPane_Hide"          '     Hide
                m_oBmkCOM.ExecuteCommand(EBmkCommands.Hide)

            Case "ResultPane_LoadFile"      '     Load Results
                m_oBmkCOM.ExecuteCommand(EBmkCommands.LoadFile)

            Case "ResultPane_Print"         '     Print
                m_oBmkCOM.ExecuteCommand(EBmkCommands.PrintPreview)

            Case "ResultPane_Refresh"       '     Refresh
                ' This command never reaches the browser; it only shows a warning.
                Dim oSupp As New CyvaTor.CSuppGlobal
                Dim S As String = "The 'Refresh' function is not available in the evaluation version. " & _
                                               "Please re-execute the operation manually."
                oSupp.ShowWarning(S)

            Case "ResultPane_SaveFile"      '     Save Results
                m_oBmkCOM.ExecuteCommand(EBmkCommands.SaveFile)

            Case "ResultPane_ShowFields"    '     Show/Hide columns
                m_oBmkCOM.ExecuteCommand(EBmkCommands.ShowFileds)

            Case "ResultPane_SortBy"        '     SortBy
                m_oBmkCOM.ExecuteCommand(EBmkCommands.Sort)

            Case Else
                Return False
        End Select

        Return True
    End Function

    ''' <summary>
    ''' The setter swaps only the handle that this class uses; the browser is not told about the new
    ''' window.
    ''' </summary>
    Public Property Window() As EnvDTE.Window
        Get
            Window = m_wndBmk
        End Get
        Set(ByVal Value As EnvDTE.Window)
            m_wndBmk = Value
        End Set
    End Property

#End Region

#Region "Events To Bubble Up"

    ''' <summary>
    ''' Raised whenever the browser raises its own SelectInCode, with the line passed on unchanged.
    ''' </summary>
    Event SelectInCode(ByVal Line As Integer)

#End Region

#Region "COM Event Handlers"

    Private Sub m_oBmkCOM_SelectInCode(ByVal Line As Integer) Handles m_oBmkCOM.SelectInCode
        RaiseEvent SelectInCode(Line)
    End Sub

#End Region

End Class
