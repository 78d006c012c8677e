#Region "Imports"

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Runtime.InteropServices
Imports System.Timers
Imports System.Web

Imports EnvDTE
Imports EnvDTE80

Imports DraraRen
Imports GalvaVan

Imports Microsoft.VisualStudio.CommandBars

Imports DAO

Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Globals.CommandbarGlobals
Imports SyvoRix.CodeSMART10.Utility
Imports SyvoRix.CodeSMART10.VtenGoodies

#End Region

Namespace SubsystemDesigner
''' ------------------------------------------------------------------------
Public Class DesignerExplorer

#Region "Variables"

    ' ---------------- general variables
    Private m_bStopEventTriggers As Boolean

    ''' <summary>
    ''' Settings section under which the sort type and the three caption options (ShowTextName,
    ''' ShowType, ShortFormForSystemWindowForms) are read.
    ''' </summary>
    Public Const S_REG_KEY As String = "DesignerExplorer"
    ''' <summary>
    ''' Tool-window name used as the caption that ResetCaptions restores, and inside the error
    ''' messages of InsureCreated.
    ''' </summary>
    Const S_DesignerExplorer As String = "Designer Explorer"

    ''' <summary>
    ''' The IDE automation object and the add-in; these two are all that the second constructor and
    ''' DesignerExplorerCommandbars need.
    ''' </summary>
    Private m_dteMain As DTE2
    Private m_addinMain As AddIn
    ''' <summary>
    ''' Settings stores handed on to the tree object and to NewControlSpy; only the HKCU store is
    ''' read directly by this class.
    ''' </summary>
    Private m_oAppSettings_HKCU As CAppSettings
    Private m_oAppSettings_HKLM As CAppSettings

    ''' <summary>
    ''' The database server and DAO workspace are not used by this class itself; they are only
    ''' passed through to each NewControlSpy it creates.
    ''' </summary>
    Private m_oDBServer As Globals.DbServer
    Private m_oWorkspace As DAO.Workspace

#End Region '------------------------------------------------------VARIABLES

#Region "Constants"

    ' --- Commandbar

    Const CMB_DesignerExplorer As String = "Designer Explorer - by CodeSMART"

    ''' <summary>
    ''' Every command name starts with "DesignerExplorer_", the prefix HandleCommand tests before
    ''' forwarding to the tree object, so a new command must keep that prefix to reach it.
    ''' </summary>
    Public Const CmdGoToControl = "DesignerExplorer_GoToControl"
    Public Const CmdShowProperties = "DesignerExplorer_ShowProperties"
    Public Const CmdChangeNameAndText = "DesignerExplorer_ChangeNameAndText"
    Public Const CmdRefresh = "DesignerExplorer_Refresh"
    Public Const CmdLockControls = "DesignerExplorer_LockControls"
    Public Const CmdBringToFront = "DesignerExplorer_BringToFront"
    Public Const CmdSendToBack = "DesignerExplorer_SendToBack"
    Public Const CmdDelete = "DesignerExplorer_Delete"

#End Region

#Region "Window Management"

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Main constructor.
    ''' 07-15-05      Case #21542.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Sub New(ByVal DteObject As DTE2, _
                   ByVal AddinObject As AddIn, _
                   ByVal AppSettingsObject_HKCU As CAppSettings, _
                   ByVal AppSettingsObject_HKLM As CAppSettings, _
                   ByVal DbServerObject As DbServer, _
                   ByVal csWorkspace As DAO.Workspace)
        ' Stores the services, reads the saved sort type, and prepares the refresh timer and item
        ' lists. The tree object and its window are not made here but on first use, through
        ' InsureCreated.
        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM

        m_oDBServer = DbServerObject
        m_oWorkspace = csWorkspace

        ' Refreshes are allowed from the start; RefreshTree clears this flag while it rebuilds.
        m_bCanRefresh = True
        m_bTransactionInProgress = False
        Call InitOptions()

        ' A single timer coalesces refresh requests: StartRefreshTimer starts it, and its Elapsed
        ' handler stops it before rebuilding once.
        m_tmrRefresh = New System.Timers.Timer(TMR_INTERVAL)

        ' Elapsed is raised on the thread that owns this hidden control, so each refresh runs on
        ' the UI thread.
        Dim ctlSync As New Control()
        ' Reading Handle forces the hidden control's window handle to be created now, on the
        ' constructing thread; a control without a handle cannot marshal Elapsed calls onto that
        ' thread.
        Dim hSync As IntPtr = ctlSync.Handle
        m_tmrRefresh.SynchronizingObject = ctlSync

        ' Both lists are reused across refreshes; ClearData and ProcessComponents empty them
        ' rather than replacing them.
        m_ComponentItems = New List(Of AComponent)
        m_SortedComponentItems = New List(Of AComponent)

    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Init some options.
    ''' 10-14-05      Case #22401.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Private Sub InitOptions()
        ' The stored value is an ESortType number, and Weight (3) is the default when nothing is
        ' stored. Example: a stored 2 gives TabOrder, while a stored 0 or 7 matches no case and
        ' falls back to Alphabetic.
        Dim nSortType As Integer = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "SortType", CInt(ESortType.Weight))

        Select Case nSortType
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

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Second constructor. Added specially for obtaining command names.
    ''' 08-08-05      Case #21834.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Sub New(ByVal DteObject As DTE2, _
                   ByVal AddinObject As AddIn)
        ' Sets only the IDE and add-in objects, which is enough for UISetup_AddCommands and
        ' UISetup_AddCommandbars. InitOptions is not called and m_bCanRefresh stays False, so
        ' RefreshTree returns at once on an object built this way; its timer also gets no
        ' synchronizing control.
        m_dteMain = DteObject
        m_addinMain = AddinObject

        m_tmrRefresh = New System.Timers.Timer(TMR_INTERVAL)

        m_ComponentItems = New List(Of AComponent)
        m_SortedComponentItems = New List(Of AComponent)
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Sub for adding the 'Designer Explorer' commands.
    ''' 08-08-05      Case #21834.
    ''' 10-27-05      Case #22400 - added 'Refresh'.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Sub UISetup_AddCommands()
        ' Command registration lives in the nested DesignerExplorerCommandbars class, which needs
        ' only the IDE and add-in objects, so a short-lived instance is made for each call.
        Dim oCmdBars As DesignerExplorerCommandbars = _
            New DesignerExplorerCommandbars(m_dteMain, m_addinMain)
        oCmdBars.UISetup_AddCommands()
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Sub for adding the 'Designer Explorer' commandbars.
    ''' 08-08-05      Case #21834.
    ''' 10-27-05      Case #22400 - added 'Refresh'.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Sub UISetup_AddCommandbars()
        Dim oCmdBars As DesignerExplorerCommandbars = _
            New DesignerExplorerCommandbars(m_dteMain, m_addinMain)
        oCmdBars.UISetup_AddCommandbars()
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Call the class.
    ''' 07-15-05      Case #21542.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Function HandleCommand(ByVal CommandName As String) As Boolean
        ' Commands belonging to other tools are rejected without creating anything; only names
        ' carrying this class's prefix trigger the lazy creation below.
        If CommandName.StartsWith("DesignerExplorer_") = False Then
            Return (False)
        End If

        Call InsureCreated()
        ' Creation may already have failed and been reported; the command is then returned as not
        ' handled.
        If m_oDesignerExplorerCOM Is Nothing Then Return (False)
        Return (m_oDesignerExplorerCOM.HandleCommand(CommandName))
    End Function

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Notify the tool that the user modified the Control Panel.
    ''' 02-28-07      Case #25439.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Sub ControlPanelChanged()
        ' Forwards the fixed command ID 17 to the tree object only when that object already
        ' exists; this call never creates it.
        If m_oDesignerExplorerCOM Is Nothing = False Then
            m_oDesignerExplorerCOM.ExecuteCommand(17)
        End If
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Shutdown the class.
    ''' 07-15-05      Case #21542.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Sub Shutdown()
        ' Every step below runs even if an earlier one throws, so a partly built object can still
        ' be torn down.
        On Error Resume Next

        ' Designer services are unsubscribed first, so no event arrives while the fields below are
        ' being released.
        Call ClearEventNotifications()

        If m_tmrRefresh Is Nothing = False Then
            m_tmrRefresh.Stop()
            If m_tmrRefresh.SynchronizingObject Is Nothing = False Then
                ' Disposes the hidden control that the main constructor set as
                ' SynchronizingObject; the second constructor sets none, and the check skips this
                ' step.
                DirectCast(m_tmrRefresh.SynchronizingObject, Control).Dispose()
            End If
            m_tmrRefresh = Nothing
        End If

        m_wndDesignerExplorer = Nothing

        If m_oDesignerExplorerCOM Is Nothing = False Then
            ' Lets the tree object release its own resources before the reference is dropped.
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

#End Region '------------------------------------------Window Management

#Region "UI-->'Designer Explorer' Window"

    ''' <summary>
    ''' Tool window that hosts the tree. It is taken from the tree object in InsureCreated and can
    ''' also be replaced through the Window property.
    ''' </summary>
    Private m_wndDesignerExplorer As Window = Nothing
    ''' <summary>
    ''' Guard against nested or overlapping rebuilds: RefreshTree returns early while this is False,
    ''' and RefreshComponent ignores changes during that time.
    ''' </summary>
    Private m_bCanRefresh As Boolean
    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' The 'Designer Explorer' window.
    ''' 07-07-05      Case #21497.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Property Window() As Window
        Get
            Return m_wndDesignerExplorer
        End Get
        Set(ByVal Value As Window)
            m_wndDesignerExplorer = Value
        End Set
    End Property

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Create the object's objects.
    ''' 07-06-05      Case #21497.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Private Sub InsureCreated()
        ' In Visual Basic, a Static local in an instance method is kept per instance, so each
        ' object attempts creation once. The flag is set even when creation threw, so a failed
        ' attempt is not repeated; callers test m_oDesignerExplorerCOM for Nothing instead.
        Static bCreated As Boolean
        If bCreated = True Then Return

        Try
            ' The field is assigned before Init and Create run, so it is already non-Nothing if
            ' either of them throws.
            m_oDesignerExplorerCOM = New CControlsTreeClass()
            m_oDesignerExplorerCOM.Init(m_dteMain, m_addinMain, _
                m_oAppSettings_HKCU, m_oAppSettings_HKLM)
            m_oDesignerExplorerCOM.Create()

            ' The window comes from the tree object rather than being created here. A failure to
            ' set its tab picture is reported but leaves the tool usable.
            m_wndDesignerExplorer = m_oDesignerExplorerCOM.WindowObject()
            If m_wndDesignerExplorer Is Nothing = False Then
                Try
                    m_wndDesignerExplorer.SetTabPicture( _
                        CommandbarGlobals.GetResourceBitmap(EResImage.eciDesignerExplorer, _
                        m_dteMain))
                Catch ex As Exception
                    Globals.Utils.ExceptionMessage( _
                        "Exception while setting the '" & S_DesignerExplorer & "' window image.", ex)
                End Try
            End If
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while creating the '" & S_DesignerExplorer & _
                "' objects.", ex)
        End Try

        bCreated = True
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Show the 'Designer Explorer' toolwindow.
    ''' 07-06-05      Case #21497.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Sub ShowWindow()
        ' Creates the tool on first use and then rebuilds the tree, because RefreshTree does
        ' nothing while the window is hidden.
        Call InsureCreated()
        If m_oDesignerExplorerCOM Is Nothing Then Return

        m_oDesignerExplorerCOM.ShowWindow()

        ' 10-12-05      Case #22398.
        Me.RefreshTree()
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Clear the view.
    ''' 07-06-05      Case #21497.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Sub Clear()
        If m_oDesignerExplorerCOM Is Nothing = False Then
            m_oDesignerExplorerCOM.Clear()
        End If
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Close the 'Designer Explorer' toolwindow.
    ''' 07-06-05      Case #21497.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Sub CloseWindow()
        If m_wndDesignerExplorer Is Nothing = False Then
            ' Closes the tool window, saving changes, and also clears its Visible flag, which
            ' IsVisible and therefore RefreshTree read.
            m_wndDesignerExplorer.Close(vsSaveChanges.vsSaveChangesYes)
            m_wndDesignerExplorer.Visible = False
        End If
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Reset the toolwindow's caption.
    ''' 09-09-05      Case #22132.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Sub ResetCaptions()
        If m_wndDesignerExplorer Is Nothing = False Then
            m_wndDesignerExplorer.Caption = S_DesignerExplorer
        End If
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Check if the object was created.
    ''' 07-06-05      Case #21497.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Function IsCreated() As Boolean
        ' True once the tree object exists, even if its Init or Create threw.
        Return (m_oDesignerExplorerCOM Is Nothing = False)
    End Function

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Check if the 'Designer Explorer' toolwindow is visible.
    ''' 07-06-05      Case #21497.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Function IsVisible() As Boolean
        ' With no window yet, the tool counts as hidden, which also stops RefreshTree.
        If m_wndDesignerExplorer Is Nothing = False Then
            Return (m_wndDesignerExplorer.Visible)
        Else
            Return False
        End If
    End Function

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Sync the 'Designer Explorer' toolwindow's AutoHides property.
    ''' 07-06-05      Case #21497.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Property AutoHides() As Boolean
        Get
            If m_wndDesignerExplorer Is Nothing = False Then
                Return (m_wndDesignerExplorer.AutoHides)
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If m_wndDesignerExplorer Is Nothing = False Then
                m_wndDesignerExplorer.AutoHides() = Value
            End If
        End Set
    End Property

