''' <summary>
''' Records the layout of the add-in's tool windows when a debug session starts and puts it back
''' when the IDE returns to design mode. Init must run first: it reads the ManageToolwindows
''' setting, connects the IDE command and debugger events, and creates one ToolWindow snapshot per
''' managed window. A debug command seen in AfterExecute leads through ProcessEnterDebugMode to
''' SaveState. OnEnterRunMode may run CheckState, which gives zero-sized windows a default size, and
''' OnEnterDesignMode calls RestoreState. Three flags shared by these handlers decide when a save or
''' a check is skipped.
''' </summary>
Friend Class CToolWindowsManagement
    Private Class ToolWindow
        ''' <summary>
        ''' These fields hold the snapshot taken by the last SaveState. Before any save they are
        ''' False and zero.
        ''' </summary>
        Private Linkable As Boolean, AutoHides As Boolean
        Private Floating As Boolean
        Private Visible As Boolean
        Private Width As Integer, Height As Integer
        Public Sub SaveState(ByVal wndTool As EnvDTE.Window)
            If wndTool Is Nothing Then Exit Sub
            ' Each property is read in its own Try. If one read fails, that field keeps its
            ' earlier value and the other properties are still captured.
            Try
                Visible = wndTool.Visible
            Catch
            End Try
            Try
                Floating = wndTool.IsFloating
            Catch
            End Try
            Try
                Linkable = wndTool.Linkable
            Catch
            End Try
            Try
                AutoHides = wndTool.AutoHides
            Catch
            End Try
            Try
                Width = wndTool.Width
            Catch
            End Try
            Try
                Height = wndTool.Height
            Catch
            End Try
        End Sub
        Public Sub RestoreState(ByVal wndTool As EnvDTE.Window)
            If wndTool Is Nothing Then Exit Sub
            With wndTool
                ' Auto-hide is switched off first, so the floating, linkable, visibility and size
                ' changes below act on a window that is not auto-hidden. The saved auto-hide value
                ' is applied again at the end.
                If .AutoHides Then
                    Try
                        .AutoHides = False
                    Catch
                    End Try
                End If
                If .IsFloating <> Floating Then
                    Try
                        .IsFloating = Floating
                    Catch
                    End Try
                End If
                If .Linkable <> Linkable Then
                    Try
                        .Linkable = Linkable
                    Catch
                    End Try
                End If
                ' When the saved state is visible, Visible is assigned even if the window already
                ' shows. A saved hidden state is applied only when the window differs.
                If Visible Or .Visible <> Visible Then
                    Try
                        .Visible = Visible
                    Catch
                    End Try
                End If
                ' Sizes are compared exactly. For example, a saved width of 650 and a current
                ' width of 650 makes no call.
                If .Width <> Width Then
                    Try
                        .Width = Width
                    Catch
                    End Try
                End If
                If .Height <> Height Then
                    Try
                        .Height = Height
                    Catch
                    End Try
                End If
                If .AutoHides <> AutoHides Then
                    Try
                        .AutoHides = AutoHides
                    Catch
                    End Try
                End If
            End With
        End Sub
        ''' <summary>
        ''' Compares the current window with the snapshot and returns True at the first difference.
        ''' For a Nothing window, Exit Function leaves the default False.
        ''' </summary>
        Public Function StateChanged(ByVal wndTool As EnvDTE.Window) As Boolean
            If wndTool Is Nothing Then Exit Function
            If wndTool.Visible <> Visible Then Return True
            If wndTool.IsFloating <> Floating Then Return True
            If wndTool.Linkable <> Linkable Then Return True
            If wndTool.AutoHides <> AutoHides Then Return True
            If wndTool.Width <> Width Then Return True
            If wndTool.Height <> Height Then Return True
            Return False
        End Function
        ''' <summary>
        ''' Only a window whose width and height are both 0 gets 650 by 240. A window 0 wide but 100
        ''' high is left alone. Auto-hide is cleared during the resize and then set back. There is
        ''' no Try here, so a failing property call reaches the caller.
        ''' </summary>
        Public Shared Sub CheckState(ByVal wndTool As EnvDTE.Window)
            Dim bAutoHideX As Boolean
            If wndTool Is Nothing Then Exit Sub
            With wndTool
                If .Width = 0 And .Height = 0 Then
                    bAutoHideX = .AutoHides
                    If .AutoHides Then .AutoHides = False
                    .Width = 650
                    .Height = 240
                    If .AutoHides <> bAutoHideX Then .AutoHides = bAutoHideX
                End If
            End With
        End Sub
        ''' <summary>
        ''' Uses the same 0 by 0 rule and the same 650 by 240 size as CheckState. It acts only on
        ''' windows that are linkable and not auto-hiding, never touches auto-hide, and swallows any
        ''' error.
        ''' </summary>
        Public Shared Sub CheckSize(ByVal wndTool As EnvDTE.Window)
            Dim er As Exception
            If wndTool Is Nothing Then Exit Sub
            Try
                With wndTool
                    If .Linkable And Not .AutoHides Then
                        If .Width = 0 And .Height = 0 Then
                            .Width = 650
                            .Height = 240
                        End If
                    End If
                End With
            Catch er
            End Try
        End Sub
    End Class
    ''' <summary>
    ''' Loaded in Init. When False, SaveState, RestoreState, HideAll and CheckState return at once.
    ''' </summary>
    Private m_bCanProcessToolwindows As Boolean = True
    Private WithEvents m_oCmdEvents As EnvDTE.CommandEvents
    Private WithEvents m_oDebuggerEvents As EnvDTE.DebuggerEvents
    ''' <summary>
    ''' Set False by debug.restart, so the next step command from design mode skips one save.
    ''' ProcessEnterDebugMode and OnEnterDesignMode set it back to True.
    ''' </summary>
    Private m_CanSaveToolwindowStates As Boolean = True
    ''' <summary>
    ''' Cleared when a debug command runs outside design mode, so the next OnEnterRunMode skips
    ''' CheckState once.
    ''' </summary>
    Private m_CanCheckToolwindowStates As Boolean = True
    ''' <summary>
    ''' Set by SaveState and never cleared in this class. After the first save, every entry into
    ''' design mode restores.
    ''' </summary>
    Private m_bToolwindowStatesSaved As Boolean = False
    Private m_wdCodeExplorer As ToolWindow
    Private m_wdFind1 As ToolWindow
    Private m_wdFind2 As ToolWindow
    Private m_wdFindRefs As ToolWindow
    Private m_wdRefStrings As ToolWindow
    Private m_wdXMLAnalyzer As ToolWindow
    Private m_wdFindBmks As ToolWindow
    Private m_wdCodeFlow As ToolWindow
    Private m_wdDocExpl As ToolWindow
    Private m_wdDesignerExplorer As ToolWindow
    Private m_wdSpellingChecker As ToolWindow
    Private m_wdCodeAnalyzer As ToolWindow
    Private m_wdDesignerAnalyzer As ToolWindow
    Private m_wdCodeLibrary As ToolWindow
    Private m_wdXMLPreview As ToolWindow
    Public Sub Init()
        'On Error Resume Next
        m_bCanProcessToolwindows = g_oAppSettings_HKCU.GetSetting("Settings", "ManageToolwindows", 1)
        ' Assigning these WithEvents fields connects m_oCmdEvents_AfterExecute and the two
        ' debugger-mode handlers below.
        m_oCmdEvents = g_dteMain.Events.CommandEvents("{00000000-0000-0000-0000-000000000000}", 0)
        m_oDebuggerEvents = g_dteMain.Events.DebuggerEvents
        ' Every snapshot must exist before SaveState or RestoreState runs, because they call these
        ' objects without null checks.
        m_wdCodeExplorer = New ToolWindow
        m_wdCodeFlow = New ToolWindow
        m_wdDocExpl = New ToolWindow
        m_wdDesignerExplorer = New ToolWindow
        m_wdFind1 = New ToolWindow
        m_wdFind2 = New ToolWindow
        m_wdFindBmks = New ToolWindow
        m_wdFindRefs = New ToolWindow
        m_wdRefStrings = New ToolWindow
        m_wdCodeLibrary = New ToolWindow
        m_wdSpellingChecker = New ToolWindow
        m_wdCodeAnalyzer = New ToolWindow
        m_wdDesignerAnalyzer = New ToolWindow
        m_wdXMLAnalyzer = New ToolWindow
        m_wdXMLPreview = New ToolWindow
    End Sub
    Public Sub Shutdown()
        'On Error Resume Next
        m_oCmdEvents = Nothing
        m_oDebuggerEvents = Nothing
        m_wdCodeExplorer = Nothing
        m_wdCodeFlow = Nothing
        m_wdDocExpl = Nothing
        m_wdDesignerExplorer = Nothing
        m_wdFind1 = Nothing
        m_wdFind2 = Nothing
        m_wdFindBmks = Nothing
        m_wdFindRefs = Nothing
        m_wdRefStrings = Nothing
        m_wdCodeLibrary = Nothing
        m_wdSpellingChecker = Nothing
        m_wdCodeAnalyzer = Nothing
        m_wdDesignerAnalyzer = Nothing
        m_wdXMLAnalyzer = Nothing
        m_wdXMLPreview = Nothing
    End Sub
    Public Sub SaveState()
        'On Error Resume Next
        If Not m_bCanProcessToolwindows Then Exit Sub
        ' The flag is set before any window is read. If a window call below throws, the next entry
        ' into design mode still restores.
        m_bToolwindowStatesSaved = True
        ' Only the solution, code-flow and designer explorer objects are checked for Nothing, and
        ' the code library is gated by WindowCreated. The other window owners are used directly.
        If Not g_oSolExp Is Nothing Then m_wdCodeExplorer.SaveState(g_oSolExp.Window)
        If Not g_oCodeFlow Is Nothing Then m_wdCodeFlow.SaveState(g_oCodeFlow.Window)
        m_wdXMLAnalyzer.SaveState(g_oXMLAnalyzer.Window)
        If Not g_oDesignerExplorer Is Nothing Then m_wdDesignerExplorer.SaveState(g_oDesignerExplorer.Window)
        m_wdFind1.SaveState(g_oExtFind.Window1)
        m_wdFind2.SaveState(g_oExtFind.Window2)
        m_wdFindBmks.SaveState(g_oBmk.Window)
        m_wdFindRefs.SaveState(g_oXRefs.Window)
        m_wdRefStrings.SaveState(g_oRevStr.Window)
        If g_oCodeLibrary.WindowCreated Then m_wdCodeLibrary.SaveState(g_oCodeLibrary.Window)
        m_wdSpellingChecker.SaveState(g_oSpChecker.Window)
        m_wdCodeAnalyzer.SaveState(g_oCodeAnalyzer.Window)
        m_wdDesignerAnalyzer.SaveState(g_oDesignerAnalyzer.Window)
        m_wdXMLPreview.SaveState(g_oPreviewXML.Window)
    End Sub
    Public Sub RestoreState()
        'On Error Resume Next
        If Not m_bCanProcessToolwindows Then Exit Sub
        ' Uses the same windows and the same guards as SaveState, so each snapshot goes back to
        ' the window it was taken from.
        If Not g_oSolExp Is Nothing Then m_wdCodeExplorer.RestoreState(g_oSolExp.Window)
        If Not g_oCodeFlow Is Nothing Then m_wdCodeFlow.RestoreState(g_oCodeFlow.Window)
        m_wdXMLAnalyzer.RestoreState(g_oXMLAnalyzer.Window)
        If Not g_oDesignerExplorer Is Nothing Then m_wdDesignerExplorer.RestoreState(g_oDesignerExplorer.Window)
        m_wdFind1.RestoreState(g_oExtFind.Window1)
        m_wdFind2.RestoreState(g_oExtFind.Window2)
        m_wdFindBmks.RestoreState(g_oBmk.Window)
        m_wdFindRefs.RestoreState(g_oXRefs.Window)
        m_wdRefStrings.RestoreState(g_oRevStr.Window)
        If g_oCodeLibrary.WindowCreated Then m_wdCodeLibrary.RestoreState(g_oCodeLibrary.Window)
        m_wdSpellingChecker.RestoreState(g_oSpChecker.Window)
        m_wdCodeAnalyzer.RestoreState(g_oCodeAnalyzer.Window)
        m_wdDesignerAnalyzer.RestoreState(g_oDesignerAnalyzer.Window)
        m_wdXMLPreview.RestoreState(g_oPreviewXML.Window)
    End Sub
    Public Sub HideAll()
        'On Error Resume Next
        If Not m_bCanProcessToolwindows Then Exit Sub
        ' Only hides the windows; the snapshots are not changed.
        If Not g_oSolExp Is Nothing Then g_oSolExp.Window.Visible = False
        If Not g_oCodeFlow Is Nothing Then g_oCodeFlow.Window.Visible = False
        g_oXMLAnalyzer.Window.Visible = False
        If Not g_oDesignerExplorer Is Nothing Then g_oDesignerExplorer.Window.Visible = False
        g_oExtFind.Window1.Visible = False
        g_oExtFind.Window2.Visible = False
        g_oBmk.Window.Visible = False
        g_oXRefs.Window.Visible = False
        g_oRevStr.Window.Visible = False
        If g_oCodeLibrary.WindowCreated Then g_oCodeLibrary.Window.Visible = False
        g_oSpChecker.Window.Visible = False
        g_oCodeAnalyzer.Window.Visible = False
        g_oDesignerAnalyzer.Window.Visible = False
        g_oPreviewXML.Window.Visible = False
    End Sub
    Public Sub CheckState()
        'On Error Resume Next
        If Not m_bCanProcessToolwindows Then Exit Sub
        If Not g_oSolExp Is Nothing Then ToolWindow.CheckState(g_oSolExp.Window)
        If Not g_oCodeFlow Is Nothing Then ToolWindow.CheckState(g_oCodeFlow.Window)
        If Not g_oDesignerExplorer Is Nothing Then ToolWindow.CheckState(g_oDesignerExplorer.Window)
        ToolWindow.CheckState(g_oExtFind.Window1)
        ToolWindow.CheckState(g_oExtFind.Window2)
        ' The XML analyzer gets CheckSize instead of CheckState. Its default size is applied only
        ' when it is linkable and not auto-hiding.
        ToolWindow.CheckSize(g_oXMLAnalyzer.Window)
        ToolWindow.CheckState(g_oBmk.Window)
        ToolWindow.CheckState(g_oXRefs.Window)
        ToolWindow.CheckState(g_oRevStr.Window)
        If g_oCodeLibrary.WindowCreated Then ToolWindow.CheckState(g_oCodeLibrary.Window)
        ToolWindow.CheckState(g_oSpChecker.Window)
        ToolWindow.CheckState(g_oCodeAnalyzer.Window)
        ToolWindow.CheckState(g_oDesignerAnalyzer.Window)
        ToolWindow.CheckState(g_oPreviewXML.Window)
    End Sub
    ''' <summary>
    ''' Does the same as CheckSize, as an instance method. A Nothing window makes the member access
    ''' throw, and the Catch swallows that.
    ''' </summary>
    Public Sub AdjustSizeIfNull(ByVal wndTool As EnvDTE.Window)
        Try
            With wndTool
                If .Linkable And Not .AutoHides Then
                    If .Width = 0 And .Height = 0 Then
                        .Width = 650
                        .Height = 240
                    End If
                End If
            End With
        Catch
        End Try
    End Sub
    Private Sub m_oCmdEvents_AfterExecute(ByVal Guid As String, ByVal ID As Integer, ByVal CustomIn As Object, ByVal CustomOut As Object) Handles m_oCmdEvents.AfterExecute
        Dim sCommand As String
        Try
            ' The command is looked up by Guid and ID and its name is lowercased before matching.
            ' A failed lookup is swallowed by the Catch.
            sCommand = g_dteMain.Commands.Item(Guid, ID).Name.ToLower
            Select Case sCommand
                Case "debug.start"
                    ProcessEnterDebugMode(False)
                Case "debug.runtocursor"
                    ProcessEnterDebugMode(False)
                Case "debug.stepinto", "debug.stepover"
                    ProcessEnterDebugMode(True)
                ' A restart saves nothing. It only clears the save flag for the following step
                ' command.
                Case "debug.restart"
                    m_CanSaveToolwindowStates = False
                Case Else
                    ' EndsWith also matches longer names that end in these words.
                    If sCommand.EndsWith("debug.startnewinstance") Then
                        ProcessEnterDebugMode(False)
                    ElseIf sCommand.EndsWith("debug.stepintonewinstance") Then
                        ProcessEnterDebugMode(True)
                    End If
            End Select
        Catch
        End Try
    End Sub
    Private Sub ProcessEnterDebugMode(ByVal IsStepDebugging As Boolean)
        ' Only commands issued in design mode save. For example, a step-over from break mode
        ' reaches the Else branch, so the next OnEnterRunMode skips CheckState and then re-arms
        ' it.
        If g_dteMain.Mode = EnvDTE.vsIDEMode.vsIDEModeDesign Then
            If Not IsStepDebugging Then
                SaveState()
                m_CanCheckToolwindowStates = True
            Else
                ' A step command right after debug.restart skips the save once and re-arms saving
                ' for the next time.
                If m_CanSaveToolwindowStates Then
                    SaveState()
                    m_CanCheckToolwindowStates = True
                Else
                    m_CanSaveToolwindowStates = True
                End If
            End If
        Else
            m_CanCheckToolwindowStates = False
        End If
    End Sub
    Private Sub m_oDebuggerEvents_OnEnterDesignMode(ByVal Reason As EnvDTE.dbgEventReason) Handles m_oDebuggerEvents.OnEnterDesignMode
        ' Restores only once a snapshot has been taken. It then re-arms both flags for the next
        ' session.
        If m_bToolwindowStatesSaved Then RestoreState()
        m_CanSaveToolwindowStates = True
        m_CanCheckToolwindowStates = True
    End Sub
    Private Sub m_oDebuggerEvents_OnEnterRunMode(ByVal Reason As EnvDTE.dbgEventReason) Handles m_oDebuggerEvents.OnEnterRunMode
        Try
            ' Runs CheckState unless a command issued outside design mode suppressed it. The flag
            ' is reset either way, and errors are swallowed.
            If m_CanCheckToolwindowStates Then CheckState()
            m_CanCheckToolwindowStates = True
        Catch
        End Try
    End Sub
End Class 'CToolWindowsManagement
