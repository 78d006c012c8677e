' Mirrors the components of the active Windows Forms or web designer into a tree tool window, and
' lets commands from that tree act back on the designer. Designer events (component changes,
' additions, selection, active designer, transactions) update a shared selection key and start a
' short timer, whose Elapsed handler calls RefreshTree. RefreshTree builds a flat list of
' AComponent records from the designer container. SortItems then orders that list so parents come
' first, and the records are pushed into the tree object in that order. Commands raised by the
' tree arrive in ExecuteCommand, which maps tree keys back to designer components with
' GetComponentByKey. Several members do nothing until InsureCreated has built the tree object, and
' ShowWindow and HandleCommand are the members that call it.
Imports EnvDTE
Imports EnvDTE80

Imports Microsoft.VisualStudio.CommandBars

Imports System.ComponentModel
Imports System.ComponentModel.Design

Imports System.Windows.Forms

Imports CytaTra
Imports CyvaTor
Imports BelveTor
Imports AxCsControlsTreeNet2K5

Imports SyvoRix.CodeSMART2008_2K5
Imports SyvoRix.CodeSMART2008_2K5.Utility

Namespace SubsystemDesigner

Public Class DesignerExplorer

#Region "Private members"
  ''' <summary>
  ''' When True, the designer change handlers return at once. DeleteComponent sets it around its
  ''' delete command, and StopEventTriggers exposes it to other code.
  ''' </summary>
  Private m_bStopEventTriggers As Boolean

  ''' <summary>
  ''' Serves both as the settings section name and as the prefix of every command name below.
  ''' HandleCommand rejects any name that lacks this prefix followed by an underscore.
  ''' </summary>
  Public Const S_REG_KEY As String = "DesignerExplorer"
  Private Const S_DesignerExplorer As String = "Designer Explorer - by CodeSMART"

  Private m_dteMain As DTE
  Private m_addinMain As AddIn

  Private m_oAppSettings_HKCU As CAppSettings
  Private m_oAppSettings_HKLM As CAppSettings

  Private m_oDBServer As Globals.DbServer
  Private m_oWorkspace As DAO.Workspace

  Private Declare Ansi Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

#End Region

#Region "Class specific constants for command names"
  ''' <summary>
  ''' Command bar name used by UISetup_AddCommandbars. ShowPopup looks the bar up by the same
  ''' literal text, so the two must stay equal.
  ''' </summary>
  Private Const CMB_DesignerExplorer As String = "Designer Explorer - by CodeSMART"

  'Constants with the command names for the new commands created by this add-in

  Public Const CmdGoToControl As String = S_REG_KEY & "_GoToControl"
  Public Const CmdShowProperties As String = S_REG_KEY & "_ShowProperties"
  Public Const CmdChangeNameAndText As String = S_REG_KEY & "_ChangeNameAndText"
  Public Const CmdRefresh As String = S_REG_KEY & "_Refresh"
  Public Const CmdLockControls As String = S_REG_KEY & "_LockControls"
  Public Const CmdBringToFront As String = S_REG_KEY & "_BringToFront"
  Public Const CmdSendToBack As String = S_REG_KEY & "_SendToBack"
  Public Const CmdDelete As String = S_REG_KEY & "_Delete"

#End Region

#Region "Private variables"
  Private m_wndDesignerExplorer As EnvDTE.Window = Nothing
  ''' <summary>
  ''' Re-entrancy guard for RefreshTree: it is cleared while a rebuild runs and set back in the
  ''' Finally, so a refresh requested during a rebuild exits early. The Refresh command forces it to
  ''' True before calling RefreshTree.
  ''' </summary>
  Private m_bCanRefresh As Boolean

  ''' <summary>
  ''' Tree window object. WithEvents lets it raise ExecuteCommandAsked, which feeds ExecuteCommand.
  ''' It stays Nothing until InsureCreated succeeds.
  ''' </summary>
  Private WithEvents m_oDesignerExplorerCOM As CControlsTree = Nothing

  ''' <summary>
  ''' WithEvents moves the TransactionOpened and TransactionClosed handlers automatically whenever
  ''' this field is reassigned. The three services below are hooked by hand in
  ''' RegisterEventNotifications instead.
  ''' </summary>
  Private WithEvents m_oDesignerHost As IDesignerHost
  Private m_oComponentChange As IComponentChangeService
  Private m_oSelection As ISelectionService
  Private m_oDesignerEvent As IDesignerEventService

  ''' <summary>
  ''' True between the host's TransactionOpened and TransactionClosed. Change and selection handlers
  ''' skip tree work while it is set, so a single refresh happens when the transaction closes.
  ''' </summary>
  Private m_bTransactionInProgress As Boolean
  ''' <summary>
  ''' Key of the component to select after the next timed refresh. Handlers overwrite it, and the
  ''' timer uses whatever value is current when it fires.
  ''' </summary>
  Private m_sSelCompKey As String = ""

  ''' <summary>
  ''' True while OnDesignerTransactionClosed is attached to the host, so OnComponentAdded attaches
  ''' it only once per transaction.
  ''' </summary>
  Private m_bInTransaction As Boolean
  ''' <summary>
  ''' Component created from the toolbox or pasted during the current transaction. It is handed to
  ''' NewControlSpy when the transaction closes.
  ''' </summary>
  Private m_oNewComponent As System.ComponentModel.IComponent

  ''' <summary>
  ''' Short delay that merges bursts of designer events into one RefreshTree call.
  ''' </summary>
  Private WithEvents m_tmrRefresh As System.Timers.Timer
  Private m_ctlRefreshSync As System.Windows.Forms.Control
  Private Const TMR_INTERVAL As Double = 100

  Private Const NONVISUAL As String = "Nonvisual Items"
  ''' <summary>
  ''' Marker for an unknown Left or Top. CalculateWeight treats any coordinate equal to -32500 as
  ''' missing.
  ''' </summary>
  Private Const NOTDEFINED As Int16 = -32500S
  ''' <summary>
  ''' Placeholder TabIndex passed by ProcessComponents, so components without a readable TabIndex
  ''' sort after real tab indexes.
  ''' </summary>
  Private Const MAXINTEGER As Int32 = 2147483647

  ''' <summary>
  ''' Flat, unordered records built by ProcessComponents. m_SortedComponentItems holds the same
  ''' records in parent-before-child order for RebuildTree.
  ''' </summary>
  Private m_ComponentItems As List(Of AComponent)
  Private m_SortedComponentItems As List(Of AComponent)

  Private Enum ESortType As Int32
    Alphabetic = 1
    TabOrder = 2
    Weight = 3
  End Enum

  ''' <summary>
  ''' Current ordering. InitOptions reads it from settings; the sort commands change it only in
  ''' memory.
  ''' </summary>
  Private m_SortType As ESortType

  Private m_bShowTextName As Boolean
  Private m_bShowType As Boolean
  Private m_bShortFormForSWF As Boolean

  ''' <summary>
  ''' Last property change seen by OnComponentChanged, kept to drop identical repeats.
  ''' </summary>
  Private m_PropName As String = ""
  Private m_NewValue As String = ""
  Private m_OldValue As String = ""

#End Region

#Region "AComponent class"
  ''' <summary>
  ''' One tree node. It holds the node's identity (Key, ParentKey), its caption, and the Left, Top
  ''' and TabIndex values that the comparers sort on.
  ''' </summary>
  Private Class AComponent
    Public AssemblyName As String
    Public ClassName As String
    Public Component As System.ComponentModel.IComponent
    Public ControlType As String
    Public Key As String
    Public Left As Int16
    Public Name As String
    Public NodeText As String
    Public IsControl As Boolean
    Public CanSortByLocationAndByTabOrder As Boolean
    Public ParentKey As String
    Public TabIndex As Int32
    Public TabStop As Boolean
    Public Text As String
    Public Top As Int16
    Public Weight As Double

    Private m_bShowTextName As Boolean
    Private m_bShowType As Boolean
    Private m_bShortFormForSWF As Boolean

    ''' <summary>
    ''' The display flags are copied here, so the caption format follows the settings read by the
    ''' RefreshTree that created the record.
    ''' </summary>
    Public Sub New(ByVal ShowText As Boolean, ByVal ShowType As Boolean, ByVal ShortForm As Boolean)
      m_bShowTextName = ShowText
      m_bShowType = ShowType
      m_bShortFormForSWF = ShortForm
    End Sub

    ''' <summary>
    ''' Must run after Key, Name, Text, ControlType, Left and Top are set, since NodeText and Weight
    ''' are derived from them. The Nonvisual Items folder shows its plain Name with no text or type
    ''' decoration.
    ''' </summary>
    Public Sub SetData()
      If Not Key = DesignerExplorer.NONVISUAL Then
        NodeText = ProcessCaption(Text)
      Else
        NodeText = Name
      End If
      Weight = CalculateWeight(Left, Top)
    End Sub

    ''' <summary>
    ''' Weights vertical offset far above horizontal offset: Top is reduced by a sixth, then
    ''' multiplied by 16, and Left is added. Example: Left 10, Top 30 gives (30 − 5) × 16 + 10 =
    ''' 410.
    ''' </summary>
    Private Function CalculateWeight(ByVal Left As Long, ByVal Top As Long) As Double
      Dim lWeight As Double = 1.79769313486232E+14

      ' An unknown coordinate returns a huge weight. The largest Int16 position gives only about
      ' 470,000, so records without a position sort after all placed ones.
      If Left = NOTDEFINED Or Top = NOTDEFINED Then Return lWeight

      ' Assign the spacing factors.
      Dim x_fact As Long = 6
      Dim y_fact As Long = 16

      ' The division is floating point, so Top 32 gives (32 − 5.333…) × 16 = 426.67 before Left is
      ' added.
      lWeight = (Top - (Top / x_fact)) * y_fact + Left

      Return lWeight
    End Function

    ''' <summary>
    ''' Builds the caption from three parts: the text with ampersands removed and cut at the first
    ''' line break, the Name in brackets, and optionally the type. With ShowText on the result looks
    ''' like "OK [btnOk] Button"; with it off, "btnOk [OK] Button". Trimmed text longer than 20
    ''' characters keeps only its first 20 characters plus "...". Blank text is shown as "...".
    ''' </summary>
    Private Function ProcessCaption(ByVal sText As String) As String
      Dim lPos As Int32 = -1
      Dim sWrkString As String
      Dim sType As String = ControlType

      'If the flag 'Show the Designer form name' is true and the flag 'Use short form for control type in Windows Forms' is true,
      'Then cut the beginning of the ControlType string holding just the last substring
      If m_bShowType And m_bShortFormForSWF Then
        ' The short form keeps only the part after the last dot, so "System.Windows.Forms.Button"
        ' becomes "Button". A type string ending in a dot is kept whole.
        If sType.Contains(".") AndAlso Not sType.EndsWith(".") Then
          sType = sType.Substring(sType.LastIndexOf(".") + 1)
        End If
      End If

      If m_bShowTextName Then
        If Len(Trim(sText)) = 0 Then
          If m_bShowType Then
            If m_bShortFormForSWF Then
              Return "... [" & Name & "] " & sType
            Else
              Return "... [" & Name & "] " & ControlType
            End If
          Else
            Return "... [" & Name & "]"
          End If
        End If

        sText = Replace(sText, "&", "")

        ' The cut applies only when the line break is after the first character. Text that starts
        ' with a break is kept unchanged.
        If sText.Contains(Environment.NewLine) Or sText.Contains(vbCrLf) Or sText.Contains(vbLf) Then
          lPos = sText.IndexOf(Environment.NewLine)
          If lPos = -1 Then
            lPos = sText.IndexOf(vbCrLf)
            If lPos = -1 Then
              lPos = sText.IndexOf(vbLf)
            End If
          End If
          If lPos > 0 Then
            sText = sText.Substring(0, lPos) & "..."
          End If
        End If

        If Len(Trim(sText)) > 20 Then
          sWrkString = Strings.Left(sText, 20) & "... [" & Name & "]"
          If m_bShowType Then
            If m_bShortFormForSWF Then
              sWrkString &= " " & sType
            Else
              sWrkString &= " " & ControlType
            End If
          End If
        Else
          If m_bShowType Then
            If m_bShortFormForSWF Then
              sWrkString = sText & " [" & Name & "] " & sType
            Else
              sWrkString = sText & " [" & Name & "] " & ControlType
            End If
          Else
            sWrkString = sText & " [" & Name & "]"
          End If
        End If
      Else
        If Len(Trim(sText)) = 0 Then
          If m_bShowType Then
            If m_bShortFormForSWF Then
              Return Name & " [...] " & sType
            Else
              Return Name & " [...] " & ControlType
            End If
          Else
            Return Name & " [...]"
          End If
        End If

        sText = Replace(sText, "&", "")

        If sText.Contains(Environment.NewLine) Or sText.Contains(vbCrLf) Or sText.Contains(vbLf) Then
          lPos = sText.IndexOf(Environment.NewLine)
          If lPos = -1 Then
            lPos = sText.IndexOf(vbCrLf)
            If lPos = -1 Then
              lPos = sText.IndexOf(vbLf)
            End If
          End If
          If lPos > 0 Then
            sText = sText.Substring(0, lPos) & "..."
          End If
        End If

        If Len(Trim(sText)) > 20 Then
          sWrkString = Name & " [" & Strings.Left(sText, 20) & "...]"
          If m_bShowType Then
            If m_bShortFormForSWF Then
              sWrkString &= " " & sType
            Else
              sWrkString &= " " & ControlType
            End If
          End If
        Else
          If m_bShowType Then
            If m_bShortFormForSWF Then
              sWrkString = Name & " [" & sText & "] " & sType
            Else
              sWrkString = Name & " [" & sText & "] " & ControlType
            End If
          Else
            sWrkString = Name & " [" & sText & "]"
          End If
        End If

      End If

      Return sWrkString
    End Function

  End Class