#End Region '-------------------------------------UI-->'Designer Explorer' Window

#Region "Designer Explorer"

    ''' <summary>
    ''' Tree object that draws the nodes and raises ExecuteCommandAsked for user actions, handled
    ''' further down. It stays Nothing until InsureCreated makes it.
    ''' </summary>
    Private WithEvents m_oDesignerExplorerCOM As CControlsTree = Nothing

    ''' <summary>
    ''' Designer of the active document. Because it is declared WithEvents, each assignment in
    ''' NewWindowActivated moves the TransactionOpened and TransactionClosed handlers to the new
    ''' host automatically.
    ''' </summary>
    Private WithEvents m_oDesignerHost As IDesignerHost

    ''' <summary>
    ''' Services fetched from m_oDesignerHost. RegisterEventNotifications hooks their events and
    ''' ClearEventNotifications unhooks them, and the unhooking must run before these fields are
    ''' replaced.
    ''' </summary>
    Private m_oComponentChange As IComponentChangeService
    Private m_oSelection As ISelectionService
    Private m_oDesignerEvent As IDesignerEventService

    ''' <summary>
    ''' True between the host's TransactionOpened and TransactionClosed. Change and selection
    ''' handlers skip their tree work meanwhile, and TransactionClosed then schedules a single
    ''' refresh.
    ''' </summary>
    Private m_bTransactionInProgress As Boolean
    ''' <summary>
    ''' Key of the component to reselect after the next timed refresh. The change, selection and
    ''' transaction handlers set it, and so does StartRefreshTimer.
    ''' </summary>
    Private m_sSelCompKey As String = ""
    ''' <summary>
    ''' True while OnDesignerTransactionClosed is attached to the host's TransactionClosed, so that
    ''' handler is added only once per transaction.
    ''' </summary>
    Private m_bInTransaction As Boolean
    ''' <summary>
    ''' Component added by a tool creation or a single paste, waiting for its transaction to close
    ''' so that NewControlSpy can handle it.
    ''' </summary>
    Private m_oNewComponent As IComponent

    Private WithEvents m_tmrRefresh As System.Timers.Timer
    ''' <summary>
    ''' Delay, in milliseconds, between a refresh request and the rebuild it triggers.
    ''' </summary>
    Const TMR_INTERVAL As Double = 100

#End Region '---------------------------------------------Designer Explorer

