' Holds the add-in's shared state: the DTE and add-in handles, the settings stores, the DAO engine
' objects, and one global instance per feature subsystem, all read directly by other code. Helper
' subs stop and restart the auto-save, auto-backup and offline-update timers around edits. Event
' handlers route code-library and solution-explorer requests into those globals.
' CToolWindowsManagement snapshots the layout of the add-in's tool windows when debugging starts
' from design mode and restores it on stop debugging, driven by command-spy and debugger events
' that only arrive once Init has assigned their sources.
Imports SyvoRix.CodeSMART2008_2K3.Globals


Friend Module GlobalTypes

    '-- Constants
    Public Const S_APP_NAME As String = "CodeSMART"

    Public Const S_TOOLBAR_REGKEY As String = "Settings\Toolbars"

    ''' <summary>
    ''' Sends an ANSI string to the attached debugger's output through the Win32 OutputDebugStringA
    ''' call.
    ''' </summary>
    Public Declare Ansi Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

    '-- Globals
    Public g_dteMain As EnvDTE.DTE
    Public g_addinMain As EnvDTE.AddIn
    Public g_oAppSettings_HKCU As SolvaRen.CAppSettings
    Public g_oAppSettings_HKLM As SolvaRen.CAppSettings

    '-- Database Access Objects
    Public g_oDBEngine As DAO.DBEngine
    Public g_oPrivDBEngine As DAO.PrivDBEngine
    Public g_oWorkspace As DAO.Workspace

    '-- DsServer Object
    Public g_oDbServer As Globals.DbServer
    Public g_oCA As Globals.CodeAutomation

    '-- CodeManagers Object
    Public g_oCodeManagers As CodeManagers

    '-- WindowsHook(s)
    Public g_oWindowsHook As KeyboardHook.WindowsHook

    '-- KeyboardShortcuts Object
    Public g_oKeybShortcuts As Globals.KeyboardShortcuts

    '-- WindowHandler
    Public g_WindowHandler As Utility.WindowHandler

    '-- FormDesignerHook
    Public g_oFormDesignerHook As Various.SubsystemDesigner.FormDesignerHook

    '-- FormPropertyTipsHook
    Public g_oFormPropertyTipsHook As Various.SubsystemDesigner.FormPropertyTipsHook

    '-- CCodeWndHandler
    Public WithEvents g_oCodeWindowHook As SolvaRen.CCodeWndHandler

    '-- ExtendedFind Object
    Public g_oExtFind As ExtFind.ExtendedFind

    '-- XBrowse Object
    '(has been moved into the ExtFind object)

    '-- Spelling Object
    Public g_oSpChecker As SpChecker.SpellingChecker

    '-- DesignerAnalyzer Object
    Public g_oDesignerAnalyzer As DesignerAnalyzer.CDesigner

    '-- CodeAnalyzer Object
    Public g_oCodeAnalyzer As CodeAnalyzer.CodeAnalyzer

    '-- CrossReferences Object
    Public g_oXRefs As FindRefs.CrossReferences

    '-- ReviewStrings Object
    Public g_oRevStr As FindRefs.ReviewStrings

    '-- Differences Object
    Public g_oDifferences As Various.SubsystemDifferences.Differences


    '-- Bookmarks Object
    Public g_oBmk As FindRefs.BookmarksBrowser

    '-- CodeFlow
    Public g_oCodeFlow As CodeFlow

    '-- DesignerExplorer Object
    Public g_oDesignerExplorer As Various.SubsystemDesigner.DesignerExplorer

    '-- XmlAnalyzer Object
    Public g_oXMLAnalyzer As XMLAnalyzer.XmlAnalyzer

    '-- AutoText Object
    Public g_oAutoText As Various.SubsystemAutoText.AutoText

    '-- AutoSave Object
    Public g_oAutoSave As AxCsTinyToolsNet2K3.CAutoSave

    '-- AutoBackup Object
    Public g_oAutoBackup As AxCsTinyToolsNet2K3.CAutoBackup

    '-- XmlCommentsInserter object
    Public g_oXmlCommentsInserter As XmlComments.XmlCommentsInserter

    '-- TextSuggest object
    Public g_oTextSuggest As Various.SubsystemTextSuggest.TextSuggest

    '-- PreviewXML object
    Public g_oPreviewXML As Various.SubsystemPreviewXML.PreviewXML

    '-- AutoBrackets
    Public g_oAutoBrackets As Various.SubsystemAutoText.AutoBrackets

    '-- OfflineUpdate Objetc
    Public g_oOfflineUpdate As AxCsTinyToolsNet2K3.COfflineUpdate

    '-- Global App Path
    Public g_sAppPath As String = ""

    '-- CodeLibrary object
    Public WithEvents g_oCodeLibrary As Various.CodeLibrary

    '-- SolutionExplorer object
    Public WithEvents g_oSolExp As SolExplorer.SolutionExplorer

    '-- CommandsSpy object
    Public WithEvents g_oCmdSpy As CyreDex.CCommandsSpy

    '-- ToolWindowsManagement object
    Public g_oToolWindows As CToolWindowsManagement

    Public Sub g_oSolExp_AddToWorkbench(ByVal piX As EnvDTE.ProjectItem, ByVal celX As EnvDTE.CodeElement, ByVal ImageIndex As Short, ByVal Text As String)
        Try
        Catch AxEX As Utility.SyvoRixException
            ' SyvoRixException is passed up to the caller unchanged, while any other exception is
            ' reported through ExceptionMessage and not rethrown.
            Throw
        Catch Ex As Exception
            ExceptionMessage("Exception caught by the generic procedure handler in: " & "SyvoRix.CodeSMART2008_2K3.Connector.GlobalTypes.g_oSolExp_AddToWorkbench (EnvDTE.ProjectItem, EnvDTE.CodeElement, System.Int16)", Ex)
        End Try
    End Sub

    ''' <summary>
    ''' With the defaults, auto-save and offline update are stopped and auto-backup is left running,
    ''' because SkipAutoBackup defaults to True. On Error Resume Next lets a subsystem that is
    ''' Nothing or fails be skipped without blocking the others.
    ''' </summary>
    Public Sub Timers_FullStop(Optional ByVal SkipAutoSave As Boolean = False, Optional ByVal SkipAutoBackup As Boolean = True, Optional ByVal SkipOfflineUpdate As Boolean = False)
        On Error Resume Next
        If Not SkipAutoSave Then g_oAutoSave.FullStop()
        If Not SkipAutoBackup Then g_oAutoBackup.FullStop()
        If Not SkipOfflineUpdate Then g_oOfflineUpdate.FullStop()
    End Sub

    ''' <summary>
    ''' Defaults mirror Timers_FullStop, so a default call pair stops and restarts the same two
    ''' timers.
    ''' </summary>
    Public Sub Timers_StartIfNecessary(Optional ByVal SkipAutoSave As Boolean = False, Optional ByVal SkipAutoBackup As Boolean = True, Optional ByVal SkipOfflineUpdate As Boolean = False)
        On Error Resume Next
        If Not SkipAutoSave Then g_oAutoSave.StartIfNecessary()
        If Not SkipAutoBackup Then g_oAutoBackup.StartIfNecessary()
        If Not SkipOfflineUpdate Then g_oOfflineUpdate.StartIfNecessary()
    End Sub

    Public Sub RefreshColorSettingForExtendedFind()
        g_oExtFind.ColorSettingChanged()
    End Sub

    Public Sub AutosyncChanged()
        ' The keyboard hook may not exist yet, so the sync setting is only pushed when the hook is
        ' present.
        If g_oWindowsHook Is Nothing Then Exit Sub
        g_oWindowsHook.ChangeAutoSyncSetting()
    End Sub

    Public Sub RefreshDesignerExplorer()
        g_oDesignerExplorer.RefreshTree("")
    End Sub

    Public Sub g_oCodeLibrary_InsertIterativeCodeAsked(ByVal NodeKey As String) Handles g_oCodeLibrary.InsertIterativeCodeAsked
        Try
            ' The suggestion popup is hidden first, in its own Try, so a failure here, such as
            ' g_oTextSuggest being Nothing, cannot stop the insertion below.
            If g_oTextSuggest.Visible = True Then
                g_oTextSuggest.Hide()
            End If
        Catch
        End Try

        ' Both checks exit early without a message. Because these exits are inside the Try, the
        ' Finally block still calls Timers_StartIfNecessary even though the timers were never
        ' stopped.
        Try
            'Verify if a project is open
            If Not IsProjectOpen(g_dteMain, False) Then Exit Sub

            'Verify if we have a solution and there is RLib (to simulate no context)
            If Not IsSupportedProjectInSolution(g_dteMain, False) Then Exit Sub

            '-- EXECUTION TIMERS CHECK 
            Timers_FullStop()

            ' A fresh ErrorHandling object is built for each request from the shared globals, and
            ' it performs the insertion for the selected library node key.
            Dim oErrorHandling As New ErrorHandling.ErrorHandling(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)
            oErrorHandling.InsertCustomCode(NodeKey)
            'Release objects
            oErrorHandling = Nothing

        Catch AxEX As Utility.SyvoRixException
            ' As elsewhere in this module, SyvoRixException propagates, while other exceptions are
            ' shown and swallowed.
            Throw
        Catch Ex As Exception
            ExceptionMessage("Exception caught by the generic procedure handler in: " & "SyvoRix.CodeSMART2008_2K3.Connector.GlobalTypes.g_oCodeLibrary_InsertIterativeCodeAsked (System.String)", Ex)
        Finally
            ' Runs on every exit path, so the timers stopped above are always given the chance to
            ' restart, even after an exception.
            Timers_StartIfNecessary()
        End Try
    End Sub

    ''' <summary>
    ''' A change in the solution explorer's options re-applies the auto-sync setting on the keyboard
    ''' hook. Any error is ignored.
    ''' </summary>
    Public Sub g_oSolExp_OptionsChanged() Handles g_oSolExp.OptionsChanged
        Try
            If Not g_oWindowsHook Is Nothing Then g_oWindowsHook.ChangeAutoSyncSetting()
        Catch
        End Try
    End Sub

End Module

''' <summary>
''' Tracks debug commands and run-mode changes to save the tool-window layout before a debug session
''' and put it back afterwards. m_bCanProcessToolwindows, read in Init, turns all of this off when
''' it is False.
''' </summary>
Friend Class CToolWindowsManagement

    'Values read from registry at module level
    ' Setting
    Private m_bCanProcessToolwindows As Boolean = True

    'Boolean variable to avoid save and undo for closing
    Private m_CanSaveToolwindowStates As Boolean = True
    ''' <summary>
    ''' Gates the CheckState call made when the debugger enters run mode. It is cleared when a debug
    ''' command runs outside design mode, and set back to True after every run-mode entry, so a
    ''' cleared flag skips only one check.
    ''' </summary>
    Private m_CanCheckToolwindowStates As Boolean = True

    Private WithEvents m_oCmdSpy As CyreDex.CCommandsSpy
    Private WithEvents m_oDebuggerEvents As EnvDTE.DebuggerEvents

    ''' <summary>
    ''' Snapshot of four layout flags of one EnvDTE.Window, taken by SaveState and applied by
    ''' RestoreState.
    ''' </summary>
    Private Class ToolWindow

        Private Linkable As Boolean
        Private AutoHides As Boolean
        Private Floating As Boolean
        Private Visible As Boolean

        Private Declare Ansi Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

        Public Sub SaveState(ByVal wndTool As EnvDTE.Window)
            On Error Resume Next
            With wndTool
                Visible = .Visible
                Floating = .IsFloating
                Linkable = .Linkable
                AutoHides = .AutoHides
            End With
        End Sub

        ''' <summary>
        ''' Auto-hide is switched off first and reapplied last, so floating, linkable and visibility
        ''' are set on a window that is not auto-hidden. Each property is written only when it
        ''' differs from the snapshot.
        ''' </summary>
        Public Sub RestoreState(ByVal wndTool As EnvDTE.Window)
            On Error Resume Next
            With wndTool

                If .AutoHides = True Then
                    .AutoHides = False
                End If

                If .IsFloating <> Floating Then .IsFloating = Floating

                If .Linkable <> Linkable Then .Linkable = Linkable

                If .Visible <> Visible Then .Visible = Visible

                If .AutoHides <> AutoHides Then .AutoHides = AutoHides
            End With
        End Sub

        ''' <summary>
        ''' Returns True if any of the four flags now differs from the snapshot. Unlike the other
        ''' members, it has no error handling.
        ''' </summary>
        Public Function StateChanged(ByVal wndTool As EnvDTE.Window) As Boolean
            With wndTool
                If .Visible = Visible AndAlso _
                   .IsFloating = Floating AndAlso _
                   .Linkable = Linkable AndAlso _
                   .AutoHides = AutoHides Then
                    Return False
                Else
                    Return True
                End If
            End With
        End Function

        ''' <summary>
        ''' Affects only docked windows (Linkable True). An auto-hidden window is hidden and
        ''' re-shown, then its linkable and auto-hide flags are set again. A docked window with
        ''' width and height both 0 is given 600 by 600. The caller supplies the error handling.
        ''' </summary>
        Public Shared Sub CheckState(ByVal wndTool As EnvDTE.Window)
            With wndTool
                If .Linkable = True Then
                    If .AutoHides Then
                        .Visible = False
                        .Visible = True
                        .Linkable = True
                        .AutoHides = True
                    Else
                        If .Width = 0 And .Height = 0 Then
                            .Width = 600
                            .Height = 600
                        End If
                    End If
                End If
            End With
        End Sub

        ''' <summary>
        ''' Same zero-size test as CheckState, but the size is 650 by 240, auto-hidden windows are
        ''' left alone, and errors are swallowed.
        ''' </summary>
        Public Shared Sub CheckSize(ByVal wndTool As EnvDTE.Window)
            Try
                With wndTool
                    If .Linkable = True And (.AutoHides = False) Then
                        If .Width = 0 And .Height = 0 Then
                            .Width = 650
                            .Height = 240
                        End If
                    End If
                End With
            Catch
            End Try
        End Sub

    End Class

    ''' <summary>
    ''' One snapshot per add-in tool window. Each is paired in SaveState and RestoreState with a
    ''' fixed global's Window, for example m_wdFind1 with g_oExtFind.Window1.
    ''' </summary>
    Private m_wdCodeExplorer As ToolWindow
    Private m_wdWorkBench As ToolWindow
    Private m_wdFind1 As ToolWindow
    Private m_wdFind2 As ToolWindow
    Private m_wdFindRefs As ToolWindow
    Private m_wdRefStrings As ToolWindow
    Private m_wdFindBmks As ToolWindow
    Private m_wdCodeFlow As ToolWindow
    Private m_wdDesignerExplorer As ToolWindow
    Private m_wdSpellingChecker As ToolWindow
    Private m_wdDesignerAnalyzer As ToolWindow
    Private m_wdCodeAnalyzer As ToolWindow
    Private m_wdLibrary As ToolWindow
    Private m_wdXMLAnalyzer As ToolWindow
    Private m_wdXMLPreview As ToolWindow

    ''' <summary>
    ''' The ManageToolwindows setting defaults to 1, which CBool turns into True. A stored 0
    ''' disables every save, restore, hide and check. Assigning the two WithEvents fields starts
    ''' delivery of their events to this class.
    ''' </summary>
    Public Sub Init(ByVal oCmdSpy As CyreDex.CCommandsSpy)
        On Error Resume Next
        'Read values from Registry
        'Setting
        m_bCanProcessToolwindows = CBool(g_oAppSettings_HKCU.GetSetting("Settings", "ManageToolwindows", 1))

        m_oCmdSpy = oCmdSpy
        m_oDebuggerEvents = g_dteMain.Events.DebuggerEvents


        m_wdCodeExplorer = New ToolWindow
        m_wdCodeFlow = New ToolWindow
        m_wdDesignerExplorer = New ToolWindow
        m_wdFind1 = New ToolWindow
        m_wdFind2 = New ToolWindow
        m_wdFindBmks = New ToolWindow
        m_wdFindRefs = New ToolWindow
        m_wdRefStrings = New ToolWindow
        m_wdLibrary = New ToolWindow
        m_wdSpellingChecker = New ToolWindow
        m_wdWorkBench = New ToolWindow
        m_wdXMLAnalyzer = New ToolWindow
        m_wdXMLPreview = New ToolWindow
        m_wdDesignerAnalyzer = New ToolWindow
        m_wdCodeAnalyzer = New ToolWindow
    End Sub

    ''' <summary>
    ''' Clearing the WithEvents fields detaches their handlers, so no further debug commands are
    ''' tracked after shutdown.
    ''' </summary>
    Public Sub Shutdown()
        On Error Resume Next
        m_oCmdSpy = Nothing
        m_oDebuggerEvents = Nothing

        m_wdCodeExplorer = Nothing
        m_wdCodeFlow = Nothing

        m_wdDesignerExplorer = Nothing
        m_wdFind1 = Nothing
        m_wdFind2 = Nothing

        m_wdFindBmks = Nothing
        m_wdFindRefs = Nothing
        m_wdRefStrings = Nothing

        m_wdLibrary = Nothing

        m_wdSpellingChecker = Nothing
        m_wdDesignerAnalyzer = Nothing
        m_wdCodeAnalyzer = Nothing

        m_wdWorkBench = Nothing
        m_wdXMLAnalyzer = Nothing
        m_wdXMLPreview = Nothing
    End Sub

    ''' <summary>
    ''' On Error Resume Next means a subsystem or window that is missing skips only its own line,
    ''' leaving that snapshot unchanged.
    ''' </summary>
    Public Sub SaveState()
        On Error Resume Next

        If Not m_bCanProcessToolwindows Then Exit Sub
        m_wdCodeExplorer.SaveState(g_oSolExp.Window)
        m_wdCodeFlow.SaveState(g_oCodeFlow.Window)

        m_wdDesignerExplorer.SaveState(g_oDesignerExplorer.Window)
        m_wdFind1.SaveState(g_oExtFind.Window1)
        m_wdFind2.SaveState(g_oExtFind.Window2)

        m_wdFindBmks.SaveState(g_oBmk.Window)
        m_wdFindRefs.SaveState(g_oXRefs.Window)

        m_wdRefStrings.SaveState(g_oRevStr.Window)

        m_wdLibrary.SaveState(g_oCodeLibrary.Window)

        m_wdSpellingChecker.SaveState(g_oSpChecker.Window)
        m_wdDesignerAnalyzer.SaveState(g_oDesignerAnalyzer.Window)
        m_wdCodeAnalyzer.SaveState(g_oCodeAnalyzer.Window)

        m_wdXMLAnalyzer.SaveState(g_oXMLAnalyzer.Window)
        m_wdXMLPreview.SaveState(g_oPreviewXML.Window)
    End Sub

    ''' <summary>
    ''' Uses the same window-to-snapshot pairing as SaveState. A snapshot never saved holds all
    ''' False, so restoring it hides that window.
    ''' </summary>
    Public Sub RestoreState()
        On Error Resume Next

        If Not m_bCanProcessToolwindows Then Exit Sub
        m_wdCodeExplorer.RestoreState(g_oSolExp.Window)
        m_wdCodeFlow.RestoreState(g_oCodeFlow.Window)

        m_wdDesignerExplorer.RestoreState(g_oDesignerExplorer.Window)
        m_wdFind1.RestoreState(g_oExtFind.Window1)
        m_wdFind2.RestoreState(g_oExtFind.Window2)

        m_wdFindBmks.RestoreState(g_oBmk.Window)
        m_wdFindRefs.RestoreState(g_oXRefs.Window)

        m_wdRefStrings.RestoreState(g_oRevStr.Window)

        m_wdLibrary.RestoreState(g_oCodeLibrary.Window)

        m_wdSpellingChecker.RestoreState(g_oSpChecker.Window)
        m_wdDesignerAnalyzer.RestoreState(g_oDesignerAnalyzer.Window)
        m_wdCodeAnalyzer.RestoreState(g_oCodeAnalyzer.Window)
        m_wdXMLAnalyzer.RestoreState(g_oXMLAnalyzer.Window)
        m_wdXMLPreview.RestoreState(g_oPreviewXML.Window)
    End Sub

    ''' <summary>
    ''' Called before RestoreState on stop debugging, so every window starts hidden and only those
    ''' saved as visible are shown again.
    ''' </summary>
    Public Sub HideAll()
        On Error Resume Next

        If Not m_bCanProcessToolwindows Then Exit Sub
        g_oSolExp.Window.Visible = False
        g_oCodeFlow.Window.Visible = False

        g_oDesignerExplorer.Window.Visible = False
        g_oExtFind.Window1.Visible = False
        g_oExtFind.Window2.Visible = False

        g_oBmk.Window.Visible = False
        g_oXRefs.Window.Visible = False

        g_oRevStr.Window.Visible = False
        g_oCodeLibrary.Window.Visible = False

        g_oSpChecker.Window.Visible = False
        g_oDesignerAnalyzer.Window.Visible = False
        g_oCodeAnalyzer.Window.Visible = False

        g_oXMLAnalyzer.Window.Visible = False
        g_oPreviewXML.Window.Visible = False
    End Sub

    ''' <summary>
    ''' Every window but the XML analyzer goes through ToolWindow.CheckState. The XML analyzer uses
    ''' CheckSize, so it gets 650 by 240 and no auto-hide refresh.
    ''' </summary>
    Public Sub CheckState()
        On Error Resume Next

        If Not m_bCanProcessToolwindows Then Exit Sub
        ToolWindow.CheckState(g_oSolExp.Window)
        ToolWindow.CheckState(g_oCodeFlow.Window)

        ToolWindow.CheckState(g_oDesignerExplorer.Window)
        ToolWindow.CheckState(g_oExtFind.Window1)
        ToolWindow.CheckState(g_oExtFind.Window2)

        ToolWindow.CheckState(g_oBmk.Window)
        ToolWindow.CheckState(g_oXRefs.Window)

        ToolWindow.CheckState(g_oRevStr.Window)
        ToolWindow.CheckState(g_oCodeLibrary.Window)

        ToolWindow.CheckState(g_oSpChecker.Window)
        ToolWindow.CheckState(g_oDesignerAnalyzer.Window)
        ToolWindow.CheckState(g_oCodeAnalyzer.Window)

        ToolWindow.CheckSize(g_oXMLAnalyzer.Window)
        ToolWindow.CheckState(g_oPreviewXML.Window)
    End Sub

    ''' <summary>
    ''' Instance copy of ToolWindow.CheckSize, available to callers outside this class.
    ''' </summary>
    Public Sub AdjustSizeIfNull(ByVal wndTool As EnvDTE.Window)
        Try
            With wndTool
                If .Linkable = True And (.AutoHides = False) Then
                    If .Width = 0 And .Height = 0 Then
                        .Width = 650
                        .Height = 240
                    End If
                End If
            End With
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' After a skipped check, the flag is reset, so the next run-mode entry is checked unless a
    ''' debug command clears it again.
    ''' </summary>
    Private Sub m_oDebuggerEvents_OnEnterRunMode(ByVal Reason As EnvDTE.dbgEventReason) Handles m_oDebuggerEvents.OnEnterRunMode
        Try
            If m_CanCheckToolwindowStates Then
                CheckState()
            End If

            m_CanCheckToolwindowStates = True
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The command's name is looked up from its Guid and ID and lowercased, so the Case labels
    ''' match regardless of casing. An unknown command throws here and is swallowed.
    ''' </summary>
    Private Sub m_oCmdSpy_AfterExecute(ByVal Guid As String, ByVal ID As Integer, ByVal CustomIn As Object, ByVal CustomOut As Object) Handles m_oCmdSpy.AfterExecute
        If Not m_bCanProcessToolwindows Then Exit Sub
        Try
            Dim szCmdName As String = g_dteMain.Commands.Item(Guid, ID).Name.ToLower()

            Select Case szCmdName
                Case "debug.start"
                    ' The layout is saved only when the session starts from design mode. Starting
                    ' or continuing from break mode leaves the saved layout as it was and skips
                    ' the next run-mode check.
                    If g_dteMain.Mode = EnvDTE.vsIDEMode.vsIDEModeDesign Then
                        SaveState()
                        m_CanCheckToolwindowStates = True
                    Else
                        m_CanCheckToolwindowStates = False
                    End If

                Case "debug.runtocursor"
                    If g_dteMain.Mode = EnvDTE.vsIDEMode.vsIDEModeDesign Then
                        SaveState()
                        m_CanCheckToolwindowStates = True
                    Else
                        m_CanCheckToolwindowStates = False
                    End If

                ' In design mode, a step saves the layout unless debug.restart has cleared
                ' m_CanSaveToolwindowStates. In that case the step does not save and only
                ' re-enables saving for later steps.
                Case "debug.stepinto", "debug.stepover"
                    If g_dteMain.Mode = EnvDTE.vsIDEMode.vsIDEModeDesign Then
                        If m_CanSaveToolwindowStates Then
                            SaveState()
                            m_CanCheckToolwindowStates = True
                        Else
                            m_CanSaveToolwindowStates = True
                        End If
                    Else
                        m_CanCheckToolwindowStates = False
                    End If

                Case "debug.restart"
                    ' Suppresses the save on the next design-mode step, so the layout saved for
                    ' the first session is kept.
                    m_CanSaveToolwindowStates = False

                ' Ends the session by hiding all windows, restoring the saved layout and re-arming
                ' both flags for the next session.
                Case "debug.stopdebugging"
                    HideAll()
                    RestoreState()
                    m_CanSaveToolwindowStates = True
                    m_CanCheckToolwindowStates = True
            End Select

        Catch
        End Try
    End Sub

End Class