#End Region

#Region "TestForChildren class"
  ''' <summary>
  ''' Predicate holder for List.Find and FindAll, which need a captured value. Each constructor
  ''' fills only the field its own predicate reads. IsChildrenForThisComponent needs the AComponent
  ''' constructor; SearchComponent needs the key constructor.
  ''' </summary>
  Private Class TestForChildren

    Private m_Node As AComponent
    Private m_Key As String

    Public Sub New(ByVal pNode As AComponent)
      m_Node = pNode
    End Sub

    Public Sub New(ByVal Key As String)
      m_Key = Key
    End Sub

    Public Function IsChildrenForThisComponent(ByVal testNode As AComponent) As Boolean
      Return m_Node.Key = testNode.ParentKey
    End Function

    Public Function SearchComponent(ByVal testNode As AComponent) As Boolean
      Return m_Key = testNode.Key
    End Function

  End Class
#End Region

#Region "Public constructor and Form functions"
  ''' <summary>
  ''' Stores the IDE, settings and database objects, and loads the sort order. It also builds the
  ''' refresh timer with a synchronizing control, so Elapsed is delivered on this thread. The tree
  ''' window itself is created later by InsureCreated.
  ''' </summary>
  Public Sub New(ByVal DteObject As DTE, ByVal AddinObject As AddIn, ByVal AppSettingsObject_HKCU As CAppSettings, ByVal AppSettingsObject_HKLM As CAppSettings, ByVal DbServerObject As Globals.DbServer, ByVal csWorkspace As DAO.Workspace)
    m_dteMain = DteObject
    m_addinMain = AddinObject

    m_oAppSettings_HKCU = AppSettingsObject_HKCU
    m_oAppSettings_HKLM = AppSettingsObject_HKLM
    m_oDBServer = DbServerObject
    m_oWorkspace = csWorkspace

    m_bCanRefresh = True
    m_bTransactionInProgress = False

    ' The sort order must be known before the first refresh reaches SortAllItems.
    InitOptions()

    m_tmrRefresh = New System.Timers.Timer(TMR_INTERVAL)
    ' The hidden control is created on the constructing thread, and the timer marshals Elapsed
    ' onto that control. RefreshTree therefore runs there rather than on a pool thread.
    m_tmrRefresh.SynchronizingObject = CreateRefreshSync()

    m_ComponentItems = New List(Of AComponent)
    m_SortedComponentItems = New List(Of AComponent)
  End Sub

  ''' <summary>
  ''' Reads the saved sort type, using Weight when nothing is stored. Any unrecognised stored number
  ''' falls back to Alphabetic.
  ''' </summary>
  Private Sub InitOptions()
    Select Case CInt(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "SortType", CInt(ESortType.Weight)))
      Case ESortType.Alphabetic
        m_SortType = ESortType.Alphabetic

      Case ESortType.TabOrder
        m_SortType = ESortType.TabOrder

      Case ESortType.Weight
        m_SortType = ESortType.Weight

      Case Else
        m_SortType = ESortType.Alphabetic

    End Select
  End Sub

#Region "New constructor used for the New* files"
  ''' <summary>
  ''' Lighter constructor with several differences from the full one. It has no settings objects,
  ''' does not call InitOptions, and gives the timer no synchronizing object. m_bCanRefresh keeps
  ''' its default False, so RefreshTree exits at its guard until something sets it.
  ''' </summary>
  Public Sub New(ByVal DteObject As DTE, ByVal AddinObject As AddIn)
    m_dteMain = DteObject
    m_addinMain = AddinObject

    m_tmrRefresh = New System.Timers.Timer(TMR_INTERVAL)

    m_ComponentItems = New List(Of AComponent)
    m_SortedComponentItems = New List(Of AComponent)
  End Sub
#End Region
#End Region

#Region "Public command functions and properties"
  ''' <summary>
  ''' Each call builds a short-lived DesignerExplorerCommandbars bound to the same IDE and add-in
  ''' objects.
  ''' </summary>
  Public Sub UISetup_AddCommands()
    Dim oCmds As New DesignerExplorerCommandbars(m_dteMain, m_addinMain)
    oCmds.UISetup_AddCommands()
    oCmds = Nothing
  End Sub

  Public Sub UISetup_AddCommandbars()
    Dim oCmds As New DesignerExplorerCommandbars(m_dteMain, m_addinMain)
    oCmds.UISetup_AddCommandbars()
    oCmds = Nothing
  End Sub
#End Region

#Region "Public interface Shutdown/Post* functions"
  ''' <summary>
  ''' Returns False for commands outside this window's prefix, or when the tree could not be
  ''' created; otherwise the tree object decides. Calling InsureCreated here means a command can be
  ''' the first thing that creates the tree.
  ''' </summary>
  Public Function HandleCommand(ByVal CommandName As String) As Boolean
    If Not CommandName.StartsWith(S_REG_KEY & "_") Then Return False
    InsureCreated()
    If m_oDesignerExplorerCOM Is Nothing Then Return False
    Return m_oDesignerExplorerCOM.HandleCommand(CommandName)
  End Function

  ''' <summary>
  ''' Asks the tree to reload. Does nothing before the tree exists.
  ''' </summary>
  Public Sub ControlPanelChanged()
    If Not m_oDesignerExplorerCOM Is Nothing Then
      m_oDesignerExplorerCOM.ExecuteCommand(CmdSIDs.CmdSID_Reload)
    End If
  End Sub

#End Region

#Region "Public interface shut down functions"
  ''' <summary>
  ''' Detaches the designer handlers first, so designer events stop arriving while fields are
  ''' released. The timer is stopped before its synchronizing control is disposed. On Error Resume
  ''' Next lets every later step run even if an earlier one fails.
  ''' </summary>
  Public Sub Shutdown()
    On Error Resume Next

    ClearEventNotifications()

    If Not (m_tmrRefresh Is Nothing) Then
      m_tmrRefresh.Stop()
      m_tmrRefresh = Nothing
    End If

    If Not (m_ctlRefreshSync Is Nothing) Then
      m_ctlRefreshSync.Dispose()
      m_ctlRefreshSync = Nothing
    End If

    m_wndDesignerExplorer = Nothing

    If Not (m_oDesignerExplorerCOM Is Nothing) Then
      m_oDesignerExplorerCOM.Shutdown()
      m_oDesignerExplorerCOM = Nothing
    End If

    m_ComponentItems = Nothing
    m_SortedComponentItems = Nothing

    m_oDesignerHost = Nothing
    m_oDesignerEvent = Nothing
    m_oComponentChange = Nothing
    m_oSelection = Nothing

    m_oNewComponent = Nothing
  End Sub

#End Region