#Region "ToolTreeCOM"

    ' --- Sorting 
    Const NONVISUAL As String = "Nonvisual Items"
    ''' <summary>
    ''' Marker for an unknown Left or Top. It fits in Short, the type of those fields, and makes
    ''' CalculateWeight return its large fallback value.
    ''' </summary>
    Const NOTDEFINED As Short = -32500
    ''' <summary>
    ''' Equal to Integer.MaxValue. It is the default TabIndex, so items whose tab index cannot be
    ''' read, and the non-visual folder, sort last by tab order.
    ''' </summary>
    Const MAXINTEGER As Integer = 2147483647

    ''' <summary>
    ''' One flattened tree node. ProcessComponents builds one per component, linked to its parent
    ''' only through ParentKey, and SortItems and RebuildTree work from these lists rather than from
    ''' the designer.
    ''' </summary>
    Private Class AComponent
        Public AssemblyName As String
        Public ClassName As String
        Public Component As IComponent
        Public ControlType As String
        ''' <summary>
        ''' Unique within m_ComponentItems. It is a site name, a dotted parent.child name for
        ''' container panels, a shortened Web control ID, or NONVISUAL for the folder node.
        ''' </summary>
        Public Key As String
        Public Left As Short
        Public Name As String
        Public NodeText As String
        Public IsControl As Boolean
        Public CanSortByLocationAndByTabOrder As Boolean
        ''' <summary>
        ''' Empty only for the root component, NONVISUAL for components placed under the folder
        ''' node, and otherwise the parent's Key.
        ''' </summary>
        Public ParentKey As String
        ''' <summary>
        ''' The control's own TabIndex when it can be read; otherwise the index passed to
        ''' AddComponent, which is MAXINTEGER from ProcessComponents.
        ''' </summary>
        Public TabIndex As Integer
        Public TabStop As Boolean
        Public Text As String
        Public Top As Short
        ''' <summary>
        ''' Position score for the Weight sort, computed by SetData from Left and Top.
        ''' </summary>
        Public Weight As Double

        ' ---------------- general variables
        Private m_bShowTextName As Boolean, m_bShowType As Boolean, m_bShortFormForSWF As Boolean

        ''' <summary>
        ''' Caption options are fixed when the item is built; RefreshTree reads them from settings
        ''' before each rebuild.
        ''' </summary>
        Public Sub New(ByVal ShowText As Boolean, ByVal ShowType As Boolean, ByVal ShortForm As Boolean)
            m_bShowTextName = ShowText
            m_bShowType = ShowType
            m_bShortFormForSWF = ShortForm
        End Sub

        ''' <summary>
        ''' Must run after Key, Name, Text, ControlType, Left and Top are set, since both derived
        ''' values depend on them. The folder node shows its Name as is instead of a formatted
        ''' caption.
        ''' </summary>
        Public Sub SetData()
            If Key <> NONVISUAL Then
                NodeText = ProcessCaption(Text)
            Else
                NodeText = Name
            End If

            Weight = CalculateWeight(Left, Top)
        End Sub

        ''' <summary>
        ''' Rows weigh far more than columns: Top is reduced by a sixth of itself and multiplied by
        ''' 16, then Left is added unchanged. Example: Left 10, Top 24 gives (24 - 4) x 16 + 10 =
        ''' 330, and Left 0, Top 30 gives (30 - 5) x 16 = 400, so the first control sorts ahead of
        ''' the second.
        ''' </summary>
        Private Function CalculateWeight(ByVal [Left] As Long, ByVal Top As Long) As Double
            ' Or evaluates both tests. If either coordinate is unknown, the result is far above
            ' any weight reachable from Short coordinates (about 470,000 at most), so such items
            ' sort last by position.
            If [Left] = NOTDEFINED Or Top = NOTDEFINED Then Return 179769313486232.0

            Dim horSpacing As Long = 6
            Dim verSpacing As Long = 16
            Return (Top - Top / horSpacing) * verSpacing + [Left]
        End Function

        ''' <summary>
        ''' Builds the node caption from Text, Name and ControlType. With ShowTextName on, the text
        ''' leads and the name is bracketed; with it off, the name leads and the text is bracketed.
        ''' ShowType appends the type, shortened when ShortForm is on. Example: Name btnOk, Text
        ''' "&amp;OK" and type System.Windows.Forms.Button with all options on give "OK [btnOk]
        ''' Button"; with ShowTextName off they give "btnOk [OK] Button".
        ''' </summary>
        Private Function ProcessCaption(ByVal sText As String) As String
            Dim sResult As String, nLocation As Integer = -1

            ' The short form keeps only what follows the last dot, so System.Windows.Forms.Label
            ' becomes Label; a type with no dot, or one ending in a dot, is left whole.
            Dim sType As String = ControlType
            If m_bShowType Then
                If m_bShortFormForSWF Then
                    If sType.Contains(".") Then
                        If sType.EndsWith(".") = False Then
                            sType = sType.Substring(sType.LastIndexOf(".") + 1)
                        End If
                    End If
                End If
            End If

            If m_bShowTextName = True Then
                ' Blank or whitespace-only text returns early with an ellipsis in place of the
                ' text, for example "... [timer1] Timer" for a component that has no Text.
                If Len(Trim(sText)) = 0 Then
                    If m_bShowType Then
                        If m_bShortFormForSWF Then
                            Return ("... [" + Name + "] " + sType)
                        Else
                            Return ("... [" + Name + "] " + ControlType)
                        End If
                    Else
                        Return ("... [" + Name + "]")
                    End If
                End If

                'Remove the "&" characters.
                sText = Replace(sText, "&", "")

                ' 10-04-05      Case #22320 - Display just the first line of text.
                If sText.Contains(System.Environment.NewLine) OrElse _
                    sText.Contains(Chr(13) & Chr(10)) OrElse _
                    sText.Contains(Chr(10)) Then
                    ' The three line-break forms are tried in turn to find where the first line
                    ' ends; on Windows, the first two are the same string.
                    nLocation = sText.IndexOf(System.Environment.NewLine)
                    If nLocation = -1 Then
                        nLocation = sText.IndexOf(Chr(13) & Chr(10))
                        If nLocation = -1 Then
                            nLocation = sText.IndexOf(Chr(10))
                        End If
                    End If

                    ' The text is cut only when the break comes after the first character; text
                    ' that starts with a line break keeps all its lines.
                    If nLocation > 0 Then
                        sText = sText.Substring(0, nLocation) & "..."
                    End If
                End If

                ' Text longer than 20 characters (measured after trimming) is cut to its first 20,
                ' so "Please enter your name" becomes "Please enter your na... [label1]".
                If Len(Trim(sText)) > 20 Then
                    sResult = Strings.Left(sText, 20) + "... [" + Name + "]"

                    If m_bShowType Then
                        If m_bShortFormForSWF Then
                            sResult += " " & sType
                        Else
                            sResult += " " & ControlType
                        End If
                    End If
                Else
                    If m_bShowType Then
                        If m_bShortFormForSWF Then
                            sResult = sText & " " & "[" & Name & "]" & " " & sType
                        Else
                            sResult = sText & " " & "[" & Name & "]" & " " & ControlType
                        End If
                    Else
                        sResult = sText & " " & "[" & Name & "]"
                    End If
                End If
            Else
                ' Same rules as above with the name first: blank text gives "Name [...]" and long
                ' text gives "Name [first 20 characters...]".
                If Len(Trim(sText)) = 0 Then
                    If m_bShowType Then
                        If m_bShortFormForSWF Then
                            Return (Name & " " & "[...]" & " " & sType)
                        Else
                            Return (Name & " " & "[...]" & " " & ControlType)
                        End If
                    Else
                        Return (Name & " " & "[...]")
                    End If
                End If

                'Remove the "&" characters.
                sText = Replace(sText, "&", "")

                ' 10-04-05      Case #22320 - Display just the first line of text.
                If sText.Contains(System.Environment.NewLine) OrElse _
                    sText.Contains(Chr(13) & Chr(10)) OrElse _
                    sText.Contains(Chr(10)) Then
                    nLocation = sText.IndexOf(System.Environment.NewLine)
                    If nLocation = -1 Then
                        nLocation = sText.IndexOf(Chr(13) & Chr(10))
                        If nLocation = -1 Then
                            nLocation = sText.IndexOf(Chr(10))
                        End If
                    End If

                    If nLocation > 0 Then
                        sText = sText.Substring(0, nLocation) & "..."
                    End If
                End If

                If Len(Trim(sText)) > 20 Then
                    sResult = Name & " " & "[" & Strings.Left(sText, 20) + "...]"

                    If m_bShowType Then
                        If m_bShortFormForSWF Then
                            sResult += " " & sType
                        Else
                            sResult += " " & ControlType
                        End If
                    End If
                Else
                    If m_bShowType Then
                        If m_bShortFormForSWF Then
                            sResult = Name & " " & "[" & sText & "]" & " " & sType
                        Else
                            sResult = Name & " " & "[" & sText & "]" & " " & ControlType
                        End If
                    Else
                        sResult = Name & " " & "[" & sText & "]"
                    End If
                End If
            End If

            Return sResult
        End Function
    End Class

    ''' <summary>
    ''' Holds the state that a one-argument Predicate needs. The node constructor serves
    ''' IsChildrenForThisComponent and the key constructor serves SearchComponent, so each predicate
    ''' must be built with its matching constructor.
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

        ''' <summary>
        ''' A child is any item whose ParentKey equals this node's Key; for example, every item with
        ''' ParentKey "Form1" is a child of the node keyed "Form1".
        ''' </summary>
        Public Function IsChildrenForThisComponent(ByVal testNode As AComponent) As Boolean
            Return (m_Node.Key = testNode.ParentKey)
        End Function

        Public Function SearchComponent(ByVal testNode As AComponent) As Boolean
            Return (m_Key = testNode.Key)
        End Function
    End Class

    ''' <summary>
    ''' m_ComponentItems holds items in the order the designer container lists them.
    ''' m_SortedComponentItems is rebuilt from it on each refresh, in the order the nodes are handed
    ''' to the tree.
    ''' </summary>
    Private m_ComponentItems As List(Of AComponent)
    Private m_SortedComponentItems As List(Of AComponent)

    ''' <summary>
    ''' These numeric values are what InitOptions reads from the SortType setting, so they must not
    ''' change.
    ''' </summary>
    Private Enum ESortType
        Alphabetic = 1
        TabOrder = 2
        Weight = 3
    End Enum
    Private m_SortType As ESortType

#End Region '--------------------------------------------------ToolTreeCOM

#Region "SharedCode"

    ''' <summary>
    ''' Caption options read from settings at the start of each RefreshTree and copied into every
    ''' AComponent built during that refresh.
    ''' </summary>
    Private m_bShowTextName As Boolean, m_bShowType As Boolean, m_bShortFormForSWF As Boolean

    ''' <summary>
    ''' Declares the Windows OutputDebugStringA function under the name ODS; it takes an ANSI
    ''' string.
    ''' </summary>
    Private Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

    ''' <summary>
    ''' Property name, new value and old value of the last change that started a refresh, compared
    ''' by SamePropertyChangedEventTriggeredAgain.
    ''' </summary>
    Private m_PropName As String = ""
    Private m_NewValue As String = ""
    Private m_OldValue As String = ""

#End Region '-----------------------------------------------------SharedCode

#Region "ProcessWindowFocus"

    ''' <summary>
    ''' Each removal pairs with an AddHandler in RegisterEventNotifications. Both methods must list
    ''' the same handlers, or a subscription to an old designer's services stays live.
    ''' </summary>
    Private Sub ClearEventNotifications()
        If Not m_oComponentChange Is Nothing Then
            RemoveHandler m_oComponentChange.ComponentChanged, AddressOf OnComponentChanged
            RemoveHandler m_oComponentChange.ComponentAdded, AddressOf OnComponentAdded
            RemoveHandler m_oComponentChange.ComponentRemoved, AddressOf OnComponentRemoved
            RemoveHandler m_oComponentChange.ComponentRemoving, AddressOf OnComponentRemoving
            RemoveHandler m_oComponentChange.ComponentRename, AddressOf OnComponentRename
        End If

        If Not m_oSelection Is Nothing Then
            RemoveHandler m_oSelection.SelectionChanged, AddressOf OnSelectedControlChanged
        End If

        If Not m_oDesignerEvent Is Nothing Then
            RemoveHandler m_oDesignerEvent.ActiveDesignerChanged, AddressOf OnActiveDesignerChanged
        End If
    End Sub

    ''' <summary>
    ''' Runs only after the three service fields have been set from the current host; any service
    ''' the host does not provide is skipped.
    ''' </summary>
    Private Sub RegisterEventNotifications()
        If Not m_oComponentChange Is Nothing Then
            AddHandler m_oComponentChange.ComponentChanged, AddressOf OnComponentChanged
            AddHandler m_oComponentChange.ComponentAdded, AddressOf OnComponentAdded
            AddHandler m_oComponentChange.ComponentRemoved, AddressOf OnComponentRemoved
            AddHandler m_oComponentChange.ComponentRemoving, AddressOf OnComponentRemoving
            AddHandler m_oComponentChange.ComponentRename, AddressOf OnComponentRename
        End If

        If Not m_oSelection Is Nothing Then
            AddHandler m_oSelection.SelectionChanged, AddressOf OnSelectedControlChanged
        End If

        If Not m_oDesignerEvent Is Nothing Then
            AddHandler m_oDesignerEvent.ActiveDesignerChanged, AddressOf OnActiveDesignerChanged
        End If
    End Sub

    ''' <summary>
    ''' Empties both item lists and the visible tree. On Error Resume Next lets it run even before
    ''' the tree object exists.
    ''' </summary>
    Private Sub ClearData()
        On Error Resume Next

        m_ComponentItems.Clear()
        m_SortedComponentItems.Clear()

        m_oDesignerExplorerCOM.Clear()
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Handle the 'need update' events.
    ''' 07-06-05      Case #21497.
    ''' 09-26-05      Case #22314.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Sub NewWindowActivated(ByVal GotFocus As Window, ByVal LostFocus As Window)
        ' Attaches the tool to the designer of a newly focused document. A window with no
        ' document, project item or file name, or a file other than .vb, .cs, .h or .xaml, returns
        ' early and leaves the current designer and subscriptions in place.
        Dim docX As Document = Nothing
        Try
            docX = GotFocus.Document
        Catch
        End Try

        If docX Is Nothing Then Return

        Dim sFileName As String = ""
        Try
            ' FileNames is 1-based in the automation model. A failure here leaves the name empty,
            ' which the length test below rejects.
            sFileName = docX.ProjectItem.FileNames(1)
        Catch
        End Try

        ' A name of three characters or fewer is rejected before the extension test.
        If sFileName.Length <= 3 Then Return
        ' Extensions are compared ignoring case, so Form1.VB is accepted.
        If sFileName.EndsWith(".vb", True, Nothing) = False AndAlso _
            sFileName.EndsWith(".cs", True, Nothing) = False AndAlso _
            sFileName.EndsWith(".h", True, Nothing) = False AndAlso _
            sFileName.EndsWith(".xaml", True, Nothing) = False Then
            Return
        End If

        ' 10-10-05      Case #22400.
        ' we're certain that we support the active document... get rid of outstanding events
        ClearEventNotifications()

        Try
            ' A code document with no designer yields Nothing here, and the tree is then cleared
            ' below.
            m_oDesignerHost = DesignerHelper.GetDesignerHost(GotFocus)
        Catch
        End Try

        If m_oDesignerHost Is Nothing Then
            ClearData()
            Return
        End If

        ' 10-10-05      Case #22400.
        Try
            ' Items from the previous designer are dropped here; the visible tree keeps its nodes
            ' until the next rebuild.
            m_ComponentItems.Clear()
            m_SortedComponentItems.Clear()

            ' GetService returns Nothing for a service the host lacks, the CType of Nothing stays
            ' Nothing, and RegisterEventNotifications tolerates that.
            m_oComponentChange = CType(m_oDesignerHost.GetService( _
                GetType(IComponentChangeService)), IComponentChangeService)
            m_oSelection = CType(m_oDesignerHost.GetService( _
                GetType(ISelectionService)), ISelectionService)
            m_oDesignerEvent = CType(m_oDesignerHost.GetService( _
                GetType(IDesignerEventService)), IDesignerEventService)

            Call RegisterEventNotifications()
        Catch
        End Try
    End Sub

#End Region '-------------------------------------------ProcessWindowFocus

#Region "Sub Event Handlers"

    ''' <summary>
    ''' Nothing is ignored, but an empty key is still passed on to the tree object.
    ''' </summary>
    Private Sub SelectComponent_InTree(ByVal ComponentKey As String)
        If ComponentKey Is Nothing Then Return
        If m_oDesignerExplorerCOM Is Nothing Then Return

        m_oDesignerExplorerCOM.SelectInTree(ComponentKey)
    End Sub

    ''' <summary>
    ''' User actions in the tree arrive here as a command ID plus an argument string, which is
    ''' usually a component key.
    ''' </summary>
    Private Sub m_oDesignerExplorerCOM_ExecuteCommandAsked(ByRef CommandID As Short, ByRef ExtraArgs As String) Handles m_oDesignerExplorerCOM.ExecuteCommandAsked
        Call ExecuteCommand(CommandID, ExtraArgs)
    End Sub

    ''' <summary>
    ''' Dispatches tree commands; unknown IDs are ignored.
    ''' </summary>
    Private Sub ExecuteCommand(ByVal CommandID As Short, ByVal ExtraArgs As String)
        Select Case CommandID
            Case ECommandID.GoToComponentOnDesigner
                Call GoToComponentOnDesigner(ExtraArgs)
            Case ECommandID.ShowPropertiesWindow
                Call ShowPropertiesWindow()
            Case ECommandID.ChangeNameAndText
                Call ChangeNameAndText(ExtraArgs)
            Case ECommandID.RefreshTree
                ' A user refresh first lifts any leftover block on refreshing, then rebuilds at
                ' once and selects the key passed in ExtraArgs.
                m_bCanRefresh = True
                Call RefreshTree(ExtraArgs)
            Case ECommandID.BringToFront
                Call ChangeZOrder(ECommandID.BringToFront, ExtraArgs)
            Case ECommandID.SendToBack
                Call ChangeZOrder(ECommandID.SendToBack, ExtraArgs)
            Case ECommandID.DeleteComponent
                Call DeleteComponent(ExtraArgs)
            Case ECommandID.SelectComponent
                Call SelectComponent(ExtraArgs)
            Case ECommandID.PopulateCombo
                ' Combo commands are sent straight back to the tree object, which handles them
                ' itself.
                m_oDesignerExplorerCOM.ExecuteCommand(ECommandID.PopulateCombo)
            Case ECommandID.ShowCombo
                m_oDesignerExplorerCOM.ExecuteCommand(ECommandID.ShowCombo)
            Case ECommandID.HideCombo
                m_oDesignerExplorerCOM.ExecuteCommand(ECommandID.HideCombo)
            Case ECommandID.SortByName
                ' A sort choice changes only the in-memory sort type and then rebuilds at once,
                ' which happens only if the window is visible.
                m_SortType = ESortType.Alphabetic
                RefreshTree()
            Case ECommandID.SortByTabOrder
                m_SortType = ESortType.TabOrder
                RefreshTree()
            Case ECommandID.SortByLocation
                m_SortType = ESortType.Weight
                RefreshTree()
            Case ECommandID.PopupShow
                Call ShowPopup(ExtraArgs)
            Case Else

        End Select
    End Sub

    Private Sub ShowPopup(ByVal Args As String)
        ' The first character of Args decides the three component commands: "0" hides Bring to
        ' Front, Send to Back and Delete, and anything else shows them. Every other button is
        ' always made visible before the popup appears.
        Dim bVisible As Boolean = (Args.Substring(0, 1) <> "0")

        'Handle all their controls.
        Dim oCmbBar As CommandBar = GetCommandbar(m_dteMain, CMB_DesignerExplorer, _
            vsCommandBarType.vsCommandBarTypePopup, True)
        If oCmbBar Is Nothing = False Then
            Dim ctlX As CommandBarControl
            For Each ctlX In oCmbBar.Controls
                Dim sCmd As String = GetCommandNameFromControl(m_dteMain, m_addinMain, ctlX)

                ' Note: apply the visibility change jus to 'Bring to Front', 'Send to Back' and 'Delete'.
                If sCmd.Equals(CmdBringToFront) Or _
                    sCmd.Equals(CmdSendToBack) Or _
                    sCmd.Equals(CmdDelete) Then
                    ctlX.Visible = bVisible

                Else
                    ctlX.Visible = True
                End If
            Next
            oCmbBar.ShowPopup()
        End If
    End Sub

    Private Sub DeleteComponent(ByVal ComponentKey As String)
        Dim compX As IComponent = Nothing

        ' Deleting edits the document, so the document must be made modifiable first; if the check
        ' refuses, a standard message is shown and nothing changes.
        If IdeSupport.InsureDocumentIsModifiable(m_dteMain, m_dteMain.ActiveDocument) = False Then
            MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
            Return
        End If

        If Not m_oDesignerHost Is Nothing Then
            Try
                compX = GetComponentByKey(ComponentKey)
            Catch ex As Exception

            End Try

            If compX Is Nothing = False Then
                ' DefaultButton2 makes No the default button, so pressing Enter does not delete.
                If MsgBox("Do you want to delete '" + ComponentKey + "'?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "CodeSMART") = vbYes Then
                    ' The undo context groups the deletion into one undo step named after the key.
                    Dim oCTX As CUndoContext = New CUndoContext()
                    With oCTX
                        Try
                            .Init(m_dteMain)
                            .OpenContext("Delete component: " + ComponentKey, True)

                            ' Component-change handlers are muted while this code drives the
                            ' designer; a single refresh is scheduled in Finally instead.
                            m_bStopEventTriggers = True

                            ' Opens the designer and makes the component the designer's selection
                            ' before the command below is raised.
                            Call GoToComponentOnDesigner(ComponentKey)

                            ' Raises an IDE command by its command-set GUID and ID, with no
                            ' arguments, after the selection step above.
                            m_dteMain.Commands.Raise("{5EFC7975-14BC-11CF-9B2B-00AA00573819}", 17, Nothing, Nothing)

                        Catch ex As Exception
                            MsgBox("Error when deleting the component." & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "CodeSMART")
                        Finally
                            ' Runs whether the command succeeded or threw: the undo context is
                            ' closed, events are re-enabled, and a timed refresh picks up the
                            ' result.
                            If .IsOpen Then .CloseContext()
                            oCTX = Nothing

                            m_bStopEventTriggers = False

                            Call StartRefreshTimer()
                        End Try
                    End With
                End If
            End If
        End If
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Call XtraTools, the 'Name the Controls' spy.
    ''' 12-02-05      Case #22665.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Private Sub ChangeNameAndText(ByVal ExtraArgs As String)
        ' The argument may carry a force flag: "0:button1" gives key button1 without forcing,
        ' "1:button1" forces it, and a plain "button1" forces it too. The key is taken from index
        ' 2, after a one-character flag and the colon.
        Dim sComponentKey As String = ""
        Dim bForceApply As Boolean

        If ExtraArgs.IndexOf(":"c) > 0 Then
            sComponentKey = ExtraArgs.Substring(2)
            bForceApply = (ExtraArgs.Substring(0, 1) <> "0")
        Else
            sComponentKey = ExtraArgs
            bForceApply = True
        End If

        ' And evaluates both sides, so SelectComponent always runs, even when there is no host; in
        ' that case it only queues a refresh.
        If SelectComponent(sComponentKey) Is Nothing = False And m_oDesignerHost Is Nothing = False Then
            Dim sNewKey As String = ""

            GoToComponentOnDesigner(sComponentKey)

            ' The spy works on the designer window just activated by GoToComponentOnDesigner.
            ' ApplyChanges is hooked only for this call, and OnChangeNameAndText schedules a
            ' refresh each time it fires.
            Dim oControlSpy As NewControlSpy = New NewControlSpy(m_dteMain, m_addinMain, _
                m_oAppSettings_HKCU, m_oAppSettings_HKLM, _
                m_oDBServer, m_oWorkspace, m_dteMain.ActiveDocument.ActiveWindow)
            AddHandler oControlSpy.ApplyChanges, AddressOf OnChangeNameAndText
            sNewKey = oControlSpy.HandleSelectedControl(bForceApply)
            RemoveHandler oControlSpy.ApplyChanges, AddressOf OnChangeNameAndText
            oControlSpy.Shutdown()

            ' A renamed component gets a new key, and the refresh then reselects it under that
            ' key. An unchanged or empty key starts no refresh here.
            If sNewKey.Length > 0 AndAlso sNewKey.Equals(sComponentKey) = False Then
                ' 01-31-06      Case #23269.
                Call StartRefreshTimer(sNewKey)
            End If
        End If
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Show the Properties Window.
    ''' 07-15-05      Case #21542.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Private Sub ShowPropertiesWindow()
        ' An existing Properties window is activated. The View.PropertiesWindow command is used
        ' only when none is found among the IDE windows, or when the search throws.
        Dim bFound As Boolean = False

        Try
            Dim winX As Window
            For Each winX In m_dteMain.Windows
                If winX.Type = vsWindowType.vsWindowTypeProperties Then
                    winX.Activate()
                    bFound = True

                    Exit For
                End If
            Next
        Catch
        End Try

        If bFound = False Then
            Try
                m_dteMain.ExecuteCommand("View.PropertiesWindow")
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Error while opening the Properties window.", ex)
            End Try
        End If
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Handle the 'Bring to Front' and 'Send to Back' commands.
    ''' 09-27-05      Case #22315.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Private Sub ChangeZOrder(ByVal cmdID As ECommandID, ByVal ComponentKey As String)
        ' Same modifiability check as DeleteComponent, run before the z-order is changed.
        If IdeSupport.InsureDocumentIsModifiable(m_dteMain, m_dteMain.ActiveDocument) = False Then
            MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
            Return
        End If

        Dim compX As IComponent = SelectComponent(ComponentKey)
        If compX Is Nothing Then Return

        Dim ctlX As Control = Nothing
        Try
            ' Only Windows Forms controls have a z-order here; other components throw on the cast,
            ' and the command then does nothing.
            ctlX = DirectCast(compX, Control)
        Catch ex As Exception  ' Not a Control
        End Try

        If ctlX Is Nothing Then Return

        Try
            If cmdID = ECommandID.BringToFront Then
                ctlX.BringToFront()
            ElseIf cmdID = ECommandID.SendToBack Then
                ctlX.SendToBack()
            End If
        Catch ex As Exception
            Dim sText As String = ""
            If cmdID = ECommandID.BringToFront Then
                sText = " 'Bring to Front' "
            ElseIf cmdID = ECommandID.SendToBack Then
                sText = " 'Send to Back' "
            End If

            Globals.Utils.ExceptionMessage("Exception while calling the" + sText + "command.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a tree key back into a designer component. A plain key is looked up by name in the
    ''' designer container. A dotted key "container.X" is resolved only for ToolStripContainer and
    ''' SplitContainer, by finding the panel whose Name property equals X; parts after the second
    ''' are ignored. Any error, or any other container type, yields Nothing.
    ''' </summary>
    Private Function GetComponentByKey(ByVal ComponentKey As String) As IComponent
        On Error Resume Next

        ' Trivial case first... no children.
        If ComponentKey.Contains(".") = False Then
            Return m_oDesignerHost.Container.Components(ComponentKey)
        End If

        ' 01-31-06      Case #23269.
        Dim compX As IComponent = Nothing
        Dim sKeyParts() As String = ComponentKey.Split(New Char() {"."c})
        Dim oComp As IComponent = m_oDesignerHost.Container.Components(sKeyParts(0))

        If oComp Is Nothing = False Then
            ' Types are matched by exact full name, so a class derived from ToolStripContainer or
            ' SplitContainer is not searched.
            If TypeDescriptor.GetReflectionType(oComp).FullName = GetType(ToolStripContainer).FullName Then
                ' Dig deeper... check the ToolStripContainer's panels.
                Dim oCont As ToolStripContainer = DirectCast(oComp, ToolStripContainer)
                If oCont Is Nothing = False Then
                    Dim oHelper As DesignerHelper = New DesignerHelper()

                    With oCont
                        ' Panels are tried in a fixed order (content, then left, right, top and
                        ' bottom), and the first match wins.
                        If oHelper.HasProperty(.ContentPanel, "Name") = True Then
                            If oHelper.GetPropertyValue(.ContentPanel, "Name") = sKeyParts(1) Then
                                compX = .ContentPanel
                            End If
                        End If

                        If compX Is Nothing Then
                            If oHelper.HasProperty(.LeftToolStripPanel, "Name") = True Then
                                If oHelper.GetPropertyValue(.LeftToolStripPanel, "Name") = sKeyParts(1) Then
                                    compX = .LeftToolStripPanel
                                End If
                            End If
                        End If

                        If compX Is Nothing Then
                            If oHelper.HasProperty(.RightToolStripPanel, "Name") = True Then
                                If oHelper.GetPropertyValue(.RightToolStripPanel, "Name") = sKeyParts(1) Then
                                    compX = .RightToolStripPanel
                                End If
                            End If
                        End If

                        If compX Is Nothing Then
                            If oHelper.HasProperty(.TopToolStripPanel, "Name") = True Then
                                If oHelper.GetPropertyValue(.TopToolStripPanel, "Name") = sKeyParts(1) Then
                                    compX = .TopToolStripPanel
                                End If
                            End If
                        End If

                        If compX Is Nothing Then
                            If oHelper.HasProperty(.BottomToolStripPanel, "Name") = True Then
                                If oHelper.GetPropertyValue(.BottomToolStripPanel, "Name") = sKeyParts(1) Then
                                    compX = .BottomToolStripPanel
                                End If
                            End If
                        End If
                    End With
                End If

            ElseIf TypeDescriptor.GetReflectionType(oComp).FullName = GetType(SplitContainer).FullName Then
                ' Dig deeper... check the SplitContainer's panels.
                Dim oCont As SplitContainer = DirectCast(oComp, SplitContainer)
                If oCont Is Nothing = False Then
                    Dim oHelper As DesignerHelper = New DesignerHelper()

                    With oCont
                        If oHelper.HasProperty(.Panel1, "Name") = True Then
                            If oHelper.GetPropertyValue(.Panel1, "Name") = sKeyParts(1) Then
                                compX = .Panel1
                            End If
                        End If

                        If compX Is Nothing Then
                            If oHelper.HasProperty(.Panel2, "Name") = True Then
                                If oHelper.GetPropertyValue(.Panel2, "Name") = sKeyParts(1) Then
                                    compX = .Panel2
                                End If
                            End If
                        End If
                    End With
                End If
            End If
        End If

        Return compX
    End Function

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Select a component in the tree.
    ''' 07-14-05      Case #21538.
    ''' 12-14-05      Case #23436.
    ''' 02-05-06      Case #23332 - added support for UserControl.
    ''' 06-23-06      Case #24227 - added objects with parent a ToolStrip.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Private Function SelectComponent(ByVal ComponentKey As String) As IComponent
        ' Selects a component in both the tree and the designer and returns it. If the key is not
        ' found, the tree is rebuilt and the designer's current selection is used; failing that,
        ' the root component is selected. Returns Nothing for the folder node, when no designer is
        ' attached, or when even the root cannot be found.
        Dim compX As IComponent = Nothing

        ' 05-31-06      Case #24044.
        If ComponentKey = NONVISUAL Then
            Return Nothing
        End If

        ' Without a designer nothing can be selected, so a timed refresh is queued instead.
        If m_oDesignerHost Is Nothing Then
            'To force the tab to get activated.
            Call StartRefreshTimer()
            Return Nothing
        End If

        Try
            compX = GetComponentByKey(ComponentKey)
        Catch ex As Exception

        End Try

        If compX Is Nothing Then
            ' 12-16-05      Case #23436.
            ' try the 'brute force' method... reparse the components and then try again
            ' Note: this is a good solution since this only happens when the Undo/Redo was performed.
            '       The downside is that this cannot be called each and every time an object is selected...
            '       This approach only doubles the delay that occurs in cases like this.
            ' 01-31-06      Case #23269.
            ' extended the above to other actions, not custom menu-ed.
            Call RefreshTree()

            ' Fallback for a key that no longer matches, for example after undo or redo.
            ' Rebuilding first costs a second pass but brings the tree's keys in line with the
            ' designer.
            compX = DesignerHelper.GetSelectedComponent(m_oDesignerHost)
        End If

        ' The tree is selected by the component's site name, not by the dotted key it may have
        ' been looked up with.
        If compX Is Nothing = False Then
            Call SelectComponent_InTree(compX.Site.Name)
        Else
            ' 02-06-06      Case #23360.
            ' time to select the root...
            compX = DesignerHelper.GetRootComponent(m_oDesignerHost)
            If compX Is Nothing = False Then
                Call SelectComponent_InTree(compX.Site.Name)
            End If
        End If

        Try
            ' Fetches the selection service by its assembly-qualified type name and replaces the
            ' designer selection with this component; any failure is ignored.
            DirectCast(m_oDesignerHost.GetService( _
                System.Type.GetType("System.ComponentModel.Design.ISelectionService,System")), _
                ISelectionService).SetSelectedComponents(New Object() {compX}, SelectionTypes.Replace)
        Catch ex As Exception

        End Try

        Return compX
    End Function

    ''' <summary>
    ''' Returns False for any component; nothing here touches the Properties window.
    ''' </summary>
    Private Function RefreshPropertiesWindow(ByVal compX As IComponent) As Boolean
        Return False
    End Function

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Go to the component in the code view.
    ''' 07-14-05      Case #21538.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Private Function GoToComponentOnDesigner(ByVal ComponentKey As String) As Window
        ' Opens the designer view of the active document's project item, activates it and selects
        ' the component. Any exception is swallowed, so the result is Nothing when the view could
        ' not be opened.
        Dim winX As Window = Nothing

        Try
            ' 05-23-06      Case #24030.
            m_oDesignerExplorerCOM.ProjectItem = GetActiveProjectItem()

            ' The tree object's ProjectItem is updated first so that it follows the active
            ' document; opening with the designer view kind returns the designer window.
            winX = m_oDesignerExplorerCOM.ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner)
            If winX Is Nothing = False Then winX.Activate()

            Call SelectComponent(ComponentKey)
        Catch ex As Exception
            ' 01-20-06      Added on the fly so that a VS.NET bug is avoided.
            '       If the item is bold, the item perfectly fit in the tree, but if a bold object is
            ' selected or deleted, the tree won't scroll the bold item in the view. And the exception
            ' is fatal here... so I'll use this try-catch until I figure the VS.NET bug out.
            ' 05-23-06      Case #24030.
        End Try

        Return winX
    End Function

