''' <summary>
''' Snapshots the layout of the add-in's tool windows when a debug session starts and puts it back
''' when the IDE returns to design mode. Command and debugger events drive the flow. AfterExecute
''' recognises debug start and step commands and calls ProcessEnterDebugMode, which runs SaveState
''' while the IDE is still in design mode. OnEnterRunMode runs CheckState to give zero-sized windows
''' a usable size, and OnEnterDesignMode runs RestoreState. Each managed window has its own nested
''' ToolWindow snapshot, and the flags m_CanSaveToolwindowStates and m_CanCheckToolwindowStates
''' carry decisions from one event to the next. Init must run first because it creates the snapshots
''' and attaches the event sources; Shutdown detaches them.
''' </summary>
Friend Class CToolWindowsManagement

  ''' <summary>
  ''' Loaded from the ManageToolwindows setting in Init; when False, SaveState, RestoreState,
  ''' HideAll and CheckState return at once.
  ''' </summary>
  Private m_bCanProcessToolwindows As Boolean = True

  Private WithEvents m_oCmdEvents As EnvDTE.CommandEvents
  Private WithEvents m_oDebuggerEvents As EnvDTE.DebuggerEvents

  ''' <summary>
  ''' Cleared by the debug.restart command so that the next step command issued in design mode skips
  ''' one save; ProcessEnterDebugMode and OnEnterDesignMode set it back to True.
  ''' </summary>
  Private m_CanSaveToolwindowStates As Boolean = True
  ''' <summary>
  ''' Cleared when a debug command runs outside design mode, which suppresses the CheckState pass on
  ''' the next run-mode entry; OnEnterRunMode re-arms it afterwards.
  ''' </summary>
  Private m_CanCheckToolwindowStates As Boolean = True
  ''' <summary>
  ''' Set by a SaveState that gets past the setting check; OnEnterDesignMode restores layouts only
  ''' once this is True, so leaving a debug session when no save has happened leaves the windows
  ''' alone.
  ''' </summary>
  Private m_bToolwindowStatesSaved As Boolean = False

  ''' <summary>
  ''' Snapshot of one window's six layout properties, filled by SaveState and applied by
  ''' RestoreState; a fresh instance holds False and zero until the first save.
  ''' </summary>
  Private Class ToolWindow
    Private Linkable As Boolean
    Private AutoHides As Boolean
    Private Floating As Boolean
    Private Visible As Boolean

    Private Width As Integer
    Private Height As Integer

    'Inspect
    Public Sub SaveState(ByVal wndTool As EnvDTE.Window)
      If wndTool Is Nothing Then
        Exit Sub
      End If

      Trace.Write("SaveState...")
      Try
        Trace.Write("     ...for: " & wndTool.Caption)
      Catch oExc As Exception
        Trace.Write("ToolWindow.RestoreState EXCEPTION 0: " & oExc.Message)
      End Try

      ' Each property is read in its own Try, so a property that throws on this window still lets
      ' the remaining ones be captured; a failed read keeps the previous snapshot value.
      Try
        Me.Visible = wndTool.Visible
      Catch
        Trace.Write("ToolWindow.SaveState EXCEPTION")
      End Try

      Try
        Me.Floating = wndTool.IsFloating
      Catch
        Trace.Write("ToolWindow.SaveState EXCEPTION")
      End Try

      Try
        Me.Linkable = wndTool.Linkable
      Catch
        Trace.Write("ToolWindow.SaveState EXCEPTION")
      End Try

      Try
        Me.AutoHides = wndTool.AutoHides
      Catch
        Trace.Write("ToolWindow.SaveState EXCEPTION")
      End Try

      Try
        Me.Width = wndTool.Width
      Catch
        Trace.Write("ToolWindow.SaveState EXCEPTION")
      End Try

      Try
        Me.Height = wndTool.Height
      Catch
        Trace.Write("ToolWindow.SaveState EXCEPTION")
      End Try
    End Sub

    'Change
    Public Sub RestoreState(ByVal wndTool As EnvDTE.Window)
      If wndTool Is Nothing Then
        Exit Sub
      End If

      ' Floating, Linkable, Visible, Width and Height are applied while auto-hide is off, and the
      ' saved AutoHides value is applied last; each setter is tried separately and its failure is
      ' ignored.
      With wndTool
        'autohides had to be set to false, otherwise the window properties could not be set
        If .AutoHides Then
          Try
            .AutoHides = False
          Catch
          End Try
        End If

        If .IsFloating <> Me.Floating Then
          Try
            .IsFloating = Me.Floating
          Catch
          End Try
        End If

        If .Linkable <> Me.Linkable Then
          Try
            .Linkable = Me.Linkable
          Catch
          End Try
        End If

        ' A window saved as visible is always reassigned Visible = True, even when it already
        ' reports visible; a window saved as hidden is only touched when its current state
        ' differs.
        If Me.Visible = True Or (.Visible <> Me.Visible) Then
          Try
            .Visible = Me.Visible
          Catch
          End Try
        End If

        If .Width <> Me.Width Then
          Try
            .Width = Me.Width
          Catch
          End Try
        End If

        If .Height <> Me.Height Then
          Try
            .Height = Me.Height
          Catch
          End Try
        End If

        If .AutoHides <> Me.AutoHides Then
          Try
            .AutoHides = Me.AutoHides
          Catch
          End Try
        End If
      End With
    End Sub

    'Control
    Public Function StateChanged(ByVal wndTool As EnvDTE.Window) As Boolean
      If wndTool Is Nothing Then
        Return False
      End If

      ' True if any of the six properties differs from the snapshot; a Nothing window counts as
      ' unchanged.
      Return wndTool.Visible <> Visible OrElse wndTool.IsFloating <> Floating OrElse wndTool.Linkable <> Linkable OrElse wndTool.AutoHides <> AutoHides OrElse wndTool.Width <> Width OrElse wndTool.Height <> Height
    End Function

    'Change
    Public Shared Sub CheckState(ByVal wndTool As EnvDTE.Window)

      If wndTool Is Nothing Then
        Exit Sub
      End If

      With wndTool
        ' Only a window reporting both width and height 0 is resized, with auto-hide cleared
        ' around the resize and its original value written back. There is no Try here, so a
        ' failing setter throws to the caller, whose On Error Resume Next moves on to the next
        ' window.
        If (.Width = 0 And .Height = 0) Then
          'autohides had to be set to false, otherwise the window properties could not be set
          Dim bAutoHides As Boolean = .AutoHides
          If .AutoHides Then
            .AutoHides = False
          End If
          .Width = 650 'minimum work width
          .Height = 240 'min work height
          'restore autohides
          If .AutoHides <> bAutoHides Then
            .AutoHides = bAutoHides
          End If
        End If
      End With
    End Sub

    'Control
    Public Shared Sub CheckSize(ByVal wndTool As EnvDTE.Window)
      If wndTool Is Nothing Then
        Exit Sub
      End If

      Try
        With wndTool
          ' Resizes only linkable, non-auto-hiding windows that report a 0 by 0 size, so unlike
          ' CheckState it never touches auto-hide; errors are traced and swallowed.
          If (.Linkable And Not (.AutoHides) AndAlso (.Width = 0 And .Height = 0)) Then
            .Width = 650 'minimum work width
            .Height = 240 'min work height
          End If
        End With
      Catch Ex As Exception
        Trace.Write("ToolWindow.CheckSize EXCEPTION: " & Ex.Message)
      End Try
    End Sub

  End Class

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

  ''' <summary>
  ''' On Error Resume Next means a failing settings read leaves m_bCanProcessToolwindows at its True
  ''' initializer. The numeric setting converts to Boolean, so 0 disables management and any other
  ''' value enables it.
  ''' </summary>
  Public Sub Init()
    On Error Resume Next

    m_bCanProcessToolwindows = g_oAppSettings_HKCU.GetSetting("Settings", "ManageToolwindows", 1)

    ' Assigning the event objects to the WithEvents fields attaches the AfterExecute and debugger
    ' handlers below.
    m_oCmdEvents = g_dteMain.Events.CommandEvents("{00000000-0000-0000-0000-000000000000}", 0)
    m_oDebuggerEvents = g_dteMain.Events.DebuggerEvents

    ' The snapshots are created only here, so SaveState or RestoreState before Init hits Nothing
    ' references, and their On Error Resume Next skips each such line.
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
    On Error GoTo 0
  End Sub

  Public Sub Shutdown()
    On Error Resume Next

    ' Clearing the WithEvents fields detaches the handlers, so no save, check or restore is
    ' triggered by events after shutdown.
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
    On Error GoTo 0
  End Sub

  Public Sub SaveState()
    ' On Error Resume Next lets the pass continue when one window object is Nothing or throws;
    ' that window's snapshot simply keeps its earlier values.
    On Error Resume Next
    If m_bCanProcessToolwindows = False Then
      Exit Sub
    End If
    m_bToolwindowStatesSaved = True

    If Not (g_oCodeFlow Is Nothing) Then
      m_wdCodeFlow.SaveState(g_oCodeFlow.Window)
    End If
    m_wdXMLAnalyzer.SaveState(g_oXMLAnalyzer.Window)

    If Not (g_oDesignerExplorer Is Nothing) Then
      m_wdDesignerExplorer.SaveState(g_oDesignerExplorer.Window)
    End If

    m_wdFind1.SaveState(g_oExtFind.Window1)
    m_wdFind2.SaveState(g_oExtFind.Window2)
    m_wdFindBmks.SaveState(g_oBmk.Window)
    m_wdFindRefs.SaveState(g_oXRefs.Window)
    m_wdRefStrings.SaveState(g_oRevStr.Window)

    ' The code library window is only snapshotted once it has been created.
    If (g_oCodeLibrary.WindowCreated) Then
      m_wdCodeLibrary.SaveState(g_oCodeLibrary.Window)
    End If

    m_wdSpellingChecker.SaveState(g_oSpChecker.Window)
    m_wdCodeAnalyzer.SaveState(g_oCodeAnalyzer.Window)
    m_wdDesignerAnalyzer.SaveState(g_oDesignerAnalyzer.Window)
    m_wdXMLPreview.SaveState(g_oPreviewXML.Window)
    On Error GoTo 0
  End Sub

  Public Sub RestoreState()
    On Error Resume Next
    If m_bCanProcessToolwindows = False Then
      Exit Sub
    End If

    ' Windows are restored from the same snapshot fields that SaveState filled, pairing each
    ' global window with its own ToolWindow.
    If Not (g_oCodeFlow Is Nothing) Then
      m_wdCodeFlow.RestoreState(g_oCodeFlow.Window)
    End If
    m_wdXMLAnalyzer.RestoreState(g_oXMLAnalyzer.Window)

    If Not (g_oDesignerExplorer Is Nothing) Then
      m_wdDesignerExplorer.RestoreState(g_oDesignerExplorer.Window)
    End If

    m_wdFind1.RestoreState(g_oExtFind.Window1)
    m_wdFind2.RestoreState(g_oExtFind.Window2)
    m_wdFindBmks.RestoreState(g_oBmk.Window)
    m_wdFindRefs.RestoreState(g_oXRefs.Window)
    m_wdRefStrings.RestoreState(g_oRevStr.Window)

    If (g_oCodeLibrary.WindowCreated) Then
      m_wdCodeLibrary.RestoreState(g_oCodeLibrary.Window)
    End If

    m_wdSpellingChecker.RestoreState(g_oSpChecker.Window)
    m_wdCodeAnalyzer.RestoreState(g_oCodeAnalyzer.Window)
    m_wdDesignerAnalyzer.RestoreState(g_oDesignerAnalyzer.Window)
    m_wdXMLPreview.RestoreState(g_oPreviewXML.Window)
    On Error GoTo 0
  End Sub

  ''' <summary>
  ''' Hides each managed window without taking a snapshot first.
  ''' </summary>
  Public Sub HideAll()
    On Error Resume Next
    If m_bCanProcessToolwindows = False Then
      Exit Sub
    End If

    If Not g_oCodeFlow Is Nothing Then
      g_oCodeFlow.Window.Visible = False
    End If

    g_oXMLAnalyzer.Window.Visible = False

    If Not g_oDesignerExplorer Is Nothing Then
      g_oDesignerExplorer.Window.Visible = False
    End If

    g_oExtFind.Window1.Visible = False

    g_oExtFind.Window2.Visible = False

    g_oBmk.Window.Visible = False
    g_oXRefs.Window.Visible = False
    g_oRevStr.Window.Visible = False

    If (g_oCodeLibrary.WindowCreated) Then
      g_oCodeLibrary.Window.Visible = False
    End If

    g_oSpChecker.Window.Visible = False
    g_oCodeAnalyzer.Window.Visible = False
    g_oDesignerAnalyzer.Window.Visible = False
    g_oPreviewXML.Window.Visible = False
    On Error GoTo 0
  End Sub

  Public Sub CheckState()
    On Error Resume Next
    If m_bCanProcessToolwindows = False Then
      Exit Sub
    End If

    If Not (g_oCodeFlow Is Nothing) Then
      ToolWindow.CheckState(g_oCodeFlow.Window)
    End If

    If Not (g_oDesignerExplorer Is Nothing) Then
      ToolWindow.CheckState(g_oDesignerExplorer.Window)
    End If

    ToolWindow.CheckState(g_oExtFind.Window1)
    ToolWindow.CheckState(g_oExtFind.Window2)
    ' The XML analyzer window gets CheckSize, which leaves auto-hiding or non-linkable windows
    ' unchanged, while the others get CheckState.
    ToolWindow.CheckSize(g_oXMLAnalyzer.Window)

    ToolWindow.CheckState(g_oBmk.Window)
    ToolWindow.CheckState(g_oXRefs.Window)
    ToolWindow.CheckState(g_oRevStr.Window)

    If (g_oCodeLibrary.WindowCreated) Then
      ToolWindow.CheckState(g_oCodeLibrary.Window)
    End If

    ToolWindow.CheckState(g_oSpChecker.Window)
    ToolWindow.CheckState(g_oCodeAnalyzer.Window)
    ToolWindow.CheckState(g_oDesignerAnalyzer.Window)
    ToolWindow.CheckState(g_oPreviewXML.Window)
    On Error GoTo 0
  End Sub

  ''' <summary>
  ''' Same test and sizes as ToolWindow.CheckSize, but any failure is dropped silently, including a
  ''' Nothing argument.
  ''' </summary>
  Public Sub AdjustSizeIfNull(ByVal wndTool As EnvDTE.Window)
    Try
      With wndTool
        If (.Linkable And Not (.AutoHides) AndAlso (.Width = 0 And .Height = 0)) Then
          .Width = 650 'minimum work width
          .Height = 240 'min work height
        End If
      End With
    Catch
    End Try
  End Sub

  Private Sub m_oCmdEvents_AfterExecute(ByVal Guid As String, ByVal ID As Integer, ByVal CustomIn As Object, ByVal CustomOut As Object) Handles m_oCmdEvents.AfterExecute
    Try
      ' Resolves the executed command's name from its GUID and ID and lowercases it, so the cases
      ' below compare against lowercase names; a command that cannot be resolved throws and is
      ' only traced.
      Dim strCmdName As String = CType(g_dteMain.Commands, EnvDTE80.Commands2).Item(Guid, ID).Name.ToLower()
      Select Case strCmdName
        Case "debug.start"
          ProcessEnterDebugMode(False)

        Case "debug.runtocursor"
          ProcessEnterDebugMode(False)

        Case "debug.stepinto", "debug.stepover"
          ProcessEnterDebugMode(True)

        Case "debug.restart"
          m_CanSaveToolwindowStates = False

        Case Else
          ' EndsWith matches the new-instance commands whatever prefix precedes them in the full
          ' command name.
          If strCmdName.EndsWith("debug.startnewinstance") Then
            ProcessEnterDebugMode(False)
          ElseIf strCmdName.EndsWith("debug.stepintonewinstance") Then
            ProcessEnterDebugMode(True)
          End If
      End Select
    Catch
      Trace.Write("CToolWindowsManagement.m_oCmdEvents_AfterExecute EXCEPTION")
    End Try
  End Sub

  Private Sub ProcessEnterDebugMode(ByVal IsStepDebugging As Boolean)
    ' Only a command issued in design mode, before the session starts, saves layouts. For example,
    ' Start from design mode saves and allows the check. After debug.restart has cleared
    ' m_CanSaveToolwindowStates, a step command in design mode skips the save and re-arms the
    ' flag. Any command issued while already debugging blocks the next CheckState.
    If g_dteMain.Mode = EnvDTE.vsIDEMode.vsIDEModeDesign Then
      If Not IsStepDebugging Then
        SaveState()
        m_CanCheckToolwindowStates = True
      ElseIf m_CanSaveToolwindowStates Then
        SaveState()
        m_CanCheckToolwindowStates = True
      Else
        m_CanSaveToolwindowStates = True
      End If
    Else
      m_CanCheckToolwindowStates = False
    End If
  End Sub

  Private Sub m_oDebuggerEvents_OnEnterDesignMode(ByVal Reason As EnvDTE.dbgEventReason) Handles m_oDebuggerEvents.OnEnterDesignMode
    ' Both flags are reset here so the next debug session starts with saving and checking allowed.
    If m_bToolwindowStatesSaved Then
      RestoreState()
    End If
    m_CanSaveToolwindowStates = True
    m_CanCheckToolwindowStates = True
  End Sub

  Private Sub m_oDebuggerEvents_OnEnterRunMode(ByVal Reason As EnvDTE.dbgEventReason) Handles m_oDebuggerEvents.OnEnterRunMode
    Try
      ' Skipped once when ProcessEnterDebugMode saw a command outside design mode; the flag is
      ' re-armed either way, so only that one entry is skipped.
      If (m_CanCheckToolwindowStates) Then
        CheckState()
      End If

      m_CanCheckToolwindowStates = True
    Catch
    End Try
  End Sub

End Class