#Region "Window support and property functions"
  Public Property Window() As EnvDTE.Window
    Get
      Return m_wndDesignerExplorer
    End Get
    Set(ByVal oValue As EnvDTE.Window)
      m_wndDesignerExplorer = oValue
    End Set
  End Property

  ''' <summary>
  ''' The body runs once per instance, because the Static flag is set after the attempt whether it
  ''' succeeded or not. A failed creation leaves m_oDesignerExplorerCOM Nothing for the life of this
  ''' object, which is why callers check it.
  ''' </summary>
  Private Sub InsureCreated()
    Static fTriedIt As Boolean

    If fTriedIt Then Return

    Try
      m_oDesignerExplorerCOM = New CControlsTree
      m_oDesignerExplorerCOM.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM)
      m_oDesignerExplorerCOM.Create()

      m_wndDesignerExplorer = m_oDesignerExplorerCOM.WindowObject()
      If Not m_wndDesignerExplorer Is Nothing Then
        Try
          ' A failure to set the tab picture is reported on its own and does not abort creation.
          Globals.CbrButtonInitializer.SetWindowTabPicture(m_wndDesignerExplorer, Globals.EResImage.eciDesignerExplorer)
        Catch ex As Exception
          Globals.Utils.ExceptionMessage("Exception while setting the 'Designer Explorer' window image.", ex)
        End Try
      End If

      Globals.CbrButtonInitializer.CommandbarFaceCopierEngine_Process()
    Catch ex As Exception
      Globals.Utils.ExceptionMessage("Exception while creating the 'Designer Explorer' objects.", ex)
    End Try

    fTriedIt = True
  End Sub

  ''' <summary>
  ''' RefreshTree exits while the window is hidden, so the window must be shown before the tree is
  ''' filled.
  ''' </summary>
  Public Sub ShowWindow()
    InsureCreated()

    If Not m_oDesignerExplorerCOM Is Nothing Then
      m_oDesignerExplorerCOM.ShowWindow()
      RefreshTree()
    End If
  End Sub

  Public Sub Clear()
    If Not m_oDesignerExplorerCOM Is Nothing Then
      m_oDesignerExplorerCOM.Clear()
    End If
  End Sub

  ''' <summary>
  ''' Closes the window with saving requested, then also marks the window object hidden.
  ''' </summary>
  Public Sub CloseWindow()
    If Not (m_wndDesignerExplorer Is Nothing) Then
      m_wndDesignerExplorer.Close(vsSaveChanges.vsSaveChangesYes)
      m_wndDesignerExplorer.Visible = False
    End If
  End Sub

  Public Sub ResetCaptions()
    If Not (m_wndDesignerExplorer Is Nothing) Then
      m_wndDesignerExplorer.Caption = S_DesignerExplorer
    End If
  End Sub

  Public Function IsCreated() As Boolean
    Return Not m_oDesignerExplorerCOM Is Nothing
  End Function

  Public Function IsVisible() As Boolean
    If Not m_wndDesignerExplorer Is Nothing Then
      Return m_wndDesignerExplorer.Visible
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' With no window the getter falls through and returns False, the Boolean default.
  ''' </summary>
  Public Property AutoHides() As Boolean
    Get
      If Not m_wndDesignerExplorer Is Nothing Then Return m_wndDesignerExplorer.AutoHides
    End Get
    Set(ByVal oValue As Boolean)
      If Not m_wndDesignerExplorer Is Nothing Then
        m_wndDesignerExplorer.AutoHides = oValue
      End If
    End Set
  End Property

#End Region

#Region "Private event handlers"
  ''' <summary>
  ''' Must remove exactly the handlers that RegisterEventNotifications adds. NewWindowActivated
  ''' calls it before replacing the services, so the old designer stops feeding this object and no
  ''' handler is attached twice.
  ''' </summary>
  Private Sub ClearEventNotifications()
    If Not (m_oComponentChange Is Nothing) Then
      RemoveHandler m_oComponentChange.ComponentChanged, AddressOf OnComponentChanged
      RemoveHandler m_oComponentChange.ComponentAdded, AddressOf OnComponentAdded
      RemoveHandler m_oComponentChange.ComponentRemoved, AddressOf OnComponentRemoved
      RemoveHandler m_oComponentChange.ComponentRemoving, AddressOf OnComponentRemoving
      RemoveHandler m_oComponentChange.ComponentRename, AddressOf OnComponentRename
    End If

    If Not (m_oSelection Is Nothing) Then
      RemoveHandler m_oSelection.SelectionChanged, AddressOf OnSelectedControlChanged
    End If

    If Not (m_oDesignerEvent Is Nothing) Then
      RemoveHandler m_oDesignerEvent.ActiveDesignerChanged, AddressOf OnActiveDesignerChanged
    End If
  End Sub

  Private Sub RegisterEventNotifications()
    If Not (m_oComponentChange Is Nothing) Then
      AddHandler m_oComponentChange.ComponentChanged, AddressOf OnComponentChanged
      AddHandler m_oComponentChange.ComponentAdded, AddressOf OnComponentAdded
      AddHandler m_oComponentChange.ComponentRemoved, AddressOf OnComponentRemoved
      AddHandler m_oComponentChange.ComponentRemoving, AddressOf OnComponentRemoving
      AddHandler m_oComponentChange.ComponentRename, AddressOf OnComponentRename
    End If

    If Not (m_oSelection Is Nothing) Then
      AddHandler m_oSelection.SelectionChanged, AddressOf OnSelectedControlChanged
    End If

    If Not (m_oDesignerEvent Is Nothing) Then
      AddHandler m_oDesignerEvent.ActiveDesignerChanged, AddressOf OnActiveDesignerChanged
    End If
  End Sub

  ''' <summary>
  ''' On Error Resume Next lets the lists be cleared even when the tree object is Nothing.
  ''' </summary>
  Private Sub ClearData()
    On Error Resume Next

    m_ComponentItems.Clear()
    m_SortedComponentItems.Clear()
    m_oDesignerExplorerCOM.Clear()
  End Sub
#End Region

#Region "Public event handler for tool window creation - Window Activated"
  ''' <summary>
  ''' Rebinds to the designer of the newly focused window. Only windows whose document file ends in
  ''' .vb, .cs, .h or .xaml (any case) are considered; other windows leave the current binding in
  ''' place. When the focused window has no designer host, the explorer is emptied.
  ''' </summary>
  Public Sub NewWindowActivated(ByVal GotFocus As EnvDTE.Window, ByVal LostFocus As EnvDTE.Window)

    Dim doclFocused As Document = Nothing
    Dim sFile As String = ""

    Try
      doclFocused = GotFocus.Document
    Catch
    End Try

    If doclFocused Is Nothing Then Exit Sub

    Try
      sFile = doclFocused.ProjectItem.FileNames(1)
    Catch
    End Try

    ' An empty path, left when FileNames failed, and any path of three characters or fewer end
    ' processing here.
    If sFile.Length <= 3 Then Exit Sub

    If Not (sFile.EndsWith(".vb", True, Nothing) OrElse sFile.EndsWith(".cs", True, Nothing) OrElse sFile.EndsWith(".h", True, Nothing) OrElse sFile.EndsWith(".xaml", True, Nothing)) Then Exit Sub

    ' Handlers are detached before the host lookup. Even when the new window has no designer, the
    ' old services no longer raise events here.
    ClearEventNotifications()

    Try
      ' Assigning the WithEvents field also moves the transaction handlers to the new host.
      m_oDesignerHost = DesignerHelper.GetDesignerHost(GotFocus)
    Catch
    End Try

    If Not m_oDesignerHost Is Nothing Then
      Try
        ' The lists are emptied but the tree is not rebuilt here; a later RefreshTree fills it.
        m_ComponentItems.Clear()
        m_SortedComponentItems.Clear()

        m_oComponentChange = CType(m_oDesignerHost.GetService(GetType(IComponentChangeService)), IComponentChangeService)
        m_oSelection = CType(m_oDesignerHost.GetService(GetType(ISelectionService)), ISelectionService)
        m_oDesignerEvent = CType(m_oDesignerHost.GetService(GetType(IDesignerEventService)), IDesignerEventService)

        RegisterEventNotifications()
      Catch
      End Try
    Else
      ClearData()
    End If

  End Sub
#End Region

#Region "Select Component on the Designer and on the Tree"
  ''' <summary>
  ''' A Nothing key is ignored; the tree object decides what happens for a key it does not hold.
  ''' </summary>
  Private Sub SelectComponent_InTree(ByVal ComponentKey As String)
    If ComponentKey Is Nothing Then Return
    If Not m_oDesignerExplorerCOM Is Nothing Then m_oDesignerExplorerCOM.SelectInTree(ComponentKey)
  End Sub

#End Region

#Region "Dispatch commands to functions"
  ''' <summary>
  ''' The tree passes CommandID and ExtraArgs ByRef; this handler only reads them.
  ''' </summary>
  Private Sub m_oDesignerExplorerCOM_ExecuteCommandAsked(ByRef CommandID As Int16, ByRef ExtraArgs As String) Handles m_oDesignerExplorerCOM.ExecuteCommandAsked
    ExecuteCommand(CommandID, ExtraArgs)
  End Sub

  ''' <summary>
  ''' ExtraArgs normally carries a tree key. For ChangeNameAndText and ShowPopup it starts with a
  ''' one-character flag instead, as parsed in those methods.
  ''' </summary>
  Private Sub ExecuteCommand(ByVal CommandID As Int16, ByVal ExtraArgs As String)
    Select Case CommandID
      Case CmdSIDs.CmdSID_GoToComponent
        GoToComponentOnDesigner(ExtraArgs)
      Case CmdSIDs.CmdSID_ShowProperties
        ShowPropertiesWindow()
      Case CmdSIDs.CmdSID_ChangeNameAndText
        ChangeNameAndText(ExtraArgs)
      Case CmdSIDs.CmdSID_Refresh
        ' Forcing the guard to True lets an explicit Refresh run even when m_bCanRefresh is False.
        m_bCanRefresh = True
        RefreshTree(ExtraArgs)
      Case CmdSIDs.CmdSID_BringToFront
        ChangeZOrder(ECommandID.BringToFront, ExtraArgs)
      Case CmdSIDs.CmdSID_SendToBack
        ChangeZOrder(ECommandID.SendToBack, ExtraArgs)
      Case CmdSIDs.CmdSID_Delete
        DeleteComponent(ExtraArgs)
      Case CmdSIDs.CmdSID_SelectComponent
        ' ExtraArgs contains the Key of the Component that needs to be selected on the Designer and on the Tree
        SelectComponent(ExtraArgs)
      Case CmdSIDs.CmdSID_SortsMenu
        m_oDesignerExplorerCOM.ExecuteCommand(CmdSIDs.CmdSID_SortsMenu)
      Case CmdSIDs.CmdSID_LockControls
        m_oDesignerExplorerCOM.ExecuteCommand(CmdSIDs.CmdSID_LockControls)
      Case CmdSIDs.CmdSID_UnlockControls
        m_oDesignerExplorerCOM.ExecuteCommand(CmdSIDs.CmdSID_UnlockControls)
      Case CmdSIDs.CmdSID_SortAlphabetically
        ' A sort choice changes only the in-memory order. The stored value is read once, by
        ' InitOptions at construction.
        m_SortType = ESortType.Alphabetic
        RefreshTree()
      Case CmdSIDs.CmdSID_SortByTabOrder
        m_SortType = ESortType.TabOrder
        RefreshTree()
      Case CmdSIDs.CmdSID_SortByWeight
        m_SortType = ESortType.Weight
        RefreshTree()
      Case CmdSIDs.CmdSID_ShowPopup
        ShowPopup(ExtraArgs)
    End Select
  End Sub