#End Region '---------------------------------------------Sub Event Handlers

#Region "UIHandles"

    ''' <summary>
    ''' Queues a rebuild rather than running one now. An empty key keeps the previously stored key,
    ''' so a later request without a key still reselects what an earlier request named. Requests
    ''' that arrive before the timer elapses share one rebuild, which uses the latest stored key.
    ''' </summary>
    Private Sub StartRefreshTimer(Optional ByVal SelComponentKey As String = "")
        If SelComponentKey.Length > 0 Then m_sSelCompKey = SelComponentKey
        m_tmrRefresh.Start()
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Populate the tree and select a component.
    ''' 03-03-05      Case #20749 - V7.2.
    ''' 07-08-05      Case #21531.
    ''' 02-28-07      Case #25439 - added ComponentModel support.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Sub RefreshTree(Optional ByVal SelComponentKey As String = "")
        ' Rebuilds the whole tree from the designer in three steps: ProcessComponents collects the
        ' items, SortAllItems orders them and RebuildTree sends them to the tree object. Returns
        ' at once when the window is hidden, a rebuild is already running or the tree object does
        ' not exist; with no designer, the tree is just cleared.
        If Not IsVisible() Then Return
        If Not m_bCanRefresh Then Return
        If m_oDesignerExplorerCOM Is Nothing Then Return

        If m_oDesignerHost Is Nothing Then
            Call ClearData()
            Return
        End If

        Dim compX As IComponent
        Dim bSavedState As Boolean = False

        Try
            ' Blocks RefreshComponent and any nested RefreshTree call until Finally resets the
            ' flag.
            m_bCanRefresh = False

            ' Options are re-read on every rebuild, so a changed setting shows at the next
            ' refresh; each one defaults to 1, which converts to True.
            m_bShowTextName = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowTextName", 1)
            m_bShowType = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowType", 1)
            m_bShortFormForSWF = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShortFormForSystemWindowForms", 1)

            ' 05-23-06      Case #24030.
            m_oDesignerExplorerCOM.ProjectItem = GetActiveProjectItem()

            ' With no root component, the existing tree is left as it is; otherwise the tree's
            ' state is saved before clearing so it can be restored afterwards.
            compX = DesignerHelper.GetRootComponent(m_oDesignerHost)
            If compX Is Nothing = False Then
                m_oDesignerExplorerCOM.SaveState()
                bSavedState = True

                ' ClearData also empties the visible tree, which RebuildTree then refills.
                ClearData()
                Call ProcessComponents(m_oDesignerHost, compX) ' Adds all the nodes to the tree.

                SortAllItems()  ' Sorts the items.
                RebuildTree()   ' Rebuilds the tree.
            End If

        Catch ex As Exception
            Throw ex
        Finally
            ' The state is restored only if it was saved, and refreshing is re-enabled even when
            ' the rebuild threw.
            If bSavedState Then m_oDesignerExplorerCOM.RestoreState()
            m_bCanRefresh = True
        End Try

        ' The requested component is selected only after a real rebuild, since only then can its
        ' key match a node.
        If bSavedState AndAlso String.IsNullOrEmpty(SelComponentKey) = False Then
            Call SelectComponent_InTree(SelComponentKey)
        End If
    End Sub

    ''' <summary>
    ''' Parents always come before their children in m_SortedComponentItems, so each AddComponent
    ''' call names a parent key that has already been sent.
    ''' </summary>
    Private Sub RebuildTree()
        Dim cmpX As AComponent
        For Each cmpX In m_SortedComponentItems
            Call m_oDesignerExplorerCOM.AddComponent(cmpX.AssemblyName, cmpX.ClassName, cmpX.ControlType, _
            cmpX.ParentKey, cmpX.Key, cmpX.NodeText, cmpX.TabStop, cmpX.IsControl, cmpX.Component)
        Next
    End Sub

    ''' <summary>
    ''' The result list is emptied first because SortItems only appends to it.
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
    ''' Depth-first walk from the root: for each node, all its children are sorted and appended as
    ''' one block, and then each child's own children follow. Example: root Form1 holds panel1 and
    ''' button1, and panel1 holds label1; the result is Form1, then panel1 and button1 in sort
    ''' order, then label1. Items not reachable from the root never appear.
    ''' </summary>
    Private Sub SortItems(ByVal sortType As ESortType, Optional ByVal compX As AComponent = Nothing)
        If compX Is Nothing Then
            ' The root is the first item with an empty ParentKey; if there is none, nothing is
            ' sorted and the tree stays empty.
            Dim pRootNode As AComponent = m_ComponentItems.Find(AddressOf IsRootComponent)
            If Not pRootNode Is Nothing Then
                m_SortedComponentItems.Add(pRootNode)
                SortItems(sortType, pRootNode)
            End If
        Else
            Dim testNode As TestForChildren = New TestForChildren(compX)
            Dim children As New List(Of AComponent)
            ' FindAll keeps container order, which is the order used whenever a sort below is
            ' skipped.
            children = m_ComponentItems.FindAll(AddressOf testNode.IsChildrenForThisComponent)
            If Not children.Count = 0 Then
                '' ----------------------------------------------------------------------------
                '' Check to see if this is the root node.
                '' ----------------------------------------------------------------------------

                If IsRootComponent(compX) Then
                    '' ----------------------------------------------------------------------------
                    '' We have a root node so add the ones with no children.
                    '' ----------------------------------------------------------------------------
                    Select Case sortType
                        Case ESortType.Alphabetic
                            children.Sort(AddressOf AlphabeticComparer)
                        Case ESortType.TabOrder
                            children.Sort(AddressOf TabOrderComparer)
                        Case ESortType.Weight
                            children.Sort(AddressOf WeightComparer)
                    End Select

                    Dim cmpX As AComponent
                    For Each cmpX In children
                        m_SortedComponentItems.Add(cmpX)
                    Next
                Else
                    '' ----------------------------------------------------------------------------
                    '' We have a child but not the root.
                    '' NOTE:  The root (form) never gets sorted by Tab Order.
                    '' ----------------------------------------------------------------------------
                    Select Case sortType
                        Case ESortType.Alphabetic
                            children.Sort(AddressOf AlphabeticComparer)
                        Case ESortType.TabOrder
                            ' Containers marked as not sortable (tool strips, their items, and
                            ' panels that inherit the mark) keep their children in container order
                            ' for tab order and location, while names are always sorted. List.Sort
                            ' is not stable, so siblings with equal tab index or weight may change
                            ' places.
                            If compX.CanSortByLocationAndByTabOrder Then children.Sort(AddressOf TabOrderComparer)
                        Case ESortType.Weight
                            If compX.CanSortByLocationAndByTabOrder Then children.Sort(AddressOf WeightComparer)
                    End Select

                    Dim cmpX As AComponent
                    For Each cmpX In children
                        m_SortedComponentItems.Add(cmpX)
                    Next
                End If

                ' Recursion starts only after the whole sibling block has been appended, so
                ' siblings stay together ahead of any grandchildren.
                Dim cmpY As AComponent
                For Each cmpY In children
                    '' ----------------------------------------------------------------------------
                    '' Found children so fall through to keep drilling.
                    '' ----------------------------------------------------------------------------
                    SortItems(sortType, cmpY)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Nothing sorts before any item; otherwise the lower weight, meaning higher up and further
    ''' left, comes first.
    ''' </summary>
    Private Function WeightComparer(ByVal x As AComponent, ByVal y As AComponent) As Integer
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
                Return (x.Weight.CompareTo(y.Weight))
            End If
        End If
    End Function

    ''' <summary>
    ''' Ascending TabIndex; items with no readable tab index carry MAXINTEGER and come last.
    ''' </summary>
    Private Function TabOrderComparer(ByVal x As AComponent, ByVal y As AComponent) As Integer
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
                Return (x.TabIndex.CompareTo(y.TabIndex))
            End If
        End If
    End Function

    ''' <summary>
    ''' Node texts are compared with String.CompareTo, which is culture-sensitive, and the
    ''' non-visual folder is always placed after every other sibling.
    ''' </summary>
    Private Function AlphabeticComparer(ByVal x As AComponent, ByVal y As AComponent) As Integer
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
                End If
                Return (x.NodeText.CompareTo(y.NodeText))
            End If
        End If
    End Function

    ''' <summary>
    ''' Predicate for ProcessComponents: true for any item placed under the non-visual folder.
    ''' </summary>
    Private Shared Function HasNonVisualChildren(ByVal cmpX As AComponent) As Boolean
        Return (cmpX.ParentKey = NONVISUAL)
    End Function

    Private Shared Function GetNonVisualItemsFolder(ByVal cmpX As AComponent) As Boolean
        Return (cmpX.Key = NONVISUAL)
    End Function

    ''' <summary>
    ''' Only the designer's root component gets an empty ParentKey, through GetParentComponentKey.
    ''' </summary>
    Private Shared Function IsRootComponent(ByVal cmpX As AComponent) As Boolean
        Return (cmpX.ParentKey.Length = 0)
    End Function

    ' 06-23-06      Case #24227.
    Private Function _IsSubclassOf(ByVal aType As Type, ByVal subclassName As String) As Boolean
        ' Walks the base-type chain comparing full names, so the type itself counts and types
        ' match by name rather than by identity. Example: System.Windows.Forms.Button reaches
        ' System.Windows.Forms.Control through ButtonBase, so the result is True. Stops with False
        ' at System.Object or at a type with no base type, such as an interface.
        If aType.FullName = subclassName Then Return True

        If aType.FullName = "System.Object" Then Return False

        Dim oType As Type = Nothing
        Try
            oType = aType.BaseType
        Catch
        End Try

        If oType Is Nothing Then Return False

        Return _IsSubclassOf(oType, subclassName)
    End Function

    ''' <summary>
    ''' Works out the key of the tree node that a component belongs under. The root gets an empty
    ''' key. List headers, menu items, toolbar buttons and status bar panels name their owning
    ''' control, tool strip items their owner, grid elements their grid, and controls their parent's
    ''' key. Context menu strips, print preview dialogs and anything unmatched go under the
    ''' non-visual folder.
    ''' </summary>
    Private Function GetParentComponentKey(ByVal compX As IComponent) As String
        On Error Resume Next

        'Determine if we are the root object.
        If compX Is m_oDesignerHost.RootComponent Then
            ' Returns before the final check, so the root keeps an empty parent key rather than
            ' being placed in the folder.
            Return String.Empty
        End If

        Dim sKey As String = String.Empty
        ' Cases match exact full type names; subclasses of these types fall through to Case Else.
        Dim tX As Type = TypeDescriptor.GetReflectionType(compX)

        ' 06-23-06      Case #24227.
        Select Case tX.FullName
            Case GetType(System.Windows.Forms.ColumnHeader).FullName
                sKey = CType(compX, System.Windows.Forms.ColumnHeader).ListView.Name
            Case GetType(System.Windows.Forms.MenuItem).FullName
                ' Menu items take their parent's site name rather than a Name property.
                sKey = CType(compX, System.Windows.Forms.MenuItem).Parent.Site.Name
            Case GetType(System.Windows.Forms.ToolBarButton).FullName
                sKey = CType(compX, System.Windows.Forms.ToolBarButton).Parent.Name
            Case GetType(System.Windows.Forms.StatusBarPanel).FullName
                sKey = CType(compX, System.Windows.Forms.StatusBarPanel).Parent.Name
            Case GetType(System.Windows.Forms.StatusStrip).FullName
                ' 06-23-06      Case #24227.
                sKey = CType(compX, System.Windows.Forms.StatusStrip).Parent.Name
            Case GetType(System.Windows.Forms.ToolStripPanel).FullName
                ' 07-20-06      Case #24227.
                sKey = CType(compX, System.Windows.Forms.ToolStripPanel).Parent.Name

            Case Else
                ' For a drop-down item whose owner has an empty name, the key falls back to the
                ' name of the item that owns the drop-down.
                If _IsSubclassOf(tX, "System.Windows.Forms.ToolStripItem") Then
                    ' 09-26-05      Case #22312.
                    ' objects with parent = ToolStrip
                    Dim tsX As ToolStripItem = DirectCast(compX, ToolStripItem)

                    ' 06-23-06      Case #24227.
                    sKey = tsX.Owner.Name
                    If sKey.Length = 0 Then
                        sKey = tsX.OwnerItem.Name
                    End If

                    tsX = Nothing
                ElseIf _IsSubclassOf(tX, "System.Windows.Forms.DataGridViewElement") Then
                    ' 06-23-06      Case #24227.
                    Dim dgvColumn As DataGridViewElement = DirectCast(compX, DataGridViewElement)
                    ' Any DataGridViewElement, such as a column, is placed under its grid.
                    sKey = dgvColumn.DataGridView.Name
                    dgvColumn = Nothing

                Else
                    ' These two types are Windows Forms controls, but they are tested before the
                    ' Control branch so that they land in the non-visual folder rather than under
                    ' a parent control.
                    If tX.FullName = GetType(System.Windows.Forms.ContextMenuStrip).FullName Then
                        ' 05-31-06      Case #24044.
                        sKey = NONVISUAL

                    ElseIf tX.FullName = GetType(System.Windows.Forms.PrintPreviewDialog).FullName Then
                        ' 05-31-06      Case #24044.
                        sKey = NONVISUAL

                    Else

                        ' 08-08-05      Case #23341, #23342.
                        If _IsSubclassOf(tX, "System.Windows.Forms.Control") Then
                            ' The parent's key comes from GetComponentKey and may be dotted, for a
                            ' parent that is a container panel not held in the designer container
                            ' under its site name.
                            Dim ctrlX As Control = DirectCast(compX, Control)

                            Dim ctlParent As Control = ctrlX.Parent
                            sKey = GetComponentKey(ctlParent)

                        ElseIf _IsSubclassOf(tX, "System.Web.UI.Control") Then
                            Dim ctrlX As System.Web.UI.Control = DirectCast(compX, System.Web.UI.Control)

                            Dim ctlParent As System.Web.UI.Control = ctrlX.Parent
                            sKey = GetComponentKey(ctlParent)

                        End If

                    End If

                End If

        End Select

        ' Anything for which no parent was found goes under the non-visual folder.
        If sKey.Length = 0 Then
            sKey = NONVISUAL
        End If

        Return sKey
    End Function

    ''' <summary>
    ''' The key is the site name when the designer container returns a component under that name;
    ''' otherwise it is prefixed with the parent key, so a panel sited as Panel1 inside
    ''' splitContainer1 gets "splitContainer1.Panel1". This is the same dotted form AddComponent
    ''' builds for container panels.
    ''' </summary>
    Private Function GetComponentKey(ByVal compX As IComponent) As String
        On Error Resume Next

        ' Note: optimistic approach...
        Dim sKey As String = compX.Site.Name

        Dim compY As IComponent = m_oDesignerHost.Container.Components(compX.Site.Name)

        ' the two objects must be the same...
        If compY Is Nothing Then
            Dim sGrandParentKey As String = GetParentComponentKey(compX)
            sKey = sGrandParentKey & "." & sKey
        End If

        Return sKey
    End Function

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Add a component to the tree.
    ''' 09-06-05      Case #22121.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Private Sub AddComponent(ByVal compX As IComponent, ByVal index As Integer, _
        Optional ByVal ParentComponent As AComponent = Nothing)

        ' 11-22-05      Case #22665.
        Dim cntrlX As Control = Nothing
        Dim cntrlWeb As System.Web.UI.Control = Nothing

        ' Turns one component into an AComponent and adds it unless its key is already listed,
        ' then recurses into container panels or Web child controls with this item as their
        ' parent. The index argument becomes the TabIndex when the control's own value cannot be
        ' read.
        Dim tX As Type = TypeDescriptor.GetReflectionType(compX)

        Try
            ' DirectCast throws for a component that is not a Windows Forms control; the Catch
            ' leaves Nothing, and the Web Forms cast is then tried.
            cntrlX = DirectCast(compX, Control)
        Catch
        End Try

        Try
            If cntrlX Is Nothing Then
                ' 08-20-05
                cntrlWeb = DirectCast(compX, System.Web.UI.Control)
            End If
        Catch
        End Try

        ' Top-level components find their parent through GetParentComponentKey, while recursive
        ' calls pass the parent item directly.
        Dim sParentKey As String = ""
        If ParentComponent Is Nothing Then
            sParentKey = GetParentComponentKey(compX)
        Else
            sParentKey = ParentComponent.Key
        End If

        Dim acompX As New AComponent(m_bShowTextName, m_bShowType, m_bShortFormForSWF)
        With acompX
            ' Web child controls are keyed by a short ID rather than a site name, since they need
            ' not be sited.
            If cntrlWeb Is Nothing = False Then
                If ParentComponent Is Nothing Then
                    .Key = compX.Site.Name
                Else
                    ' 08-08-05      Case #23441.
                    Dim cNameStartPos As Integer = -1
                    ' Under a parent, literal markup is keyed by its first token, so the text <div
                    ' class="x"> gives "<div", which is then completed to "<div>"; other controls
                    ' use their UniqueID.
                    If tX.FullName = GetType(System.Web.UI.LiteralControl).FullName Then
                        Dim lcX As System.Web.UI.LiteralControl = DirectCast(cntrlWeb, System.Web.UI.LiteralControl)
                        .Key = lcX.Text

                        cNameStartPos = .Key.IndexOf(" ")
                        If cNameStartPos > 0 Then
                            .Key = .Key.Substring(0, cNameStartPos).Trim()
                        End If

                        If .Key.StartsWith("<") And .Key.EndsWith(">") = False Then
                            .Key += ">"
                        End If
                    Else
                        .Key = cntrlWeb.UniqueID
                    End If

                    ' Only the part after the last "$" is kept, so UniqueID "Panel1$TextBox1"
                    ' gives "TextBox1".
                    cNameStartPos = .Key.LastIndexOf("$")
                    If cNameStartPos > 0 Then
                        .Key = .Key.Substring(cNameStartPos + 1)
                    End If
                End If
                .Name = .Key
            Else
                ' Windows Forms keys are the site name at top level, and parentKey.siteName under
                ' a container passed in, matching the dotted form of GetComponentKey.
                If ParentComponent Is Nothing Then
                    .Key = compX.Site.Name
                Else
                    .Key = sParentKey & "." & compX.Site.Name
                End If
                .Name = .Key
            End If

            .ParentKey = sParentKey
            .ClassName = TypeDescriptor.GetClassName(compX)
            .TabIndex = index
            ' A component counts as a control if either cast succeeded.
            .IsControl = (cntrlX Is Nothing = False) Or (cntrlWeb Is Nothing = False)  ' 08-08-05      Case #23442.
            .AssemblyName = tX.Assembly.ToString()
            .ControlType = tX.ToString()

            ' 06-23-06      Case #24227.
            If _IsSubclassOf(tX, "System.Windows.Forms.ToolStrip") Then
                ' Do not expand these PARENTS in the tree, as they are not true containers.
                ' This forces any child to be placed either in the "Non-Visual Item" or with
                ' the item as a sibling in the Form.  Standard D.E. Tree functionality.
                .CanSortByLocationAndByTabOrder = False
            ElseIf _IsSubclassOf(tX, "System.Windows.Forms.ToolStripItem") Then
                ' The order of these tests matters: ToolStrip derives from ScrollableControl, so
                ' it has to be caught by the first test.
                .CanSortByLocationAndByTabOrder = False
            ElseIf GetType(System.ComponentModel.IContainer).IsAssignableFrom(tX) Then
                .CanSortByLocationAndByTabOrder = True
            ElseIf _IsSubclassOf(tX, "System.Windows.Forms.ScrollableControl") Then
                ' 09-09-05      Case 22113 (N/A).
                .CanSortByLocationAndByTabOrder = (tX.FullName <> GetType(System.Windows.Forms.ToolStrip).FullName)
            ' A dotted key here means a container panel added with ParentComponent set, and the
            ' panel takes its parent's setting.
            ElseIf .Key.Contains(".") Then
                ' do not sort or consider tabindex for children of ToolStripContainer controls so they are always last in the siblings.
                .CanSortByLocationAndByTabOrder = ParentComponent.CanSortByLocationAndByTabOrder
            Else
                .CanSortByLocationAndByTabOrder = True
            End If

            .TabStop = False
            ' Defaults applied before any property is read: no tab stop, the passed index, blank
            ' text and unknown position.
            .TabIndex = index
            .Text = ""
            .Left = NOTDEFINED
            .Top = NOTDEFINED

            If .IsControl = True Then
                Dim propCol As PropertyDescriptorCollection = Nothing

                ' Each property is read in its own Try, so an absent or failing property leaves
                ' just that default. A value that does not fit the Short fields, or that fails the
                ' CShort for TabIndex, throws and also keeps the default.
                Try
                    propCol = TypeDescriptor.GetProperties(compX)
                Catch
                End Try

                If propCol Is Nothing = False Then
                    Try
                        ' 02-19-05      Case #19928 - 7.1.1041.1
                        .TabStop = propCol("TabStop").GetValue(compX)
                    Catch
                    End Try

                    Try
                        ' 02-22-05      Case #19928 - 7.1.1042.1
                        .TabIndex = CShort(propCol("TabIndex").GetValue(compX))
                    Catch
                    End Try

                    Try
                        .Text = propCol("Text").GetValue(compX)

                        ' 01-06-04      Case #17707.
                        .Text = Replace(.Text, "&", "")
                    Catch
                    End Try

                    Try
                        .Left = propCol("Left").GetValue(compX)
                    Catch ex As Exception
                    End Try

                    Try
                        .Top = propCol("Top").GetValue(compX)
                    Catch ex As Exception
                    End Try
                End If
            End If

            ' Caption and weight are computed last, once all their inputs are set.
            Call .SetData()
        End With

        ' Linear scan for the key. A duplicate key is not added again, but its children below are
        ' still visited.
        Dim bExists As Boolean = False
        Dim acX As AComponent
        For Each acX In m_ComponentItems
            If acX.Key = acompX.Key Then
                bExists = True
                Exit For
            End If
        Next

        If bExists = False Then m_ComponentItems.Add(acompX)

        'Tag the children.
        ' 06-23-06      Case #24227.
        If tX.FullName = GetType(System.Windows.Forms.ToolStripContainer).FullName Then
            ' 07-30-05      Case #22120.
            Dim tscX As ToolStripContainer = DirectCast(compX, ToolStripContainer)

            ' 08-08-05      Case #22121, #23458.
            AddComponent(tscX.ContentPanel, index, acompX)
            ' All five panels are added with this item as their parent, so their keys become
            ' "<this key>.<panel site name>".
            AddComponent(tscX.LeftToolStripPanel, index, acompX)
            AddComponent(tscX.RightToolStripPanel, index, acompX)
            AddComponent(tscX.TopToolStripPanel, index, acompX)
            AddComponent(tscX.BottomToolStripPanel, index, acompX)

        ElseIf tX.FullName = GetType(System.Windows.Forms.SplitContainer).FullName Then
            Dim ctlX As SplitContainer = DirectCast(compX, SplitContainer)
            AddComponent(ctlX.Panel1, index, acompX)
            AddComponent(ctlX.Panel2, index, acompX)

        Else
            ' Web child controls are added one by one, and a failing child is skipped without
            ' stopping the others.
            If cntrlWeb Is Nothing = False Then
                Try
                    Dim childX As System.Web.UI.Control
                    For Each childX In cntrlWeb.Controls
                        ' 08-18-05      Case #22665.
                        Try
                            AddComponent(childX, index, acompX)
                        Catch
                        End Try
                    Next
                Catch
                End Try
            End If
        End If
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Parse all the components.
    ''' 07-15-05      Case #21542.
    ''' 10-06-05      Case #22405, #22406.
    ''' 02-05-06      Case #23332 - added support for UserControl.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Private Sub ProcessComponents(ByVal desX As IDesignerHost, ByVal RootComponent As IComponent)
        ' Rebuilds m_ComponentItems from every component in the designer container, in container
        ' order, then adds the non-visual folder under the root if any item was placed in it.
        If desX Is Nothing Then Return

        ' 10-06-05      Case 22406.
        m_ComponentItems.Clear()

        Dim i As Integer
        For i = 0 To desX.Container.Components.Count - 1
            Dim compX As IComponent = Nothing
            Try
                compX = desX.Container.Components(i)
            Catch
                compX = Nothing
            End Try

            If Not compX Is Nothing Then
                ' MAXINTEGER is the fallback TabIndex for these top-level items.
                AddComponent(compX, MAXINTEGER)
            End If
        Next

        '------------ Insert the "Non-Visual Items"
        ' 07-29-05      Case #22114.
        ' introduce the 'Non-Visual' folder...
        If Not m_ComponentItems.Find(AddressOf HasNonVisualChildren) Is Nothing Then ' Add a node if some have no parents.
            ' The folder is an ordinary item keyed NONVISUAL whose parent is the root, so
            ' SortItems links it and its members like any other node.
            Dim sw_pNonVisItems As AComponent = New AComponent(m_bShowTextName, m_bShowType, m_bShortFormForSWF)
            sw_pNonVisItems.Key = NONVISUAL
            sw_pNonVisItems.Name = sw_pNonVisItems.Key
            ' 10-12-05      Case #22399.
            ' remove the 'ComponentsWithNoParent' folder
            sw_pNonVisItems.ParentKey = RootComponent.Site.Name
            sw_pNonVisItems.ClassName = "nonvisualitems"
            sw_pNonVisItems.TabStop = False
            ' The maximum tab index and unknown position put the folder at the end under tab order
            ' and location, level with other items that lack those values; AlphabeticComparer
            ' places it last by name.
            sw_pNonVisItems.TabIndex = MAXINTEGER
            sw_pNonVisItems.Text = ""
            sw_pNonVisItems.Left = NOTDEFINED
            sw_pNonVisItems.Top = NOTDEFINED
            sw_pNonVisItems.AssemblyName = ""
            sw_pNonVisItems.ControlType = ""

            Call sw_pNonVisItems.SetData()
            m_ComponentItems.Add(sw_pNonVisItems)
        End If

    End Sub

    ''' <summary>
    ''' Hook for component changes reported from outside this class. It is ignored while a rebuild
    ''' runs; otherwise a timed refresh reselects the changed component.
    ''' </summary>
    Public Sub RefreshComponent(ByVal e As ComponentChangedEventArgs)
        ' 09-12-05      Case #21730.
        If m_bCanRefresh = False Then Return

        Dim sCompKey As String = ""

        Try
            sCompKey = GetComponentKey(e.Component)
        Catch ex As Exception
        End Try

        Call StartRefreshTimer(sCompKey)
    End Sub

    ''' <summary>
    ''' Returns Nothing when there is no active document, because the error is skipped.
    ''' </summary>
    Private Function GetActiveProjectItem() As ProjectItem
        On Error Resume Next
        Return m_dteMain.ActiveDocument.ProjectItem
    End Function

