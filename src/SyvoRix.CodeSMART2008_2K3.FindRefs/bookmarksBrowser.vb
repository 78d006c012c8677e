' Wraps a single DalroTo.CBrowser component and its IDE tool window, creating both lazily and
' forwarding search, display and grid commands to the component. The constructor only stores the
' IDE, add-in, two settings objects and the DAO workspace; CreateWindow later hands all of them to
' CBrowser.Init and takes the window it returns. ShowResults, ShowLastUsedPane and FindBookmarks
' each create the component on first use and then act only if creation succeeded, so a failed
' creation leaves m_oBmkCOM as Nothing and a later call tries again. HandleCommand maps command
' names to numeric codes passed to ExecuteCommand, and the component's popup event is routed to
' the shared result-pane menu.
Option Strict On
Option Explicit On 

Imports ENV = SyvoRix.CodeSMART2008_2K3.Globals ' ENV = Environment
Imports CST = EnvDTE.vsCommandStatus ' CST = Command Status
Imports GRD = GridEX20 ' GRD = Grid

Public Class BookmarksBrowser

#Region " Private - Consts "

    ''' <summary>
    ''' Numeric codes passed to CBrowser.ExecuteCommand; the component acts on these values, so
    ''' changing a value changes which action runs.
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

        ''' <summary>
        ''' These are base values, not full codes: HandleCommand adds a field index to them, so
        ''' GroupByThisField covers 100 upward and RemoveGroup covers 200 upward, while every other
        ''' member stays below 100.
        ''' </summary>
        GroupByThisField = 100
        RemoveGroup = 200
        GroupByBox = 9

        ShowFileds = 10

        GroupBy = 11
        Sort = 12

        Hide = 13
    End Enum

    Private Const S_BMK_REG_KEY As String = "BookmarksBrowser"

#End Region
#Region " Private - Vars "

    ''' <summary>
    ''' Tool window obtained from the component; it stays Nothing until CreateWindow gets one, and
    ''' every window member checks it before use.
    ''' </summary>
    Private m_wndBmk As EnvDTE.Window = Nothing
    ''' <summary>
    ''' WithEvents lets oBmkCOM_FindMenuPopupAsked receive this component's popup event. Throughout
    ''' the class, Nothing here signals that the browser has not been created, or that it was shut
    ''' down.
    ''' </summary>
    Private WithEvents m_oBmkCOM As DalroTo.CBrowser = Nothing

    Private m_dteMain As EnvDTE.DTE
    Private m_addinMain As EnvDTE.AddIn
    Private m_oAppSettings_HKCU As SolvaRen.CAppSettings
    Private m_oAppSettings_HKLM As SolvaRen.CAppSettings
    Private m_oWorkspace As DAO.Workspace

#End Region
#Region " Public - Sub New "

    ''' <summary>
    ''' Stores the references only; nothing is created until a method calls CreateWindow.
    ''' </summary>
    Public Sub New(ByVal DteObject As EnvDTE.DTE, _
                   ByVal AddinObject As EnvDTE.AddIn, _
                   ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, _
                   ByVal AppSettingsObject_HKLM As SolvaRen.CAppSettings, _
                   ByVal WorkspaceObject As DAO.Workspace)

        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oWorkspace = WorkspaceObject
    End Sub

#End Region
#Region " Public - CreateWindow "

    Private Sub CreateCommandbars()

    End Sub

    ''' <summary>
    ''' Builds the component and its window, passing EmptyGrid straight to Init. Command bar face
    ''' copying runs before the Try block, so its failures are not caught here.
    ''' </summary>
    Public Sub CreateWindow(Optional ByVal EmptyGrid As Boolean = False)

        CreateCommandbars()
        ENV.CbrButtonInitializer.CommandbarFaceCopierEngine_Process()

        Try
            m_oBmkCOM = New DalroTo.CBrowser

            m_oBmkCOM.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oWorkspace, EmptyGrid)

            m_wndBmk = m_oBmkCOM.WindowObject()

            ' The tab picture is set in its own Try so that a failure there is reported without
            ' discarding the component already created.
            If Not m_wndBmk Is Nothing Then
                Try
                    ENV.CbrButtonInitializer.SetWindowTabPicture(m_wndBmk, ENV.EResImage.eciFindBookmarks)
                Catch ex As Exception
                    ENV.Utils.ExceptionMessage("Exception while setting the 'Find Bookmarks' tab image.", ex)
                End Try
            End If

        Catch ex As Exception
            ' Resetting to Nothing makes callers that test m_oBmkCOM skip their work and try
            ' creation again on their next call.
            m_oBmkCOM = Nothing
            ENV.Utils.ExceptionMessage("Exception while creating the 'Find Bookmarks' objects.", ex)
        End Try
    End Sub