#End Region

#Region "Show DesignerExplorer PopupCommandbar"
  ''' <summary>
  ''' Args starting with "0" marks a non-control item. For such items Bring to Front, Send to Back
  ''' and Delete are hidden, and every other button is shown. Buttons are matched by command name,
  ''' so this depends on the names registered by DesignerExplorerCommandbars.
  ''' </summary>
  Private Sub ShowPopup(ByVal Args As String)
    Dim bIsControl As Boolean = Not (Args.Substring(0, 1) = "0")

    Dim oCmdBar As CommandBar = Globals.CmbUtils.GetCommandbar(m_dteMain, "Designer Explorer - by CodeSMART", True)
    If oCmdBar Is Nothing Then Exit Sub

    Dim specCtrl As CommandBarControl
    Dim sCtrlName As String

    For Each specCtrl In oCmdBar.Controls
      sCtrlName = Globals.CmbUtils.GetCommandNameFromControl(m_dteMain, m_addinMain, specCtrl)
      If (sCtrlName.Equals(CmdBringToFront) Or sCtrlName.Equals(CmdSendToBack) Or sCtrlName.Equals(CmdDelete)) Then
        specCtrl.Visible = bIsControl
      Else
        specCtrl.Visible = True
      End If
    Next

    oCmdBar.ShowPopup()

  End Sub
#End Region

#Region "Delete Component"
  ''' <summary>
  ''' Refuses to act when the active document cannot be made writable. The component is first
  ''' selected on the designer, then an IDE command is raised. Both steps run inside one undo
  ''' context so they undo together. Designer events are suppressed meanwhile, and one timed refresh
  ''' follows.
  ''' </summary>
  Private Sub DeleteComponent(ByVal ComponentKey As String)
    Dim compX As System.ComponentModel.IComponent = Nothing

    If Not IdeSupport.InsureDocumentIsModifiable(m_dteMain, m_dteMain.ActiveDocument) Then
      MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
      Exit Sub
    End If

    If Not (m_oDesignerHost Is Nothing) Then
      Try
        compX = GetComponentByKey(ComponentKey)

      Catch ex As Exception
      End Try

      If compX IsNot Nothing Then
        ' The default button is No, so pressing Enter keeps the component.
        Dim lRet As MsgBoxResult = MsgBox("Do you want to delete '" & ComponentKey & "'?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "CodeSMART")

        If lRet = MsgBoxResult.Yes Then
          Dim UndoContext As CUndoContext = New CUndoContext

          Try
            UndoContext.Init(m_dteMain)
            UndoContext.OpenContext("Delete component: " & ComponentKey, False)

            ' Suppressing triggers stops the change handlers from scheduling refreshes while the
            ' deletion runs. The Finally clears the flag and schedules a single refresh instead.
            m_bStopEventTriggers = True
            GoToComponentOnDesigner(ComponentKey)
            m_dteMain.Commands.Raise("{5EFC7975-14BC-11CF-9B2B-00AA00573819}", 17, Nothing, Nothing)

          Catch ex As Exception
            MsgBox("Error when deleting the component." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "CodeSMART")

          Finally
            ' The context is closed only if OpenContext succeeded. An exception in Init or
            ' OpenContext therefore does not close a context that was never opened.
            If UndoContext.IsOpen Then UndoContext.CloseContext()
            UndoContext = Nothing

            m_bStopEventTriggers = False

            StartRefreshTimer()
          End Try
        End If
      End If
    End If
  End Sub

#End Region

#Region "Change Name and Text"
  ''' <summary>
  ''' ExtraArgs is either a bare key or "flag:key", where a flag of "0" means non-modal. "0:button1"
  ''' edits button1 non-modally, while a bare "button1" edits it modally. The key is taken from
  ''' index 2, so the flag must be exactly one character.
  ''' </summary>
  Private Sub ChangeNameAndText(ByVal ExtraArgs As String)
    Dim bShowModal As Boolean
    Dim ComponentKey As String = ""

    If ExtraArgs.IndexOf(":"c) > 0 Then
      ComponentKey = ExtraArgs.Substring(2)
      bShowModal = Not (ExtraArgs.Substring(0, 1) = "0")
    Else
      ComponentKey = ExtraArgs
      bShowModal = True
    End If

    ' When the key is not found, SelectComponent falls back to the designer's current selection or
    ' to the root component. compX can therefore belong to a different component than the key.
    Dim compX As System.ComponentModel.IComponent = SelectComponent(ComponentKey)
    Dim ComponentNewKey As String = ""

    If Not (compX Is Nothing) And Not (m_oDesignerHost Is Nothing) Then
      GoToComponentOnDesigner(ComponentKey)

      Dim specControlSpy As NewControlSpy = New NewControlSpy(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer, m_oWorkspace, m_dteMain.ActiveDocument.ActiveWindow)
      AddHandler specControlSpy.ApplyChanges, AddressOf Me.OnChangeNameAndText

      ' Returns the key after editing. An empty or unchanged key schedules no refresh here, though
      ' the ApplyChanges handler may already have started one.
      ComponentNewKey = specControlSpy.HandleSelectedControl(bShowModal)

      RemoveHandler specControlSpy.ApplyChanges, AddressOf Me.OnChangeNameAndText
      specControlSpy.Shutdown()
      specControlSpy = Nothing

      If (ComponentNewKey.Length > 0) AndAlso (Not ComponentNewKey.Equals(ComponentKey)) Then
        StartRefreshTimer(ComponentNewKey)
      End If
    End If
  End Sub
#End Region

#Region "Show Properties Window"

  ''' <summary>
  ''' Activates an existing Properties window when one is found. Only when none is found, or the
  ''' enumeration throws, does it run the View.PropertiesWindow command.
  ''' </summary>
  Private Sub ShowPropertiesWindow()
    Dim wn As EnvDTE.Window
    Dim bExecuteProgrammatically As Boolean = False

    Try
      For Each wn In m_dteMain.Windows
        If wn.Type = vsWindowType.vsWindowTypeProperties Then
          wn.Activate()
          bExecuteProgrammatically = True
          Exit For
        End If
      Next
    Catch
    End Try

    If Not bExecuteProgrammatically Then
      Try
        m_dteMain.ExecuteCommand("View.PropertiesWindow")
      Catch ex As Exception
        Globals.Utils.ExceptionMessage("Error while opening the Properties window.", ex)
      End Try
    End If
  End Sub

#End Region

#Region "Change Z Order (Bring to Front and Send to Back)"
  ''' <summary>
  ''' Only Windows Forms controls can change z-order. CType throws for other components, and the
  ''' catch leaves ctrlX Nothing, so nothing happens. The change is made directly on the control
  ''' object, outside any undo context.
  ''' </summary>
  Private Sub ChangeZOrder(ByVal cmdID As ECommandID, ByVal ComponentKey As String)
    Dim compX As System.ComponentModel.IComponent
    Dim ctrlX As System.Windows.Forms.Control = Nothing

    If Not IdeSupport.InsureDocumentIsModifiable(m_dteMain, m_dteMain.ActiveDocument) Then
      MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
      Return
    End If

    compX = SelectComponent(ComponentKey)

    If Not compX Is Nothing Then
      Try
        ctrlX = CType(compX, System.Windows.Forms.Control)
      Catch ex As Exception
      End Try

      If Not ctrlX Is Nothing Then
        Try
          If cmdID = ECommandID.BringToFront Then
            ctrlX.BringToFront()
          ElseIf cmdID = ECommandID.SendToBack Then
            ctrlX.SendToBack()
          End If

        Catch ex As Exception
          Dim sWrkString As String = ""
          If cmdID = ECommandID.BringToFront Then
            sWrkString = " 'Bring to Front' "
          ElseIf cmdID = ECommandID.SendToBack Then
            sWrkString = " 'Send to Back' "
          End If
          Globals.Utils.ExceptionMessage("Exception while calling the" & sWrkString & "command.", ex)

        End Try

      End If
    End If
  End Sub

#End Region

#Region "GetComponentByKey"
  ''' <summary>
  ''' Resolves a tree key back to a designer component. A key without a dot is a site name looked up
  ''' in the container. A dotted key such as "splitContainer1.Panel2" is resolved only inside a
  ''' ToolStripContainer (content panel and four side panels) or a SplitContainer (Panel1, Panel2),
  ''' by matching the Name property. Any other dotted key yields Nothing. Only the first two
  ''' dot-separated parts are used, and errors are skipped rather than thrown.
  ''' </summary>
  Private Function GetComponentByKey(ByVal ComponentKey As String) As System.ComponentModel.IComponent
    On Error Resume Next

    Dim arrSplitKey() As String
    Dim compRoot As System.ComponentModel.IComponent

    Dim compElement As System.ComponentModel.IComponent = Nothing

    If Not ComponentKey.Contains(".") Then
      Return m_oDesignerHost.Container.Components(ComponentKey)
    End If

    arrSplitKey = ComponentKey.Split("."c)

    compRoot = m_oDesignerHost.Container.Components(arrSplitKey(0))
    If compRoot Is Nothing Then Return Nothing

    Dim tsc As System.Windows.Forms.ToolStripContainer
    Dim scr As System.Windows.Forms.SplitContainer
    Dim ds As DesignerHelper

    ' Types are compared by the full name of the reflection type, so subclasses of these
    ' containers are not searched.
    If System.ComponentModel.TypeDescriptor.GetReflectionType(compRoot).FullName = GetType(System.Windows.Forms.ToolStripContainer).FullName Then
      tsc = CType(compRoot, System.Windows.Forms.ToolStripContainer)
      If tsc Is Nothing Then Return Nothing

      With tsc
        ds = New DesignerHelper
        If ds.HasProperty(.ContentPanel, "Name") Then
          If ds.GetPropertyValue(.ContentPanel, "Name") = arrSplitKey(1) Then
            compElement = .ContentPanel
          End If
        End If
        If compElement Is Nothing Then
          If ds.HasProperty(.LeftToolStripPanel, "Name") Then
            If ds.GetPropertyValue(.LeftToolStripPanel, "Name") = arrSplitKey(1) Then
              compElement = .LeftToolStripPanel
            End If
          End If
        End If
        If compElement Is Nothing Then
          If ds.HasProperty(.RightToolStripPanel, "Name") Then
            If ds.GetPropertyValue(.RightToolStripPanel, "Name") = arrSplitKey(1) Then
              compElement = .RightToolStripPanel
            End If
          End If
        End If
        If compElement Is Nothing Then
          If ds.HasProperty(.TopToolStripPanel, "Name") Then
            If ds.GetPropertyValue(.TopToolStripPanel, "Name") = arrSplitKey(1) Then
              compElement = .TopToolStripPanel
            End If
          End If
        End If
        If compElement Is Nothing Then
          If ds.HasProperty(.BottomToolStripPanel, "Name") Then
            If ds.GetPropertyValue(.BottomToolStripPanel, "Name") = arrSplitKey(1) Then
              compElement = .BottomToolStripPanel
            End If
          End If
        End If
      End With

    ElseIf System.ComponentModel.TypeDescriptor.GetReflectionType(compRoot).FullName = GetType(System.Windows.Forms.SplitContainer).FullName Then
      scr = CType(compRoot, System.Windows.Forms.SplitContainer)
      If scr Is Nothing Then Return Nothing

      With scr
        ds = New DesignerHelper
        If ds.HasProperty(.Panel1, "Name") Then
          If ds.GetPropertyValue(.Panel1, "Name") = arrSplitKey(1) Then
            compElement = .Panel1
          End If
        End If
        If compElement Is Nothing Then
          If ds.HasProperty(.Panel2, "Name") Then
            If ds.GetPropertyValue(.Panel2, "Name") = arrSplitKey(1) Then
              compElement = .Panel2
            End If
          End If
        End If
      End With
    End If

    Return compElement
  End Function

