' Wraps one RenviMex.CExtFind object that drives two result panes for Extended Find and Replace
' inside the DTE host, and creates it lazily. The constructor only stores the host, add-in,
' settings and workspace objects, starts a window-activation handler and reads the remembered
' pane. ShowResults, ShowLastUsedPane, FindLocally and ShowFindDialog call CreateWindows when the
' object is still Nothing and then forward to it. Focus changes update the last active pane, both
' in a shared field and in the HKCU setting "P2". HandleCommand turns command-bar names into the
' numeric commands that CExtFind executes.
Option Explicit On
Option Strict On

Imports EnvDTE
Imports RenviMex
Imports SolvaRen
Imports SyvoRix.CodeSMART2008_2K3.Globals

Public Class ExtendedFind


    'VARIABLES
    Private m_wndFind1 As Window = Nothing
    Private m_wndFind2 As Window = Nothing
    ''' <summary>
    ''' Declared WithEvents so that FindMenuPopupAsked reaches the handler below. It stays Nothing
    ''' until Init succeeds in CreateWindows, and both IsCreated and the lazy-creation checks test
    ''' it.
    ''' </summary>
    Private WithEvents m_oExtFindCOM As RenviMex.CExtFind = Nothing

    Private m_dteMain As DTE
    Private m_addinMain As AddIn
    Private m_oAppSettings_HKCU As CAppSettings
    Private m_oAppSettings_HKLM As CAppSettings
    Private m_oWorkspace As DAO.Workspace
    ''' <summary>
    ''' Created in the constructor; its WindowActivated event keeps m_LastActivePaneWindow and the
    ''' "P2" setting current.
    ''' </summary>
    Private WithEvents m_wndEvents As GalbeVex2K3.CWindowHandler
    Private Const S_FIND_REG_KEY As String = "ExtendedFindReplace"
    ''' <summary>
    ''' Shared across all instances and always set to 1 or 2. FindLocally and ColorSettingChanged
    ''' read it to choose a pane.
    ''' </summary>
    Private Shared m_LastActivePaneWindow As Short

    ''' <summary>
    ''' WindowActivated compares these with Window.ObjectKind, ignoring case, to tell the two panes
    ''' apart.
    ''' </summary>
    Public Const S_WND_ONE_GUID As String = "{CA3189F4-5C3A-4693-9FCF-28964ED5D319}"
    Public Const S_WND_TWO_GUID As String = "{18E19D90-C4C5-420f-B974-C063573883F9}"

    Private Declare Ansi Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByRef lpOutputString As String)

    'ENUMS
    Private Enum EExtFindCommands
        ' ALL COMMANDS ARE TAKEN FROM EXTFIND OBJECTS MODULE
        BrowseInCode = &H1
        NewSearch = &H3
        Refresh = &H4
        Clear = &H5
        LoadFile = &H6
        SaveFile = &H7
        PrintPreview = &H8
        ''' <summary>
        ''' GroupByThisField and RemoveGroup are base values; HandleCommand adds a field number to
        ''' them rather than sending them as they are.
        ''' </summary>
        GroupByThisField = 100
        RemoveGroup = 200
        GroupByBox = &H9
        ShowFileds = &HA
        GroupBy = &HB
        Sort = &HC
        Hide = &HD
        OpenAll = &HE
    End Enum

    ''' <summary>
    ''' Stores references only; CExtFind itself is not built until CreateWindows runs.
    ''' </summary>
    Public Sub New(ByVal DteObject As DTE, ByVal AddinObject As AddIn, ByVal AppSettingsObject_HKCU As CAppSettings, ByVal AppSettingsObject_HKLM As CAppSettings, ByVal WorkspaceObject As DAO.Workspace)
        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oWorkspace = WorkspaceObject

        m_wndEvents = New GalbeVex2K3.CWindowHandler
        m_wndEvents.Init(m_dteMain)

        ' Setting "P2" defaults to 1. Any stored value other than 2 selects pane 1.
        If CInt(m_oAppSettings_HKCU.GetSetting(S_FIND_REG_KEY, "P2", 1)) = 2 Then
            m_LastActivePaneWindow = 2
        Else
            m_LastActivePaneWindow = 1
        End If
    End Sub

    Public Sub MarkAllInActiveTextDocument()
        If m_oExtFindCOM Is Nothing Then Exit Sub
    End Sub

    Public Sub MarkAllInTextDocument(ByVal tdX As TextDocument)
        If m_oExtFindCOM Is Nothing Then Exit Sub
    End Sub

    Private Sub CreateCommandbars()
    End Sub

    Public Sub CreateWindows(Optional ByVal EmptyGrid As Boolean = False)
        'CREATE COMMANDBARS
        CreateCommandbars()

        ' Command bars and button faces are prepared before the find object, so that tab pictures
        ' can be applied to its windows afterwards.
        CbrButtonInitializer.CommandbarFaceCopierEngine_Process()

        'CREATE EXTFIND
        Try
            ' The object is assigned only after Init succeeds. If Init throws, m_oExtFindCOM
            ' stays Nothing, IsCreated returns False, and later calls retry creation.
            Dim oExtFind As New RenviMex.CExtFind
            oExtFind.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oWorkspace, EmptyGrid)
            m_oExtFindCOM = oExtFind

            'WORK OUR WINDOWS
            m_wndFind1 = Me.m_oExtFindCOM.WindowObject(1)
            If m_wndFind1 IsNot Nothing Then
                Try
                    CbrButtonInitializer.SetWindowTabPicture(m_wndFind1, EResImage.eciExtendedFind1)
                Catch ex As Exception
                    Utils.ExceptionMessage("Exception while setting the 'Extended Find and Replace 1' tab image.", ex)
                End Try
            End If

            m_wndFind2 = Me.m_oExtFindCOM.WindowObject(2)
            If m_wndFind2 IsNot Nothing Then
                Try
                    CbrButtonInitializer.SetWindowTabPicture(m_wndFind2, EResImage.eciExtendedFind2)
                Catch ex As Exception
                    Utils.ExceptionMessage("Exception while setting the 'Extended Find and Replace 2' tab image.", ex)
                End Try
            End If
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while creating the 'Extended Find and Replace' objects.", ex)
        End Try
    End Sub

    Public Sub Clear()
        ' No Nothing check is made here, so the find object must already exist (IsCreated True)
        ' before this is called.
        m_oExtFindCOM.ExecuteCommand(CInt(EExtFindCommands.Clear), 1)
        m_oExtFindCOM.ExecuteCommand(CInt(EExtFindCommands.Clear), 2)
    End Sub

    Public Sub CloseWindows()
        If m_wndFind1 IsNot Nothing Then
            ' Windows are saved on close and then hidden. The fields keep their references, so
            ' Window1, Window2 and AutoHides still reach the closed windows.
            m_wndFind1.Close(vsSaveChanges.vsSaveChangesYes)
            m_wndFind1.Visible = False
        End If
        If m_wndFind2 IsNot Nothing Then
            m_wndFind2.Close(vsSaveChanges.vsSaveChangesYes)
            m_wndFind2.Visible = False
        End If
    End Sub

    Public Sub ResetCaptions()
        If m_wndFind1 IsNot Nothing Then
            m_wndFind1.Caption = "Find & Replace 1 - by CodeSMART"
        End If
        If m_wndFind2 IsNot Nothing Then
            m_wndFind2.Caption = "Find & Replace 2 - by CodeSMART"
        End If
    End Sub

    Public Sub ShowResults(ByVal WhichOne As Short, Optional ByVal EmptyGrid As Boolean = False)
        ' EmptyGrid only matters on the call that creates the object; once it exists, the argument
        ' is ignored.
        If m_oExtFindCOM Is Nothing Then CreateWindows(EmptyGrid)
        If m_oExtFindCOM IsNot Nothing Then
            m_oExtFindCOM.ShowResults(WhichOne)
        End If
    End Sub

    ''' <summary>
    ''' Default property. WhichOne 1 selects pane 1 and any other value selects pane 2. Get returns
    ''' False when the chosen window is Nothing, and Set then does nothing.
    ''' </summary>
    Default Public Property AutoHides(ByVal WhichOne As Short) As Boolean
        Get
            If WhichOne = 1 Then
                If m_wndFind1 IsNot Nothing Then Return m_wndFind1.AutoHides
            Else
                If m_wndFind2 IsNot Nothing Then Return m_wndFind2.AutoHides
            End If
        End Get
        Set(ByVal value As Boolean)
            If WhichOne = 1 Then
                If m_wndFind1 IsNot Nothing Then m_wndFind1.AutoHides = value
            Else
                If m_wndFind2 IsNot Nothing Then m_wndFind2.AutoHides = value
            End If
        End Set
    End Property

    Public Sub ShowLastUsedPane()
        If m_oExtFindCOM Is Nothing Then CreateWindows()

        If m_oExtFindCOM IsNot Nothing Then
            ' Reads the persisted setting rather than the shared field; WindowActivated keeps the
            ' two in step.
            If CInt(m_oAppSettings_HKCU.GetSetting(S_FIND_REG_KEY, "P2", 1)) = 2 Then
                ShowResults(2)
            Else
                ShowResults(1)
            End If
        End If
    End Sub

    Public Sub Shutdown()
        ' The window handler is released before the find object. Afterwards IsCreated returns
        ' False, and a later lazy call builds a new CExtFind.
        m_wndEvents.Shutdown()
        m_wndEvents = Nothing

        If m_oExtFindCOM IsNot Nothing Then
            m_oExtFindCOM.Shutdown()
            m_oExtFindCOM = Nothing
        End If
    End Sub

    Public Sub FindLocally()
        If m_oExtFindCOM Is Nothing Then CreateWindows()

        If m_oExtFindCOM IsNot Nothing Then
            ' Searches in whichever pane last received focus, or in the remembered pane if neither
            ' has been focused since construction.
            m_oExtFindCOM.SearchLocally(m_LastActivePaneWindow)
        End If
    End Sub

    Public Sub ShowFindDialog()
        If m_oExtFindCOM Is Nothing Then CreateWindows()

        If m_oExtFindCOM IsNot Nothing Then
            m_oExtFindCOM.ShowFindDialog(-1)
        End If
    End Sub

    Public Function IsCreated() As Boolean
        IsCreated = Not (m_oExtFindCOM Is Nothing)
    End Function

    ''' <summary>
    ''' Returns False for a value other than 1 or 2, and also when the chosen window is Nothing.
    ''' </summary>
    Public Function IsVisible(ByVal WhichOne As Short) As Boolean
        Select Case WhichOne
            Case 1
                If m_wndFind1 IsNot Nothing Then
                    IsVisible = m_wndFind1.Visible
                Else
                End If
            Case 2
                If m_wndFind2 IsNot Nothing Then
                    IsVisible = m_wndFind2.Visible
                Else
                End If
        End Select
    End Function

    Private Sub m_oExtFindCOM_FindMenuPopupAsked(ByRef iHitTest As GridEX20.jgexHitTestConstants, ByRef ActivePane As Short, ByRef Docked As Boolean, ByRef GroupByBoxVisible As Boolean, ByRef RowCount As Integer, ByRef IsRowSelected As Boolean, ByRef CanRefresh As Boolean, ByRef HitExtraInfo As String) Handles m_oExtFindCOM.FindMenuPopupAsked
        ' ActivePane 1 sets the button visibility for pane 1, and any other value sets it for pane
        ' 2. The shared popup is then shown with the grid state the event supplied.
        If ActivePane = 1 Then
            ResultPanes.SetNewButtonsVisibility(m_dteMain, m_addinMain, Control.FindAndReplace1.ToString)
        Else
            ResultPanes.SetNewButtonsVisibility(m_dteMain, m_addinMain, Control.FindAndReplace2.ToString)
        End If

        ResultPanes.ShowPopup(m_dteMain, m_addinMain, iHitTest, Docked, GroupByBoxVisible, RowCount, IsRowSelected, CanRefresh, HitExtraInfo)
    End Sub

    ''' <summary>
    ''' Returns True whenever CmdName matches a case, including Refresh, which only shows a warning,
    ''' and False for unknown names. Matched commands call m_oExtFindCOM directly, so the object
    ''' must already exist.
    ''' </summary>
    Public Function HandleCommand(ByVal CmdName As String, ByVal iPaneID As Short) As Boolean
        Select Case CmdName
            Case Control.FindAndReplace1.ToString(), Control.FindAndReplace2.ToString()
                m_oExtFindCOM.ExecuteCommand(CInt(EExtFindCommands.NewSearch), iPaneID)
            Case Control.ResultPane_BrowseInCode.ToString()
                m_oExtFindCOM.ExecuteCommand(CInt(EExtFindCommands.BrowseInCode), iPaneID)
            Case Control.ResultPane_Clear.ToString()
                m_oExtFindCOM.ExecuteCommand(CInt(EExtFindCommands.Clear), iPaneID)
            Case Control.ResultPane_GroupBy.ToString()
                m_oExtFindCOM.ExecuteCommand(CInt(EExtFindCommands.GroupBy), iPaneID)
            Case Control.ResultPane_GrouByBox.ToString()
                m_oExtFindCOM.ExecuteCommand(CInt(EExtFindCommands.GroupByBox), iPaneID)
            Case Control.ResultPane_GroupByField.ToString()
                ' The tag's first character picks the base and the remaining characters are parsed
                ' as an integer. For example, "C3" gives 100 + 3 = 103, and "R2" gives 200 + 2 =
                ' 202. CInt throws if the remainder is not numeric.
                Dim sGroupByFieldTag As String = ResultPanes.GroupByFieldTag
                Dim eCommand As Integer
                If sGroupByFieldTag.ToUpper().StartsWith("C") Then
                    eCommand = EExtFindCommands.GroupByThisField
                Else
                    eCommand = EExtFindCommands.RemoveGroup
                End If

                eCommand += CInt(sGroupByFieldTag.Substring(1))
                m_oExtFindCOM.ExecuteCommand(eCommand, iPaneID)
            Case Control.ResultPane_Hide.ToString()
                m_oExtFindCOM.ExecuteCommand(CInt(EExtFindCommands.Hide), iPaneID)
            Case Control.ResultPane_LoadFile.ToString()
                m_oExtFindCOM.ExecuteCommand(CInt(EExtFindCommands.LoadFile), iPaneID)
            Case Control.ResultPane_Print.ToString()
                m_oExtFindCOM.ExecuteCommand(CInt(EExtFindCommands.PrintPreview), iPaneID)
            Case Control.ResultPane_Refresh.ToString()
                ' Refresh is never forwarded to the find object; it only shows a warning.
                Dim ofrm As New CSuppGlobal
                ofrm.ShowWarning("The 'Refresh' function is not available in the evaluation version. Please re-execute the operation manually.")
            Case Control.ResultPane_SaveFile.ToString()
                m_oExtFindCOM.ExecuteCommand(CInt(EExtFindCommands.SaveFile), iPaneID)
            Case Control.ResultPane_ShowFields.ToString()
                m_oExtFindCOM.ExecuteCommand(CInt(EExtFindCommands.ShowFileds), iPaneID)
            Case Control.ResultPane_SortBy.ToString()
                m_oExtFindCOM.ExecuteCommand(CInt(EExtFindCommands.Sort), iPaneID)
            Case Control.ResultPane_OpenAll.ToString()
                m_oExtFindCOM.ExecuteCommand(CInt(EExtFindCommands.OpenAll), iPaneID)
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Setting this replaces the window used by CloseWindows, ResetCaptions, AutoHides and
    ''' IsVisible. The find object is not affected.
    ''' </summary>
    Public Property Window1() As Window
        Get
            Return m_wndFind1
        End Get
        Set(ByVal value As Window)
            m_wndFind1 = value
        End Set
    End Property

    Public Property Window2() As Window
        Get
            Return m_wndFind2
        End Get
        Set(ByVal value As Window)
            m_wndFind2 = value
        End Set
    End Property

    Private Sub m_wndEvents_WindowActivated(ByVal GotFocus As EnvDTE.Window, ByVal LostFocus As EnvDTE.Window) Handles m_wndEvents.WindowActivated
        ' Windows that match neither GUID are ignored, so the last pane stays as it was. The
        ' choice is written to "P2", which is where the constructor and ShowLastUsedPane read it.
        If GotFocus.ObjectKind.ToLower.Equals(S_WND_ONE_GUID.ToLower) Then
            m_LastActivePaneWindow = 1
            m_oAppSettings_HKCU.SaveSetting(S_FIND_REG_KEY, "P2", 1)
        ElseIf GotFocus.ObjectKind.ToLower.Equals(S_WND_TWO_GUID.ToLower) Then
            m_LastActivePaneWindow = 2
            m_oAppSettings_HKCU.SaveSetting(S_FIND_REG_KEY, "P2", 2)
        End If
    End Sub

    Public Sub ColorSettingChanged()
        ' Does nothing until the find object exists. Otherwise only the last active pane is told
        ' that the color changed.
        If IsCreated() Then
            Me.m_oExtFindCOM.ColorResultPaneIsChanged(m_LastActivePaneWindow)
        End If
    End Sub

End Class
