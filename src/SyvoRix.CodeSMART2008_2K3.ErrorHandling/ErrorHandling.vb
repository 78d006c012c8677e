' Provides the error-handling menu commands, plus the shared constants, settings flags and
' handler-scheme records they use. ErrorHandling keeps the objects passed to its constructor. Each
' public method creates a new CEH, calls Init with those objects and the two database handles from
' DbServer, runs one CEH action, then calls Shutdown and releases it. The two Enclose commands
' first check LastApiError, an open project and an active text document. Most commands also put a
' loading message on the status bar before Init.
Imports AxCsEHNet2K3
Imports SolvaRen
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.Globals.Utils
Imports SyvoRix.Utility

#Region "Types & Constants Definitions"

Module GlobalConsts

    ' ************************************
    '           PRIVATE CONSTANTS
    ' ************************************
    ' Strings used in VB and CS to identify code inserted by CodeSMART
    Friend Const CS_HANDLER_PREFIX As String = "// CSEH:"
    ''' <summary>
    ''' Both prefixes are the same tag after each language's own line-comment marker, so inserted
    ''' marker text compiles as a comment in either C# or VB.
    ''' </summary>
    Friend Const VB_HANDLER_PREFIX As String = "' CSEH:"

    ' Special handler (not listed in the Handlers section of csEH.mdb DB) to skip one
    ' Indic. that an Error Handler Designer will not be applied to a method or routine
    Friend Const S_SKIP As String = "Skip"

    ' ************************************
    '           PUBLIC FIELDS
    ' ************************************
    ' Now, every time a new project is open, the Project Manager copies the Handlers.ini file
    ' included in CodeSMART when the user has not created such file by himself yet.
    '
    ' To save some processing time I've decided to read the CodeSMART INI file only once
    ' when the user runs any of the items of this add-in. It's a Default Handler Scheme object
    ' that saves the info coming from the [VB.DefaultSchemeProperties] and
    ' [C#.DefaultSchemeProperties} sections.
    Public VBDefaultScheme As HandlerScheme
    ''' <summary>
    ''' Companion flag for VBDefaultScheme, kept beside the cached scheme so the defaults are read
    ''' only once rather than on every command.
    ''' </summary>
    Public VBDefaultSchemeReaded As Boolean

    ''' <summary>
    ''' The C# counterpart of VBDefaultScheme, filled from the C# default-scheme section.
    ''' </summary>
    Public CSDefaultScheme As HandlerScheme
    Public CSDefaultSchemeReaded As Boolean
End Module

''' <summary>
''' Because this is a structure, GetFromRegistry changes only the instance it is called on; calling
''' it on a copy leaves the original flags as they were.
''' </summary>
Public Structure TryCatchSettings
    ''' <summary>
    ''' Every flag below is read from this one key, each under its own value name.
    ''' </summary>
    Public Const S_EH_REGKEY As String = "CodeAutomation\Error Handling"
    Public bInsertCSComments As Boolean
    Public bOnlyInEntryPoints As Boolean
    Public bInsertInEntryPoints As Boolean
    Public bEPUseParentScheme As Boolean
    Public bEventHandler As Boolean
    Public bImplementor As Boolean
    Public bSubMain As Boolean
    Public bPublic As Boolean
    Public bConstructors As Boolean
    Public bFinalize As Boolean
    Public bInsertInNonEntryPoints As Boolean
    Public bNEPUseParentScheme As Boolean

    ''' <summary>
    ''' Passes 1 as the last argument of each read, and VB converts each returned value implicitly
    ''' to Boolean. The Entry Point flags (bInsertInEntryPoints, bEPUseParentScheme) come before the
    ''' per-kind flags.
    ''' </summary>
    Public Sub GetFromRegistry(ByVal oApp As CAppSettings)
        bInsertCSComments = oApp.GetSetting(S_EH_REGKEY, "InsertCSComments", 1)
        bOnlyInEntryPoints = oApp.GetSetting(S_EH_REGKEY, "OnlyInEntryPoints", 1)
        bInsertInEntryPoints = oApp.GetSetting(S_EH_REGKEY, "InsertInEntryPointRoutines", 1)
        bEPUseParentScheme = oApp.GetSetting(S_EH_REGKEY, "EPUseParentScheme", 1)

        bEventHandler = oApp.GetSetting(S_EH_REGKEY, "EventHandler", 1)
        bImplementor = oApp.GetSetting(S_EH_REGKEY, "Implementors", 1)
        bSubMain = oApp.GetSetting(S_EH_REGKEY, "SubMain", 1)
        bPublic = oApp.GetSetting(S_EH_REGKEY, "PublicMethods", 1)
        bConstructors = oApp.GetSetting(S_EH_REGKEY, "Constructors", 1)
        bFinalize = oApp.GetSetting(S_EH_REGKEY, "FinalizeMethods", 1)
        bInsertInNonEntryPoints = oApp.GetSetting(S_EH_REGKEY, "InsertInNonEntryPointRoutines", 1)
        bNEPUseParentScheme = oApp.GetSetting(S_EH_REGKEY, "NEPUseParentScheme", 1)
    End Sub
End Structure

''' <summary>
''' Three reset methods put the structure into a known state: initial (IsValid False), skip, or not
''' specified (IsValid True).
''' </summary>
Public Structure HandlerScheme
    Public IsValid As Boolean
    Public HandlerType As HandlerType
    Public Name As String
    Public Header As String
    Public Footer As String

    ''' <summary>
    ''' Same values as SetNotSpecifiedData except IsValid is False, which marks a scheme that has
    ''' not been filled yet.
    ''' </summary>
    Public Sub SetInitialData()
        IsValid = False
        ' Me. selects the field, because the field shares its name with its enum type HandlerType.
        Me.HandlerType = HandlerType.NotSpecifiedHandler
        Name = ""
        Header = ""
        Footer = ""
    End Sub

    ''' <summary>
    ''' Name is set to the same text as S_SKIP. Empty Header and Footer mean nothing is wrapped
    ''' around the method.
    ''' </summary>
    Public Sub SetSkipData()
        IsValid = True
        Me.HandlerType = HandlerType.SKIPHandler
        Name = "Skip"
        Header = ""
        Footer = ""
    End Sub

    ''' <summary>
    ''' Marks a scheme as valid but with no handler chosen, unlike SetInitialData, which leaves
    ''' IsValid False.
    ''' </summary>
    Public Sub SetNotSpecifiedData()
        IsValid = True
        Me.HandlerType = HandlerType.NotSpecifiedHandler
        Name = ""
        Header = ""
        Footer = ""
    End Sub
End Structure

#End Region

''' <summary>
''' None of the methods holds a CEH between calls; each command builds and shuts down its own.
''' </summary>
Public Class ErrorHandling
#Region "Class Fields & Constructor"
    Private dteMain As EnvDTE.DTE
    Private addinMain As EnvDTE.AddIn
    Private oAppSettings_HKCU As CAppSettings
    Private oAppSettings_HKLM As CAppSettings
    Private oDbServer As DbServer
    Private oWindowHandler As WindowHandler

    ''' <summary>
    ''' No argument is checked here; a Nothing value shows up only when a menu method dereferences
    ''' it.
    ''' </summary>
    Public Sub New(ByVal DteObject As EnvDTE.DTE, _
                   ByVal AddinObject As EnvDTE.AddIn, _
                   ByVal AppSettingsObject_HKCU As CAppSettings, _
                   ByVal AppSettingsObject_HKLM As CAppSettings, _
                   ByVal DbServerObject As DbServer, _
                   ByVal WindowHandler As WindowHandler)

        dteMain = DteObject
        addinMain = AddinObject
        oWindowHandler = WindowHandler

        oAppSettings_HKCU = AppSettingsObject_HKCU
        oAppSettings_HKLM = AppSettingsObject_HKLM

        oDbServer = DbServerObject
    End Sub