#End Region

#Region "SelectComponent"
  ''' <summary>
  ''' Selects the component for a key in both the tree and the designer, and returns it. When the
  ''' key is not found, the tree is refreshed and the designer's current selection is used instead,
  ''' or the root component if that is Nothing. The Nonvisual Items folder has no component and
  ''' returns Nothing. With no designer host, a refresh is only scheduled.
  ''' </summary>
  Private Function SelectComponent(ByVal ComponentKey As String) As System.ComponentModel.IComponent
    Dim compX As System.ComponentModel.IComponent = Nothing
    Dim sel As ISelectionService
    Dim compSelected As System.ComponentModel.IComponent = Nothing

    If ComponentKey = NONVISUAL Then Return Nothing
    If m_oDesignerHost Is Nothing Then
      StartRefreshTimer()
      Return Nothing
    End If
    Try
      compX = GetComponentByKey(ComponentKey)
    Catch ex As Exception
    End Try
    If compX Is Nothing Then
      RefreshTree()
      compX = DesignerHelper.GetSelectedComponent(m_oDesignerHost)
    End If

    If Not compX Is Nothing Then
      SelectComponent_InTree(compX.Site.Name)
    Else
      compX = DesignerHelper.GetRootComponent(m_oDesignerHost)
      If Not compX Is Nothing Then SelectComponent_InTree(compX.Site.Name)
    End If

    Try
      ' Replace leaves exactly this component selected on the designer. Errors from the service
      ' are ignored.
      sel = CType(m_oDesignerHost.GetService(Type.GetType("System.ComponentModel.Design.ISelectionService,System")), ISelectionService)
      sel.SetSelectedComponents(New Object() {compX}, SelectionTypes.Replace)

    Catch ex As Exception
    End Try

    compSelected = compX

    Return compSelected
  End Function

#End Region

#Region "RefreshPropertiesWindow"
  Private Function RefreshPropertiesWindow(ByVal compX As System.ComponentModel.IComponent) As Boolean

  End Function

#End Region

#Region "GoToComponentOnDesigner"
  ''' <summary>
  ''' Sets the tree's project item, opens that item in designer view, brings the window forward and
  ''' selects the key. Any failure is swallowed; the result is then Nothing, or the window opened
  ''' before the failure.
  ''' </summary>
  Private Function GoToComponentOnDesigner(ByVal ComponentKey As String) As EnvDTE.Window
    Dim oWindow As EnvDTE.Window = Nothing

    Try
      m_oDesignerExplorerCOM.ProjectItem = GetActiveProjectItem()
      oWindow = m_oDesignerExplorerCOM.ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner)

      If Not oWindow Is Nothing Then
        oWindow.Activate()
      End If

      SelectComponent(ComponentKey)

    Catch ex As Exception
    End Try

    Return oWindow
  End Function

#End Region

#Region "Start refresh timer"

  ''' <summary>
  ''' An empty key keeps the key already pending, so a plain refresh request does not drop a
  ''' selection asked for earlier. Requests arriving before the timer fires share one refresh.
  ''' </summary>
  Private Sub StartRefreshTimer(Optional ByVal SelComponentKey As String = "")
    If SelComponentKey.Length > 0 Then
      m_sSelCompKey = SelComponentKey
    End If
    m_tmrRefresh.Start()
  End Sub

  ''' <summary>
  ''' A hidden window created on the constructing thread, so the timer raises Elapsed on that thread.
  ''' </summary>
  Private Function CreateRefreshSync() As System.Windows.Forms.Control
    m_ctlRefreshSync = New System.Windows.Forms.Control
    m_ctlRefreshSync.Visible = False
    ' Reading Handle creates the window now, on this thread. A control without a handle would not
    ' marshal the timer callback.
    Dim hWnd As IntPtr = m_ctlRefreshSync.Handle
    Return m_ctlRefreshSync
  End Function

#End Region