#End Region '-------------------------------------------------------UIHandles

#Region "Timers"

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' 12-20-05      Case #23006.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Private Function SamePropertyChangedEventTriggeredAgain(ByVal e As ComponentChangedEventArgs) As Boolean
        ' True only when the property name (ignoring case), the new value and the old value (as
        ' strings) all equal the cached ones. A Nothing in Member, NewValue or OldValue throws
        ' inside the Try and gives False, so such changes are never treated as repeats.
        Dim bOut As Boolean = False

        Try
            If e.Member.Name.ToLower().Equals(m_PropName.ToLower()) And _
                e.NewValue.ToString().Equals(m_NewValue) And _
                e.OldValue.ToString().Equals(m_OldValue) Then
                bOut = True
            End If
        Catch ex As Exception

        End Try

        Return bOut
    End Function

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' 12-20-05      Case #23006.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Private Sub CacheChangedProperty(ByVal e As ComponentChangedEventArgs)
        ' The assignments stop at the first Nothing, so after a change with no old value only the
        ' name and the new value are updated.
        Try
            m_PropName = e.Member.Name
            m_NewValue = e.NewValue.ToString()
            m_OldValue = e.OldValue.ToString()
        Catch ex As Exception

        End Try
    End Sub

#End Region '-----------------------------------------------------------Timers