#End Region

#Region "Menu: Enclose/Remove Line in Try...Catch"

    Public Sub EncloseEachLineInTryCatch(Optional ByVal ShowDialog As Boolean = False)
        ' To check if CSEH.mdb and the registered controls are Ok
        If oAppSettings_HKLM.LastApiError = 0 Then
            ' When LastApiError equals 0, a warning with an empty message is shown and the command
            ' ends before any project or document check.
            Dim oSuppGlobal As CSuppGlobal = New CSuppGlobal
            oSuppGlobal.ShowWarning("")
            Exit Sub
        End If

        ' Ends quietly when no project is open. The next line ends with a message when the active
        ' editor window is not a text document.
        If Not IsProjectOpen(dteMain, False) Then Exit Sub
        If oWindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then StdNoDocActiveMessage(False) : Exit Sub

        ' The loading text is set before CEH is created and initialised, so it stays visible
        ' during that work.
        Dim oProgBar As CEnvStatusBar = New CEnvStatusBar
        oProgBar.Init(dteMain, 0, "")
        oProgBar.SetText("Loading the Enclose Each Line in Specific 'Try...Catch' subsystem...")

        ' No Try surrounds these calls, so if Init or the enclose action throws, Shutdown is not
        ' reached.
        Dim oEH As CEH = New CEH
        oEH.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam)
        oEH.EncloseEachLineInTryCatch(ShowDialog)
        oEH.Shutdown()
        oEH = Nothing
        oProgBar = Nothing
    End Sub

    ''' <summary>
    ''' Same gating and sequence as EncloseEachLineInTryCatch; only the CEH action
    ''' (EncloseSelectionInTryCatchEx) differs.
    ''' </summary>
    Public Sub EncloseSelectionInTryCatch(Optional ByVal ShowDialog As Boolean = False)
        ' To check if CSEH.mdb and the registered controls are Ok
        If oAppSettings_HKLM.LastApiError = 0 Then
            Dim oSuppGlobal As CSuppGlobal = New CSuppGlobal
            oSuppGlobal.ShowWarning("")
            Exit Sub
        End If

        If Not IsProjectOpen(dteMain, False) Then Exit Sub
        If oWindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then StdNoDocActiveMessage(False) : Exit Sub

        Dim oProgBar As CEnvStatusBar = New CEnvStatusBar
        oProgBar.Init(dteMain, 0, "")
        oProgBar.SetText("Loading the Enclose Selection in Specific 'Try...Catch' subsystem...")

        Dim oEH As CEH = New CEH
        oEH.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam)
        oEH.EncloseSelectionInTryCatchEx(ShowDialog)
        oEH.Shutdown()
        oEH = Nothing
        oProgBar = Nothing
    End Sub

    Public Sub InsertLineNumbers()
        Dim oEH As New CEH
        oEH.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam)
        oEH.Shutdown()
        oEH = Nothing
    End Sub

    ''' <summary>
    ''' Runs without the LastApiError, project or document checks the Enclose commands make.
    ''' </summary>
    Public Sub InsertLineNumbersUnattended()
        Dim oEH As New CEH
        oEH.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam)
        oEH.InsertLNUnattended(1) ' 1 <- Unattended.
        oEH.Shutdown()
        oEH = Nothing
    End Sub

    Public Sub RemoveLineNumbers()
        Dim oEH As New CEH
        oEH.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam)
        oEH.Shutdown()
        oEH = Nothing
    End Sub

    ''' <summary>
    ''' Mirrors InsertLineNumbersUnattended, calling RemoveLNUnattended with the same argument.
    ''' </summary>
    Public Sub RemoveLineNumbersUnattended()
        Dim oEH As New CEH
        oEH.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam)
        oEH.RemoveLNUnattended(1) ' 1 <- Unattended.
        oEH.Shutdown()
        oEH = Nothing
    End Sub