#Region "RefreshTree"
  ''' <summary>
  ''' Rebuilds the whole tree from the designer in order. It reads the caption settings, saves the
  ''' tree state and empties everything, then collects, orders and re-adds the components. Finally
  ''' it restores the state and selects SelComponentKey if one was given. It does nothing while the
  ''' window is hidden, during another rebuild, or before the tree exists. With no designer host, it
  ''' empties the tree.
  ''' </summary>
  Public Sub RefreshTree(Optional ByVal SelComponentKey As String = "")
    Dim HasSavedState As Boolean = False

    If Not Me.IsVisible() Then Exit Sub
    If Not m_bCanRefresh Then Exit Sub
    If m_oDesignerExplorerCOM Is Nothing Then Exit Sub

    If m_oDesignerHost Is Nothing Then
      ClearData()
      Exit Sub
    End If

    Try
      m_bCanRefresh = False

      ' Settings are reread on every rebuild, so option changes apply at the next refresh. Missing
      ' values default to 1, which means on.
      m_bShowTextName = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowTextName", 1)
      m_bShowType = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowType", 1)
      m_bShortFormForSWF = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShortFormForSystemWindowForms", 1)

      m_oDesignerExplorerCOM.ProjectItem = GetActiveProjectItem()

      Dim componentRoot As System.ComponentModel.IComponent = DesignerHelper.GetRootComponent(m_oDesignerHost)
      ' Without a root component nothing is cleared, so the previous contents stay.
      If componentRoot IsNot Nothing Then
        m_oDesignerExplorerCOM.SaveState()
        HasSavedState = True

        ClearData()
        ProcessComponents(m_oDesignerHost, componentRoot)

        SortAllItems()
        RebuildTree()
      End If

    Catch ex As Exception
      Throw ex

    Finally
      ' State is restored only if SaveState ran, so a failure before it does not restore a state
      ' that was never saved.
      If HasSavedState Then
        m_oDesignerExplorerCOM.RestoreState()
        If Not String.IsNullOrEmpty(SelComponentKey) Then SelectComponent_InTree(SelComponentKey)
      End If
      ' Reset even when the rebuild throws, so later refreshes are not blocked.
      m_bCanRefresh = True

    End Try
  End Sub

  ''' <summary>
  ''' Relies on SortItems placing every parent before its children, so each node's parent is already
  ''' in the tree when the node is added.
  ''' </summary>
  Private Sub RebuildTree()
    Dim compX As AComponent
    For Each compX In m_SortedComponentItems
      With compX
        m_oDesignerExplorerCOM.AddComponent(.AssemblyName, .ClassName, .ControlType, .ParentKey, .Key, .NodeText, .TabStop, .IsControl, .Component)
      End With
    Next compX
  End Sub

  ''' <summary>
  ''' A value of m_SortType matching none of the cases leaves the sorted list empty, and the tree
  ''' gets no nodes.
  ''' </summary>
  Private Sub SortAllItems()
    m_SortedComponentItems.Clear()
    Select Case m_SortType
      Case ESortType.Alphabetic
        SortItems(ESortType.Alphabetic)

      Case ESortType.TabOrder
        SortItems(ESortType.TabOrder)

      Case ESortType.Weight
        SortItems(ESortType.Weight)

    End Select
  End Sub

  ''' <summary>
  ''' Called without compX, it starts from the first record with an empty ParentKey. Called with
  ''' compX, it appends all of that node's children, sorted, and then recurses into each child. A
  ''' node's full set of children is therefore listed before any grandchild, and every parent
  ''' precedes its children. Without a root record the sorted list stays empty.
  ''' </summary>
  Private Sub SortItems(ByVal sortType As ESortType, Optional ByVal compX As AComponent = Nothing)

    If compX Is Nothing Then
      Dim RootNode As AComponent
      RootNode = m_ComponentItems.Find(AddressOf IsRootComponent)

      If Not RootNode Is Nothing Then
        m_SortedComponentItems.Add(RootNode)
        SortItems(sortType, RootNode)
      End If

    Else
      Dim child As TestForChildren
      child = New TestForChildren(compX)

      Dim listOfSortedComponents As List(Of AComponent)
      listOfSortedComponents = New List(Of AComponent)
      listOfSortedComponents = m_ComponentItems.FindAll(AddressOf child.IsChildrenForThisComponent)

      If listOfSortedComponents.Count = 0 Then Exit Sub

      Dim sortedComp As AComponent

      ' Children of the root always use the chosen order. Deeper down, alphabetic order always
      ' applies, but tab or weight order applies only when the parent allows it. Otherwise the
      ' children keep the container order found in m_ComponentItems.
      If IsRootComponent(compX) Then
        Select Case sortType
          Case ESortType.Alphabetic
            listOfSortedComponents.Sort(AddressOf AlphabeticComparer)

          Case ESortType.TabOrder
            listOfSortedComponents.Sort(AddressOf TabOrderComparer)

          Case ESortType.Weight
            listOfSortedComponents.Sort(AddressOf WeightComparer)

        End Select

        For Each sortedComp In listOfSortedComponents
          m_SortedComponentItems.Add(sortedComp)
        Next sortedComp

      Else
        Select Case sortType
          Case ESortType.Alphabetic
            listOfSortedComponents.Sort(AddressOf AlphabeticComparer)

          Case ESortType.TabOrder
            If compX.CanSortByLocationAndByTabOrder Then
              listOfSortedComponents.Sort(AddressOf TabOrderComparer)
            End If

          Case ESortType.Weight
            If compX.CanSortByLocationAndByTabOrder Then
              listOfSortedComponents.Sort(AddressOf WeightComparer)
            End If

        End Select

        For Each sortedComp In listOfSortedComponents
          m_SortedComponentItems.Add(sortedComp)
        Next sortedComp

      End If

      'Start sorting any children.
      For Each sortedComp In listOfSortedComponents
        SortItems(sortType, sortedComp)
      Next sortedComp

    End If

  End Sub

  ''' <summary>
  ''' Nothing sorts before any record. List.Sort is not stable, so records with equal Weight may
  ''' come out in either order.
  ''' </summary>
  Private Function WeightComparer(ByVal x As AComponent, ByVal y As AComponent) As Int32
    If x Is Nothing Then
      If y Is Nothing Then
        Return 0
      Else
        Return -1
      End If

    Else
      If (y Is Nothing) Then
        Return 1
      Else
        Return x.Weight.CompareTo(y.Weight)
      End If

    End If

  End Function

  ''' <summary>
  ''' Components without a readable TabIndex keep the placeholder 2147483647 and sort after all real
  ''' tab indexes.
  ''' </summary>
  Private Function TabOrderComparer(ByVal x As AComponent, ByVal y As AComponent) As Int32
    If x Is Nothing Then
      If y Is Nothing Then
        Return 0

      Else
        Return -1

      End If
    Else
      If y Is Nothing Then
        Return 1

      Else
        Return x.TabIndex.CompareTo(y.TabIndex)

      End If
    End If
  End Function

  ''' <summary>
  ''' The Nonvisual Items folder always sorts last. Other captions are compared with
  ''' String.CompareTo, which is culture-sensitive.
  ''' </summary>
  Private Function AlphabeticComparer(ByVal x As AComponent, ByVal y As AComponent) As Int32
    If x Is Nothing Then
      If y Is Nothing Then
        Return 0
      Else
        Return -1
      End If
    Else
      If y Is Nothing Then
        Return 1

      Else
        If x.NodeText.Equals(NONVISUAL) Then
          If y.NodeText.Equals(NONVISUAL) Then
            Return 0
          Else
            Return 1
          End If
        ElseIf y.NodeText.Equals(NONVISUAL) Then
          Return -1
        Else
          Return x.NodeText.CompareTo(y.NodeText)
        End If

      End If

    End If

  End Function

  ''' <summary>
  ''' Predicate for ProcessComponents: true for records filed under the Nonvisual Items folder.
  ''' </summary>
  Private Shared Function HasNonVisualChildren(ByVal cmpX As AComponent) As Boolean
    Return (cmpX.ParentKey = NONVISUAL)
  End Function

  Private Shared Function GetNonVisualItemsFolder(ByVal cmpX As AComponent) As Boolean
    Return (cmpX.Key = NONVISUAL)
  End Function

  ''' <summary>
  ''' A root record is one with an empty ParentKey. GetParentComponentKey returns that empty key for
  ''' the designer's root component.
  ''' </summary>
  Private Shared Function IsRootComponent(ByVal cmpX As AComponent) As Boolean
    Return (cmpX.ParentKey.Length = 0)
  End Function

  ' The ParentComponent contains the component who will be the Parent node in the
  ' Tree if the Designer component has sub-items
  Private Function GetParentComponentKey(ByVal compX As System.ComponentModel.IComponent) As String
    ' Errors are skipped rather than thrown. A key that ends up empty is replaced by the Nonvisual
    ' Items folder at the end.
    On Error Resume Next

    Dim sKey As String
    Dim ctrlParent As Control
    Dim webctrlParent As System.Web.UI.Control
    Dim compType As Type

    ' The root has no parent; its empty key is what IsRootComponent looks for.
    If compX Is m_oDesignerHost.RootComponent Then Return String.Empty

    sKey = String.Empty
    compType = TypeDescriptor.GetReflectionType(compX)
    ' Known item types are filed under their owning control by name. These cases compare exact
    ' type names, so subclasses fall through to the checks in Case Else.
    Select Case compType.FullName
      Case GetType(ColumnHeader).FullName
        sKey = CType(compX, ColumnHeader).ListView.Name

      Case GetType(MenuItem).FullName
        sKey = CType(compX, MenuItem).Parent.Site.Name

      Case GetType(ToolBarButton).FullName
        sKey = CType(compX, ToolBarButton).Parent.Name

      Case GetType(StatusBarPanel).FullName
        sKey = CType(compX, StatusBarPanel).Parent.Name

      Case GetType(StatusStrip).FullName
        sKey = CType(compX, StatusStrip).Parent.Name

      Case GetType(ToolStripPanel).FullName
        sKey = CType(compX, ToolStripPanel).Parent.Name

      Case Else
        ' IsSubclassOf excludes the base type itself. A tool strip item is filed under its owning
        ' strip, or under its owner item when the strip's name is empty. If Owner is Nothing, the
        ' error is skipped and the owner item is tried instead.
        If compType.IsSubclassOf(GetType(ToolStripItem)) Then
          Dim ToolStripItemX As ToolStripItem = CType(compX, ToolStripItem)
          sKey = ToolStripItemX.Owner.Name
          If sKey.Length = 0 Then
            sKey = ToolStripItemX.OwnerItem.Name
          End If
          ToolStripItemX = Nothing

        ElseIf compType.IsSubclassOf(GetType(DataGridViewElement)) Then
          Dim oGridElement As DataGridViewElement = CType(compX, DataGridViewElement)
          sKey = oGridElement.DataGridView.Name
          oGridElement = Nothing

        ElseIf compType.FullName = GetType(ContextMenuStrip).FullName Then
          ' Both ContextMenuStrip and PrintPreviewDialog are controls, so these checks must stay
          ' before the general Control branch. Otherwise they would be filed under their Parent.
          sKey = NONVISUAL

        ElseIf compType.FullName = GetType(PrintPreviewDialog).FullName Then
          sKey = NONVISUAL

        ElseIf compType.IsSubclassOf(GetType(Control)) Then
          ' A control is filed under its Parent's key, computed recursively. A button inside
          ' panel1 on the form gets "panel1" as its parent key.
          ctrlParent = CType(compX, Control).Parent
          sKey = GetComponentKey(ctrlParent)

        ElseIf compType.IsSubclassOf(GetType(System.Web.UI.Control)) Then
          webctrlParent = CType(compX, System.Web.UI.Control).Parent
          sKey = GetComponentKey(webctrlParent)

        End If

    End Select

    ' Anything still without a parent, such as a component with no visual owner, goes to the
    ' Nonvisual Items folder.
    If sKey.Length = 0 Then sKey = NONVISUAL

    Return sKey
  End Function

  ''' <summary>
  ''' A component whose site name is found in the container is keyed by that name alone. Any other
  ''' component gets its parent's key in front, as in "splitContainer1.Panel1", which is the form
  ''' GetComponentByKey resolves.
  ''' </summary>
  Private Function GetComponentKey(ByVal compX As System.ComponentModel.IComponent) As String
    On Error Resume Next

    Dim ComponentOnRoot As System.ComponentModel.IComponent
    Dim sKey As String, sParentKey As String

    sKey = compX.Site.Name
    ComponentOnRoot = m_oDesignerHost.Container.Components(compX.Site.Name)

    If ComponentOnRoot Is Nothing Then
      sParentKey = GetParentComponentKey(compX)
      sKey = sParentKey & "." & sKey
    End If

    Return sKey
  End Function

  ''' <summary>
  ''' Turns one designer component into an AComponent and appends it unless its key is already
  ''' present. It then recurses into the built-in panels of ToolStripContainer and SplitContainer
  ''' and into web child controls, passing the new record as their parent. index seeds TabIndex and
  ''' is replaced when the component has a readable TabIndex.
  ''' </summary>
  Private Sub AddComponent(ByVal compX As System.ComponentModel.IComponent, ByVal index As Int32, Optional ByVal ParentComponent As AComponent = Nothing)
    Dim bDuplicated As Boolean
    Dim ctrlX As System.Windows.Forms.Control = Nothing
    Dim webCtrl As System.Web.UI.Control = Nothing
    Dim compType As Type = TypeDescriptor.GetReflectionType(compX)

    Try
      ' Each cast throws for the wrong kind of component, and the empty catches leave the variable
      ' Nothing. This is how Windows Forms controls, web controls and plain components are told
      ' apart.
      ctrlX = CType(compX, System.Windows.Forms.Control)
    Catch
    End Try

    Try
      If ctrlX Is Nothing Then webCtrl = CType(compX, System.Web.UI.Control)
    Catch
    End Try

    Dim Parent As String = ""
    If ParentComponent Is Nothing Then
      Parent = GetParentComponentKey(compX)
    Else
      Parent = ParentComponent.Key
    End If

    Dim compChild As New AComponent(m_bShowTextName, m_bShowType, m_bShortFormForSWF)

    With compChild
      If Not webCtrl Is Nothing Then
        If ParentComponent Is Nothing Then
          .Key = compX.Site.Name
        Else
          Dim lPos As Int32 = -1
          ' Literal markup between web controls is keyed by its text up to the first space. A ">"
          ' is added when that text begins with "<", so "<div class='x'>" becomes "<div>".
          If compType.FullName = GetType(System.Web.UI.LiteralControl).FullName Then
            'The type is the html or text located in-between asp controls
            Dim literalX As System.Web.UI.LiteralControl = CType(webCtrl, System.Web.UI.LiteralControl)
            .Key = literalX.Text
            lPos = .Key.IndexOf(" ")
            If lPos > 0 Then .Key = .Key.Substring(0, lPos).Trim
            If .Key.StartsWith("<") And Not .Key.EndsWith(">") Then
              .Key &= ">"
            End If
          Else
            .Key = webCtrl.UniqueID
          End If
          ' Only the part after the last "$" is kept, so a UniqueID of "ctl00$Main$Button1"
          ' becomes "Button1".
          lPos = .Key.LastIndexOf("$")
          If lPos > 0 Then
            .Key = .Key.Substring(lPos + 1)
          End If
        End If
        .Name = .Key

      Else
        If ParentComponent Is Nothing Then
          .Key = compX.Site.Name
        Else
          .Key = Parent & "." & compX.Site.Name
        End If
        .Name = .Key

      End If

      .ParentKey = Parent
      .ClassName = TypeDescriptor.GetClassName(compX)
      .TabIndex = index
      .IsControl = (Not ctrlX Is Nothing) Or (Not webCtrl Is Nothing)
      .AssemblyName = compType.Assembly.ToString
      .ControlType = compType.ToString

      ' Tool strips and their items are never reordered by position or tab order; containers and
      ' other scrollable controls are. A dotted key takes the parent record's setting.
      If compType.IsSubclassOf(GetType(System.Windows.Forms.ToolStrip)) Then
        .CanSortByLocationAndByTabOrder = False
      ElseIf compType.IsSubclassOf(GetType(System.Windows.Forms.ToolStripItem)) Then
        .CanSortByLocationAndByTabOrder = False
      ElseIf GetType(System.ComponentModel.IContainer).IsAssignableFrom(compType) Then
        .CanSortByLocationAndByTabOrder = True
      ElseIf compType.IsSubclassOf(GetType(System.Windows.Forms.ScrollableControl)) Then
        .CanSortByLocationAndByTabOrder = Not (compType.FullName = GetType(System.Windows.Forms.ToolStrip).FullName)
      ElseIf .Key.Contains(".") Then
        .CanSortByLocationAndByTabOrder = ParentComponent.CanSortByLocationAndByTabOrder
      Else
        .CanSortByLocationAndByTabOrder = True
      End If

      .TabStop = False
      .TabIndex = index
      .Text = ""
      .Left = NOTDEFINED
      .Top = NOTDEFINED

      If .IsControl Then
        Dim propColl As PropertyDescriptorCollection = Nothing
        Try
          propColl = TypeDescriptor.GetProperties(compX)
        Catch
        End Try
        If Not propColl Is Nothing Then
          Try
            ' Each property is read separately. A control missing one property keeps the default
            ' for that property and still gets the others.
            .TabStop = CBool(propColl("TabStop").GetValue(compX))
          Catch
          End Try

          Try
            .TabIndex = CShort(propColl("TabIndex").GetValue(compX))
          Catch
          End Try

          Try
            .Text = CStr(propColl("Text").GetValue(compX))
            .Text = Replace(.Text, "&", "")
          Catch
          End Try

          Try
            ' CShort throws for values outside −32768 to 32767. The catch leaves NOTDEFINED, so
            ' such a control gets the maximum weight.
            .Left = CShort(propColl("Left").GetValue(compX))
          Catch ex As Exception
          End Try

          Try
            .Top = CShort(propColl("Top").GetValue(compX))
          Catch ex As Exception
          End Try
        End If
      End If

      .SetData()
    End With

    ' The first record with a given key wins and later duplicates are dropped. The recursion below
    ' still runs for the dropped component's children.
    bDuplicated = False
    Dim compX_Check As AComponent
    For Each compX_Check In m_ComponentItems
      If compX_Check.Key = compChild.Key Then
        bDuplicated = True
        Exit For
      End If
    Next

    If Not bDuplicated Then m_ComponentItems.Add(compChild)

    If compType.FullName = GetType(System.Windows.Forms.ToolStripContainer).FullName Then
      With CType(compX, System.Windows.Forms.ToolStripContainer)
        AddComponent(.ContentPanel, index, compChild)
        AddComponent(.LeftToolStripPanel, index, compChild)
        AddComponent(.RightToolStripPanel, index, compChild)
        AddComponent(.TopToolStripPanel, index, compChild)
        AddComponent(.BottomToolStripPanel, index, compChild)
      End With

    ElseIf compType.FullName = GetType(System.Windows.Forms.SplitContainer).FullName Then
      With CType(compX, System.Windows.Forms.SplitContainer)
        AddComponent(.Panel1, index, compChild)
        AddComponent(.Panel2, index, compChild)
      End With

    ElseIf Not webCtrl Is Nothing Then
      Try
        Dim webChild As System.Web.UI.Control
        ' A web child that fails is skipped without stopping its siblings.
        For Each webChild In webCtrl.Controls
          Try
            AddComponent(webChild, index, compChild)
          Catch
          End Try
        Next
      Catch
      End Try

    End If
  End Sub

  ''' <summary>
  ''' Passes every container component to AddComponent with the placeholder tab index. The Nonvisual
  ''' Items folder is then added under the root, but only when at least one record was filed there.
  ''' The folder has no position and the maximum tab index, so it sorts after placed items by weight
  ''' and last alphabetically.
  ''' </summary>
  Private Sub ProcessComponents(ByVal desX As IDesignerHost, ByVal RootComponent As System.ComponentModel.IComponent)
    If desX Is Nothing Then Return
    Dim compX As System.ComponentModel.IComponent
    Dim index As Int32

    ' Clears the list again so this method does not depend on the caller having done so.
    m_ComponentItems.Clear()

    For index = 0 To desX.Container.Components.Count - 1
      Try
        compX = Nothing
        compX = desX.Container.Components(index)
      Catch
        compX = Nothing
      End Try
      ' Components that the indexer cannot return are skipped.
      If compX Is Nothing Then Continue For
      AddComponent(compX, MAXINTEGER)
    Next

    If Not m_ComponentItems.Find(AddressOf HasNonVisualChildren) Is Nothing Then
      Dim compX2 As AComponent = New AComponent(m_bShowTextName, m_bShowType, m_bShortFormForSWF)

      With compX2
        .Key = NONVISUAL
        .Name = .Key

        .ParentKey = RootComponent.Site.Name
        .ClassName = "nonvisualitems"
        .TabStop = False
        .TabIndex = MAXINTEGER
        .Text = ""
        .Left = NOTDEFINED
        .Top = NOTDEFINED
        .AssemblyName = ""
        .ControlType = ""

        .SetData()
      End With

      m_ComponentItems.Add(compX2)
    End If
  End Sub
#End Region

#Region "RefreshComponent"

  ''' <summary>
  ''' Public entry for change notifications. It only schedules a refresh that selects the changed
  ''' component, and it is ignored while a rebuild runs.
  ''' </summary>
  Public Sub RefreshComponent(ByVal e As ComponentChangedEventArgs)
    If Not m_bCanRefresh Then Exit Sub
    Dim sKey As String = ""

    Try
      sKey = GetComponentKey(CType(e.Component, System.ComponentModel.IComponent))
    Catch ex As Exception
    End Try

    StartRefreshTimer(sKey)
  End Sub
#End Region

#Region "GetActiveProjectItem"
  ''' <summary>
  ''' Returns Nothing when there is no active document, because the error is skipped.
  ''' </summary>
  Private Function GetActiveProjectItem() As EnvDTE.ProjectItem
    On Error Resume Next

    Return m_dteMain.ActiveDocument.ProjectItem
  End Function
