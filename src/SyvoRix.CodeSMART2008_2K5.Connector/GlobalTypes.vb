Option Strict Off ' MUST
Option Explicit On

Imports EnvDTE
Imports EnvDTE80
Imports SyvoRix.CodeSMART2008_2K5.Globals.Utils

''' <summary>
''' Module members are promoted to the containing namespace, so these globals and procedures are
''' used by their bare names throughout the add-in.
''' </summary>
Module GlobalTypes

    ' *** product name (also used in the GUI as the text of the addin toolbar)
    '       e.g. CodeSMART
    Public Const S_APP_NAME As String = "CodeSMART"

    ' *** registry key name that will be used to save the customized toolbar layout
    '       e.g. -> HKEY_CURRENT_USER\Software\Microsoft\VisualStudio\8.0\CommandBars\Visual Studio
    Public Const S_TOOLBAR_REGKEY As String = "Settings\Toolbars"

    ' *** path to the dbserver.dll file (component that backends the database classes)
    Public g_sAppPath As String = ""

    ' *** global DTE object (the main anchor into the hosting Visual Studio IDE)
    Public g_dteMain As DTE

    ' *** global DTE2 object
    Public g_dte2Main As DTE2

    ' *** global Addin object
    Public g_addinMain As AddIn

    ' *** contains the appsettings for the current user (HKEY_CURRENT_USER)
    Public g_oAppSettings_HKCU As CyvaTor.CAppSettings

    ' *** contains the appsettings for the current machine (HKEY_LOCAL_MACHINE)
    Public g_oAppSettings_HKLM As CyvaTor.CAppSettings

    ' *** object that manages the code window (hook to the code windows)
    Public WithEvents g_oCodeWindowHook As CyvaTor.CCodeWndHandler

    ' *** interface to the jet DB engine
    Public g_oDBEngine As DAO.DBEngine

    ' *** interface to the jet DB engine
    Public g_oPrivDBEngine As DAO.PrivDBEngine

    ' *** interface to our own jet workspace
    Public g_oWorkspace As DAO.Workspace

    ' *** interface to the database functionality
    Public g_oDbServer As SyvoRix.CodeSMART2008_2K5.Globals.DbServer

    ' *** interface to code automation functionality
    Public g_oCA As SyvoRix.CodeSMART2008_2K5.Globals.CodeAutomation

    ' *** interface to code managers functionality
    Public g_oCodeManagers As CodeManagers

    ' *** global servers for CvaServer namespace
    Public g_oTextDocumentAssist As SyvoRix.CodeSMART2008_2K5.CvaServer.TextDocumentAssist

    ' *** global servers for Globals namespace
    Public g_oKeybShortcuts As SyvoRix.CodeSMART2008_2K5.Globals.KeyboardShortcuts

    ' ==================================================================================================
    '   GLOBAL HELPER OBJECTS
    ' ==================================================================================================

    ' *** handles all windows communication (e.g. VSOutputWindow)
    Public g_WindowHandler As SyvoRix.CodeSMART2008_2K5.Utility.WindowHandler

    ' *** Form Property Tips global object
    Public g_oFormPropertyTipsHook As SyvoRix.CodeSMART2008_2K5.Various.SubsystemDesigner.PropertyTips

    ' *** used for handling the Solution Explorer
    Public WithEvents g_oSolExp As SyvoRix.CodeSMART2008_2K5.SolExplorer.SolutionExplorer

    ' *** used for handling the Extended Find tool window
    Public WithEvents g_oExtFind As SyvoRix.CodeSMART2008_2K5.ExtFind.ExtendedFind

    ' *** used for handling the Spelling Checker tool window
    Public WithEvents g_oSpChecker As SyvoRix.CodeSMART2008_2K5.SpChecker.SpellingChecker

    ' *** used for handling the Cross References tool window
    Public WithEvents g_oXRefs As SyvoRix.CodeSMART2008_2K5.FindRefs.CrossReferences

    ' *** used for handling the Review Strings tool window
    Public WithEvents g_oRevStr As SyvoRix.CodeSMART2008_2K5.FindRefs.ReviewStrings

    ' *** used to handle the Differences tool window
    Public g_oDifferences As SyvoRix.CodeSMART2008_2K5.Various.SubsystemDifferences.Differences

    ' *** used for handling the CodeAnalyzer tool window
    Public WithEvents g_oCodeAnalyzer As SyvoRix.CodeSMART2008_2K5.CodeAnalyzer.CodeAnalyzer

    ' *** used for handling the Designer Analyzer tool window
    Public g_oDesignerAnalyzer As SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer.CDesigner

    ' *** used for handling the Bookmarks tool window
    Public WithEvents g_oBmk As SyvoRix.CodeSMART2008_2K5.FindRefs.BookmarksBrowser

    ' *** used for handling the code flow aligner
    Public g_oCodeFlow As CodeFlow

    ' *** used for handling the desiger explorer
    Public g_oDesignerExplorer As SyvoRix.CodeSMART2008_2K5.Various.SubsystemDesigner.DesignerExplorer

    ' *** used for handling the XML Analyzer tool window
    Public WithEvents g_oXMLAnalyzer As SyvoRix.CodeSMART2008_2K5.XmlAnalyzer.XmlAnalyzer

    ' *** used to handle the Code Library tool window
    Public WithEvents g_oCodeLibrary As SyvoRix.CodeSMART2008_2K5.Various.CodeLibrary

    ' *** CodeSMART Engines
    Public g_oCodeEngine As CyvaTor.CCodeEngine

    ' *** object used to handle AutoText functionality
    Public g_oAutoText As SyvoRix.CodeSMART2008_2K5.Various.SubsystemAutoText.AutoText

    ' *** object used to handle AutoSave functionality
    Public g_oAutoSave As AxCsTinyToolsNet2K5.CAutoSave

    ' *** object used to handle AutoBackup functionality
    Public g_oAutoBackup As AxCsTinyToolsNet2K5.CAutoBackup

    ' *** object used to handle Xml Comments functionality
    Public g_oXmlCommentsInserter As SyvoRix.CodeSMART2008_2K5.XmlComments.XmlCommentsInserter

    ' *** object used to handle Text Suggest functionality
    Public g_oTextSuggest As SyvoRix.CodeSMART2008_2K5.Various.SubsystemTextSuggest.TextSuggest

    ' *** object used to handle Preview XML functionality
    Public g_oPreviewXML As SyvoRix.CodeSMART2008_2K5.Various.SubsystemPreviewXML.PreviewXML

    ' *** object used to handle Auto Brackets functionality
    Public g_oAutoBrackets As SyvoRix.CodeSMART2008_2K5.Various.SubsystemAutoText.AutoBrackets

    ' *** object used to handle Off-Line-Update functionality
    Public g_oOfflineUpdate As AxCsTinyToolsNet2K5.COfflineUpdate

    ' *** object used to handle Tool/Doc windows toggling
    Public g_oToolWindows As CToolWindowsManagement

    ' *** global servers for CvaServer namespace
    Public g_oCvaEngine As CvaEngine

    ' *** Kernel function prototypes

    ' * used for debug purposes
    Public Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

    ' * used to get the current timer ticks
    Public Declare Function GetTickCount Lib "kernel32.dll" () As Integer

    ''' <summary>
    ''' Section shared by the marker switches in RefreshHighlightingSettings and
    ''' RefreshNameMarkerSettings. Changing it makes both read a different section, where any
    ''' missing value falls back to its default.
    ''' </summary>
    Private Const S_REG_KEY As String = "Markers"

    ' ==================================================================================================
    '   FUNCTION: RefreshHighlightingSettings
    '       Refresh the highlighting settings after changing it in the options window.
    '   PARAMS:
    '       None
    '   RETURNS:
    '       Nothing
    ' ==================================================================================================
    Public Sub RefreshHighlightingSettings()
        ' The tool objects below are called without a Nothing check, so all of them must exist
        ' before this runs.
        Dim bHighlightBookmarks As Boolean
        Dim bHighlightComplexity As Boolean
        Dim bHighlightSpeed As Boolean
        Dim bHighlightStandards As Boolean
        Dim bHighlightDeadCode As Boolean
        Dim bHighlightExtFind1 As Boolean
        Dim bHighlightExtFind2 As Boolean
        Dim bHighlightXRefs As Boolean
        Dim bHighlightFR As Boolean
        Dim bHighlightRS As Boolean
        Dim bHighlightSC As Boolean
        ' Each GetSetting result is converted implicitly to Boolean, which relies on Option
        ' Strict Off; a missing value falls back to 1 and so reads as enabled.
        With g_oAppSettings_HKCU
            bHighlightExtFind2 = .GetSetting(S_REG_KEY, "MarkersExtFindEnabled2", 1)
            bHighlightExtFind1 = .GetSetting(S_REG_KEY, "MarkersExtFindEnabled1", 1)
            bHighlightBookmarks = .GetSetting(S_REG_KEY, "MarkersFindBookmarksEnabled", 1)
            bHighlightComplexity = .GetSetting(S_REG_KEY, "MarkersCodeComplexityEnabled", 1)
            bHighlightSpeed = .GetSetting(S_REG_KEY, "MarkersSpeedOptimizationEnabled", 1)
            bHighlightStandards = .GetSetting(S_REG_KEY, "MarkersCodingStandardsEnabled", 1)
            bHighlightDeadCode = .GetSetting(S_REG_KEY, "MarkersDeadCodeEnabled", 1)
            bHighlightXRefs = .GetSetting(S_REG_KEY, "MarkersFindRefsEnabled", 1)
            bHighlightFR = .GetSetting(S_REG_KEY, "MarkersPotentialProblemsEnabled", 1)
            bHighlightRS = .GetSetting(S_REG_KEY, "MarkersReviewStringsEnabled", 1)
            bHighlightSC = .GetSetting(S_REG_KEY, "MarkersSpellingCheckerEnabled", 1)
        End With
        ' *** ask every tool component to reset the highlighting settings
        g_oExtFind.ResetHighlightSettings(bHighlightExtFind2, SearchResMarker.ctSearchResPreviousResult)
        g_oExtFind.ResetHighlightSettings(bHighlightExtFind1, SearchResMarker.ctSearchResLastResult)
        g_oBmk.ResetHighlightSettings(bHighlightBookmarks)
        ' The five flags are positional: dead code, complexity, speed, standards, then
        ' potential problems. bHighlightFR carries MarkersPotentialProblemsEnabled, while the
        ' find-references flag goes to g_oXRefs below.
        g_oCodeAnalyzer.ResetHighlightSettings(bHighlightDeadCode, bHighlightComplexity, bHighlightSpeed, _
                                                    bHighlightStandards, bHighlightFR)
        g_oXRefs.ResetHighlightSettings(bHighlightXRefs)
        g_oRevStr.ResetHighlightSettings(bHighlightRS)
        g_oSpChecker.ResetHighlightSettings(bHighlightSC)
    End Sub

    ' ==================================================================================================
    '   FUNCTION: RefreshNameMarkerSettings
    '       Refresh the method/namespace/class name on-screen display settings.
    '   PARAMS:
    '       None
    '   RETURNS:
    '       Nothing
    ' ==================================================================================================
    Public Sub RefreshNameMarkerSettings()
        Dim bHighlightMethodName As Boolean
        Dim bHighlightClassName As Boolean
        Dim bHighlightNsName As Boolean
        With g_oAppSettings_HKCU
            ' Missing values read as 1, so all three name markers are on by default.
            bHighlightMethodName = .GetSetting(S_REG_KEY, "MarkersMethodNameEnabled", 1)
            bHighlightClassName = .GetSetting(S_REG_KEY, "MarkersTypeNameEnabled", 1)
            bHighlightNsName = .GetSetting(S_REG_KEY, "MarkersNamespaceNameEnabled", 1)
        End With
        ' When no CVA engine exists the settings are read and dropped without error. The final
        ' argument is always False from here.
        If Not g_oCvaEngine Is Nothing Then _
            g_oCvaEngine.ResetHighlightSettings(bHighlightMethodName, bHighlightClassName, bHighlightNsName, _
                                                False)
    End Sub

    ' ==================================================================================================
    '   FUNCTION: RefreshCVASettings
    '       Refresh the CVA settings after they're changed in the options panel.
    '   PARAMS:
    '       None
    '   RETURNS:
    '       Nothing
    ' ==================================================================================================
    Public Sub RefreshCVASettings()
        ' These stay Integer and are passed to ResetCvaSettings exactly as read, not converted
        ' to Boolean. Every switch defaults to 1 when unset, and the column defaults to 80.
        Dim bEnabled As Integer
        Dim bShowEolDetails As Integer
        Dim bShowBranchLines As Integer
        Dim bShowRHS As Integer
        Dim iRHSColNumber As Integer
        With g_oAppSettings_HKCU
            bEnabled = .GetSetting("CVA", "Enabled", 1)
            bShowEolDetails = .GetSetting("CVA", "ShowEolDetails", 1)
            bShowBranchLines = .GetSetting("CVA", "ShowBranchLines", 1)
            bShowRHS = .GetSetting("CVA", "ShowRHS", 1)
            iRHSColNumber = .GetSetting("CVA", "RHSCharPos", 80)
        End With
        If Not g_oCvaEngine Is Nothing Then _
            g_oCvaEngine.ResetCvaSettings(bEnabled, bShowEolDetails, bShowBranchLines, bShowRHS, iRHSColNumber)
    End Sub

    ' ==================================================================================================
    '   FUNCTION: RefreshColorSettingForExtendedFind
    '       Refresh the color setting for the Extended Find markers after they are changed in the options
    '       panel.
    '   PARAMS:
    '       None
    '   RETURNS:
    '       Nothin
    ' ==================================================================================================
    Public Sub RefreshColorSettingForExtendedFind()
        ' Called without a Nothing check, so g_oExtFind must have been created first.
        g_oExtFind.ColorSettingChanged()
    End Sub

    ' ==================================================================================================
    '   FUNCTION: SmartCompleteSettingsChanged
    '       Refresh the SmartComplete settings after they are changed in the options panel.
    '   PARAMS:
    '       None
    '   RETURNS:
    '       Nothing
    ' ==================================================================================================
    Public Sub SmartCompleteSettingsChanged()
        KeyboardHook.g_oEnvKeyboardEvents.EnableSmartCompleteSettingsChanged()
    End Sub

    ' ==================================================================================================
    '   FUNCTION: AutoSyncChanged
    '       Refresh the CVA settings after they are changed in the options panel.
    '   PARAMS:
    '       None
    '   RETURNS:
    '       Nothing
    ' ==================================================================================================
    Public Sub AutoSyncChanged()
        If Not g_oCvaEngine Is Nothing Then _
            g_oCvaEngine.ResetAutoSyncSettings()
    End Sub

    ' ==================================================================================================
    '   FUNCTION: RefreshDesignerExplorer
    '       Api to refresh the settings for the DesignerExplorer (e.g. ControlPanalTip options).
    '   PARAMS:
    '       None
    '   RETURNS:
    '       Nothing
    ' ==================================================================================================
    Public Sub RefreshDesignerExplorer()
        ' Called without a Nothing check, so g_oDesignerExplorer must have been created first.
        g_oDesignerExplorer.ControlPanelChanged()
    End Sub

#Region " EVENTS HANDLERS----------------------------------------------------------------------------------- "

    ' ==================================================================================================
    '   EVENT HANDLER g_oSolExp_Options_Changed
    '       Handles the options changed event sent by the Solution Explorer
    '   SENDER: g_oSolExp
    ' ==================================================================================================
    Private Sub g_oSolExp_OptionsChanged() Handles g_oSolExp.OptionsChanged
        Try
            ' Exceptions are swallowed so a failed resync never propagates back into the
            ' Solution Explorer that raised the event.
            If Not g_oCvaEngine Is Nothing Then g_oCvaEngine.ResetAutoSyncSettings()
        Catch : End Try
    End Sub

    ' ==================================================================================================
    '   EVENT HANDLER g_oSolExp_SolExpNodeClick
    '       Handles the click event when clicking on a node in the Solution Explorer.
    '   SENDER: g_oSolExp
    ' ==================================================================================================
    Private Sub g_oSolExp_SolExpNodeClick(ByRef ceX As CodeElement) Handles g_oSolExp.SolExpNodeClick
        Try
            Dim bSmartTags As Boolean = g_oAppSettings_HKCU.GetSetting("XML Comments", "Documentation", 0)

        Catch ex As SyvoRix.CodeSMART2008_2K5.Utility.SyvoRixException
            Throw  ' do not re-process syvorix exceptions

        Catch pEx As System.Exception
            ' Any other exception is reported here and not rethrown, so it does not propagate
            ' to the Solution Explorer that raised the event.
            ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                "SyvoRix.CodeSMART2008_2K5.Connector.GlobalTypes.g_oSolExp_SolExpNodeClick (String, EnvDTE.CodeElement)", pEx)

        End Try
    End Sub

    ' ==================================================================================================
    '   FUNCTION: CodeWindowProcessings_Stop
    '       Stops all code window processings.
    '   PARAMS:
    '       None
    '   RETURNS:
    '       Nothing
    ' ==================================================================================================
    Public Sub CodeWindowProcessings_Stop()
        ' Resume Next lets the CVA engine be suspended even if suspending g_oCodeEngine fails,
        ' for instance when it is Nothing.
        On Error Resume Next
        g_oCodeEngine.Suspended = True
        If Not g_oCvaEngine Is Nothing Then g_oCvaEngine.Suspended = True
    End Sub

    ' ==================================================================================================
    '   FUNCTION: CodeWindowProcessings_Start
    '       Starts all code window processings again.
    '   PARAMS:
    '       None
    '   RETURNS:
    '       Nothing
    ' ==================================================================================================
    Public Sub CodeWindowProcessings_Start()
        On Error Resume Next
        ' ClearAll runs while the engine is still suspended, and Refresh only after Suspended
        ' is cleared. Under Resume Next each later step runs even if an earlier one fails.
        g_oCodeEngine.ClearAll()
        g_oCodeEngine.Suspended = False
        g_oCodeEngine.Refresh(g_dteMain.ActiveDocument)
        If Not g_oCvaEngine Is Nothing Then
            g_oCvaEngine.Suspended = False
            ' The window object is updated before the highlight refresh, so the refresh works
            ' on the updated window object.
            g_oCvaEngine.UpdateCurrentWindowObject()
            g_oCvaEngine.RefreshHighlightSettings(False)
        End If
    End Sub

    ' ==================================================================================================
    '   PROCEDURE: Timers Stop
    '       Stops the timers used for the entire framework.
    '   PARAMS:
    '       None
    '   RETURNS:
    '       Nothing
    ' ==================================================================================================
    Public Sub Timers_FullStop(Optional ByVal SkipAutoSave As Boolean = False, _
                               Optional ByVal SkipAutoBackup As Boolean = True, _
                               Optional ByVal SkipOfflineUpdate As Boolean = False)
        ' SkipAutoBackup defaults to True, unlike the other two, so auto-backup is left
        ' untouched unless a caller passes False. Timers_StartIfNecessary carries the same
        ' defaults; keep the two lists in step so a default stop is matched by a default
        ' start. Under Resume Next a timer that fails, or is Nothing, does not keep the later
        ' ones from stopping.
        On Error Resume Next
        If Not SkipAutoSave Then g_oAutoSave.FullStop()
        If Not SkipAutoBackup Then g_oAutoBackup.FullStop()
        If Not SkipOfflineUpdate Then g_oOfflineUpdate.FullStop()
    End Sub

    ' ==================================================================================================
    '   PROCEDURE: Timers Start
    '       Starts the timers used for the entire framework again (they were stoped before). It verifies
    '       also the conditions before it restarts them.
    '   PARAMS:
    '       None
    '   RETURNS:
    '       Nothing
    ' ==================================================================================================
    Public Sub Timers_StartIfNecessary(Optional ByVal SkipAutoSave As Boolean = False, _
                                       Optional ByVal SkipAutoBackup As Boolean = True, _
                                       Optional ByVal SkipOfflineUpdate As Boolean = False)
        ' Same defaults as Timers_FullStop, so a call with no arguments restarts exactly the
        ' timers that a call with no arguments stopped. Under Resume Next a failure in one
        ' timer does not prevent the others from starting.
        On Error Resume Next
        If Not SkipAutoSave Then g_oAutoSave.StartIfNecessary()
        If Not SkipAutoBackup Then g_oAutoBackup.StartIfNecessary()
        If Not SkipOfflineUpdate Then g_oOfflineUpdate.StartIfNecessary()
    End Sub

    ' ==================================================================================================
    '   FUNCTION: g_oCodeLibrary_InsertIterativeCodeAsked
    '       g_oCodeLibrary.InsertIterativeCodeAsked() event implementation. It pops-up the Error Handling
    '       dialog which includes functionality that allows the insertion of iterative code patterns.
    '   PARAMS:
    '       > NodeKey is a string and represents the unique key (UID) that identifies the iterative code
    '         in the database.
    '   RETURNS:
    '       Nothing.
    ' ==================================================================================================
    Public Sub g_oCodeLibrary_InsertIterativeCodeAsked(ByVal NodeKey As String) Handles g_oCodeLibrary.InsertIterativeCodeAsked
        ' Exit Sub inside this Try still runs the Finally block, so Timers_StartIfNecessary is
        ' called even when a validation fails and the timers were never stopped.
        Try
            ' *** validations
            If Not IsProjectOpen(g_dteMain, False) Then Exit Sub
            If Not IsSupportedProjectInSolution(g_dteMain, False) Then Exit Sub
            ' *** actions
            ' *** disable timers
            Timers_FullStop()
            ' A new ErrorHandling object is built for each request from the shared globals, so
            ' it uses the DTE, settings and database server current at the time of the
            ' request.
            Dim oErrHandler As New SyvoRix.CodeSMART2008_2K5.ErrorHandling.ErrorHandling(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler)
            oErrHandler.InsertCustomCode(NodeKey)
            oErrHandler = Nothing
        Catch ex As SyvoRix.CodeSMART2008_2K5.Utility.SyvoRixException
            Throw  ' do not re-process syvorix exceptions

        Catch pEx As System.Exception
            ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                "SyvoRix.CodeSMART2008_2K5.Connector.GlobalTypes.g_oCodeLibrary_InsertIterativeCodeAsked (System.String)", pEx)
        Finally
            ' Runs on every exit path: normal completion, an early Exit Sub, a reported
            ' exception and a rethrown SyvoRixException alike, so the timers stopped above
            ' always get the chance to restart.
            Timers_StartIfNecessary()
        End Try
    End Sub

    ' ==================================================================================================
    '   EVENT HANDLER g_oExtFind_OperationCompleted
    '       Handles the OperationCompleted event sent by the ExtendedFind global object.
    '       We refresh the Designer Explorer object (if exist) since some designers might have been
    '       open or closed by the Extended Find operation(s).
    '   SENDER: g_oExtFind
    ' ==================================================================================================
    Private Sub g_oExtFind_OperationCompleted() Handles g_oExtFind.OperationCompleted
        Try
            ' Guarded because the Designer Explorer may not exist; a failing refresh is
            ' swallowed so the completed find operation is not disturbed.
            If Not g_oDesignerExplorer Is Nothing Then g_oDesignerExplorer.HandleCommand("DesignerExplorer_Refresh")
        Catch : End Try
    End Sub

    ''' <summary>
    ''' One handler serves the go-to-line requests of six tool windows. Every request goes
    ''' through the Solution Explorer object with the line number passed unchanged, and any
    ''' exception is swallowed so the raising tool window never sees it.
    ''' </summary>
    Private Sub SelectInCode(ByVal Line As Integer) Handles g_oExtFind.SelectInCode, g_oSpChecker.SelectInCode, _
        g_oXRefs.SelectInCode, g_oRevStr.SelectInCode, g_oBmk.SelectInCode, g_oXMLAnalyzer.SelectInCode
        Try
            g_oSolExp.ExecuteCommand(6, Line)
        Catch : End Try
    End Sub

    ''' <summary>
    ''' Adapts the Code Analyzer's (sender, e) event signature to the shared handler, so its
    ''' requests take the same path and get the same exception swallowing.
    ''' </summary>
    Private Sub g_oCodeAnalyzer_SelectInCode(ByVal sender As Object, ByVal e As SyvoRix.CodeSMART2008_2K5.CodeAnalyzer.SelectInCodeArgs) Handles g_oCodeAnalyzer.SelectInCode
        SelectInCode(e.line)
    End Sub
#End Region
End Module