#Region "Event Handlers"

    ''' <summary>
    ''' Reacts to a property change in the designer by recording the selected component's key and,
    ''' outside a transaction, queuing one refresh.
    ''' </summary>
    Private Sub OnComponentChanged(ByVal sender As Object, ByVal e As ComponentChangedEventArgs)
        If Not m_bStopEventTriggers Then
            If Not e Is Nothing Then
                Try
                    ' The key is captured even during a transaction, so the TransactionClosed
                    ' handler can reselect that component when it refreshes.
                    m_sSelCompKey = ""
                    Dim compX As IComponent = DesignerHelper.GetSelectedComponent(m_oDesignerHost)
                    m_sSelCompKey = GetComponentKey(compX)
                Catch ex As Exception

                End Try

                If Not m_bTransactionInProgress Then
                    ' A change that repeats the previous one exactly (same property name ignoring
                    ' case, new value and old value) starts no second refresh.
                    If SamePropertyChangedEventTriggeredAgain(e) = False Then
                        Call CacheChangedProperty(e)
                        Call StartRefreshTimer(m_sSelCompKey)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Remembers a component whose transaction description marks a tool creation or a single paste,
    ''' so NewControlSpy can handle it once the transaction closes. Additions made while the
    ''' designer is loading are ignored.
    ''' </summary>
    Private Sub OnComponentAdded(ByVal sender As Object, ByVal e As ComponentEventArgs)
        If Not m_bStopEventTriggers Then
            Try
                If m_oDesignerHost.Loading Then Return

                Dim sTransDescr As String = ""

                sTransDescr = m_oDesignerHost.TransactionDescription
                ' Descriptions are matched by text prefix, so a paste described as "Paste 2
                ' components" does not match and clears the remembered component. When one
                ' transaction adds several matching components, the last one is kept.
                If sTransDescr.StartsWith("Creating components in tool") Then
                    m_oNewComponent = e.Component

                ElseIf sTransDescr.StartsWith("Paste 1 components") Then
                    m_oNewComponent = e.Component

                Else
                    m_oNewComponent = Nothing

                End If

                If Not m_oNewComponent Is Nothing Then
                    ' The handler is attached once per open transaction. If no transaction is
                    ' open, the component is remembered but nothing is hooked here.
                    If m_oDesignerHost.InTransaction Then
                        If Not m_bInTransaction Then
                            m_bInTransaction = True
                            AddHandler m_oDesignerHost.TransactionClosed, AddressOf OnDesignerTransactionClosed
                        End If
                    End If
                End If

            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' This handler and the two after it only check the guard flags; no tree work is scheduled from
    ''' removals or renames here.
    ''' </summary>
    Private Sub OnComponentRemoved(ByVal sender As Object, ByVal ce As ComponentEventArgs)
        If Not m_bStopEventTriggers Then
            If Not m_bTransactionInProgress Then
            End If
        End If
    End Sub

    Private Sub OnComponentRemoving(ByVal sender As Object, ByVal ce As ComponentEventArgs)
        If Not m_bStopEventTriggers Then
            If Not m_bTransactionInProgress Then
            End If
        End If
    End Sub

    Private Sub OnComponentRename(ByVal sender As Object, ByVal ce As ComponentRenameEventArgs)
        If Not m_bStopEventTriggers Then
            If Not m_bTransactionInProgress Then
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the designer's primary selection into the tree, except during a transaction; the key
    ''' is also stored for the next timed refresh.
    ''' </summary>
    Private Sub OnSelectedControlChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim compX As IComponent = Nothing

        m_sSelCompKey = ""

        Try
            compX = CType(m_oSelection.PrimarySelection, IComponent)

            m_sSelCompKey = GetComponentKey(compX)
        Catch ex As Exception

        End Try

        If Not compX Is Nothing Then
            If Not m_bTransactionInProgress Then
                Call SelectComponent_InTree(m_sSelCompKey)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds at once rather than through the timer, selecting the component chosen in the new
    ''' designer. The rebuild reads m_oDesignerHost, which this handler does not change.
    ''' </summary>
    Private Sub OnActiveDesignerChanged(ByVal sender As Object, ByVal e As ActiveDesignerEventArgs)
        ' 10-12-05      Case #22398.
        Dim sCompKey As String = ""
        Try
            sCompKey = GetComponentKey(DesignerHelper.GetSelectedComponent(e.NewDesigner))
        Catch
        End Try

        RefreshTree(sCompKey)
    End Sub

    ''' <summary>
    ''' Clearing the key lets changes made inside the transaction set which component to reselect.
    ''' </summary>
    Private Sub m_oDesignerHost_TransactionOpened(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oDesignerHost.TransactionOpened
        m_bTransactionInProgress = True
        m_sSelCompKey = ""
    End Sub

    ''' <summary>
    ''' One refresh covers the whole transaction and reselects the last component captured while it
    ''' was open.
    ''' </summary>
    Private Sub m_oDesignerHost_TransactionClosed(ByVal sender As Object, ByVal e As DesignerTransactionCloseEventArgs) Handles m_oDesignerHost.TransactionClosed
        Call StartRefreshTimer(m_sSelCompKey)
        m_bTransactionInProgress = False
    End Sub

    ''' <summary>
    ''' Runs once for the transaction in which OnComponentAdded remembered a component.
    ''' </summary>
    Private Sub OnDesignerTransactionClosed(ByVal sender As Object, ByVal e As DesignerTransactionCloseEventArgs)
        Try
            ' Unhooks itself first so the next transaction starts clean; m_bInTransaction is reset
            ' in Finally whatever happens.
            RemoveHandler m_oDesignerHost.TransactionClosed, AddressOf OnDesignerTransactionClosed
            If m_oNewComponent Is Nothing Then Return
            ' The spy runs only when its Enable setting is on (default 1); otherwise the component
            ' is simply forgotten.
            If CBool(m_oAppSettings_HKCU.GetSetting("Designer Tools\NewControlSpy", "Enable", 1)) Then
                Dim oControlSpy As NewControlSpy = New NewControlSpy(m_dteMain, m_addinMain, _
                    m_oAppSettings_HKCU, m_oAppSettings_HKLM, _
                    m_oDBServer, m_oWorkspace, m_dteMain.ActiveWindow)
                AddHandler oControlSpy.ApplyChanges, AddressOf OnChangeNameAndText
                Dim bResult As Boolean = oControlSpy.HandleNewControl(m_oNewComponent, m_oDesignerHost)
                RemoveHandler oControlSpy.ApplyChanges, AddressOf OnChangeNameAndText
                oControlSpy.Shutdown()
                ' A refresh is queued only when the spy reports True.
                If bResult = True Then
                    Call StartRefreshTimer()
                End If
            End If
            'Tag to new.
            m_oNewComponent = Nothing
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while handling the new component.", ex)
        Finally
            m_bInTransaction = False
        End Try
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' 01-31-06      Case #23269.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Private Sub OnChangeNameAndText(ByVal ComponentKey As String)
        ' Raised through NewControlSpy's ApplyChanges; queues a refresh that reselects the
        ' component under the key it reports.
        Call StartRefreshTimer(ComponentKey)
    End Sub

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' 05-31-06      Case #24044.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Property StopEventTriggers() As Boolean
        Get
            ' Lets other code mute the handlers for component change, add, remove and rename; the
            ' selection and active-designer handlers are not affected.
            Return m_bStopEventTriggers
        End Get
        Set(ByVal Value As Boolean)
            m_bStopEventTriggers = Value
        End Set
    End Property

#End Region '----------------------------------------------------Sub Handles

#Region "Timer Handles"

    ''' <summary>
    ''' Runs on the thread of the synchronizing control when one is set.
    ''' </summary>
    Private Sub m_tmrRefresh_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles m_tmrRefresh.Elapsed
        ' System.Timers.Timer repeats by default, so stopping it first makes each Start produce a
        ' single rebuild.
        m_tmrRefresh.Stop()
        Call RefreshTree(m_sSelCompKey)
    End Sub

#End Region '--------------------------------------------------Timer Handles

#Region "Toolbar/Menu UI"

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Class for handling the 'Designer Explorer' commandbars.
    ''' 08-08-05      Case #21834.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Friend Class DesignerExplorerCommandbars
        ''' <summary>
        ''' Registers the tool's commands with the IDE and places them on the popup commandbar that
        ''' ShowPopup displays; the command names and the commandbar name are shared with the outer
        ''' class.
        ''' </summary>
        Private m_dteMain As DTE2
        Private m_addInMain As AddIn

        Public Sub New(ByVal DteObject As DTE2, ByVal AddInObject As AddIn)
            m_dteMain = DteObject
            m_addInMain = AddInObject
        End Sub

        ''' --------------------------------------------------------------------
        ''' <summary>
        ''' Sub for adding commands.
        ''' 08-08-05      Case #21834.
        ''' 10-27-05      Case #22400 - added 'Refresh'.
        ''' </summary>
        ''' --------------------------------------------------------------------
        Public Sub UISetup_AddCommands()
            ' Each command is added with its name, caption, tooltip and image, and every name
            ' carries the prefix that HandleCommand checks.
            AddCommand(m_dteMain, m_addInMain, CmdGoToControl, _
                "Go To Component", "Go to component on Designer", _
                EResImage.eciGoToControl, "")

            AddCommand(m_dteMain, m_addInMain, CmdShowProperties, _
                "Show Properties Window", "Show Properties window", _
                EResImage.eciProperties, "")

            AddCommand(m_dteMain, m_addInMain, CmdChangeNameAndText, _
                "Change Name and Text", "Change Name and Text properties", _
                EResImage.eciChangeNameAndText, "")

            AddCommand(m_dteMain, m_addInMain, CmdRefresh, _
                "Refresh", "Refresh Designer Explorer", _
                EResImage.eciRefresh, "")  ' 10-27-05      Case #22400.

            AddCommand(m_dteMain, m_addInMain, CmdBringToFront, _
                "Bring To Front", "Bring to Front", _
                EResImage.eciBringToFront, "")  ' 09-27-05      Case #22315.

            AddCommand(m_dteMain, m_addInMain, CmdSendToBack, _
                "Send To Back", "Send to Back", _
                EResImage.eciSendToBack, "")  ' 09-27-05      Case #22315.

            AddCommand(m_dteMain, m_addInMain, CmdDelete, _
                "Delete", "Delete Component", _
                EResImage.eciDelete, "")  ' 02-06-06      Case #23359.
        End Sub

        ''' --------------------------------------------------------------------
        ''' <summary>
        ''' Sub for adding commandbars.
        ''' 08-08-05      Case #21834.
        ''' 10-27-05      Case #22400 - added 'Refresh'.
        ''' </summary>
        ''' --------------------------------------------------------------------
        Public Sub UISetup_AddCommandbars()
            ' Designer Explorer - by CodeSMART
            Dim oCmbBar As CommandBar = GetCommandbar(m_dteMain, CMB_DesignerExplorer, _
                vsCommandBarType.vsCommandBarTypePopup, True)

            ' Buttons are added in menu order. ShowPopup later finds them by command name to show
            ' or hide the component commands.
            If oCmbBar Is Nothing = False Then
                AddButton(m_dteMain, m_addInMain, oCmbBar, CmdGoToControl, _
                    "Go To Component", "Go to component on Designer", _
                    EResImage.eciGoToControl, False, _
                    MsoButtonStyle.msoButtonIconAndCaption)

                AddButton(m_dteMain, m_addInMain, oCmbBar, CmdShowProperties, _
                    "Show Properties Window", "Show Properties window", _
                    EResImage.eciProperties, False, _
                    MsoButtonStyle.msoButtonIconAndCaption)

                AddButton(m_dteMain, m_addInMain, oCmbBar, CmdChangeNameAndText, _
                    "Change Name and Text", "Change Name and Text properties", _
                    EResImage.eciChangeNameAndText, True, _
                    MsoButtonStyle.msoButtonIconAndCaption)

                AddButton(m_dteMain, m_addInMain, oCmbBar, CmdRefresh, _
                    "Refresh", "Refresh Designer Explorer", _
                    EResImage.eciRefresh, True, _
                    MsoButtonStyle.msoButtonIconAndCaption)  ' 10-27-05      Case #22400.

                AddButton(m_dteMain, m_addInMain, oCmbBar, CmdBringToFront, _
                    "Bring To Front", "Bring to Front", _
                    EResImage.eciBringToFront, True, _
                    MsoButtonStyle.msoButtonIconAndCaption)  ' 09-27-05      Case #22315.

                AddButton(m_dteMain, m_addInMain, oCmbBar, CmdSendToBack, _
                    "Send To Back", "Send to Back", _
                    EResImage.eciSendToBack, False, _
                    MsoButtonStyle.msoButtonIconAndCaption)  ' 09-27-05      Case #22315.

                AddButton(m_dteMain, m_addInMain, oCmbBar, CmdDelete, _
                    "Delete", "Delete Component", _
                    EResImage.eciDelete, True, _
                    MsoButtonStyle.msoButtonIconAndCaption)  ' 02-06-06      Case #23359.
            End If
        End Sub
    End Class

#End Region '------------------------------------------------Toolbar/Menu UI

End Class
''' ------------------------------------------------------------------------
End Namespace