#End Region
#Region " Public - CloseWindows / ResetCaptions "

    ''' <summary>
    ''' Closes with save-changes set to yes, then also hides the window; m_wndBmk is kept, so
    ''' IsVisible and the other window members still reach it.
    ''' </summary>
    Public Sub CloseWindows()

        If Not m_wndBmk Is Nothing Then
            m_wndBmk.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes)
            m_wndBmk.Visible = False
        End If
    End Sub

    Public Sub Clear()

        If Not (m_oBmkCOM Is Nothing) Then
            m_oBmkCOM.ExecuteCommand(EBmkCommands.Clear)
        End If
    End Sub


    Public Sub ResetCaptions()

        If Not m_wndBmk Is Nothing Then
            m_wndBmk.Caption = "Find Bookmarks - by CodeSMART"
        End If
    End Sub

#End Region
#Region " ShowResults "

    ''' <summary>
    ''' Creates on demand. The second test is needed because CreateWindow swallows its exceptions
    ''' and may leave m_oBmkCOM as Nothing.
    ''' </summary>
    Public Sub ShowResults(Optional ByVal EmptyGrid As Boolean = False)

        If m_oBmkCOM Is Nothing Then
            CreateWindow(EmptyGrid)
        End If

        If Not m_oBmkCOM Is Nothing Then
            m_oBmkCOM.ShowResults()
        End If
    End Sub

#End Region
#Region " Public - Properties AutoHides "

    ''' <summary>
    ''' Passes through to the tool window. With no window, the setter does nothing and the getter
    ''' returns the Boolean default, False.
    ''' </summary>
    Public Property AutoHides() As Boolean
        Get
            If Not m_wndBmk Is Nothing Then
                Return m_wndBmk.AutoHides
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Not m_wndBmk Is Nothing Then
                m_wndBmk.AutoHides = Value
            End If
        End Set
    End Property

#End Region
#Region " Public - ShowLastUsedPane "

    ''' <summary>
    ''' Same lazy creation as ShowResults, but always with a non-empty grid; ShowResults then finds
    ''' the component already present and only displays it.
    ''' </summary>
    Public Sub ShowLastUsedPane()

        If (m_oBmkCOM Is Nothing) Then
            CreateWindow(False)
        End If

        If Not (m_oBmkCOM Is Nothing) Then
            ShowResults()
        End If
    End Sub

#End Region
#Region " Public - Shutdown "

    Public Sub Shutdown()

        If Not (m_oBmkCOM Is Nothing) Then
            m_oBmkCOM.Shutdown()
            m_oBmkCOM = Nothing
        End If

    End Sub

#End Region
#Region " Trace - FindBookmarks "

    ''' <summary>
    ''' Returns early when no project is open, so no window is created in that case.
    ''' </summary>
    Public Sub FindBookmarks()

        If Not ENV.Utils.IsProjectOpen(m_dteMain, False) Then
            Exit Sub
        End If

        If (m_oBmkCOM Is Nothing) Then
            CreateWindow(False)
        End If

        If Not (m_oBmkCOM Is Nothing) Then
            m_oBmkCOM.FindBookmarks()
        End If
    End Sub

#End Region
#Region " Mark items "

    ''' <summary>
    ''' True only while a component exists; Shutdown and a failed CreateWindow both make this False.
    ''' </summary>
    Public Function IsCreated() As Boolean
        Return (Not m_oBmkCOM Is Nothing)
    End Function

    Public Sub MarkAllInActiveTextDocument()

        If (m_oBmkCOM Is Nothing) Then Exit Sub

    End Sub

    Public Sub MarkAllInTextDocument(ByVal tdX As EnvDTE.TextDocument)

        If (m_oBmkCOM Is Nothing) Then Exit Sub

    End Sub

#End Region
#Region " IsVisible "

    Public Function IsVisible() As Boolean

        If Not m_wndBmk Is Nothing Then
            Return m_wndBmk.Visible
        Else
            Return False
        End If
    End Function