#End Region

#Region "Menu: Insert/Remove Custom Code"

    ''' <summary>
    ''' NodeKey is passed to InsertCC unchanged; when it is omitted, the empty default is what CEH
    ''' receives.
    ''' </summary>
    Public Sub InsertCustomCode(Optional ByVal NodeKey As String = "")

        Dim oEH As New CEH
        Dim oProgBar As New CEnvStatusBar
        oProgBar.Init(dteMain, 0, "")
        oProgBar.SetText("Loading the Iterative Code Inserter subsystem...")
        ' Here the status text is set before Init, just as in the Enclose commands, although the
        ' CEH object is created before the status bar.
        oEH.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam)
        oEH.InsertCC(False, NodeKey) ' False <- Always (unattended).
        oEH.Shutdown()
        oEH = Nothing
        oProgBar = Nothing
    End Sub

    ''' <summary>
    ''' Has no status message and no pre-checks; it goes straight to RemoveCC.
    ''' </summary>
    Public Sub RemoveCustomCode()

        Dim oEH As New CEH
        oEH.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam)
        oEH.RemoveCC()
        oEH.Shutdown()
        oEH = Nothing
    End Sub

#End Region

#Region "Menu: Insert/Remove Tracing"

    Public Sub InsertTracing()
        ' Only the tracing commands wrap their work in Try. Here a SyvoRixException is passed up
        ' unchanged. Any other exception is shown to the user and not rethrown, and Shutdown is
        ' skipped when the action throws.
        Try
            Dim oEH As New CEH
            oEH.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam)
            oEH.InsertTracing()
            oEH.Shutdown()
            oEH = Nothing
        Catch ex As SyvoRixException
            Throw
        Catch ex As Exception
            ExceptionMessage("Exception caught by the generic procedure handler " & _
                "in: SyvoRix.CodeSMART2008_2K3.ErrorHandling.ErrorHandling.InsertTracing", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same exception handling as InsertTracing; only the CEH call and the method path in the
    ''' message differ.
    ''' </summary>
    Public Sub RemoveTracing()
        Try
            Dim oEH As New CEH
            oEH.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam)
            oEH.RemoveTracing()
            oEH.Shutdown()
            oEH = Nothing
        Catch ex As SyvoRixException
            Throw
        Catch ex As Exception
            ' The message names this method, so a report shows which tracing command failed.
            ExceptionMessage("Exception caught by the generic procedure handler " & _
                "in: SyvoRix.CodeSMART2008_2K3.ErrorHandling.ErrorHandling.RemoveTracing", ex)
        End Try
    End Sub

#End Region

#Region "Menu: Try...Catch Templates Manager"

    ''' <summary>
    ''' The status text is set before CEH loads. ShowTryCatchManager returns before Shutdown runs.
    ''' </summary>
    Public Sub OpenTryCatchTemplatesManager()

        Dim oProgBar As New CEnvStatusBar
        oProgBar.Init(dteMain, 0, "")
        oProgBar.SetText("Loading the 'Try...Catch' Templates Manager...")
        Dim oEH As New CEH
        oEH.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam)
        oEH.ShowTryCatchManager()
        oEH.Shutdown()
        oEH = Nothing
        oProgBar = Nothing
    End Sub

#End Region

End Class