#End Region

  ''' <summary>
  ''' VB's And evaluates all three tests. A Nothing member, new value or old value throws inside the
  ''' Try, and the change then counts as new.
  ''' </summary>
  Private Function SamePropertyChangedEventTriggeredAgain(ByVal e As ComponentChangedEventArgs) As Boolean
    Dim SamePropertyChange As Boolean = False

    Try
      If (e.Member.Name.ToLower.Equals(m_PropName.ToLower)) And _
        (e.NewValue.ToString.Equals(m_NewValue)) And _
        (e.OldValue.ToString.Equals(m_OldValue)) Then
        SamePropertyChange = True
      End If

    Catch ex As Exception
    End Try

    Return SamePropertyChange
  End Function

  ''' <summary>
  ''' The fields are assigned one by one. If a later value throws, the earlier fields already hold
  ''' the new change.
  ''' </summary>
  Private Sub CacheChangedProperty(ByVal e As ComponentChangedEventArgs)
    Try
      m_PropName = e.Member.Name
      m_NewValue = e.NewValue.ToString
      m_OldValue = e.OldValue.ToString
    Catch ex As Exception
    End Try
  End Sub

#Region "OnComponentChanged event"

  ''' <summary>
  ''' The selected key is captured before the transaction check, so TransactionClosed can select it
  ''' after its refresh. Outside a transaction, a change that is not a repeat schedules the refresh
  ''' directly.
  ''' </summary>
  Private Sub OnComponentChanged(ByVal sender As Object, ByVal e As ComponentChangedEventArgs)
    If m_bStopEventTriggers Then Return
    If e Is Nothing Then Exit Sub

    Try
      m_sSelCompKey = ""
      m_sSelCompKey = GetComponentKey(DesignerHelper.GetSelectedComponent(m_oDesignerHost))

    Catch ex As Exception
    End Try

    If m_bTransactionInProgress Then Exit Sub

    ' Designers can raise the same change more than once. Identical repeats, compared on
    ' member (ignoring case), new value and old value, are ignored.
    If SamePropertyChangedEventTriggeredAgain(e) Then
      Exit Sub
    End If

    CacheChangedProperty(e)

    StartRefreshTimer(m_sSelCompKey)
  End Sub

#End Region

#Region "OnComponentAdded event"

  ''' <summary>
  ''' Records a component only when the designer is not loading and the transaction description
  ''' begins with the toolbox-creation or single-paste text. The description is matched as literal
  ''' English text. While a transaction is open, OnDesignerTransactionClosed is attached once, so
  ''' the component is handed over after the transaction closes.
  ''' </summary>
  Private Sub OnComponentAdded(ByVal sender As Object, ByVal e As ComponentEventArgs)
    If m_bStopEventTriggers Then Return

    Try
      If m_oDesignerHost.Loading = False Then
        Dim sTransactionDescription As String = ""

        sTransactionDescription = m_oDesignerHost.TransactionDescription
        If sTransactionDescription.StartsWith("Creating components in tool") Then
          m_oNewComponent = e.Component
        ElseIf sTransactionDescription.StartsWith("Paste 1 components") Then
          m_oNewComponent = e.Component
        Else
          m_oNewComponent = Nothing
        End If

        If (m_oNewComponent IsNot Nothing) Then
          If (m_oDesignerHost.InTransaction) Then
            If Not m_bInTransaction Then
              m_bInTransaction = True
              AddHandler m_oDesignerHost.TransactionClosed, AddressOf Me.OnDesignerTransactionClosed
            End If
          End If
        End If
      End If

    Catch ex As Exception
    End Try
  End Sub
#End Region

  Private Sub OnComponentRemoved(ByVal sender As Object, ByVal ce As ComponentEventArgs)

    If m_bStopEventTriggers Then Return
    If m_bTransactionInProgress Then Exit Sub

  End Sub

  Private Sub OnComponentRemoving(ByVal sender As Object, ByVal ce As ComponentEventArgs)
    If m_bStopEventTriggers Then Return
    If m_bTransactionInProgress Then Exit Sub
  End Sub

  Private Sub OnComponentRename(ByVal sender As Object, ByVal ce As ComponentRenameEventArgs)
    If m_bStopEventTriggers Then Return
    If m_bTransactionInProgress Then Exit Sub
  End Sub

  ''' <summary>
  ''' Follows the designer's primary selection into the tree, except during a transaction. A
  ''' selection that is not a component makes the cast throw, leaves CompX Nothing, and exits.
  ''' </summary>
  Private Sub OnSelectedControlChanged(ByVal sender As Object, ByVal e As EventArgs)
    Dim CompX As System.ComponentModel.IComponent = Nothing

    m_sSelCompKey = ""

    Try
      CompX = CType(m_oSelection.PrimarySelection, System.ComponentModel.IComponent)
      m_sSelCompKey = GetComponentKey(CompX)

    Catch ex As Exception
    End Try

    If CompX Is Nothing Then Exit Sub

    If Not m_bTransactionInProgress Then
      SelectComponent_InTree(m_sSelCompKey)
    End If

  End Sub

#Region "OnActiveDesignerChanged event"
  ''' <summary>
  ''' Rebuilds and selects the new designer's current selection; if that lookup fails, the refresh
  ''' still runs without a key. The rebuild itself reads m_oDesignerHost.
  ''' </summary>
  Private Sub OnActiveDesignerChanged(ByVal sender As Object, ByVal e As ActiveDesignerEventArgs)
    Dim sKey As String = ""

    Try
      sKey = GetComponentKey(DesignerHelper.GetSelectedComponent(e.NewDesigner))
    Catch
    End Try

    RefreshTree(sKey)
  End Sub
#End Region

#Region "Designer Events"
  ''' <summary>
  ''' Clearing the key lets changes made inside the transaction choose which component to select
  ''' when it closes.
  ''' </summary>
  Private Sub m_oDesignerHost_TransactionOpened(ByVal sender As Object, ByVal e As EventArgs) Handles m_oDesignerHost.TransactionOpened

    m_bTransactionInProgress = True
    m_sSelCompKey = ""

  End Sub

  ''' <summary>
  ''' Only starts the timer; the refresh itself runs later from the timer, with the key gathered
  ''' during the transaction.
  ''' </summary>
  Private Sub m_oDesignerHost_TransactionClosed(ByVal sender As Object, ByVal e As System.ComponentModel.Design.DesignerTransactionCloseEventArgs) Handles m_oDesignerHost.TransactionClosed

    StartRefreshTimer(m_sSelCompKey)
    m_bTransactionInProgress = False

  End Sub

  ''' <summary>
  ''' One-shot handler that detaches itself first. When the new-control setting is on (default 1),
  ''' NewControlSpy receives the new component, and a refresh follows if it handled it. The Finally
  ''' resets m_bInTransaction on every path, including the early exit, so the next added component
  ''' can attach the handler again.
  ''' </summary>
  Private Sub OnDesignerTransactionClosed(ByVal sender As Object, ByVal e As DesignerTransactionCloseEventArgs)
    Try
      RemoveHandler m_oDesignerHost.TransactionClosed, AddressOf Me.OnDesignerTransactionClosed

      If m_oNewComponent Is Nothing Then Exit Sub
      ' Read on every new component, so changes to the setting apply to the next one.
      Dim bEnabled As Boolean = m_oAppSettings_HKCU.GetSetting("Designer Tools\NewControlSpy", "Enable", 1)

      If bEnabled Then
        Dim specControlSpy As NewControlSpy = New NewControlSpy(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer, m_oWorkspace, m_dteMain.ActiveWindow)
        AddHandler specControlSpy.ApplyChanges, AddressOf Me.OnChangeNameAndText

        Dim bWasHandled As Boolean = specControlSpy.HandleNewControl(m_oNewComponent, m_oDesignerHost)

        RemoveHandler specControlSpy.ApplyChanges, AddressOf Me.OnChangeNameAndText
        specControlSpy.Shutdown()
        specControlSpy = Nothing

        If bWasHandled Then
          StartRefreshTimer()
        End If
      End If

      m_oNewComponent = Nothing
      m_bInTransaction = False

    Catch ex As Exception
      Globals.Utils.ExceptionMessage("Exception while handling the new component.", ex)
    Finally
      m_bInTransaction = False
    End Try
  End Sub

  ''' <summary>
  ''' NewControlSpy reports the key it applied, and the timed refresh then selects that component.
  ''' </summary>
  Private Sub OnChangeNameAndText(ByVal ComponentKey As String)
    StartRefreshTimer(ComponentKey)
  End Sub