#End Region
#Region " Event Handlers - Results Grid - Popup "

    ''' <summary>
    ''' Receives the grid's hit-test and state values from the component and forwards them unchanged
    ''' to the shared result-pane popup, after setting button visibility for the "FindBookmarks"
    ''' pane. Errors are shown as a message instead of propagating back into the component.
    ''' </summary>
    Private Sub oBmkCOM_FindMenuPopupAsked( _
                        ByRef iHitTest As GridEX20.jgexHitTestConstants, _
                        ByRef Docked As Boolean, _
                        ByRef GroupByBoxVisible As Boolean, _
                        ByRef RowCount As Integer, _
                        ByRef IsRowSelected As Boolean, _
                        ByRef CanRefresh As Boolean, _
                        ByRef HitExtraInfo As String) Handles m_oBmkCOM.FindMenuPopupAsked

        Try
            ENV.ResultPanes.SetNewButtonsVisibility(m_dteMain, m_addinMain, "FindBookmarks")
            ENV.ResultPanes.ShowPopup(m_dteMain, m_addinMain, iHitTest, Docked, _
                                      GroupByBoxVisible, RowCount, IsRowSelected, _
                                      CanRefresh, HitExtraInfo)
        Catch ex As Exception
            ENV.Utils.ExceptionMessage("Exception while opening the 'Result Pane' popup menu.", ex)
        End Try
    End Sub

#End Region
#Region " Public - HandleCommand "

    ''' <summary>
    ''' Returns True for every recognised name, including Refresh, which only shows a warning.
    ''' Returns False for any other name so the caller can try elsewhere. Recognised names call
    ''' m_oBmkCOM directly, so the component must already exist.
    ''' </summary>
    Public Function HandleCommand(ByVal CmdName As String) As Boolean

        Dim _iCommand As Integer
        Dim sGroupByFieldTag As String
        Dim _oGlobal As SolvaRen.CSuppGlobal
        Dim _sMsg As String

        Select Case CmdName

            Case "FindBookmarks"
                m_oBmkCOM.ExecuteCommand(EBmkCommands.NewSearch)

            Case "ResultPane_BrowseInCode"
                m_oBmkCOM.ExecuteCommand(EBmkCommands.BrowseInCode)

            Case "ResultPane_Clear"
                m_oBmkCOM.ExecuteCommand(EBmkCommands.Clear)

            Case "ResultPane_GroupBy"
                m_oBmkCOM.ExecuteCommand(EBmkCommands.GroupBy)

            Case "ResultPane_GrouByBox"
                m_oBmkCOM.ExecuteCommand(EBmkCommands.GroupByBox)

            ' The tag's first letter picks the base and the rest is the field number. For example,
            ' "C3" gives 100 + 3 = 103 (group by field 3), while "R2", or any tag not starting
            ' with c or C, gives 200 + 2 = 202 (remove grouping).
            Case "ResultPane_GroupByField"

                sGroupByFieldTag = ENV.ResultPanes.GroupByFieldTag

                If sGroupByFieldTag.ToUpper().StartsWith("C") Then
                    _iCommand = EBmkCommands.GroupByThisField
                Else
                    _iCommand = EBmkCommands.RemoveGroup
                End If
                ' CInt throws if the text after the first character is not numeric.
                _iCommand += CInt(sGroupByFieldTag.Substring(1))

                m_oBmkCOM.ExecuteCommand(_iCommand)

            Case "ResultPane_Hide"
                m_oBmkCOM.ExecuteCommand(EBmkCommands.Hide)

            Case "ResultPane_LoadFile"
                m_oBmkCOM.ExecuteCommand(EBmkCommands.LoadFile)

            Case "ResultPane_Print"
                m_oBmkCOM.ExecuteCommand(EBmkCommands.PrintPreview)

            Case "ResultPane_Refresh"
                ' This does not apply to the evaluation version
                _oGlobal = New SolvaRen.CSuppGlobal
                _sMsg = "The 'Refresh' function is not available in the " & _
                        "evaluation version. Please re-execute the operation manually."
                _oGlobal.ShowWarning(_sMsg)

            Case "ResultPane_SaveFile"
                m_oBmkCOM.ExecuteCommand(EBmkCommands.SaveFile)

            Case "ResultPane_ShowFields"
                m_oBmkCOM.ExecuteCommand(EBmkCommands.ShowFileds)

            Case "ResultPane_SortBy"
                m_oBmkCOM.ExecuteCommand(EBmkCommands.Sort)

            Case Else
                Return False

        End Select

        Return True ' Handled
    End Function

#End Region
#Region " Public - Window "

    ''' <summary>
    ''' Setting this replaces only the stored window; the component is not told, and the window
    ''' members act on whatever window is stored.
    ''' </summary>
    Public Property Window() As EnvDTE.Window
        Get
            Return m_wndBmk
        End Get
        Set(ByVal Value As EnvDTE.Window)
            m_wndBmk = Value
        End Set
    End Property

#End Region

End Class
