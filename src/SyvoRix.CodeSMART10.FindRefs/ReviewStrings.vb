Imports SyvoRix.CodeSMART10.MarkerServer
Imports SyvoRix.CodeSMART10.Globals

''' <summary>
''' CodeSMART 10's Strings Review: wraps the review strings COM object (PelveRix.CRevStr) and its
''' tool window, as CrossReferences wraps the references browser. The 2K5 edition's copy is 083's.
''' </summary>
Public Class ReviewStrings
    ''' <summary>
    ''' Marker engine created once in the constructor for the review-strings marker type and passed
    ''' to every CRevStr that CreateWindow builds, so it outlives Shutdown and any later re-creation
    ''' of the COM object.
    ''' </summary>
    Private markerServer As Engine

    ''' <summary>
    ''' Command name that HandleCommand treats as "start a new search", and the key handed to
    ''' ResultPanes.SetNewButtonsVisibility when the popup menu opens.
    ''' </summary>
    Private Const S_REVSTR_REG_KEY As String = "ReviewStrings"

    ''' <summary>
    ''' Codes passed to CRevStr.ExecuteCommand; only the numeric value matters, not the declaration
    ''' order.
    ''' </summary>
    Private Enum ERevStrCommands
        BrowseInCode = 1
        NewSearch = 3
        Refresh = 4
        Clear = 5
        LoadFile = 6
        SaveFile = 7
        PrintPreview = 8
        ''' <summary>
        ''' GroupByThisField and RemoveGroup are bases to which a field number is added in
        ''' HandleCommand, e.g. field 3 gives 103 to group and 203 to remove the group.
        ''' </summary>
        GroupByThisField = 100
        RemoveGroup = 200
        GroupByBox = 9
        ShowFileds = 10
        GroupBy = 11
        Sort = 12
        Hide = 13
    End Enum

    ''' <summary>
    ''' Nothing until a CreateWindow call gets a window from the COM object; the Window setter can
    ''' also replace it, and Shutdown does not clear it.
    ''' </summary>
    Private m_wndRevStr As EnvDTE.Window = Nothing
    Private m_dteMain As EnvDTE80.DTE2
    Private m_addinMain As EnvDTE.AddIn
    Private m_oAppSettings_HKCU As DraraRen.CAppSettings
    Private m_oAppSettings_HKLM As DraraRen.CAppSettings
    Private m_oWorkspace As DAO.Workspace

    ''' <summary>
    ''' Declared WithEvents so FindMenuPopupAsked and SelectInCode are handled below; setting it to
    ''' Nothing detaches those handlers from the old object.
    ''' </summary>
    Private WithEvents m_oRevStrCOM As PelveRix.CRevStr = Nothing

    Public Sub New(ByVal DteObject As EnvDTE80.DTE2, ByVal AddinObject As EnvDTE.AddIn, _
                   ByVal AppSettingsObject_HKCU As DraraRen.CAppSettings, ByVal AppSettingsObject_HKLM As DraraRen.CAppSettings, _
                   ByVal WorkspaceObject As DAO.Workspace)
        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oWorkspace = WorkspaceObject

        ' Only the marker engine is built here; the COM object and its window are created lazily
        ' by CreateWindow.
        markerServer = New Engine
        markerServer.Init(DteObject, CsMarkerType.CsMarkerTypeReviewStrings)
    End Sub

    ''' <summary>
    ''' Returns True for every listed command name and False only for unknown names. Only the
    ''' S_REVSTR_REG_KEY case creates the COM object; the ResultPane_ cases call m_oRevStrCOM as it
    ''' stands.
    ''' </summary>
    Public Function HandleCommand(ByVal CmdName As String) As Boolean
        Select Case CmdName
            Case S_REVSTR_REG_KEY
                If m_oRevStrCOM Is Nothing Then CreateWindow()
                ' If CreateWindow failed, m_oRevStrCOM is still Nothing and the search is skipped,
                ' yet the function still returns True.
                If m_oRevStrCOM IsNot Nothing Then
                    m_oRevStrCOM.ExecuteCommand(ERevStrCommands.NewSearch)
                End If
            Case "ResultPane_BrowseInCode"
                m_oRevStrCOM.ExecuteCommand(ERevStrCommands.BrowseInCode)
            Case "ResultPane_Clear"
                m_oRevStrCOM.ExecuteCommand(ERevStrCommands.Clear)
            Case "ResultPane_GroupBy"
                m_oRevStrCOM.ExecuteCommand(ERevStrCommands.GroupBy)
            Case "ResultPane_GrouByBox"
                m_oRevStrCOM.ExecuteCommand(ERevStrCommands.GroupByBox)
            Case "ResultPane_GroupByField"
                Dim sGrpTag As String = ResultPanes.GroupByFieldTag
                ' The tag's first letter picks the base, case-insensitively: "C" or "c" selects
                ' GroupByThisField and any other letter selects RemoveGroup.
                Dim iCommand As Integer = If(sGrpTag.ToUpper.StartsWith("C"), ERevStrCommands.GroupByThisField, ERevStrCommands.RemoveGroup)
                ' The rest of the tag is the field number, so "C3" gives 100 + 3 = 103 and "R12"
                ' gives 200 + 12 = 212; a non-numeric remainder makes CType throw out of
                ' HandleCommand.
                iCommand = iCommand + CType(sGrpTag.Substring(1), Integer)
                m_oRevStrCOM.ExecuteCommand(iCommand)
            Case "ResultPane_Hide"
                m_oRevStrCOM.ExecuteCommand(ERevStrCommands.Hide)
            Case "ResultPane_LoadFile"
                m_oRevStrCOM.ExecuteCommand(ERevStrCommands.LoadFile)
            Case "ResultPane_Print"
                m_oRevStrCOM.ExecuteCommand(ERevStrCommands.PrintPreview)
            Case "ResultPane_Refresh"
                m_oRevStrCOM.ExecuteCommand(ERevStrCommands.Refresh)
            Case "ResultPane_SaveFile"
                m_oRevStrCOM.ExecuteCommand(ERevStrCommands.SaveFile)
            Case "ResultPane_ShowFields"
                m_oRevStrCOM.ExecuteCommand(ERevStrCommands.ShowFileds)
            Case "ResultPane_SortBy"
                m_oRevStrCOM.ExecuteCommand(ERevStrCommands.Sort)
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' The COM object gets the stored IDE, settings and workspace objects plus EmptyGrid and the
    ''' marker engine, then supplies its tool window. A tab-image failure is reported but leaves the
    ''' object in place; any other failure resets m_oRevStrCOM to Nothing, which the IsNot Nothing
    ''' checks elsewhere rely on.
    ''' </summary>
    Public Sub CreateWindow(Optional ByVal EmptyGrid As Boolean = False)
        Try
            m_oRevStrCOM = New PelveRix.CRevStr
            m_oRevStrCOM.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oWorkspace, EmptyGrid, markerServer)
            m_wndRevStr = m_oRevStrCOM.WindowObject()
            If m_wndRevStr IsNot Nothing Then
                Try
                    m_wndRevStr.SetTabPicture(CommandbarGlobals.GetResourceBitmap(EResImage.eciReviewStrings, m_dteMain))
                Catch ex As Exception
                    Utils.ExceptionMessage("Exception while setting the 'Strings Review' tab image.", ex)
                End Try
            End If
        Catch ex As Exception
            m_oRevStrCOM = Nothing
            Utils.ExceptionMessage("Exception while creating the 'Strings Review' objects.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Calls the COM object without a check, so it expects IsCreated to be True.
    ''' </summary>
    Public Sub UpdateVisuals()
        m_oRevStrCOM.UpdateVisuals()
    End Sub

    Public Sub Clear()
        If m_oRevStrCOM IsNot Nothing Then m_oRevStrCOM.ExecuteCommand(ERevStrCommands.Clear)
    End Sub

    ''' <summary>
    ''' Only the window is closed and hidden; m_oRevStrCOM and m_wndRevStr are kept, so IsCreated
    ''' stays True afterwards.
    ''' </summary>
    Public Sub CloseWindows()
        If m_wndRevStr IsNot Nothing Then
            m_wndRevStr.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes)
            m_wndRevStr.Visible = False
        End If
    End Sub

    Public Sub ResetCaptions()
        If m_wndRevStr IsNot Nothing Then m_wndRevStr.Caption = "Strings Review"
    End Sub

    ''' <summary>
    ''' EmptyGrid takes effect only when the object is created here; an existing object ignores it.
    ''' </summary>
    Public Sub ShowResults(Optional ByVal EmptyGrid As Boolean = False)
        If m_oRevStrCOM Is Nothing Then CreateWindow(EmptyGrid)
        If m_oRevStrCOM IsNot Nothing Then m_oRevStrCOM.ShowResults()
    End Sub

    Public Property AutoHides() As Boolean
        Get
            ' Reports False while no window exists, and the setter below does nothing in that
            ' case.
            If m_wndRevStr IsNot Nothing Then Return m_wndRevStr.AutoHides
            Return False
        End Get
        Set(ByVal value As Boolean)
            If m_wndRevStr IsNot Nothing Then m_wndRevStr.AutoHides = value
        End Set
    End Property

    Public Sub ResetHighlightSettings(ByVal bMarkersReviewStrings As Boolean)
        If m_oRevStrCOM IsNot Nothing Then m_oRevStrCOM.ResetHighlightSettings(bMarkersReviewStrings)
    End Sub

    Public Sub ClearMarkers(ByVal tdX As EnvDTE.TextDocument)
        ' A Nothing document returns early, before the COM object is consulted.
        If tdX Is Nothing Then Exit Sub
        If m_oRevStrCOM IsNot Nothing Then m_oRevStrCOM.ClearMarkers(tdX)
    End Sub

    Public Sub MarkAllInActiveTextDocument()
        If m_oRevStrCOM IsNot Nothing Then m_oRevStrCOM.MarkAllInActiveTextDocument()
    End Sub

    ''' <summary>
    ''' After this, HandleCommand, ShowResults or BrowseStringConsts creates a fresh COM object on
    ''' their next call.
    ''' </summary>
    Public Sub Shutdown()
        If m_oRevStrCOM IsNot Nothing Then
            m_oRevStrCOM.Shutdown()
            m_oRevStrCOM = Nothing
        End If
    End Sub

    Public Sub BrowseStringConsts()
        ' Returns silently, creating nothing, when Utils.IsProjectOpen reports no open project.
        If Not Utils.IsProjectOpen(m_dteMain, False) Then Exit Sub
        If m_oRevStrCOM Is Nothing Then CreateWindow()
        If m_oRevStrCOM IsNot Nothing Then m_oRevStrCOM.BrowseStrings()
    End Sub

    ''' <summary>
    ''' True from a successful CreateWindow until Shutdown; closing the window does not change it.
    ''' </summary>
    Public Function IsCreated() As Boolean
        Return m_oRevStrCOM IsNot Nothing
    End Function

    Public Function IsVisible() As Boolean
        If m_wndRevStr IsNot Nothing Then Return m_wndRevStr.Visible
        Return False
    End Function

    ''' <summary>
    ''' Raised by the COM object when its grid wants a context menu. This pane's button visibility
    ''' is set first, then the grid state is forwarded to ResultPanes.ShowPopup with the hit-test
    ''' value as an Integer. Exceptions are reported here instead of being passed back into the COM
    ''' event.
    ''' </summary>
    Private Sub m_oRevStrCOM_FindMenuPopupAsked(ByRef iHitTest As GridEX20.jgexHitTestConstants, ByRef Docked As Boolean, ByRef GroupByBoxVisible As Boolean, ByRef RowCount As Integer, ByRef IsRowSelected As Boolean, ByRef CanRefresh As Boolean, ByRef HitExtraInfo As String) Handles m_oRevStrCOM.FindMenuPopupAsked
        Try
            ResultPanes.SetNewButtonsVisibility(m_dteMain, m_addinMain, S_REVSTR_REG_KEY)
            ResultPanes.ShowPopup(m_dteMain, m_addinMain, CInt(iHitTest), Docked, GroupByBoxVisible, RowCount, IsRowSelected, CanRefresh, HitExtraInfo)
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while opening the 'Result Pane' popup menu.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The setter swaps the window that CloseWindows, ResetCaptions, AutoHides and IsVisible act on
    ''' without touching the COM object.
    ''' </summary>
    Public Property Window() As EnvDTE.Window
        Get
            Return m_wndRevStr
        End Get
        Set(ByVal value As EnvDTE.Window)
            m_wndRevStr = value
        End Set
    End Property

    Public Event SelectInCode(ByVal Line As Integer)

    ''' <summary>
    ''' Relays the COM object's line number unchanged to this class's own subscribers.
    ''' </summary>
    Private Sub m_oRevStrCOM_SelectInCode(ByVal Line As Integer) Handles m_oRevStrCOM.SelectInCode
        RaiseEvent SelectInCode(Line)
    End Sub
End Class