#End Region

  ''' <summary>
  ''' Lets other code suppress the designer event handlers, as DeleteComponent does internally.
  ''' </summary>
  Public Property StopEventTriggers() As Boolean
    Get
      Return m_bStopEventTriggers
    End Get
    Set(ByVal Value As Boolean)
      m_bStopEventTriggers = Value
    End Set
  End Property

  ''' <summary>
  ''' Stopping first means each Start produces one refresh. The key used is the one pending when the
  ''' timer fires, not when it was started.
  ''' </summary>
  Private Sub m_tmrRefresh_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles m_tmrRefresh.Elapsed
    m_tmrRefresh.Stop()
    RefreshTree(m_sSelCompKey)
  End Sub

#Region "DesignerExplorerCommandbars"
  ''' <summary>
  ''' Registers this window's IDE commands and builds its command bar. The command names come from
  ''' the outer class constants, which HandleCommand and ShowPopup also match on.
  ''' </summary>
  Friend Class DesignerExplorerCommandbars

#Region "Private members"

    Private m_dteMain As DTE
    Private m_addInMain As AddIn

#End Region

#Region "Public constructor"

    Public Sub New(ByVal DteObject As DTE, ByVal AddInObject As AddIn)
      MyBase.New()

      m_dteMain = DteObject
      m_addInMain = AddInObject

    End Sub

#End Region

#Region "Public Commandbar related functions"

    ''' <summary>
    ''' Each AddCommand links one command name to its caption, tooltip and image.
    ''' </summary>
    Public Sub UISetup_AddCommands()
      Globals.CmbUtils.AddCommand _
      ( _
        m_dteMain, m_addInMain, _
        CmdGoToControl, "Go To Component", "Go to component on Designer", _
        Globals.EResImage.eciGoToControl, "" _
      )

      Globals.CmbUtils.AddCommand _
      ( _
        m_dteMain, m_addInMain, _
        CmdShowProperties, "Show Properties Window", "Show Properties window", _
        Globals.EResImage.eciProperties, "" _
      )

      Globals.CmbUtils.AddCommand _
      ( _
        m_dteMain, m_addInMain, _
        CmdChangeNameAndText, "Change Name and Text", "Change Name and Text properties", _
        Globals.EResImage.eciChangeNameAndText, "" _
      )

      Globals.CmbUtils.AddCommand _
      ( _
        m_dteMain, m_addInMain, _
        CmdRefresh, "Refresh", "Refresh Designer Explorer", _
        Globals.EResImage.eciRefresh, "" _
      )

      Globals.CmbUtils.AddCommand _
      ( _
        m_dteMain, m_addInMain, _
        CmdBringToFront, "Bring To Front", "Bring to Front", _
        Globals.EResImage.eciBringToFront, "" _
      )

      Globals.CmbUtils.AddCommand _
      ( _
        m_dteMain, m_addInMain, _
        CmdSendToBack, "Send To Back", "Send to Back", _
        Globals.EResImage.eciSendToBack, "" _
      )

      Globals.CmbUtils.AddCommand _
      ( _
        m_dteMain, m_addInMain, _
        CmdDelete, "Delete", "Delete Component", _
        Globals.EResImage.eciDelete, "" _
      )

    End Sub

    Public Sub UISetup_AddCommandbars()
      Dim oCmdBar As CommandBar

      ' When the command bar cannot be obtained, no buttons are added.
      oCmdBar = Globals.CmbUtils.GetCommandbar(m_dteMain, CMB_DesignerExplorer, True)
      If oCmdBar Is Nothing Then Exit Sub

      Globals.CmbUtils.AddButton( _
        m_dteMain, m_addInMain, oCmdBar, _
        CmdGoToControl, "Go To Component", "Go to component on Designer", _
        Globals.EResImage.eciGoToControl, "", False, _
        MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing _
      )

      Globals.CmbUtils.AddButton( _
        m_dteMain, m_addInMain, oCmdBar, _
        CmdShowProperties, "Show Properties Window", "Show Properties window", _
        Globals.EResImage.eciProperties, "", False, _
        MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing _
      )

      Globals.CmbUtils.AddButton( _
        m_dteMain, m_addInMain, oCmdBar, _
        CmdChangeNameAndText, "Change Name and Text", "Change Name and Text properties", _
        Globals.EResImage.eciChangeNameAndText, "", True, _
        MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing _
      )

      Globals.CmbUtils.AddButton( _
        m_dteMain, m_addInMain, oCmdBar, _
        CmdRefresh, "Refresh", "Refresh Designer Explorer", _
        Globals.EResImage.eciRefresh, "", True, _
        MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing _
      )

      Globals.CmbUtils.AddButton( _
        m_dteMain, m_addInMain, oCmdBar, _
        CmdBringToFront, "Bring To Front", "Bring to Front", _
        Globals.EResImage.eciBringToFront, "", True, _
        MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing _
      )

      Globals.CmbUtils.AddButton( _
        m_dteMain, m_addInMain, oCmdBar, _
        CmdSendToBack, "Send To Back", "Send to Back", _
        Globals.EResImage.eciSendToBack, "", False, _
        MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing _
      )

      Globals.CmbUtils.AddButton( _
        m_dteMain, m_addInMain, oCmdBar, _
        CmdDelete, "Delete", "Delete Component", _
        Globals.EResImage.eciDelete, "", True, _
        MsoButtonStyle.msoButtonIconAndCaption, "", 0, False, Nothing _
      )

    End Sub
#End Region

  End Class
#End Region

End Class

End Namespace
