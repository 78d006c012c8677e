' Holds the connector's module-wide state: references to the IDE, the settings stores, DAO and
' database objects, and the tool subsystems that other classes such as CodeManagers and CodeFlow
' reach through these globals. Helper routines read marker flags from the HKCU store under the
' Markers key and push them into the tool objects. They also suspend or resume the code engine and
' stop or restart the auto-save, auto-backup and offline-update timers. WithEvents fields let the
' handlers at the end react to events from the code library and the extended find tool. Option
' Strict Off lets the settings values be assigned to Boolean variables by implicit conversion.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports System.Windows.Forms
Imports DraraRen
Imports AxCsTinyToolsNet10
Imports SyvoRix.CodeSMART10.Globals
Imports System.Runtime.InteropServices

Module GlobalTypes

    Public Const S_APP_NAME As String = "CodeSMART"


    'registry keys & subkeys cinstants
    Public Const S_TOOLBAR_REGKEY As String = "Settings\Toolbars"


    'application objects references
    Public g_dteMain As EnvDTE80.DTE2
    Public g_addinMain As EnvDTE.AddIn
    Public g_oAppSettings_HKCU As CAppSettings
    Public g_oAppSettings_HKLM As CAppSettings

    'application objects main references
    Public WithEvents g_oCodeWindowHook As CCodeWndHandler

    'Access
    Public g_oDBEngine As DAO.DBEngine
    Public g_oPrivDBEngine As DAO.PrivDBEngine
    Public g_oWorkspace As DAO.Workspace

    Public g_oDbServer As DbServer
    Public g_oCA As CodeAutomation
    Public g_oCodeManagers As CodeManagers
    Public g_oKeybShortcuts As KeyboardShortcuts

    Public g_WindowHandler As SyvoRix.CodeSMART10.Utility.WindowHandler

    'hooks and watches
    Public g_oFormPropertyTipsHook As CodeSMART10.Various.SubsystemDesigner.PropertyTips

    'searching tools
    Public WithEvents g_oExtFind As CodeSMART10.ExtFind.ExtendedFind
    Public WithEvents g_oSpChecker As CodeSMART10.SpChecker.SpellingChecker
    Public WithEvents g_oXRefs As CodeSMART10.FindRefs.CrossReferences
    Public WithEvents g_oRevStr As CodeSMART10.FindRefs.ReviewStrings
    Public g_oDifferences As CodeSMART10.Various.SubsystemDifferences.Differences

    'analyzing tools
    Public WithEvents g_oCodeAnalyzer As CodeSMART10.CodeAnalyzer.CodeAnalyzer
    Public g_oDesignerAnalyzer As CodeSMART10.DesignerAnalyzer.CDesigner

    'windows
    Public WithEvents g_oBmk As CodeSMART10.FindRefs.BookmarksBrowser

    'Code Flow live code
    Public g_oCodeFlow As CodeFlow

    Public g_oDesignerExplorer As CodeSMART10.Various.SubsystemDesigner.DesignerExplorer

    Public WithEvents g_oXMLAnalyzer As CodeSMART10.XmlAnalyzer.XmlAnalyzer
    ''' <summary>
    ''' Because this field is WithEvents, assigning any new instance rebinds the Handles
    ''' g_oCodeLibrary.InsertIterativeCodeAsked handler below to it.
    ''' </summary>
    Public WithEvents g_oCodeLibrary As CodeSMART10.Various.CodeLibrary
    Public g_oCodeEngine As CCodeEngine
    Public g_oAutoText As CodeSMART10.Various.SubsystemAutoText.AutoText

    Public g_oAutoSave As AxCsTinyToolsNet10.CAutoSave
    Public g_oAutoBackup As AxCsTinyToolsNet10.CAutoBackup
    Public g_oXmlCommentsInserter As SyvoRix.CodeSMART10.XmlComments.XmlCommentsInserter
    Public g_oPreviewXML As CodeSMART10.Various.SubsystemPreviewXML.PreviewXML
    Public g_oAutoBrackets As CodeSMART10.Various.SubsystemAutoText.AutoBrackets
    Public g_oOfflineUpdate As AxCsTinyToolsNet10.COfflineUpdate
    Public g_oToolWindows As CToolWindowsManagement

    ''' <summary>
    ''' Subkey under which every marker flag in this module is read.
    ''' </summary>
    Private Const S_REG_KEY As String = "Markers"

    ''' <summary>
    ''' Declared Ansi, so the string is marshalled to ANSI before being passed to
    ''' OutputDebugStringA, which writes it to an attached debugger.
    ''' </summary>
    Public Declare Ansi Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)
    Public Declare Ansi Function GetTickCount Lib "kernel32.dll" () As Integer

    Public g_sAppPath As String = ""


    'reset all highlight setting
    Public Sub RefreshHighlightingSettings()
        ' Has no error handling. g_oExtFind, g_oBmk, g_oCodeAnalyzer, g_oXRefs, g_oRevStr and
        ' g_oSpChecker must all exist, or the exception reaches the caller.
        Dim bExtFind_2 As Boolean
        Dim bExtFind_1 As Boolean
        Dim bBmks As Boolean
        Dim bXRefs As Boolean
        Dim bRevStr As Boolean
        Dim bSpCheck As Boolean


        ' Each flag defaults to 1 when the setting is absent. On conversion to Boolean, 1 gives
        ' True and 0 gives False, so markers are on unless a 0 has been stored.
        bExtFind_2 = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MarkersExtFindEnabled2", 1)
        bExtFind_1 = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MarkersExtFindEnabled1", 1)
        bBmks = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MarkersFindBookmarksEnabled", 1)
        Dim bCodeComplexity As Boolean = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MarkersCodeComplexityEnabled", 1)
        Dim bSpeedOptimization As Boolean = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MarkersSpeedOptimizationEnabled", 1)
        Dim bCodingStandard As Boolean = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MarkersCodingStandardsEnabled", 1)
        Dim bDeadCode As Boolean = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MarkersDeadCodeEnabled", 1)
        bXRefs = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MarkersFindRefsEnabled", 1)
        Dim bPotentialProblems As Boolean = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MarkersPotentialProblemsEnabled", 1)
        bRevStr = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MarkersReviewStringsEnabled", 1)
        bSpCheck = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MarkersSpellingCheckerEnabled", 1)

        ' Extended find keeps two separate marker levels, passed as 2 and then 1 with their own
        ' flags.
        g_oExtFind.ResetHighlightSettings(bExtFind_2, 2)
        g_oExtFind.ResetHighlightSettings(bExtFind_1, 1)
        g_oBmk.ResetHighlightSettings(bBmks)
        ' The argument order here, starting with dead code, differs from the order the flags were
        ' read in above.
        g_oCodeAnalyzer.ResetHighlightSettings(bDeadCode, bCodeComplexity, bSpeedOptimization, bCodingStandard, bPotentialProblems)
        g_oXRefs.ResetHighlightSettings(bXRefs)
        g_oRevStr.ResetHighlightSettings(bRevStr)
        g_oSpChecker.ResetHighlightSettings(bSpCheck)
    End Sub

    Public Sub RefreshNameMarkerSettings()
        Dim bMethodName As Boolean = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MarkersMethodNameEnabled", 1)
        Dim bTypeName As Boolean = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MarkersTypeNameEnabled", 1)
        Dim bNamespaceName As Boolean = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MarkersNamespaceNameEnabled", 1)
    End Sub

    Public Sub RefreshColorSettingForExtendedFind()
        g_oExtFind.ColorSettingChanged()
    End Sub

    Public Sub RefreshDesignerExplorer()
        g_oDesignerExplorer.ControlPanelChanged()
    End Sub

    Public Sub CodeWindowProcessings_Stop()
        ' With On Error Resume Next, a missing code engine raises nothing to the caller.
        On Error Resume Next
        g_oCodeEngine.Suspended = True

    End Sub

    Public Sub CodeWindowProcessings_Start()

        On Error Resume Next
        ' The engine is cleared, then unsuspended, then refreshed on the active document. Any
        ' error in one step is skipped and the next step still runs.
        g_oCodeEngine.ClearAll()
        g_oCodeEngine.Suspended = False
        g_oCodeEngine.Refresh(g_dteMain.ActiveDocument)
    End Sub

    '- SkipAutoBackup is usually True so during 'active period' the backup is not stopped,
    'that's why it has to be stopped always in the FullStop
    '-everything started by startIfNecessary must be stopped by FullStop; e.g., SkipOfflineUpdate = true while stopping (used to 
    'deactivate offline update timer) but not used in the startIfNecessary yet
    Public Sub Timers_FullStop(Optional ByVal SkipAutoSave As Boolean = False, Optional ByVal SkipAutoBackup As Boolean = True, Optional ByVal SkipOfflineUpdate As Boolean = False)
        ' Each timer is stopped independently, so an error on one does not prevent the others from
        ' stopping.
        On Error Resume Next
        If Not SkipAutoSave Then g_oAutoSave.FullStop()
        If Not SkipAutoBackup Then g_oAutoBackup.FullStop()
        If Not SkipOfflineUpdate Then g_oOfflineUpdate.FullStop()
    End Sub

    Public Sub Timers_StartIfNecessary(Optional ByVal SkipAutoSave As Boolean = False, Optional ByVal SkipAutoBackup As Boolean = True, Optional ByVal SkipOfflineUpdate As Boolean = False)
        'startifnecessary always starts following timer: autosave and autobackup while OfflineUpdate timer is started directrly w/o any other  action
        On Error Resume Next
        ' These defaults match Timers_FullStop's. A pair of calls with no arguments stops and
        ' restarts the auto-save and offline-update timers and leaves auto-backup untouched.
        If Not SkipAutoSave Then g_oAutoSave.StartIfNecessary()
        If Not SkipAutoBackup Then g_oAutoBackup.StartIfNecessary()
        If Not SkipOfflineUpdate Then g_oOfflineUpdate.StartIfNecessary()
    End Sub

    ''' <summary>
    ''' Runs when the code library raises InsertIterativeCodeAsked and inserts the custom code for
    ''' the given node key.
    ''' </summary>
    Public Sub g_oCodeLibrary_InsertIterativeCodeAsked(ByVal NodeKey As String) Handles g_oCodeLibrary.InsertIterativeCodeAsked
        Try
            ' Exit Sub inside the Try still runs the Finally block, so Timers_StartIfNecessary is
            ' called on these early exits even though Timers_FullStop was not reached.
            If Not SyvoRix.CodeSMART10.Globals.Utils.IsProjectOpen(g_dteMain) Then
                Exit Sub
            End If

            If Not SyvoRix.CodeSMART10.Globals.Utils.IsSupportedProjectInSolution(g_dteMain) Then
                Exit Sub
            End If

            ' Timers are stopped before the insertion and restarted in Finally, whether the
            ' insertion succeeds or throws.
            Timers_FullStop()

            ' A new ErrorHandling object is built for each request from the current globals.
            Dim oErrorHandling As New SyvoRix.CodeSMART10.ErrorHandling.ErrorHandling(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)
            oErrorHandling.InsertCustomCode(NodeKey)
        Catch oEx As Utility.SyvoRixException
            ' A SyvoRixException is passed on to the caller; any other exception is shown as a
            ' message and goes no further.
            Throw
        Catch Ex As Exception
            SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.GlobalTypes.g_oCodeLibrary_InsertIterativeCodeAsked (System.String)", Ex)
        Finally
            Timers_StartIfNecessary()
        End Try

    End Sub


    ''' <summary>
    ''' After an extended find operation completes, the designer explorer is refreshed if it exists,
    ''' and any error from that refresh is discarded.
    ''' </summary>
    Private Sub g_oExtFind_OperationCompleted() Handles g_oExtFind.OperationCompleted
        Try
            If Not g_oDesignerExplorer Is Nothing Then
                g_oDesignerExplorer.HandleCommand("DesignerExplorer_Refresh")
            End If
        Catch
        End Try
    End Sub

    Private Sub g_oCodeAnalyzer_SelectInCode(ByVal sender As Object, ByVal e As CodeAnalyzer.SelectInCodeArgs) Handles g_oCodeAnalyzer.SelectInCode

    End Sub
End Module
