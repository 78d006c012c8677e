' Wraps a lazily created review-strings COM object and its tool window, and routes the add-in's
' menu and result-pane commands to it as numeric command codes. The constructor stores the host
' objects and sets up a marker engine. CreateWindow builds the COM object from those objects and
' the marker engine, then keeps its window in m_wndRevStr. Most public methods create the object
' on demand or do nothing when it is Nothing. Shutdown releases the object, and events raised by
' it are handled here or passed on to callers.
Imports EnvDTE
Imports Microsoft.Win32

Imports GridEX20

Imports CyvaTor

Imports SyvoRix.CodeSMART2008_2K5.Globals

Public Class ReviewStrings

  ''' <summary>
  ''' Created and set up in the constructor with the review-strings marker type, then handed to the
  ''' COM object in CreateWindow, so that object's markers use this engine.
  ''' </summary>
  Private m_oMarkerServer As SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine
  Private _textDocumentAssist As SyvoRix.CodeSMART2008_2K5.CvaServer.TextDocumentAssist

  ''' <summary>
  ''' Used both as the menu command name that opens the pane and as the key given to ResultPanes
  ''' when the popup menu's buttons are set up.
  ''' </summary>
  Const S_REVSTR_REG_KEY As String = "ReviewStrings"

  ' Result Pane:
  Private m_wndRevStr As EnvDTE.Window = Nothing
  ' AX header files:
  Private m_dteMain As DTE
  Private m_addinMain As AddIn
  Private m_oAppSettings_HKCU As CAppSettings
  Private m_oAppSettings_HKLM As CAppSettings
  Private m_oWorkspace As DAO.Workspace
  ''' <summary>
  ''' Declared WithEvents so FindMenuPopupAsked and SelectInCode are handled below. It stays Nothing
  ''' until CreateWindow succeeds, and it is reset to Nothing by a failed creation or by Shutdown.
  ''' </summary>
  Private WithEvents m_oRevStrCOM As BrisaRa.CRevStr = Nothing

  Private Enum ERevStrCommands
    BrowseInCode = 1
    ReplaceInThisPane = 2
    NewSearch = 3
    Refresh = 4
    Clear = 5
    LoadFile = 6
    SaveFile = 7
    PrintPreview = 8
    ''' <summary>
    ''' GroupByThisField and RemoveGroup are base values: a column ID is added to them, so the
    ''' values from 101 and 201 upward hold the column.
    ''' </summary>
    GroupByThisField = 100
    RemoveGroup = 200
    GroupByBox = 9
    ShowFileds = 10
    GroupBy = 11
    Sort = 12
    Hide = 13
  End Enum

  #Region "Constructor"
  ' Constructor:
  Public Sub New(ByVal DteObject As DTE, ByVal AddinObject As AddIn, _
                 ByVal AppSettingsObject_HKCU As CAppSettings, ByVal AppSettingsObject_HKLM As CAppSettings, _
                 ByVal WorkspaceObject As DAO.Workspace, ByVal TextDocumentAssistObject As SyvoRix.CodeSMART2008_2K5.CvaServer.TextDocumentAssist)

      m_dteMain = DteObject
      m_addinMain = AddinObject
      m_oAppSettings_HKCU = AppSettingsObject_HKCU
      m_oAppSettings_HKLM = AppSettingsObject_HKLM
      m_oWorkspace = WorkspaceObject
      _textDocumentAssist = TextDocumentAssistObject

      m_oMarkerServer = New SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine
      m_oMarkerServer.Init(DteObject, TextDocumentAssistObject, MarkerServer.CsMarkerType.CsMarkerTypeReviewStrings)
  End Sub
  #End Region

  #Region "Menu"
  ''' <summary>
  ''' Returns True when CmdName is one of this pane's commands and False otherwise, so the caller
  ''' can offer the command to other handlers. Only the menu command creates the COM object on
  ''' demand.
  ''' </summary>
  Public Function HandleCommand(ByVal CmdName As String) As Boolean
    Dim sResPaneTagGroupBy As String
    Dim iCommand As Integer

    Select Case CmdName
      Case S_REVSTR_REG_KEY
        ' Menu
        If m_oRevStrCOM Is Nothing Then CreateWindow()
        If m_oRevStrCOM IsNot Nothing Then
          m_oRevStrCOM.ExecuteCommand(ERevStrCommands.NewSearch) ' 3 (add a default empty constraint)
        End If

        #Region "ResultPane:Browse, Clear, Groupby, GroupByField, Hide, LoadFile, Print_, Refresh, SaveFile, ShowFields, SortBy"

      Case "ResultPane_BrowseInCode"
        m_oRevStrCOM.ExecuteCommand(ERevStrCommands.BrowseInCode) ' 1

      Case "ResultPane_Clear"
        m_oRevStrCOM.ExecuteCommand(ERevStrCommands.Clear) ' 5

      Case "ResultPane_GroupBy"
        m_oRevStrCOM.ExecuteCommand(ERevStrCommands.GroupBy) ' 11

      Case "ResultPane_GrouByBox"
        m_oRevStrCOM.ExecuteCommand(ERevStrCommands.GroupByBox) ' 9

      Case "ResultPane_GroupByField"
        sResPaneTagGroupBy = ResultPanes.GroupByFieldTag
        ' The tag's first letter picks the base, with case ignored: "C" groups by the column and
        ' any other letter removes the group.
        If sResPaneTagGroupBy.ToUpper().StartsWith("C") Then iCommand = ERevStrCommands.GroupByThisField Else iCommand = ERevStrCommands.RemoveGroup
        ' Worked example: tag "C3" gives 100 + 3 = 103, and tag "R2" gives 200 + 2 = 202.
        ' Everything after the first character must convert with CInt.
        iCommand = iCommand + CInt(sResPaneTagGroupBy.Substring(1))
        m_oRevStrCOM.ExecuteCommand(iCommand) ' 100 + col ID or 200 + col ID

      Case "ResultPane_Hide"
        m_oRevStrCOM.ExecuteCommand(ERevStrCommands.Hide) ' 13

      Case "ResultPane_LoadFile"
        m_oRevStrCOM.ExecuteCommand(ERevStrCommands.LoadFile) ' 6

      Case "ResultPane_Print"
        m_oRevStrCOM.ExecuteCommand(ERevStrCommands.PrintPreview) ' 8

      Case "ResultPane_Refresh"
        ' Refresh only shows a warning and never reaches the COM object.
        Dim oSupport As CyvaTor.CSuppGlobal = New CyvaTor.CSuppGlobalClass
        oSupport.ShowWarning("The 'Refresh' function is not available in the evaluation version. Please re-execute the operation manually.")

      Case "ResultPane_SaveFile"
        m_oRevStrCOM.ExecuteCommand(ERevStrCommands.SaveFile) ' 7

      Case "ResultPane_ShowFields"
        m_oRevStrCOM.ExecuteCommand(ERevStrCommands.ShowFileds) ' 10

      Case "ResultPane_SortBy"
        m_oRevStrCOM.ExecuteCommand(ERevStrCommands.Sort) ' 12

        #End Region

      Case Else ' Not one of our commands:
        Return False
    End Select

    ' Command handled:
    Return True
  End Function

  #End Region

  #Region "Create"
  ' Create the Review Strings command bars, tabs, ...:
  Private Sub CreateCommandbars()

  End Sub

  ' Create the Review Strings tabs:
  ' Create command bars
  ' Create Review Strings COM object
  ' Create Review Strings window
  Public Sub CreateWindow(Optional ByVal EmptyGrid As Boolean = False)
    ' Command bars and button faces are prepared before the COM object is created, and this
    ' happens even if creation then fails.
    CreateCommandbars()
    CbrButtonInitializer.CommandbarFaceCopierEngine_Process()
    Try
      m_oRevStrCOM = New BrisaRa.CRevStr
      m_oRevStrCOM.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oWorkspace, EmptyGrid, m_oMarkerServer)
      ' The window may be Nothing, in which case no tab picture is set and the window-based
      ' members below do nothing.
      m_wndRevStr = m_oRevStrCOM.WindowObject()
      If m_wndRevStr IsNot Nothing Then
        Try
          CbrButtonInitializer.SetWindowTabPicture(m_wndRevStr, EResImage.eciReviewStrings)
        Catch ex As Exception
          Utils.ExceptionMessage("Exception while setting the 'Strings Review' tab image.", ex)
        End Try
      End If
    Catch ex As Exception
      ' Clearing the reference lets callers tell that creation failed and makes the next request
      ' try again.
      m_oRevStrCOM = Nothing
      Utils.ExceptionMessage("Exception while creating the 'Strings Review' objects.", ex)
    End Try
  End Sub
  #End Region

  #Region "Results"
  ' Clear the results:
  Public Sub Clear()
    If m_oRevStrCOM IsNot Nothing Then
      m_oRevStrCOM.ExecuteCommand(ERevStrCommands.Clear) ' 5
    End If
  End Sub

  ' Make sure that all tool windows are closed and results cleared:
  Public Sub CloseWindows()
    If m_wndRevStr IsNot Nothing Then
      ' The window is closed with saved changes and then hidden. The reference is kept, so the COM
      ' object and later calls can still use it.
      m_wndRevStr.Close(vsSaveChanges.vsSaveChangesYes)
      m_wndRevStr.Visible = False
    End If
  End Sub

  ' Reset the captions (used when the language is switched)
  Public Sub ResetCaptions()
    If m_wndRevStr IsNot Nothing Then
      m_wndRevStr.Caption = "Strings Review - by CodeSMART"
    End If
  End Sub

  ' Display the results:
  Public Sub ShowResults(Optional ByVal EmptyGrid As Boolean = False)
    If m_oRevStrCOM Is Nothing Then CreateWindow(EmptyGrid)
    If m_oRevStrCOM IsNot Nothing Then
      m_oRevStrCOM.ShowResults()
    End If
  End Sub

  ' Autohide:
  Public Property AutoHides() As Boolean
    Get
      ' When there is no window the function ends with no Return, so Visual Basic gives the
      ' default value False.
      If m_wndRevStr IsNot Nothing Then Return m_wndRevStr.AutoHides
    End Get
    Set(ByVal value As Boolean)
      If m_wndRevStr IsNot Nothing Then
        m_wndRevStr.AutoHides = value
      End If
    End Set
  End Property

  ' Reset the highlight settings:
  Public Sub ResetHighlightSettings(ByVal bMarkersReviewStrings As Boolean)
    If m_oRevStrCOM IsNot Nothing Then
      m_oRevStrCOM.ResetHighlightSettings(bMarkersReviewStrings)
    End If
  End Sub

  ' Clear markers:
  Public Sub ClearMarkers(ByVal tdX As TextDocument)
    ' A Nothing document ends the call before the COM object is touched; MarkAllInTextDocument
    ' does the same.
    If tdX Is Nothing Then Exit Sub

    If m_oRevStrCOM IsNot Nothing Then
      m_oRevStrCOM.ClearMarkers(tdX)
    End If
  End Sub

  ' Call MarkAllInThisPane (based upon the text document of
  ' the current window):
  Public Sub MarkAllInActiveTextDocument()
    If m_oRevStrCOM IsNot Nothing Then
      m_oRevStrCOM.MarkAllInActiveTextDocument()
    End If
  End Sub

  ' Call MarkAllInThisPane:
  Public Sub MarkAllInTextDocument(ByVal tdX As TextDocument)
    If tdX Is Nothing Then Exit Sub

    If m_oRevStrCOM IsNot Nothing Then
      m_oRevStrCOM.MarkAllInTextDocument(tdX)
    End If
  End Sub

  ' Show the last result window used:
  Public Sub ShowLastUsedPane()
    ' ShowResults would also create the window if needed. Creating it here first means a failed
    ' creation skips ShowResults.
    If m_oRevStrCOM Is Nothing Then CreateWindow()
    If m_oRevStrCOM IsNot Nothing Then
      ShowResults()
    End If
  End Sub
  #End Region

  #Region "Destroy"
  ' Called when the addin is quiting:
  Public Sub Shutdown()
    ' The COM object gets its own Shutdown call before the reference is released. Any later
    ' request that creates on demand builds a new one.
    If m_oRevStrCOM IsNot Nothing Then
      m_oRevStrCOM.Shutdown()
      m_oRevStrCOM = Nothing
    End If
  End Sub
  #End Region

  #Region "Event"
  ' A new search has been asked:
  Public Sub BrowseStringConsts()
    ' Nothing happens unless a project is open, and the window is not created in that case.
    If Not Utils.IsProjectOpen(m_dteMain, False) Then Exit Sub
    If m_oRevStrCOM Is Nothing Then
      CreateWindow()
    End If
    If m_oRevStrCOM IsNot Nothing Then
      m_oRevStrCOM.BrowseStrings()
    End If
  End Sub
  #End Region

  #Region "Properties"
  Public Function IsCreated() As Boolean
    Return (m_oRevStrCOM IsNot Nothing)
  End Function

  Public Function IsVisible() As Boolean
    ' As with AutoHides, this returns False when no window exists.
    If m_wndRevStr IsNot Nothing Then
      Return m_wndRevStr.Visible
    End If
  End Function

  ' Find the correct item for the popup menu:
  Private Sub oRevStrCOM_FindMenuPopupAsked(ByRef iHitTest As jgexHitTestConstants, ByRef Docked As Boolean, _
          ByRef GroupByBoxVisible As Boolean, ByRef RowCount As Integer, _
          ByRef IsRowSelected As Boolean, ByRef CanRefresh As Boolean, _
          ByRef HitExtraInfo As String) Handles m_oRevStrCOM.FindMenuPopupAsked

    ' The COM object fills the ByRef arguments with the grid's hit-test and state values, and
    ' ResultPanes uses them to build the menu. Button visibility is set first so the popup shows
    ' the current buttons.
    Try
      ' 2006 04 01:
      ResultPanes.SetNewButtonsVisibility(m_dteMain, m_addinMain, S_REVSTR_REG_KEY)

      ResultPanes.ShowPopup(m_dteMain, m_addinMain, _
          iHitTest, Docked, GroupByBoxVisible, RowCount, _
          IsRowSelected, CanRefresh, HitExtraInfo)

    Catch ex As Exception
      Utils.ExceptionMessage("Exception while opening the 'Result Pane' popup menu.", ex)
    End Try
  End Sub

  Public Property Window() As Window
    Get
      Return m_wndRevStr
    End Get
    Set(ByVal value As Window)
      ' Outside code can replace the stored window. Every member that checks m_wndRevStr then acts
      ' on that window.
      m_wndRevStr = value
    End Set
  End Property

  ' Event which is fired when the user wants to selectin code a review strings item:
  Public Event SelectInCode(ByVal Line As Integer)
  ''' <summary>
  ''' Relays the COM object's line number unchanged to this class's own SelectInCode subscribers.
  ''' </summary>
  Private Sub m_oRevStrCOM_SelectInCode(ByVal Line As Integer) Handles m_oRevStrCOM.SelectInCode
    RaiseEvent SelectInCode(Line)
  End Sub
  #End Region

End Class
