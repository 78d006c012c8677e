' Builds the add-in's entries in the Visual Studio IDE and routes their commands: named commands,
' a top-level menu, items in the "Code Window" and "Selection" context menus, four toolbars and a
' result-pane menu. The constructor creates one helper per command group. Initialize decides
' whether to rebuild the UI through UISetup, hides obsolete commands and restores saved
' visibility. Shutdown saves visibility and hides everything again. HandleCommand turns a full
' command name into a short name and sends it first to the explorers, then to local click
' handlers, then to each group helper, then to the active result pane. Settings in
' g_oAppSettings_HKCU hold state between sessions: visibility flags, toolbar positions and the
' last setup date.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal

Imports Extensibility

Imports VSLangProj

Imports EnvDTE

Imports vb = Microsoft.VisualBasic
Imports SyvoRix.Utility
Imports SyvoRix.CodeSMART2008_2K3.Globals

Namespace AppCommandbars
''' <summary>
''' Command handlers here use global objects such as g_oSpChecker, g_oCodeAnalyzer and g_oExtFind
''' without checking them for Nothing, so those globals must be set before any command arrives; only
''' the explorer and result-pane routing functions test their targets first.
''' </summary>
Friend Class MainCommandbar

#Region "Class members"
    ''' <summary>
    ''' Declared WithEvents so that the ShowCAOprions and ResetCommandShortcuts events of the
    ''' options object reach the handlers at the end of this class. ControlPanel_Click assigns a new
    ''' instance each time the control panel opens, which moves the event wiring to that new object.
    ''' </summary>
    Private WithEvents oOptions           As SyvoRix.CodeSMART2008_2K3.Options.COptions
    ''' <summary>
    ''' Each helper owns one group of commands. It registers them, places buttons in the menu,
    ''' context menus and toolbars when asked, and returns True from HandleCommand for a command
    ''' name it recognises. All helpers are created in the constructor and never replaced, so every
    ''' UISetup step and HandleCommand may call them without a Nothing check.
    ''' </summary>
    Private oCbrExtendedFind              As CbrExtendedFind
    Private oCbrOutlining                 As CbrOutlining
    Private oCbrCloseWindows              As CbrCloseWindows
    Private oCbrWindowLayouts             As CbrWindowLayouts
    Private oCbrCodeBuilders              As CbrCodeBuilders
    Private oCbrAdvCodeBuilders           As CbrAdvCodeBuilders
    Private oCbrErrorHandling             As CbrErrorHandling
    Private oCbrMcpBuffers                As CbrMcpBuffers
    Private oCbrCommentingTools           As CbrCommentingTools
    Private oCbrXMLComments               As CbrXMLComments
    Private oCbrBookmarks                 As CbrBookmarks
    Private oCbrCodeFlow                  As CbrCodeFlow
    Private oCbrManagers                  As CbrManagers
    Private oCbrDesignerTools             As CbrDesignerTools
    Private oCbrCustomCode                As CbrCustomCode
    Private oCbrStandards                 As CbrStandardNames

#End Region

#Region "PROPERTIES"

    ''' <summary>
    ''' Creates every group helper before anything else runs; Initialize, UISetup and HandleCommand
    ''' all call these fields directly, and any helper left Nothing would fail the first call that
    ''' reaches it.
    ''' </summary>
    Public Sub New()
        oCbrManagers = New CbrManagers
        oCbrExtendedFind = New CbrExtendedFind
        oCbrErrorHandling = New CbrErrorHandling
        oCbrWindowLayouts = New CbrWindowLayouts
        oCbrMcpBuffers = New CbrMcpBuffers
        oCbrCommentingTools = New CbrCommentingTools
        oCbrXMLComments = New CbrXMLComments
        oCbrOutlining = New CbrOutlining
        oCbrCodeBuilders = New CbrCodeBuilders
        oCbrAdvCodeBuilders = New CbrAdvCodeBuilders
        oCbrCloseWindows = New CbrCloseWindows
        oCbrDesignerTools = New CbrDesignerTools
        oCbrCustomCode = New CbrCustomCode
        oCbrStandards = New CbrStandardNames

        oCbrBookmarks = New CbrBookmarks
        oCbrCodeFlow = New CbrCodeFlow
    End Sub

    ''' <summary>
    ''' Call after construction when the add-in loads. Initialize decides whether the UI has to be
    ''' rebuilt, hides commands that current options mark obsolete, and then restores the toolbar
    ''' and menu visibility that Shutdown saved.
    ''' </summary>
    Public Sub Initialize()

        Dim bFirstTime As Boolean

        ' A sentinel popup named "Fake2" holds one button once the UI has been built. If that
        ' button is gone, the command bars were reset outside the add-in, so the whole UI is
        ' rebuilt with loading mode False. AreFakeObjectsOkay has already put the button back
        ' before it returns False, so the next load sees a healthy sentinel.
        If Not AreFakeObjectsOkay() Then
            UISetup(False)
        ElseIf g_oAppSettings_HKCU.GetSetting("Settings", "RunUISetup", 0) Then
            g_oAppSettings_HKCU.SaveSetting("Settings", "RunUISetup", 0)
            bFirstTime = True
            UISetup(bFirstTime)
        End If


        CodeSMART2007Beta2Update()

        ' The empty Catch keeps startup going when the main menu cannot be found or created
        ' (GetMainCommandbar throws then) or when hiding obsolete commands fails, so the
        ' visibility restore below still runs.
        Try
            Dim oCbMain As CommandBar
            oCbMain = GetMainCommandbar()

            ' The same four helpers run the same ShowHideObsoleteCommands call in
            ' ControlPanel_Click after options change. Keep the two lists in step when adding a
            ' helper that can hide its commands.
            oCbrDesignerTools.ShowHideObsoleteCommands(g_dteMain, g_addinMain, oCbMain)
            oCbrWindowLayouts.ShowHideObsoleteCommands(g_dteMain, g_addinMain, oCbMain)
            oCbrStandards.ShowHideObsoleteCommands(g_dteMain, g_addinMain, oCbMain)
            oCbrErrorHandling.ShowHideObsoleteCommands(g_dteMain, g_addinMain, oCbMain)
        Catch
        End Try

        ' SaveRestoreCSVisibility defaults to 1, so restoring happens unless it is switched off.
        ' Shutdown checks the same setting before hiding, so the two halves stay paired.
        If g_oAppSettings_HKCU.GetSetting("Settings", "SaveRestoreCSVisibility", 1) Then
            SaveRestoreCSCommandbarsVisibility(True)
        End If
    End Sub

    Private Sub CodeSMART2007Beta2Update()

    End Sub

    ''' <summary>
    ''' Shows or hides everything the add-in puts into the IDE. With bShow False, each toolbar's
    ''' current visibility is saved under "&lt;key&gt;Visible" and the toolbar is hidden. With bShow
    ''' True, that saved value is applied, defaulting to 1 (visible) when it was never saved. The
    ''' main menu entry and the context-menu items are simply set to bShow, with nothing saved.
    ''' </summary>
    Private Sub SaveRestoreCSCommandbarsVisibility(ByVal bShow As Boolean)
        Dim ccX As CommandBarControl
        Dim sExpMsg As String
        Dim cbXX As CommandBar
        Dim sKey As String

        ' sExpMsg records which step is running, so the single Catch at the end can name the menu,
        ' toolbar or context-menu item that failed.
        sExpMsg = String.Empty
        ccX = Nothing
        Try
            'Main menu
            sExpMsg = "(CodeSMART Main menu)"
            ' The add-in's top-level popup is matched by its caption, including the "&"
            ' accelerator. Only the first match is changed.
            For Each ccX In g_dteMain.CommandBars("MenuBar").Controls
                If ccX.Caption = "&CodeSMART" Then
                    ccX.Visible = bShow
                    Exit For
                End If
            Next

            'Toolbars       
            cbXX = Nothing
            sKey = ""

            sExpMsg = "(Navigation and IDE Tools - by CodeSMART)"
            ' CreateItIfMissing is False here, so this pass never creates a toolbar; a toolbar the
            ' user deleted is skipped by the Nothing check instead of coming back.
            cbXX = GetToolbarCommandbar("Navigation and IDE Tools - by CodeSMART", False)

            If Not cbXX Is Nothing Then
                ' Example: a toolbar named "Code Edit Tools - by CodeSMART" gives the key name
                ' "CodeEditTools", so its flag is stored as "CodeEditToolsVisible" under
                ' "Settings\Toolbars".
                sKey = GetToolbarKeyName(cbXX) & "Visible"
                If bShow Then
                    ' With Option Strict Off, the stored 0 or 1 converts to a Boolean: nonzero
                    ' shows the toolbar, 0 keeps it hidden.
                    cbXX.Visible = g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", sKey, 1)
                Else
                    ' The current state is written before the toolbar is hidden; in the other
                    ' order every toolbar would be saved as hidden and would stay hidden at the
                    ' next load.
                    g_oAppSettings_HKCU.SaveSetting("Settings\Toolbars", sKey, IIf(cbXX.Visible, 1, 0))
                    cbXX.Visible = False
                End If
            End If

            ' Same save-or-restore steps as the toolbar above, for the managers toolbar, under its
            ' own key name.
            sExpMsg = "(Managers and Review Tools - by CodeSMART)"
            cbXX = GetToolbarCommandbar("Managers and Review Tools - by CodeSMART", False)

            If Not cbXX Is Nothing Then
                sKey = GetToolbarKeyName(cbXX) & "Visible"
                If bShow Then
                    cbXX.Visible = g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", sKey, 1)
                Else
                    g_oAppSettings_HKCU.SaveSetting("Settings\Toolbars", sKey, IIf(cbXX.Visible, 1, 0))
                    cbXX.Visible = False
                End If
            End If

            ' Same steps for the designer toolbar.
            sExpMsg = "(Designer Edit Tools - by CodeSMART)"
            cbXX = GetToolbarCommandbar("Designer Edit Tools - by CodeSMART", False)

            If Not cbXX Is Nothing Then
                sKey = GetToolbarKeyName(cbXX) & "Visible"
                If bShow Then
                    cbXX.Visible = g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", sKey, 1)
                Else
                    g_oAppSettings_HKCU.SaveSetting("Settings\Toolbars", sKey, IIf(cbXX.Visible, 1, 0))
                    cbXX.Visible = False
                End If
            End If

            ' Same steps for the code editor toolbar.
            sExpMsg = "(Code Edit Tools - by CodeSMART)"
            cbXX = GetToolbarCommandbar("Code Edit Tools - by CodeSMART", False)

            If Not cbXX Is Nothing Then
                sKey = GetToolbarKeyName(cbXX) & "Visible"
                If bShow Then
                    cbXX.Visible = g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", sKey, 1)
                Else
                    g_oAppSettings_HKCU.SaveSetting("Settings\Toolbars", sKey, IIf(cbXX.Visible, 1, 0))
                    cbXX.Visible = False
                End If
            End If

            'Removing/adding the CodeSMART menu entries from/to the Code Window menu
            sExpMsg = "(Code Window menu entries)"
            ' Only controls bound to one of the add-in's commands return a non-empty command name
            ' from GetCommandNameFromControl, so the IDE's own context-menu items are left alone.
            ' The caption is added to sExpMsg before each control is touched, so an error names
            ' the exact item.
            For Each ccX In g_dteMain.CommandBars("Code Window").Controls
                sExpMsg = "(Code Window menu entries - " & ccX.accName & ")"
                If Len(CmbUtils.GetCommandNameFromControl(g_dteMain, g_addinMain, ccX)) > 0 Then
                    ccX.Visible = bShow
                End If
            Next

            'Removing/adding the CodeSMART menu entries from/to the Designer menu
            sExpMsg = "(Designer menu entries)"
            ' "Selection" is the designer's context menu; its entries are filtered in the same way
            ' as the Code Window entries above.
            For Each ccX In g_dteMain.CommandBars("Selection").Controls
                sExpMsg = "(Designer menu entries - " & ccX.accName & ")"
                If Len(CmbUtils.GetCommandNameFromControl(g_dteMain, g_addinMain, ccX)) > 0 Then
                    ccX.Visible = bShow
                End If
            Next

        Catch oExc As Exception
            ' One Catch covers every step, so a failure stops the remaining steps. Later toolbars
            ' and context-menu items keep the state they had before the failure.
            Globals.Utils.ExceptionMessage("Exception while restoring CodeSMART commandbars visibility " & sExpMsg & ".", oExc)
        End Try

    End Sub

#End Region

#Region "MainMenu and toolbar support for the MainConnector"

    ''' <summary>
    ''' Call when the add-in unloads. When SaveRestoreCSVisibility is on, the current toolbar
    ''' visibility is saved and all add-in UI is hidden; Initialize later reverses this from the
    ''' saved values.
    ''' </summary>
    Public Sub Shutdown()
        'Toolbars visibility
        If g_oAppSettings_HKCU.GetSetting("Settings", "SaveRestoreCSVisibility", 1) Then
            SaveRestoreCSCommandbarsVisibility(False)
        End If
    End Sub

    ''' <summary>
    ''' Builds the whole add-in UI in a fixed order: sentinel objects, command registration, top
    ''' menu, Code Window and designer context menus, toolbars, explorer command bars and the
    ''' result-pane menu. A marker file is written at the end. IsUISetupLoadingMode is passed on to
    ''' UISetup_CreateToolbars.
    ''' </summary>
    Public Sub UISetup(Optional ByVal IsUISetupLoadingMode As Boolean = True)

        Dim dLastUISetup As Date
        Dim sFileName As String
        Dim sFolderName As String

        Try
            ' The 1989 default stays in place when the setting is missing or cannot be parsed as a
            ' date; the difference to now is then large and setup goes ahead.
            dLastUISetup = CDate("01/01/1989")
            dLastUISetup = CDate(g_oAppSettings_HKCU.GetSetting("Settings", "LastUISetup", dLastUISetup))
        Catch
        End Try

        Try
            ' The new value is written before the elapsed-time check, so even a call that exits
            ' early updates the stored value. Only the date part is saved, so the stored time is
            ' midnight of that day.
            g_oAppSettings_HKCU.SaveSetting("Settings", "LastUISetup", Date.Now.Date.ToString)
        Catch
        End Try

        'If it's too soon, exit
        If (Date.Now - dLastUISetup).TotalSeconds < 5 Then Exit Sub

        ' The sentinel objects come first, so that AreFakeObjectsOkay at the next load can tell
        ' whether this rebuild finished creating UI objects.
        UISetup_CreateFakeObjects()

        'Add commands that can be used in menus or command shortcuts
        UISetup_AddCommands()

        'CodeSMART's top menu here
        UISetup_CreateMenuBar()

        'Code Window Commandbars
        UISetup_CreateCodeWindowCommandbars()

        'Designer Commandbars
        UISetup_CreateDesignerCommandbars()
        ' The toolbars must exist before UISetup_CreateSpecificCommandbars runs, as the existing
        ' comment below says; keep this order when inserting new steps.
        UISetup_CreateToolbars(IsUISetupLoadingMode)

        'we need first to load the toolbars and then tune the visibility
        UISetup_CreateSpecificCommandbars()

        'Create CodeSMART results panes
        UISetup_CreateResultPanesCommandbars()

        ' The file name includes g_dteMain.Version, so each IDE version gets its own marker file
        ' inside the same folder.
        sFileName = "Please_do_NOT_delete_" & g_dteMain.Version.ToString & ".TXT"

        sFolderName = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\SyvoRix\CodeSMART 2009 for VS.NET\"
        ' If the folder cannot be created, the error is ignored here, and File.Create below then
        ' fails and is ignored as well; no marker file is written in that case.
        If Not System.IO.Directory.Exists(sFolderName) Then
            Try
                System.IO.Directory.CreateDirectory(sFolderName)
            Catch ex As Exception

            End Try
        End If

        sFileName = sFolderName & sFileName
        Try
            ' File.Create returns an open FileStream and truncates any existing file; Close
            ' releases the handle at once, leaving an empty file.
            System.IO.File.Create(sFileName).Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Creates the sentinel that AreFakeObjectsOkay checks later: a command named "Fake2", a
    ''' command bar named "Fake2 - by CodeSMART", and a "Fake2" popup holding one "Fake2" button.
    ''' </summary>
    Private Sub UISetup_CreateFakeObjects()
        Dim oCmd As EnvDTE.Command
        Dim oCbX As CommandBar
        Dim oCbxp As CommandBar

        oCmd = CmbUtils.AddCommand(g_dteMain, g_addinMain, "Fake2", "fake2", "", EResImage.eciNone, "")

        oCbX = CmbUtils.GetCommandbar(g_dteMain, "Fake2" & " - by " & "CodeSMART")

        ' The popup is created inside the sentinel command bar, and the button goes into the
        ' popup; AreFakeObjectsOkay counts the popup's controls to decide whether the UI survived.
        oCbxp = CmbUtils.AddPopupMenu(g_dteMain, oCbX, "Fake2", "", False, 0)
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCbxp, "Fake2", "Fake2", "", EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

    End Sub

    ''' <summary>
    ''' Returns True when the sentinel popup still holds at least one control. Otherwise the popup
    ''' is enabled, one button is added back, and the function returns False. Calling it has a side
    ''' effect: after a False result the sentinel is already repaired.
    ''' </summary>
    Public Function AreFakeObjectsOkay() As Boolean
        Dim cbx As CommandBar
        Dim cbxp As CommandBar

        cbx = CmbUtils.GetCommandbar(g_dteMain, "Fake2" & " - by " & "CodeSMART")
        ' The popup is obtained through the same AddPopupMenu call that created it, so the caller
        ' receives a popup object here without a separate lookup.
        cbxp = CmbUtils.AddPopupMenu(g_dteMain, cbx, "Fake2", "", False, 0)

        ' Zero controls means the IDE dropped the button, for example after its command bars were
        ' reset. The Initialize path that handles a False result rebuilds the full UI.
        If cbxp.Controls.Count = 0 Then
            If Not cbxp.Enabled Then cbxp.Enabled = True
            CmbUtils.AddButton(g_dteMain, g_addinMain, cbxp, "Fake2", "Fake2", "", EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Registers every command the add-in can run. CmbUtils.KBObject points at the shortcut manager
    ''' only while registration is running.
    ''' </summary>
    Private Sub UISetup_AddCommands()
        Try
            ' Set before any AddCommand call, so that commands registered during this pass have
            ' access to the keyboard shortcut object.
            CmbUtils.KBObject = g_oKeybShortcuts

            'Add commands that can be used in menus or keyboard shortcuts
            UISetup_AddGeneralCommands()
            UISetup_AddSpecificCommands()
            UISetup_AddResultPanesCommands()
        Finally
            ' Cleared in Finally, so that a failure in any registration step still leaves CmbUtils
            ' without a shortcut object afterwards.
            CmbUtils.KBObject = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Registers commands under short names such as "CodeExplorer". HandleCommand later receives
    ''' these same names with the add-in ProgID in front, so a name registered here needs a matching
    ''' Case in HandleCommand, a helper that handles it, or a result-pane handler.
    ''' </summary>
    Private Sub UISetup_AddGeneralCommands()
        'Explorers
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "CodeExplorer", "&Code Explorer", "Opens the 'Code Explorer' window", EResImage.eciCodeExplorer, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CodeExplorer))
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "SynchronizeInCodeExplorer", "&Synchronize in CodeSMART Code Explorer", "Synchronize the selection with the CodeSMART 'Code Explorer'", EResImage.eciCodeExplorer, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.SelectInCodeExplorer))
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "DesignerExplorer", "De&signer Explorer", "Opens the 'Designer Explorer' window", EResImage.eciDesignerExplorer, "")

        'Commandbars starting the same way
        oCbrCodeFlow.UISetup_AddCommands()
        oCbrBookmarks.UISetup_AddCommands()
        oCbrOutlining.UISetup_AddCommands()
        oCbrExtendedFind.UISetup_AddCommands()

        'Others
        oCbrManagers.UISetup_AddCommands()
        oCbrStandards.UISetup_AddCommands()
        oCbrCodeBuilders.UISetup_AddCommands()
        oCbrAdvCodeBuilders.UISetup_AddCommands()
        oCbrCustomCode.UISetup_AddCommands()
        oCbrMcpBuffers.UISetup_AddCommands()
        oCbrErrorHandling.UISetup_AddCommands()
        oCbrCommentingTools.UISetup_AddCommands()
        oCbrXMLComments.UISetup_AddCommands()

        'Code Formatters
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "CodeFormatter", "Code Fo&rmatter...", "Opens the 'Code Formatter' wizard", EResImage.eciCodeReformatter, "")
        ' "CodeFormatterCW" is the Code Window variant. HandleCommand sends it to
        ' ReformatCode_CW_Click, which reformats without the project checks or wizard that
        ' "CodeFormatter" goes through.
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "CodeFormatterCW", "&Reformat Code", "Reformats the current method or document", EResImage.eciCodeReformatter, "")
        'Procedure sort
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "SortProcedures", "S&ort Procedures...", "Sort procedures by name and scope", EResImage.eciProcedureSorter, "")

        oCbrDesignerTools.UISetup_AddCommands()
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "CodeAnalyzer", "&Code Analyzer...", "Performs Code Analysis", EResImage.eciCodeAnalyzer, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "DesignerAnalyzer", "&Designer Analyzer...", "Opens the Designer Analyzer", EResImage.eciDesignerAnalyzer, "")


        CmbUtils.AddCommand(g_dteMain, g_addinMain, "SpellingChecker", "Spelling C&hecker...", "Checks Spelling at a Specified Scope", EResImage.eciSpellingChecker, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "ReviewStrings", "Strings &Review...", "Review Strings at a Specified Scope", EResImage.eciReviewStrings, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "CodeCommentingAnalyzer", "Co&de Commenting Analyzer...", "Check definition and in-method comments for a Specified Scope", EResImage.eciCodeCommentingConformity, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "Statistics", "Stat&istics...", "Calculates Code Statistics", EResImage.eciCodeStatistics, "")
        oCbrCloseWindows.UISetup_AddCommands()

        oCbrWindowLayouts.UISetup_AddCommands()

        ' Selecting "ControlPanel" opens the options dialog through ControlPanel_Click, which also
        ' reapplies changed settings after the dialog closes.
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "ControlPanel", "CodeSMART Control &Panel...", "Opens the CodeSMART Control Panel", EResImage.eciOptions, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "OnlineDocumentation", "Online Documentation", "Opens the online documentation", EResImage.eciHelp, "")

        'Results panes
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "CodeAnalyzerPane", "&Code Analyzer Results", "Shows or sets the focus to the 'Code Analyzer' Pane", EResImage.eciCodeAnalyzer, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "DesignerAnalyzerPane", "&Designer Analyzer Results", "Shows or sets the focus to the 'Designer Analyzer' Pane", EResImage.eciDesignerAnalyzer, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "SpellingCheckerPane", "&Spelling Checker Results", "Shows or sets the focus to the 'Spelling Checker' Pane", EResImage.eciSpellingChecker, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "ReviewStringsPane", "Strings Re&view Results", "Shows or sets the focus to the 'Strings Review' Pane", EResImage.eciReviewStrings, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "CodeCommentingAnalyzerPane", "Co&de Commenting Analyzer Results", "Shows or sets the focus to the 'Code Commenting Analyzer' Pane", EResImage.eciCodeCommentingConformity, "")

    End Sub

    ''' <summary>
    ''' Creates short-lived Solution Explorer, Code Library and Designer Explorer instances only so
    ''' that each can register its commands, then drops them. The long-lived instances used for
    ''' command handling are the globals g_oSolExp, g_oCodeLibrary and g_oDesignerExplorer.
    ''' </summary>
    Private Sub UISetup_AddSpecificCommands()

        Dim oSolutionExplorer As SyvoRix.CodeSMART2008_2K3.SolExplorer.SolutionExplorer
        ' The Solution Explorer and Code Library instances are shut down right after registration;
        ' the Designer Explorer instance below is only set to Nothing.
        oSolutionExplorer = New SyvoRix.CodeSMART2008_2K3.SolExplorer.SolutionExplorer(g_dteMain, g_addinMain)
        oSolutionExplorer.UISetup_AddCommands()
        oSolutionExplorer.Shutdown()
        oSolutionExplorer = Nothing

        Dim oCodeLibrary As SyvoRix.CodeSMART2008_2K3.Various.CodeLibrary
        oCodeLibrary = New SyvoRix.CodeSMART2008_2K3.Various.CodeLibrary(g_dteMain, g_addinMain)
        oCodeLibrary.UISetup_AddCommands()
        oCodeLibrary.Shutdown()
        oCodeLibrary = Nothing

        Dim oDesignerExplorer As SyvoRix.CodeSMART2008_2K3.Various.SubsystemDesigner.DesignerExplorer
        oDesignerExplorer = New SyvoRix.CodeSMART2008_2K3.Various.SubsystemDesigner.DesignerExplorer(g_dteMain, g_addinMain)
        oDesignerExplorer.UISetup_AddCommands()
        oDesignerExplorer = Nothing

    End Sub

    ''' <summary>
    ''' Commands for the result-pane context menu. They carry no pane in their name;
    ''' HandleCommand_ResultPanes uses ResultPanes.CurrentPane to pick which tool handles them.
    ''' </summary>
    Private Sub UISetup_AddResultPanesCommands()

        'Results panes
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_BrowseInCode", "Bro&wse In Code", "Browse In Code", EResImage.eciNone, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_OpenAll", "&Open All", "Open All", EResImage.eciNone, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_LoadFile", "&Load From File...", "Load From File...", EResImage.eciNone, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_SaveFile", "Save &To File...", "Save To File...", EResImage.eciNone, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_Refresh", "&Refresh", "Refresh", EResImage.eciRefresh, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_Clear", "&Clear Results", "Clear Results", EResImage.eciNone, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_Print", "&Print Preview", "Print Preview", EResImage.eciPrint, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_GroupByField", "&Group By This Field", "Group By This Field", EResImage.eciGroupByThisField, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_GrouByBox", "Group &By Box", "Group By Box", EResImage.eciGroupByBox, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_ShowFields", "Show &Fields...", "Show Fields...", EResImage.eciNone, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_GroupBy", "Gr&oup By...", "Group By...", EResImage.eciNone, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_SortBy", "Sor&t By...", "Sort By...", EResImage.eciNone, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "ResultPane_Hide", "&Hide", "Hide", EResImage.eciNone, "")

    End Sub

    ''' <summary>
    ''' Fills the context menu shared by the result panes. The menu is looked up by name; if it does
    ''' not exist, nothing is added.
    ''' </summary>
    Private Sub UISetup_CreateResultPanesCommandbars()
        Dim oCbr As CommandBar

        oCbr = CmbUtils.GetCommandbar(g_dteMain, "Result Pane Menu" & " - by " & "CodeSMART" & "")
        If oCbr Is Nothing Then Exit Sub

        'Find and Replace
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCbr, "FindAndReplace1", "&New Find and Replace...", "New Find and Replace...", EResImage.eciExtendedFind, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCbr, "FindAndReplace2", "New Fi&nd and Replace...", "New Find and Replace...", EResImage.eciExtendedFind, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, True)

        'Find bookmarks
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCbr, "FindBookmarks", "&New Bookmarks Search...", "New Bookmarks Search...", EResImage.eciFindBookmarks, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

        'Code Analyzer
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCbr, "CodeAnalyzer", "&New Code Analysis...", "New Code Analysis...", EResImage.eciCodeAnalyzer, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

        'Designer Analyzer
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCbr, "DesignerAnalyzer", "&New Designer Analysis...", "New Designer Analysis...", EResImage.eciDesignerAnalyzer, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

        'Spelling
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCbr, "SpellingChecker", "&New Spelling Check...", "New Spelling Check...", EResImage.eciSpellingChecker, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

        'Review Strings
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCbr, "ReviewStrings", "&New Strings Review...", "New Strings Review...", EResImage.eciReviewStrings, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

        'Comments Analysis
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCbr, "CodeCommentingAnalyzer", "&New Code Commenting Analysis...", "New Code Commenting Analysis...", EResImage.eciCodeCommentingConformity, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

        'Common options
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCbr, "ResultPane_BrowseInCode", "Bro&wse In Code", "Browse In Code", EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 1, False)
        ' The shared pane commands registered in UISetup_AddResultPanesCommands. One button set
        ' serves every pane; the active pane decides what a click does.
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCbr, "ResultPane_OpenAll", "&Open All", "Open All", EResImage.eciNone, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 2, False)
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCbr, "ResultPane_LoadFile", "&Load From File...", "Load From File...", EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCbr, "ResultPane_SaveFile", "Save &To File...", "Save To File...", EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCbr, "ResultPane_Refresh", "&Refresh", "Refresh", EResImage.eciRefresh, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCbr, "ResultPane_Clear", "&Clear Results", "Clear Results", EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCbr, "ResultPane_Print", "&Print Preview", "Print Preview", EResImage.eciPrint, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCbr, "ResultPane_GroupByField", "&Group By This Field", "Group By This Field", EResImage.eciGroupByThisField, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCbr, "ResultPane_GrouByBox", "Group &By Box", "Group By Box", EResImage.eciGroupByBox, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCbr, "ResultPane_ShowFields", "Show &Fields...", "Show Fields...", EResImage.eciNone, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCbr, "ResultPane_GroupBy", "Gr&oup By...", "Group By...", EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCbr, "ResultPane_SortBy", "Sor&t By...", "Sort By...", EResImage.eciNone, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
        CmbUtils.AddButton(g_dteMain, g_addinMain, oCbr, "ResultPane_Hide", "&Hide", "Hide", EResImage.eciNone, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

    End Sub

    ''' <summary>
    ''' Entry point for every command the add-in receives. CmdName must start with the add-in ProgID
    ''' followed by a dot; Substring throws ArgumentOutOfRangeException when CmdName is shorter than
    ''' that prefix. Routing stops at the first handler that accepts the command, so the order of
    ''' the checks below decides who handles a name that two handlers recognise.
    ''' </summary>
    Public Sub HandleCommand(ByVal CmdName As String)

        Dim sCmd As String = ""

        ' Example: with ProgID "MyAddin.Connect", the name "MyAddin.Connect.CodeExplorer" gives
        ' "CodeExplorer", which is then matched against the registered short names.
        sCmd = CmdName.Substring((g_addinMain.ProgID & ".").Length)

        ' The three explorers get the first chance at every command, so a name they claim never
        ' reaches the Select Case below. Each wrapper returns False when its global explorer is
        ' Nothing.
        If HandleCommand_CodeExplorer(sCmd) Then Exit Sub
        If HandleCommand_CodeLibrary(sCmd) Then Exit Sub
        If HandleCommand_DesignerExplorer(sCmd) Then Exit Sub

        ' Commands handled by this class. Each Case calls a private click handler that hides the
        ' text-suggest popup and catches its own errors.
        Select Case sCmd
            Case "CodeExplorer" : CodeExplorer_Click()
            Case "SynchronizeInCodeExplorer" : SelectInCodeExplorer_CW_Click()
            Case "DesignerExplorer" : ControlsTree_Click()
            Case "CodeFormatter" : CodeReformatter_Click()
            Case "CodeFormatterCW" : ReformatCode_CW_Click()
            Case "SortProcedures" : SortProcedures_Click()
            Case "DesignerAnalyzer" : DesignerAnalyzer_Click()
            Case "CodeAnalyzer" : CodeAnalysis_Click()
            Case "SpellingChecker" : CheckSpelling_Click()
            Case "ReviewStrings" : ReviewStrings_Click()
            Case "CodeCommentingAnalyzer" : XMLAnalyzer_Click()
            Case "XMLPreview" : PreviewXML_Click()
            Case "Statistics" : CodeStatistics_Click()
            Case "ControlPanel" : ControlPanel_Click()
            Case "OnlineDocumentation" : OnlineDocumentation_Click()
            ' The "…Pane" cases only show an existing results window; running an analysis goes
            ' through the commands without the "Pane" suffix.
            Case "FindReplace1Pane" : cbePaneFindReplace1_Menu_Click()
            Case "FindReplace2Pane" : cbePaneFindReplace2_Menu_Click()
            Case "FindReferencesPane" : cbePaneFindRefs_Menu_Click()
            Case "FindBookmarksPane" : cbePaneFindBookmarks_Menu_Click()
            Case "SpellingCheckerPane" : cbePaneSpelling_Menu_Click()
            Case "ReviewStringsPane" : cbePaneReviewStrings_Menu_Click()
            Case "CodeCommentingAnalyzerPane" : cbePaneXMLAnalyzer_Menu_Click()
            Case "XMLPreview" : cbePanePreviewXML_Menu_Click()
            Case "CodeAnalyzerPane" : cbePaneCodeAnalyzer_t_Click()
            Case "DesignerAnalyzerPane" : cbePaneDesignerAnalyzer_t_Click()
            Case Else
                ' Names not handled here go to each group helper in turn, and the first helper
                ' that returns True ends the search. Putting a helper earlier in this chain gives
                ' it priority for any name it shares with a later one.
                If oCbrExtendedFind.HandleCommand(sCmd) Then Exit Sub
                If oCbrManagers.HandleCommand(sCmd) Then Exit Sub
                If oCbrStandards.HandleCommand(sCmd) Then Exit Sub
                If oCbrCodeBuilders.HandleCommand(sCmd) Then Exit Sub
                If oCbrBookmarks.HandleCommand(sCmd) Then Exit Sub
                If oCbrCodeFlow.HandleCommand(sCmd) Then Exit Sub
                If oCbrAdvCodeBuilders.HandleCommand(sCmd) Then Exit Sub
                If oCbrCustomCode.HandleCommand(sCmd) Then Exit Sub
                If oCbrXMLComments.HandleCommand(sCmd) Then Exit Sub
                If oCbrOutlining.HandleCommand(sCmd) Then Exit Sub
                If oCbrMcpBuffers.HandleCommand(sCmd) Then Exit Sub
                If oCbrErrorHandling.HandleCommand(sCmd) Then Exit Sub
                If oCbrDesignerTools.HandleCommand(sCmd) Then Exit Sub
                If oCbrCloseWindows.HandleCommand(sCmd) Then Exit Sub
                If oCbrCommentingTools.HandleCommand(sCmd) Then Exit Sub
                If oCbrWindowLayouts.HandleCommand(sCmd) Then Exit Sub
                ' The keyboard-hook object is asked after every group helper and before the result
                ' panes.
                If KeyboardHook.KeyboardHook.g_oEnvKeyoardEvents.HandleCommand(sCmd) Then Exit Sub

                ' The result panes come last, because their commands such as "ResultPane_Refresh"
                ' only mean something for the pane that is active. A name nobody handles is
                ' silently dropped.
                If HandleCommand_ResultPanes(sCmd) Then Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Returns False without dispatching when the Code Explorer global has not been created, so
    ''' HandleCommand can go on to its other handlers.
    ''' </summary>
    Private Function HandleCommand_CodeExplorer(ByVal CmdName As String) As Boolean
        If g_oSolExp Is Nothing Then Return False
        Return g_oSolExp.HandleCommand(CmdName)
    End Function

    ''' <summary>
    ''' Same guard for the Code Library global.
    ''' </summary>
    Private Function HandleCommand_CodeLibrary(ByVal CmdName As String) As Boolean
        If g_oCodeLibrary Is Nothing Then Return False
        Return g_oCodeLibrary.HandleCommand(CmdName)
    End Function

    ''' <summary>
    ''' Same guard for the Designer Explorer global.
    ''' </summary>
    Private Function HandleCommand_DesignerExplorer(ByVal CmdName As String) As Boolean
        If g_oDesignerExplorer Is Nothing Then Return False
        Return g_oDesignerExplorer.HandleCommand(CmdName)
    End Function

    ''' <summary>
    ''' Sends a shared result-pane command to the tool whose pane is active, as named by
    ''' ResultPanes.CurrentPane. Returns False when the pane name is unknown or its tool global is
    ''' Nothing.
    ''' </summary>
    Private Function HandleCommand_ResultPanes(ByVal CmdName As String) As Boolean
        Select Case Globals.ResultPanes.CurrentPane
            ' Both Find and Replace panes belong to the single g_oExtFind object; the second
            ' argument (1 or 2) tells it which of its two panes the command is for.
            Case "FindAndReplace1"
                If g_oExtFind Is Nothing Then Return False
                Return g_oExtFind.HandleCommand(CmdName, 1)
            Case "FindAndReplace2"
                If g_oExtFind Is Nothing Then Return False
                Return g_oExtFind.HandleCommand(CmdName, 2)
            Case "FindReferences"
                If g_oXRefs Is Nothing Then Return False
                Return g_oXRefs.HandleCommand(CmdName)
            Case "FindBookmarks"
                If g_oBmk Is Nothing Then Return False
                Return g_oBmk.HandleCommand(CmdName)
            Case "CodeAnalyzer"
                If g_oCodeAnalyzer Is Nothing Then Return False
                Return g_oCodeAnalyzer.HandleCommand(CmdName)
            Case "DesignerAnalyzer"
                If g_oDesignerAnalyzer Is Nothing Then Return False
                Return g_oDesignerAnalyzer.HandleCommand(CmdName)
            Case "ReviewStrings"
                If g_oRevStr Is Nothing Then Return False
                Return g_oRevStr.HandleCommand(CmdName)
            Case "SpellingChecker"
                If g_oSpChecker Is Nothing Then Return False
                Return g_oSpChecker.HandleCommand(CmdName)
            Case "CodeCommentingAnalyzer"
                If g_oXMLAnalyzer Is Nothing Then Return False
                Return g_oXMLAnalyzer.HandleCommand(CmdName)
        End Select

        ' Reached when CurrentPane matches none of the names above, including an empty or missing
        ' value.
        Return False

    End Function

    ''' <summary>
    ''' Mirrors UISetup_AddSpecificCommands: short-lived explorer instances add their own command
    ''' bars and are then dropped. UISetup calls this after the toolbars have been built.
    ''' </summary>
    Private Sub UISetup_CreateSpecificCommandbars()
        Dim oSolutionExplorer As SyvoRix.CodeSMART2008_2K3.SolExplorer.SolutionExplorer

        oSolutionExplorer = New SyvoRix.CodeSMART2008_2K3.SolExplorer.SolutionExplorer(g_dteMain, g_addinMain)
        oSolutionExplorer.UISetup_AddCommandbars()
        oSolutionExplorer.Shutdown()
        oSolutionExplorer = Nothing

        Dim oCodeLibrary As SyvoRix.CodeSMART2008_2K3.Various.CodeLibrary
        oCodeLibrary = New SyvoRix.CodeSMART2008_2K3.Various.CodeLibrary(g_dteMain, g_addinMain)
        oCodeLibrary.UISetup_AddCommandbars()
        oCodeLibrary.Shutdown()
        oCodeLibrary = Nothing

        Dim oDesignerExplorer As SyvoRix.CodeSMART2008_2K3.Various.SubsystemDesigner.DesignerExplorer
        oDesignerExplorer = New SyvoRix.CodeSMART2008_2K3.Various.SubsystemDesigner.DesignerExplorer(g_dteMain, g_addinMain)
        oDesignerExplorer.UISetup_AddCommandbars()
        oDesignerExplorer = Nothing

    End Sub

    ''' <summary>
    ''' Builds the add-in's top-level menu, creating it if needed. Items appear in the order they
    ''' are added. The Tag strings ("AXCS050", "AXCS200b" …) are the keys ReArrangeMainMenu sorts
    ''' by. Any exception ends the build and is reported, so items after the failing one are
    ''' missing.
    ''' </summary>
    Private Sub UISetup_CreateMenuBar()
        Try

#Region "CodeSMART's top menu here"

            Dim cbx As CommandBar
            Dim cbxp As CommandBar

            ' GetMainCommandbar creates the popup when it is absent and throws if creation fails;
            ' that exception reaches the Catch at the end.
            cbx = GetMainCommandbar()

            'Explorers
            CmbUtils.AddButton(g_dteMain, g_addinMain, cbx, "CodeExplorer", "&Code Explorer", "Opens the 'Code Explorer' window", EResImage.eciCodeExplorer, "AXCS050", False, MsoButtonStyle.msoButtonIconAndCaption, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CodeExplorer), 0, False)
            CmbUtils.AddButton(g_dteMain, g_addinMain, cbx, "DesignerExplorer", "De&signer Explorer", "Opens the 'Designer Explorer' window", EResImage.eciDesignerExplorer, "AXCS061", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

            'Commandbars
            oCbrCodeFlow.UISetup_AddToMenu(cbx)
            oCbrBookmarks.UISetup_AddToMenu(cbx)
            oCbrOutlining.UISetup_AddToMenu(cbx)
            oCbrExtendedFind.UISetup_AddToMenu(cbx)
            oCbrManagers.UISetup_AddToMenu(cbx)
            oCbrStandards.UISetup_AddToMenu(cbx)

            ' The two builder helpers share one "Code Builder Tools" submenu; the other helpers
            ' add straight to the top menu.
            cbxp = CmbUtils.AddPopupMenu(g_dteMain, cbx, "Code &Builder Tools", "AXCS130", True, 0)
            oCbrCodeBuilders.UISetup_AddToMenu(cbxp)
            oCbrAdvCodeBuilders.UISetup_AddToMenu(cbxp)

            oCbrCustomCode.UISetup_AddToMenu(cbx)
            oCbrMcpBuffers.UISetup_AddToMenu(cbx)
            oCbrErrorHandling.UISetup_AddToMenu(cbx)
            oCbrCommentingTools.UISetup_AddToMenu(cbx)
            oCbrXMLComments.UISetup_AddToMenu(cbx)

            'Code Formatters
            CmbUtils.AddButton(g_dteMain, g_addinMain, cbx, "CodeFormatter", "Code Fo&rmatter...", "Opens the 'Code Formatter' wizard", EResImage.eciCodeReformatter, "AXCS200b", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

            'Procedure sort
            CmbUtils.AddButton(g_dteMain, g_addinMain, cbx, "SortProcedures", "S&ort Procedures...", "Sort procedures by name and scope", EResImage.eciProcedureSorter, "AXCS210", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

            'Designer Editing Tools
            oCbrDesignerTools.UISetup_AddToMenu(cbx)

            'Reviews
            cbxp = CmbUtils.AddPopupMenu(g_dteMain, cbx, "R&eview and Analysis Tools", "AXCS310", True, 0)
            ' The reviews submenu holds the analyzers. Its buttons use the same command names as
            ' the toolbar's "Reviews" popup, so both run through the same Case in HandleCommand.
            CmbUtils.AddButton(g_dteMain, g_addinMain, cbxp, "CodeAnalyzer", "&Code Analyzer...", "Performs Code Analysis", EResImage.eciCodeAnalyzer, "AXCS325", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
            CmbUtils.AddButton(g_dteMain, g_addinMain, cbxp, "DesignerAnalyzer", "&Designer Analyzer...", "Opens the Designer Analyzer", EResImage.eciDesignerAnalyzer, "AXCS329", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
            CmbUtils.AddButton(g_dteMain, g_addinMain, cbxp, "SpellingChecker", "Spelling C&hecker...", "Checks Spelling at a Specified Scope", EResImage.eciSpellingChecker, "AXCS330b", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
            CmbUtils.AddButton(g_dteMain, g_addinMain, cbxp, "ReviewStrings", "Strings &Review...", "Review Strings at a Specified Scope", EResImage.eciReviewStrings, "AXCS332", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
            CmbUtils.AddButton(g_dteMain, g_addinMain, cbxp, "CodeCommentingAnalyzer", "Co&de Commenting Analyzer...", "Check definition and in-method comments for a Specified Scope", EResImage.eciCodeCommentingConformity, "AXCS336", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
            CmbUtils.AddButton(g_dteMain, g_addinMain, cbxp, "Statistics", "Stat&istics...", "Calculates Code Statistics", EResImage.eciCodeStatistics, "AXCS340b", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)


            'Windows
            cbxp = CmbUtils.AddPopupMenu(g_dteMain, cbx, "&Windows", "AXCS370", True, 0)
            ' The window-closing and window-layout helpers both fill the "Windows" submenu.
            oCbrCloseWindows.UISetup_AddToMenu(cbxp)
            oCbrWindowLayouts.UISetup_AddToMenu(cbxp)

            CmbUtils.AddButton(g_dteMain, g_addinMain, cbx, "ControlPanel", "CodeSMART Control &Panel...", "Opens the CodeSMART Control Panel", EResImage.eciOptions, "AXCS390b", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
            CmbUtils.AddButton(g_dteMain, g_addinMain, cbx, "OnlineDocumentation", "Online Documentation", "Opens the online documentation", EResImage.eciHelp, "AXCS410", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

            ' Set once the menu is filled, so users cannot customise the finished menu through the
            ' IDE.
            cbx.Protection = MsoBarProtection.msoBarNoCustomize

#End Region

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception while creating the main menu.", oExc)
        End Try

    End Sub

    ''' <summary>
    ''' Reorders the top menu by control Tag. Controls with an empty Tag are left out of the sort,
    ''' and so is a second control with the same Tag. Afterwards the method adds group separators
    ''' where a Tag marks one.
    ''' </summary>
    Private Sub ReArrangeMainMenu()
        Dim ccM As CommandBarPopup
        Dim ccX As CommandBarControl
        Dim cbX As CommandBar, cbars As CommandBars
        Dim iX As Integer

        cbars = g_dteMain.CommandBars
        cbX = cbars.Item("MenuBar")

        ' Finds the popup by caption. When no match is found, ccM keeps its default of Nothing and
        ' the method exits at the next check.
        For Each ccX In cbX.Controls
            If ccX.Caption = "&CodeSMART" Then
                ccM = ccX
                Exit For
            End If
        Next

        If ccM Is Nothing Then Exit Sub

        ' A SortedList keeps its keys ordered, so GetByIndex(0) returns the smallest Tag; with
        ' Tags such as "AXCS050", "AXCS130" and "AXCS310", the list index follows that order.
        Dim np As System.Collections.SortedList : np = New System.Collections.SortedList
        For Each ccX In ccM.Controls
            If ccX.Tag.Length > 0 Then
                ' SortedList.Add throws on a duplicate key; the error is swallowed, so only the
                ' first control carrying a Tag is sorted and later ones stay where they are.
                Try : np.Add(ccX.Tag, ccX) : Catch ex As Exception : End Try
            End If
        Next

        Dim iLast As Integer : iLast = np.Count - 1

        Try
            ' Walks from the second-to-last sorted entry down to the first and moves each control
            ' to the 1-based position equal to its list index plus one. Example: with three tagged
            ' controls, iLast is 2, so entries 1 and 0 move to positions 2 and 1. The last entry
            ' is not moved. Any failure stops every remaining move.
            For iX = iLast - 1 To 0 Step -1
                ccX = np.GetByIndex(iX)
                ccX.Move(, iX + 1)
            Next
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while moving commandbardcontrol (rearrange main menu).", ex)
        End Try

        ' A Tag longer than seven characters whose eighth character is "b" asks for a separator.
        ' Example: "AXCS330b" gets BeginGroup = True, while "AXCS325" does not. Hidden controls,
        ' and controls that already begin a group, are left unchanged.
        For iX = iLast To 0 Step -1
            ccX = np.GetByIndex(iX)
            If ccX.Tag.Length > "AXCS999".Length Then
                If ccX.Tag.Substring(7, 1).Equals("b") Then
                    If Not ccX.BeginGroup And ccX.Visible Then
                        ccX.BeginGroup = True
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the add-in's entries in the "Code Window" context menu. All old entries are deleted
    ''' first, so repeated setups do not pile up duplicates; the entries are then added again,
    ''' either straight into the menu or inside an "&amp;CodeSMART" submenu, depending on a setting.
    ''' </summary>
    Private Sub UISetup_CreateCodeWindowCommandbars()
#Region "CodeSMART's Code Editor commandbar button here"

        Dim cbars As CommandBars
        Dim cbarCw As CommandBar
        Dim cbarM As CommandBar
        Dim cbxSub As CommandBar
        Dim ppX As CommandBarControl
        Dim iX As Integer

        Try
            cbars = g_dteMain.CommandBars
            cbarCw = cbars.Item("Code Window")
            cbarM = Nothing
            ppX = Nothing

            'First let's delete ALL the CodeSMART buttons and/or commandbars in it, so we can create them starting from scratch
            iX = 0

            Try
                'First we try the case where the CodeSMART's commandbar is a sub-sub-menu of the Code Window
                cbarM = CmbUtils.GetPopupMenu(cbarCw, "CodeSMART")
                If Not cbarM Is Nothing Then
                    ' Iterates from Count down to 1, because deleting an item shifts the 1-based
                    ' indexes of the items after it; a forward loop would skip the item after each
                    ' one deleted.
                    For iX = cbarM.Controls.Count To 1 Step -1
                        ppX = cbarM.Controls.Item(iX)
                        If Len(CmbUtils.GetCommandNameFromControl(g_dteMain, g_addinMain, ppX)) > 0 Then
                            Try : ppX.Delete() : Catch : End Try
                        End If
                    Next
                    Try : cbarM.Delete() : Catch : End Try
                End If

                ' Also removes entries added straight to the Code Window menu, so switching
                ' between the two layouts leaves no leftovers from the previous one.
                For iX = cbarCw.Controls.Count To 1 Step -1
                    ppX = cbarCw.Controls.Item(iX)
                    If Len(CmbUtils.GetCommandNameFromControl(g_dteMain, g_addinMain, ppX)) > 0 Then
                        Try : ppX.Delete() : Catch : End Try
                    End If
                Next

            Catch
                'we'll never get here but just in case ...
            End Try

            'Create again the CodeSMART Code Window commandbar
            cbxSub = Nothing
            ' A nonzero SeparateCodeWindowPopup puts everything into a new submenu; 0 (the
            ' default) adds the items among the IDE's own entries.
            If g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", "SeparateCodeWindowPopup", 0) Then
                'We put the CodeSMART commands in a sub-commandbar
                cbxSub = CmbUtils.AddPopupMenu(g_dteMain, cbarCw, "&CodeSMART", "", True, 0)
            Else
                'We put the CodeSMART commands directly in the Code Window context menu
                cbxSub = cbarCw
            End If

            ' The helpers add their items in this order, and that sets the order in the context
            ' menu. The second argument is passed as Nothing to every helper here.
            oCbrExtendedFind.UISetup_AddToCodeWindowMenu(cbxSub, Nothing)
            oCbrBookmarks.UISetup_AddToCodeWindowMenu(cbxSub, Nothing)
            oCbrCodeFlow.UISetup_AddToCodeWindowMenu(cbxSub, Nothing)

            CmbUtils.AddButton(g_dteMain, g_addinMain, cbxSub, "SynchronizeInCodeExplorer", "&Synchronize in CodeSMART Code Explorer", "Synchronize the selection with the CodeSMART 'Code Explorer'", EResImage.eciCodeExplorer, "CodeSMART_D_5", True, MsoButtonStyle.msoButtonIconAndCaption, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.SelectInCodeExplorer), 0, False)
            CmbUtils.AddButton(g_dteMain, g_addinMain, cbxSub, "CodeExp_AddToWorkbenchCW", "&Add to Workbench", "Adds the current code element to Workbench", EResImage.eciWorkbench, "CodeSMART_D_15", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

            oCbrCodeBuilders.UISetup_AddToCodeWindowMenu(cbxSub, Nothing)

            ' Bound to "CodeFormatterCW", which reformats the current method or document without
            ' opening the wizard.
            CmbUtils.AddButton(g_dteMain, g_addinMain, cbxSub, "CodeFormatterCW", "&Reformat Code", "Reformats the current method or document", EResImage.eciCodeReformatter, "CodeSMART_D_6", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

            oCbrErrorHandling.UISetup_AddToCodeWindowMenu(cbxSub, Nothing)
            oCbrOutlining.UISetup_AddToCodeWindowMenu(cbxSub, Nothing)

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception while creating the code window commandbar buttons.", oExc)
        End Try

#End Region

    End Sub

    ''' <summary>
    ''' Lets the designer tools helper add its items to the designer's "Selection" context menu.
    ''' Errors are reported and do not stop the rest of UISetup.
    ''' </summary>
    Private Sub UISetup_CreateDesignerCommandbars()
        Try
            Dim cbars As CommandBars
            Dim cbarD As CommandBar

            cbars = g_dteMain.CommandBars
            cbarD = cbars.Item("Selection")

            oCbrDesignerTools.UISetup_AddToDesignerMenu(cbarD)

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception while creating the designer window commandbar buttons.", oExc)
        End Try
    End Sub

    ''' <summary>
    ''' Gets or creates the four add-in toolbars, fills each one that exists, then docks them and
    ''' makes them visible. Any exception skips the remaining steps and is reported, so later
    ''' toolbars may be left empty.
    ''' </summary>
    Private Sub UISetup_CreateToolbars(ByVal IsUISetupLoadingMode As Boolean)
        Try
            Dim cbGlobal As CommandBar
            Dim cbDesigner As CommandBar, cbManagers As CommandBar, cbCodeEditor As CommandBar
            Dim cbXX As CommandBar, cbXX2 As CommandBar

#Region "CodeSMART's global toolbar here"

            ' CreateItIfMissing is True, so each toolbar is created when absent, and
            ' GetToolbarCommandbar throws instead of returning Nothing when creation fails; the
            ' Nothing checks below guard the fill steps anyway.
            cbDesigner = GetToolbarCommandbar("Designer Edit Tools" & " - by " & "CodeSMART" & "", True)
            cbManagers = GetToolbarCommandbar("Managers and Review Tools" & " - by " & "CodeSMART" & "", True)
            cbCodeEditor = GetToolbarCommandbar("Code Edit Tools" & " - by " & "CodeSMART" & "", True)
            cbGlobal = GetToolbarCommandbar("Navigation and IDE Tools" & " - by " & "CodeSMART" & "", True)

            ' The navigation toolbar receives the explorers and the code-flow, find, outlining and
            ' close-window groups.
            If Not cbGlobal Is Nothing Then

                'Explorers
                CmbUtils.AddButton(g_dteMain, g_addinMain, cbGlobal, "CodeExplorer", "&Code Explorer", "Opens the 'Code Explorer' window", EResImage.eciCodeExplorer, "A_1", False, MsoButtonStyle.msoButtonIcon, "", 0, False)
                CmbUtils.AddButton(g_dteMain, g_addinMain, cbGlobal, "DesignerExplorer", "&Designer Explorer", "Opens the 'Designer Explorer' window", EResImage.eciDesignerExplorer, "A_13", False, MsoButtonStyle.msoButtonIcon, "", 0, False)

                'Commandbars 
                oCbrCodeFlow.UISetup_AddToToolbar(cbGlobal)
                oCbrExtendedFind.UISetup_AddToToolbar(cbGlobal)
                oCbrOutlining.UISetup_AddToToolbar(cbGlobal)
                oCbrCloseWindows.UISetup_AddToToolbar(cbGlobal)

            End If

            If Not cbCodeEditor Is Nothing Then

                'Builders
                oCbrCodeBuilders.UISetup_AddToToolbar(cbCodeEditor)
                oCbrAdvCodeBuilders.UISetup_AddToToolbar(cbCodeEditor)

                'CodeFormatters
                CmbUtils.AddButton(g_dteMain, g_addinMain, cbCodeEditor, "CodeFormatter", "Code Fo&rmatter...", "Opens the 'Code Formatter' wizard", EResImage.eciCodeReformatter, "B_10", True, MsoButtonStyle.msoButtonIcon, "", 0, False)

                'Procedure sort
                CmbUtils.AddButton(g_dteMain, g_addinMain, cbCodeEditor, "SortProcedures", "S&ort Procedures...", "Opens the 'Sort Procedures' wizard", EResImage.eciProcedureSorter, "B_11", False, MsoButtonStyle.msoButtonIcon, "", 0, False)

                'ErrorHandling
                oCbrErrorHandling.UISetup_AddToToolbar(cbCodeEditor)

                ' The XML comments helper and the commenting tools helper share one "Comment"
                ' popup instead of adding buttons straight to the toolbar.
                cbXX = CmbUtils.AddPopupMenu(g_dteMain, cbCodeEditor, "Comment", "B_9", False, 0)
                oCbrXMLComments.UISetup_AddToToolbar(cbXX)
                oCbrCommentingTools.UISetup_AddToToolbar(cbXX)

            End If

            If Not cbManagers Is Nothing Then

                ' The managers toolbar receives the managers and standards groups, plus a
                ' "Reviews" popup and a "Results" popup.
                oCbrManagers.UISetup_AddToToolbar(cbManagers)
                oCbrStandards.UISetup_AddToToolbar(cbManagers)

                ' The "Reviews" popup runs the analyzers; the "Results" popup below only shows
                ' their result panes, through the "…Pane" commands.
                cbXX2 = CmbUtils.AddPopupMenu(g_dteMain, cbManagers, "Reviews", "C_5", True, 0)
                CmbUtils.AddButton(g_dteMain, g_addinMain, cbXX2, "CodeAnalyzer", "&Code Analyzer...", "Performs Code Analysis", EResImage.eciCodeAnalyzer, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
                CmbUtils.AddButton(g_dteMain, g_addinMain, cbXX2, "DesignerAnalyzer", "&Designer Analyzer...", "Opens the Designer Analyzer", EResImage.eciDesignerAnalyzer, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
                CmbUtils.AddButton(g_dteMain, g_addinMain, cbXX2, "SpellingChecker", "&Spelling Checker...", "Checks Spelling at a Specified Scope", EResImage.eciSpellingChecker, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
                CmbUtils.AddButton(g_dteMain, g_addinMain, cbXX2, "ReviewStrings", "Strings &Review...", "Review Strings at a Specified Scope", EResImage.eciReviewStrings, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
                CmbUtils.AddButton(g_dteMain, g_addinMain, cbXX2, "CodeCommentingAnalyzer", "Co&de Commenting Analyzer...", "Code Commenting Analyzer", EResImage.eciCodeCommentingConformity, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
                CmbUtils.AddButton(g_dteMain, g_addinMain, cbXX2, "Statistics", "Stat&istics...", "Calculates Code Statistics", EResImage.eciCodeStatistics, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

                'Results panes
                cbXX2 = CmbUtils.AddPopupMenu(g_dteMain, cbManagers, "Results", "C_6", False, 0)
                CmbUtils.AddButton(g_dteMain, g_addinMain, cbXX2, "CodeAnalyzerPane", "&Code Analyzer Results", "Shows or sets the focus to the 'Code Analyzer' Pane", EResImage.eciCodeAnalyzer, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
                CmbUtils.AddButton(g_dteMain, g_addinMain, cbXX2, "DesignerAnalyzerPane", "&Designer Analyzer Results", "Shows or sets the focus to the 'Designer Analyzer' Pane", EResImage.eciDesignerAnalyzer, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
                CmbUtils.AddButton(g_dteMain, g_addinMain, cbXX2, "SpellingCheckerPane", "&Spelling Checker Results", "Shows or sets the focus to the 'Spelling Checker' Pane", EResImage.eciSpellingChecker, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
                CmbUtils.AddButton(g_dteMain, g_addinMain, cbXX2, "ReviewStringsPane", "Strings Re&view Results", "Shows or sets the focus to the 'Strings Review' Pane", EResImage.eciReviewStrings, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
                CmbUtils.AddButton(g_dteMain, g_addinMain, cbXX2, "CodeCommentingAnalyzerPane", "Co&de Commenting Analyzer Results", "Shows or sets the focus to the 'Code Commenting Analyzer' Pane", EResImage.eciCodeCommentingConformity, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

            End If

            If Not cbDesigner Is Nothing Then
                oCbrDesignerTools.UISetup_AddToToolbar(cbDesigner)
            End If

            ' Runs for all four toolbars, including a missing one, because FinishToolbarCreation
            ' returns early on Nothing.
            Me.FinishToolbarCreation(cbDesigner)
            Me.FinishToolbarCreation(cbManagers)
            Me.FinishToolbarCreation(cbCodeEditor)
            Me.FinishToolbarCreation(cbGlobal)

#End Region

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception while creating toolbars.", oExc)
        End Try
    End Sub

    ''' <summary>
    ''' Docks a toolbar at the top on row 3 and shows it. On Error Resume Next lets each property
    ''' assignment fail on its own, so, for example, a rejected RowIndex does not keep the toolbar
    ''' hidden.
    ''' </summary>
    Private Sub FinishToolbarCreation(ByVal toolbar As CommandBar)
        On Error Resume Next
        If toolbar Is Nothing Then Exit Sub

        With toolbar
            .Position = MsoBarPosition.msoBarTop
            .RowIndex = 3
            .Visible = True
        End With
    End Sub

    ''' <summary>
    ''' Looks up a command bar by exact name across all IDE command bars. With CreateItIfMissing
    ''' False the result may be Nothing. With True, a missing bar is created as a toolbar, and the
    ''' function throws if it still has none, so callers on that path never receive Nothing.
    ''' </summary>
    Private Function GetToolbarCommandbar(ByVal ToolbarName As String, Optional ByVal CreateItIfMissing As Boolean = True) As CommandBar
        Dim oCbX As CommandBar, oCbX2 As CommandBar

        oCbX = Nothing
        'Let's find the toobar
        For Each oCbX2 In g_dteMain.CommandBars
            If oCbX2.Name = ToolbarName Then
                oCbX = oCbX2
                Exit For
            End If
        Next

        ' Lookup-only callers such as SaveRestoreCSCommandbarsVisibility take this exit and must
        ' handle Nothing themselves.
        If Not CreateItIfMissing Then Return oCbX

        ' AddCommandBar gets no parent, so the new bar is created as a standalone toolbar rather
        ' than inside another command bar.
        If oCbX Is Nothing Then
            'So, we're missing this toolbar
            oCbX = g_dteMain.Commands.AddCommandBar(ToolbarName, vsCommandBarType.vsCommandBarTypeToolbar, Nothing, 1)
        End If

        ' An exception is thrown instead of returning Nothing, because the callers that ask for
        ' creation go on to add buttons to the returned bar.
        If oCbX Is Nothing Then
            'Requires a specific error handler, since we cannot recover
            Throw New Exception("Failed to initialize the CodeSMART's " & ToolbarName & " toolbar.")
        Else
            Return oCbX
        End If

    End Function

    ''' <summary>
    ''' Returns the command bar behind the add-in's top-level popup in the IDE menu bar, creating
    ''' the popup when absent. It throws when creation fails, so callers never receive Nothing.
    ''' </summary>
    Private Function GetMainCommandbar() As CommandBar
        Dim oCbsx As CommandBars
        Dim oCbMain As CommandBar, oCbMenuBar As CommandBar
        Dim oCbc As CommandBarControl
        oCbsx = g_dteMain.CommandBars
        oCbMenuBar = oCbsx.Item("MenuBar")
        oCbMain = Nothing

        'Let's find the main CodeSMART's menu
        For Each oCbc In oCbMenuBar.Controls
            If oCbc.Caption = "&CodeSMART" Then
                ' The menu-bar control is a CommandBarPopup; its CommandBar property is the bar
                ' that menu items are added to.
                oCbMain = CType(oCbc, CommandBarPopup).CommandBar
                Exit For
            End If
        Next

        ' A new menu is inserted at position Controls.Count - 3 of the menu bar. Example: with 12
        ' controls in the menu bar it goes in at position 9, which keeps it left of the last
        ' entries.
        If oCbMain Is Nothing Then
            'So, we're missing our own main menu
            oCbMain = g_dteMain.Commands.AddCommandBar("" & "&CodeSMART" & "", vsCommandBarType.vsCommandBarTypeMenu, oCbMenuBar, oCbMenuBar.Controls.Count - 3)
        End If

        If oCbMain Is Nothing Then
            'Requires a specific error handler, since we cannot recover
            Throw New Exception("Failed to initialize the CodeSMART main menu.")
        Else
            Return oCbMain
        End If

    End Function

    ''' <summary>
    ''' Derives the settings key for a toolbar: spaces are removed, then a trailing "-byCodeSMART"
    ''' is removed. Example: "Managers and Review Tools - by CodeSMART" gives
    ''' "ManagersandReviewTools". A name without that suffix keeps every character except its
    ''' spaces.
    ''' </summary>
    Private Function GetToolbarKeyName(ByVal cbx As CommandBar) As String
        Dim sKey As String = ""

        sKey = Replace(cbx.Name, " ", "")
        If Right(sKey, "-byCodeSMART".Length).Equals("-byCodeSMART") Then
            sKey = Left(sKey, sKey.Length - "-byCodeSMART".Length)
        End If

        Return sKey
    End Function

    ''' <summary>
    ''' Builds a sort key from a toolbar's saved Left and Top values. When neither was saved, the
    ''' plain key name is returned instead, so such toolbars sort by name.
    ''' </summary>
    Private Function MakeToolbarSortedListKey(ByVal cbX As CommandBar) As String
        Dim sLeft As String = ""
        Dim [sTop] As String = ""

        sLeft = g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", GetToolbarKeyName(cbX) & "Left", "")
        [sTop] = g_oAppSettings_HKCU.GetSetting("Settings\Toolbars", GetToolbarKeyName(cbX) & "Top", "")

        If sLeft.Length = 0 And [sTop].Length = 0 Then
            Return GetToolbarKeyName(cbX)
        End If

        ' Each value is zero-padded to five characters, so text order matches numeric order.
        ' Example: Left "12" and Top "49" give "00012_00049". A missing value becomes "00000", and
        ' a value longer than five characters keeps only its last five.
        sLeft = Right("00000" & Trim(sLeft), 5)
        [sTop] = Right("00000" & Trim([sTop]), 5)

        Return sLeft & "_" & [sTop]
    End Function

    ''' <summary>
    ''' Puts all four add-in toolbars at the top on row 3, at Left 0 and Top 49, and shows them.
    ''' </summary>
    Public Sub InitToolbarsPositionAndVisibility()
        On Error Resume Next
        Dim cbM As CommandBar, cbG As CommandBar, cbD As CommandBar, cbC As CommandBar
        Dim cbs As CommandBars

        ' With On Error Resume Next, a failing Item lookup leaves that variable as Nothing;
        ' InitToolbarPositionAndVisibility then skips it.
        cbs = g_dteMain.CommandBars
        cbG = cbs.Item("Navigation and IDE Tools" & " - by " & "CodeSMART" & "")
        cbC = cbs.Item("Code Edit Tools" & " - by " & "CodeSMART" & "")
        cbM = cbs.Item("Managers and Review Tools" & " - by " & "CodeSMART" & "")
        cbD = cbs.Item("Designer Edit Tools" & " - by " & "CodeSMART" & "")

        ' All four toolbars get Left 0, so the IDE decides how they end up placed next to each
        ' other on the shared row; the call order only decides which is placed first.
        InitToolbarPositionAndVisibility(cbD, 0)
        InitToolbarPositionAndVisibility(cbM, 0)
        InitToolbarPositionAndVisibility(cbC, 0)
        InitToolbarPositionAndVisibility(cbG, 0)

    End Sub

    ''' <summary>
    ''' Top 49 and RowIndex 3 are fixed values that both initialisation paths use. Left comes from
    ''' the caller, and every current call passes 0.
    ''' </summary>
    Private Sub InitToolbarPositionAndVisibility(ByVal cbX As CommandBar, ByVal iLeft As Integer)

        If cbX Is Nothing Then Exit Sub

        With cbX
            .Position = MsoBarPosition.msoBarTop
            .RowIndex = 3
            .Top = 49
            .Left = iLeft
            .Visible = True
        End With

    End Sub

#End Region

#Region "Code common to both the MainConnector and the Add-In Entry Points"

    ''' <summary>
    ''' Runs the spelling check for the active document. A Static flag blocks a second run while one
    ''' is still going; the background timers are stopped around the work and restarted in Finally.
    ''' </summary>
    Private Sub CheckSpelling_Click()
        Static bExecuting As Boolean

        ' Hiding the text-suggest popup has its own Try, so a failure there, including
        ' g_oTextSuggest being Nothing, never blocks the command. Every click handler below starts
        ' the same way.
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        ' bExecuting is Static, so it lasts between calls. A second click while the check runs,
        ' for example from a message loop pumped during the check, returns here at once.
        If bExecuting Then Exit Sub
        Try
            bExecuting = True

            'Requires a Project
            If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

            ' Timers are stopped only after the project check. An early Exit Sub still runs
            ' Finally, so Timers_StartIfNecessary and the flag reset happen on every path.
            Timers_FullStop(False, True, False)
            'Spell check the active document
            g_oSpChecker.DoSpelling()

        Catch oExc As SyvoRix.Utility.SyvoRixException
            ' The utility library's own exception type goes back to the caller through Throw,
            ' which keeps its stack trace. Any other exception is shown through
            ' Globals.Utils.ExceptionMessage and ends here. The other command handlers follow the same
            ' pattern.
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.cbeCheckSpelling_Click (System.Object, System.Boolean, System.Boolean)", oExc)

        Finally
            Timers_StartIfNecessary(False, True, False)
            bExecuting = False
        End Try
    End Sub

    ''' <summary>
    ''' Opens the statistics options and, if they are confirmed, runs the analysis with the last
    ''' scope the user chose. Re-entry is blocked in the same way as in CheckSpelling_Click.
    ''' </summary>
    Private Sub CodeStatistics_Click()
        Static bExecuting As Boolean

        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        If bExecuting Then Exit Sub
        Try
            bExecuting = True

            'Requires a Project
            If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub
            Dim oStats As AxCsStatsNet2K3.CStatistics
            ' A fresh statistics object is created for each click and released at the end, so
            ' nothing from an earlier run is kept here.
            oStats = New AxCsStatsNet2K3.CStatisticsClass
            oStats.Init(g_dteMain, 0, g_oAppSettings_HKCU)
            ' GetOption returns False when the user cancels the options, and then the analysis is
            ' skipped, with the timers still running.
            If oStats.GetOption Then
                Timers_FullStop(False, True, False)
                ' The scope is read from "LastStatisticsScope", with "2" used when it was never
                ' saved.
                oStats.DoAnalyze(g_oAppSettings_HKCU.GetSetting("CodeAutomation\Statistics", "LastStatisticsScope", "2"), False, False)
            End If
            oStats = Nothing

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.cbeCodeStatistics_Click (System.Object, System.Boolean, System.Boolean)", oExc)

        Finally
            Timers_StartIfNecessary(False, True, False)
            bExecuting = False
        End Try
    End Sub

    ''' <summary>
    ''' Opens the formatter wizard for the current solution. A project must be open and the solution
    ''' must contain a supported project. The database engine handed to the formatter depends on the
    ''' DontUsePrivDBEngine setting.
    ''' </summary>
    Private Sub CodeReformatter_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            Dim oFormatter As AxCsFormatterNet2K3.CFormatter
            Dim bFormatterUG As Boolean

            'Requires a Project
            If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub
            If Not Globals.Utils.IsSupportedProjectInSolution(g_dteMain, False) Then Exit Sub

            ' A status-bar helper shows a loading message while the formatter is created and
            ' initialised.
            Dim oSb As SolvaRen.CEnvStatusBar : oSb = New SolvaRen.CEnvStatusBarClass
            oSb.Init(g_dteMain, 0, "")
            oSb.SetText("Loading the Code Formatter...")

            oFormatter = New AxCsFormatterNet2K3.CFormatterClass

            ' DontUsePrivDBEngine defaults to 0, so the formatter normally gets g_oPrivDBEngine; a
            ' nonzero value switches it to g_oDBEngine. SortProcedures_Click and
            ' ReformatCode_CW_Click choose the engine the same way.
            bFormatterUG = Not g_oAppSettings_HKCU.GetSetting("Settings", "DontUsePrivDBEngine", 0)
            If bFormatterUG Then
                oFormatter.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam, g_oPrivDBEngine)
            Else
                oFormatter.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam, g_oDBEngine)
            End If
            ' Timers are stopped only after Init, right before the wizard runs; Finally restarts
            ' them on every path, including the early exits.
            Timers_FullStop(False, True, False)
            oFormatter.ReformatCode()
            oFormatter = Nothing

            oSb = Nothing

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.cbeCodeReformatter_Click (System.Object, System.Boolean, System.Boolean)", oExc)

        Finally
            Timers_StartIfNecessary(False, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the help system at its introduction page through a short-lived support object. The
    ''' help topic path is relative to the help file that InitHtmlHelp loads.
    ''' </summary>
    Private Sub OnlineDocumentation_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            Dim oSg As SolvaRen.CSuppGlobal

            oSg = New SolvaRen.CSuppGlobalClass
            oSg.InitHtmlHelp()
            oSg.htmlhelp.ShowTopic("htm/ChapterIntroducing.htm")

            oSg = Nothing

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.cbeOnlineDocumentation_Click (System.Object, System.Boolean, System.Boolean)", oExc)

        End Try
    End Sub

    ''' <summary>
    ''' Applies new auto-save settings: after Configure, the auto-save and auto-backup timers are
    ''' each stopped fully and then started again only if their settings call for it, so the new
    ''' settings take effect at once.
    ''' </summary>
    Private Sub AutoSaveBackup_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            g_oAutoSave.Configure()
            g_oAutoSave.FullStop()
            g_oAutoSave.StartIfNecessary()

            g_oAutoBackup.FullStop()
            g_oAutoBackup.StartIfNecessary()

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.cbeAutoSaveBackup_Click (System.Object, System.Boolean, System.Boolean)", oExc)

        End Try
    End Sub

    ''' <summary>
    ''' Starts the feedback sender from a short-lived object. No Case in HandleCommand in this class
    ''' calls this handler.
    ''' </summary>
    Private Sub Feedback_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            Dim oFdbk As AxCsTinyToolsNet2K3.CFeedback

            oFdbk = New AxCsTinyToolsNet2K3.CFeedbackClass
            oFdbk.SendFeedback()
            oFdbk = Nothing

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.cbeFeedback_Click (System.Object, System.Boolean, System.Boolean)", oExc)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the control panel. When the user confirms it with changes, each changed area is
    ''' reapplied right away: databases, update mode, find colours, Designer Explorer, auto-sync,
    ''' auto-text, brackets, text suggest, auto-backup and Code Explorer. Obsolete commands are then
    ''' shown or hidden again.
    ''' </summary>
    Private Sub ControlPanel_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            Dim cbXX As CommandBar

            g_dteMain.StatusBar.Text = "Loading the CodeSMART Control Panel..."

            ' The new instance goes into the WithEvents field, so its events reach the handlers at
            ' the end of this class while the dialog is open.
            oOptions = New SyvoRix.CodeSMART2008_2K3.Options.COptions

            oOptions.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
            ' Timers stay stopped while the dialog is open; Finally restarts them whether the user
            ' confirms, cancels or an error occurs.
            Timers_FullStop(False, True, False)

            'This is only important for App-Conector mode
            g_oAppSettings_HKCU.SaveSetting("Settings", "LastOutputPanePos", g_oAppSettings_HKLM.LastApiError)

            ' GetOptions returns True only when the options were accepted; a cancel skips all of
            ' the reapply steps below.
            If oOptions.GetOptions() Then

                If Not g_oFormPropertyTipsHook Is Nothing Then g_oFormPropertyTipsHook.SetData()
                ' When Code Library exists, the existing comment marks it as the special case: it
                ' refreshes its contents. Otherwise the database server refreshes its databases
                ' directly.
                If oOptions.DatabasesModified Then
                    'Code Library is special case
                    If Not (g_oCodeLibrary Is Nothing) Then
                        g_oCodeLibrary.RefreshContents()
                    Else
                        g_oDbServer.RefreshDatabases()
                    End If
                End If

                ' Each Changed flag limits a costly refresh to the cases where the user actually
                ' changed that area.
                If oOptions.UpdateModeChanged Then
                    g_oOfflineUpdate.StartIfNecessary()
                End If

                If oOptions.ColorExtFindChanged Then
                    RefreshColorSettingForExtendedFind()
                End If

                If oOptions.DesignerExplorerSettingsChanged Then
                    RefreshDesignerExplorer()
                End If

                If oOptions.AutoSyncChanged Then
                    AutosyncChanged()
                End If

                ' Auto-text keys and bracket options are reloaded on every accepted dialog, not
                ' only when they changed.
                g_oAutoText.LoadAutoTextKeys()
                g_oAutoBrackets.LoadOptions()
                ' Text suggest is shut down and initialised again, so that it picks up new
                ' settings and the current gDbCode database.
                If Not (g_oTextSuggest Is Nothing) Then
                    g_oTextSuggest.Shutdown()
                    g_oTextSuggest.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oCodeWindowHook)
                End If

                g_oAutoBackup.FullStop()
                g_oAutoBackup.StartIfNecessary()

                ' g_oSolExp is used here without a Nothing check, unlike the HandleCommand
                ' wrappers.
                g_oSolExp.Rebuild()


                ' The same four ShowHideObsoleteCommands calls as in Initialize, so options that
                ' make commands obsolete take effect without restarting.
                cbXX = GetMainCommandbar()

                oCbrDesignerTools.ShowHideObsoleteCommands(g_dteMain, g_addinMain, cbXX)
                oCbrWindowLayouts.ShowHideObsoleteCommands(g_dteMain, g_addinMain, cbXX)
                oCbrStandards.ShowHideObsoleteCommands(g_dteMain, g_addinMain, cbXX)
                oCbrErrorHandling.ShowHideObsoleteCommands(g_dteMain, g_addinMain, cbXX)
            End If


        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.cbeControlPanel_Click (System.Object, System.Boolean, System.Boolean)", oExc)

        Finally
            Timers_StartIfNecessary(False, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the procedure-sorting options for the current solution. It needs an open project and a
    ''' supported project, and it chooses the database engine in the same way as
    ''' CodeReformatter_Click.
    ''' </summary>
    Private Sub SortProcedures_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            Dim bFormatterUG As Boolean
            Dim oSort As SyvoRix.CodeSMART2008_2K3.Various.CSortProcedures

            'Requires a Project
            If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub
            If Not Globals.Utils.IsSupportedProjectInSolution(g_dteMain, False) Then Exit Sub
            ' The inner Finally restarts the timers whether sorting succeeds or fails; the outer
            ' Catch blocks then report or rethrow the error.
            Try
                Timers_FullStop(False, True, False)
                bFormatterUG = Not g_oAppSettings_HKCU.GetSetting("Settings", "DontUsePrivDBEngine", 0)
                If bFormatterUG Then
                    oSort = New SyvoRix.CodeSMART2008_2K3.Various.CSortProcedures(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam, g_oPrivDBEngine)
                Else
                    oSort = New SyvoRix.CodeSMART2008_2K3.Various.CSortProcedures(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam, g_oDBEngine)
                End If
                oSort.GetOptions()
                oSort = Nothing
            Catch oExc As Exception
                Throw oExc
            Finally
                Timers_StartIfNecessary(False, True, False)
            End Try

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.cbeSortProcedures_Click (System.Object, System.Boolean, System.Boolean)", oExc)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the Code Explorer window through the global g_oSolExp.
    ''' </summary>
    Private Sub CodeExplorer_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            g_oSolExp.Show()

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.cbeCodeExplorer_Click (System.Object, System.Boolean, System.Boolean)", oExc)

        End Try
    End Sub

    ''' <summary>
    ''' Shows the XML preview results, with the timers paused while that runs.
    ''' </summary>
    Private Sub PreviewXML_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            Timers_FullStop(False, True, False)
            g_oPreviewXML.ShowResults()

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.G2.Connector.AppCommandbars.MainCommandbar.PreviewXML_Click (System.Object, System.Boolean, System.Boolean)", oExc)

        Finally
            Timers_StartIfNecessary(False, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a designer analysis. A project must be open; timers are paused during the run.
    ''' </summary>
    Private Sub DesignerAnalyzer_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            'Requires a Project
            If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

            Timers_FullStop(False, True, False)
            g_oDesignerAnalyzer.DoAnalysis(False)

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.DesignerAnalyzer_Click (System.Object, System.Boolean, System.Boolean)", oExc)

        Finally
            Timers_StartIfNecessary(False, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as CodeAnalysis_Click: checks for an open project, pauses the timers and starts
    ''' the code analysis.
    ''' </summary>
    Private Sub CodeAnalyzer_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            'Requires a Project
            If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

            Timers_FullStop(False, True, False)
            g_oCodeAnalyzer.DoAnalysis(False)

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.CodeAnalyzer_Click (System.Object, System.Boolean, System.Boolean)", oExc)

        Finally
            Timers_StartIfNecessary(False, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the XML comment analysis through g_oXMLAnalyzer.Find. A Static flag blocks a second
    ''' start while one runs, and Finally clears it, so an exception cannot leave the command
    ''' blocked.
    ''' </summary>
    Private Sub XMLAnalyzer_Click()
        Static bXMLAnalyzerRunning As Boolean

        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        If bXMLAnalyzerRunning Then Exit Sub
        Try
            bXMLAnalyzerRunning = True

            Timers_FullStop(False, True, False)
            g_oXMLAnalyzer.Find()


        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.XMLAnalyzer_Click (System.Object, System.Boolean, System.Boolean)", oExc)

        Finally
            Timers_StartIfNecessary(False, True, False)
            bXMLAnalyzerRunning = False
        End Try
    End Sub

    ''' <summary>
    ''' Opens the Designer Explorer window when its global exists; when it is Nothing, the click
    ''' does nothing.
    ''' </summary>
    Private Sub ControlsTree_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            If Not g_oDesignerExplorer Is Nothing Then g_oDesignerExplorer.ShowWindow()

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.CbrDesignerTools.cbeControlsTree_m_Click", oExc)
        End Try

    End Sub

    ''' <summary>
    ''' Selects the element at the caret in Code Explorer; does nothing when g_oSolExp is Nothing.
    ''' </summary>
    Private Sub SelectInCodeExplorer_CW_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            If Not g_oSolExp Is Nothing Then g_oSolExp.SynchronizeView()

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.cbeSelectInCodeExplorer_CW_Click (System.Object, System.Boolean, System.Boolean)", oExc)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the string-constants review. Re-entry is blocked in the same way as in
    ''' XMLAnalyzer_Click.
    ''' </summary>
    Private Sub ReviewStrings_Click()
        Static bReviewStringsRunning As Boolean

        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        If bReviewStringsRunning Then Exit Sub
        Try

            bReviewStringsRunning = True

            Timers_FullStop(False, True, False)
            g_oRevStr.BrowseStringConsts()

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.ReviewStrings_Click (System.Object, System.Boolean, System.Boolean)", oExc)

        Finally
            Timers_StartIfNecessary(False, True, False)
            bReviewStringsRunning = False
        End Try
    End Sub

    ''' <summary>
    ''' Context-menu reformatting: calls ReformatCodeUnattended, which has no wizard. Unlike
    ''' CodeReformatter_Click it does not check for an open or supported project and does not pause
    ''' the timers.
    ''' </summary>
    Private Sub ReformatCode_CW_Click()

        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try


        Try
            Dim oFormatter As AxCsFormatterNet2K3.CFormatter
            Dim bFormatterUG As Boolean

            oFormatter = New AxCsFormatterNet2K3.CFormatterClass

            bFormatterUG = Not g_oAppSettings_HKCU.GetSetting("Settings", "DontUsePrivDBEngine", 0)

            If bFormatterUG Then
                oFormatter.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam, g_oPrivDBEngine)
            Else
                oFormatter.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oWorkspace, g_oDbServer.gDbTeam, g_oDBEngine)
            End If

            oFormatter.ReformatCodeUnattended()
            oFormatter = Nothing

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.cbeCodeReformatter_Click (System.Object, System.Boolean, System.Boolean)", oExc)

        End Try

    End Sub

    ''' <summary>
    ''' Shows the first Find and Replace results pane. AdjustSizeIfNull is then called on that
    ''' pane's window object; the pane handlers below all follow this pattern.
    ''' </summary>
    Private Sub cbePaneFindReplace1_Menu_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            g_oExtFind.ShowResults(1, False)
            g_oToolWindows.AdjustSizeIfNull(g_oExtFind.Window1)

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.ShowPane1_Click (System.Object, System.Boolean, System.Boolean)", oExc)

        End Try
    End Sub

    ''' <summary>
    ''' Same for the second Find and Replace pane, selected by index 2 and Window2.
    ''' </summary>
    Private Sub cbePaneFindReplace2_Menu_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            g_oExtFind.ShowResults(2, False)
            g_oToolWindows.AdjustSizeIfNull(g_oExtFind.Window2)

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.ShowPane2_Click (System.Object, System.Boolean, System.Boolean)", oExc)

        End Try
    End Sub

    ''' <summary>
    ''' Shows the find-references results pane.
    ''' </summary>
    Private Sub cbePaneFindRefs_Menu_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            g_oXRefs.ShowResults(False)
            g_oToolWindows.AdjustSizeIfNull(g_oXRefs.Window)

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in:SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.ShowCrossRefPane_Click (System.Object, System.Boolean, System.Boolean)", oExc)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the XML preview pane without pausing the timers, unlike PreviewXML_Click.
    ''' </summary>
    Private Sub cbePanePreviewXML_Menu_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try

            g_oPreviewXML.ShowResults()
            g_oToolWindows.AdjustSizeIfNull(g_oPreviewXML.Window)
        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw
        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.MainCommandbar.cbePanePreviewXML_Menu_Click", oExc)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the Designer Analyzer results pane; HandleCommand reaches this pane through
    ''' cbePaneDesignerAnalyzer_t_Click, which does the same.
    ''' </summary>
    Private Sub cbePaneDesignerAnalyzer_Menu_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            g_oDesignerAnalyzer.ShowResults(False)
            g_oToolWindows.AdjustSizeIfNull(g_oDesignerAnalyzer.Window)
        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw
        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.MainCommandbar.cbePaneDesignerAnalyzer_Menu_Click", oExc)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the Code Analyzer results pane, with the same body as cbePaneCodeAnalyzer_t_Click.
    ''' </summary>
    Private Sub cbePaneCodeAnalyzer_Menu_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            g_oCodeAnalyzer.ShowResults(False)
            g_oToolWindows.AdjustSizeIfNull(g_oCodeAnalyzer.Window)
        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw
        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.MainCommandbar.cbePaneCodeAnalyzer_Menu_Click", oExc)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the Code Commenting Analyzer results pane (g_oXMLAnalyzer).
    ''' </summary>
    Private Sub cbePaneXMLAnalyzer_Menu_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            g_oXMLAnalyzer.ShowResults(False)
            g_oToolWindows.AdjustSizeIfNull(g_oXMLAnalyzer.Window)
        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw
        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.MainCommandbar.cbePaneXMLAnalyzer_Menu_Click", oExc)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the Find Bookmarks results pane.
    ''' </summary>
    Private Sub cbePaneFindBookmarks_Menu_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            g_oBmk.ShowResults(False)
            g_oToolWindows.AdjustSizeIfNull(g_oBmk.Window)

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.cbeShowPane_m_Click", oExc)

        End Try
    End Sub

    ''' <summary>
    ''' Saves the docking state of the four add-in toolbars, matched by exact name among all IDE
    ''' command bars; any other command bar is ignored.
    ''' </summary>
    Public Sub SaveAllToolbarsPosition()
        Dim cbX As CommandBar
        For Each cbX In g_dteMain.CommandBars
            If cbX.Name = "Navigation and IDE Tools" & " - by " & "CodeSMART" & "" OrElse _
                cbX.Name = "Code Edit Tools" & " - by " & "CodeSMART" & "" OrElse _
                cbX.Name = "Managers and Review Tools" & " - by " & "CodeSMART" & "" OrElse _
                cbX.Name = "Designer Edit Tools" & " - by " & "CodeSMART" & "" Then
                SaveSingleToolbarPosition(cbX)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Stores Position, RowIndex, Left and Top under the toolbar's key name. Example: the code
    ''' editor toolbar writes "CodeEditToolsPos", "CodeEditToolsRI", "CodeEditToolsLeft" and
    ''' "CodeEditToolsTop". MakeToolbarSortedListKey reads the Left and Top values back.
    ''' </summary>
    Private Sub SaveSingleToolbarPosition(ByVal cbX As CommandBar)
        Dim sTbKey As String = ""

        sTbKey = GetToolbarKeyName(cbX)

        With cbX
            g_oAppSettings_HKCU.SaveSetting("Settings\Toolbars", sTbKey & "Pos", CInt(.Position))
            g_oAppSettings_HKCU.SaveSetting("Settings\Toolbars", sTbKey & "RI", .RowIndex)
            g_oAppSettings_HKCU.SaveSetting("Settings\Toolbars", sTbKey & "Left", .Left)
            g_oAppSettings_HKCU.SaveSetting("Settings\Toolbars", sTbKey & "Top", .Top)

            ' Width is stored only for a floating toolbar; for a docked one the earlier Width
            ' value stays as it was.
            If .Position = MsoBarPosition.msoBarFloating Then
                g_oAppSettings_HKCU.SaveSetting("Settings\Toolbars", sTbKey & "Width", .Width)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Shows the Spelling Checker results pane.
    ''' </summary>
    Private Sub cbePaneSpelling_Menu_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            g_oSpChecker.ShowResults(False)
            g_oToolWindows.AdjustSizeIfNull(g_oSpChecker.Window)

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.cbeShowSpellingResults_Click (System.Object, System.Boolean, System.Boolean)", oExc)

        End Try
    End Sub

    ''' <summary>
    ''' Shows the Strings Review results pane.
    ''' </summary>
    Private Sub cbePaneReviewStrings_Menu_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            g_oRevStr.ShowResults(False)
            g_oToolWindows.AdjustSizeIfNull(g_oRevStr.Window)

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.MainCommandbar.ShowReviewStringsResults_Click", oExc)

        End Try
    End Sub


    ''' <summary>
    ''' Target of the "CodeAnalyzer" command: needs an open project, pauses the timers and runs the
    ''' code analysis through g_oCodeAnalyzer.
    ''' </summary>
    Private Sub CodeAnalysis_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            'Requires a Project
            If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

            Timers_FullStop(False, True, False)
            g_oCodeAnalyzer.DoAnalysis(False)

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.CodeAnalysis_Click ()", oExc)

        Finally
            Timers_StartIfNecessary(False, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Target of "CodeAnalyzerPane": shows the Code Analyzer results and sizes the window.
    ''' </summary>
    Private Sub cbePaneCodeAnalyzer_t_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            g_oCodeAnalyzer.ShowResults(False)
            g_oToolWindows.AdjustSizeIfNull(g_oCodeAnalyzer.Window)

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.cbePaneCodeAnalyzer_t_Click ()", oExc)

        End Try
    End Sub

    ''' <summary>
    ''' Target of "DesignerAnalyzerPane": shows the Designer Analyzer results and sizes the window.
    ''' </summary>
    Private Sub cbePaneDesignerAnalyzer_t_Click()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            g_oDesignerAnalyzer.ShowResults(False)
            g_oToolWindows.AdjustSizeIfNull(g_oDesignerAnalyzer.Window)

        Catch oExc As SyvoRix.Utility.SyvoRixException
            Throw

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.MainCommandbar.cbePaneDesignerAnalyzer_t_Click ()", oExc)

        End Try
    End Sub

#End Region

#Region "Event Handlers for the Keyboard Hooks"

    ''' <summary>
    ''' Raised by the options dialog to open the Code Analyzer options; it is handled only while
    ''' oOptions points at the dialog's object.
    ''' </summary>
    Private Sub oOptions_ShowCAOprions() Handles oOptions.ShowCAOprions
        g_oCodeAnalyzer.ShowOptionDialog()
    End Sub

    ''' <summary>
    ''' Reassigns each listed command its shortcut from a freshly loaded KeyboardShortcuts instance.
    ''' The MsgBox is in Finally, so the "done" message appears even after an exception has been
    ''' reported and not every shortcut was assigned.
    ''' </summary>
    Private Sub oOptions_ResetCommandShortcuts() Handles oOptions.ResetCommandShortcuts
        Dim oKbs As KeyboardShortcuts

        Try
            oKbs = New KeyboardShortcuts(g_dteMain, g_addinMain, g_oAppSettings_HKCU)

            ' Shortcuts are loaded before any assignment, so each GetShortcutString call reads the
            ' loaded values.
            oKbs.LoadShortcuts()
            ' Each command name passed here has to match the short name used when the command was
            ' registered, or the shortcut is assigned to a different command name.
            oKbs.AssignShortcut("AddNewMethod", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.AddNewMethod))
            oKbs.AssignShortcut("AddNewProperty", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.AddNewProperty))
            oKbs.AssignShortcut("CodeExplorer", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CodeExplorer))
            oKbs.AssignShortcut("CodeLibraryExplorer", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CodeLibraryManager))
            oKbs.AssignShortcut("EncloseEachLineInDefaultTryCatch", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.EncloseEachLineInDefaultTryCatch))
            oKbs.AssignShortcut("EncloseEachLineInSpecificTryCatch", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.EncloseEachLineInSpecificTryCatch))
            oKbs.AssignShortcut("EncloseSelectionInDefaultTryCatch", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.EncloseSelectionInDefaultTryCatch))
            oKbs.AssignShortcut("EncloseSelectionInSpecificTryCatch", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.EncloseSelectionInSpecificTryCatch))
            oKbs.AssignShortcut("FindAndReplace", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.FindAndReplace))
            oKbs.AssignShortcut("FindLocally", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.FindLocally))
            oKbs.AssignShortcut("SynchronizeInCodeExplorer", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.SelectInCodeExplorer))

            ' The ten copy and ten paste buffer commands, numbered 0 to 9, each get their own
            ' shortcut from a matching enum member.
            oKbs.AssignShortcut("CopyBuffer0", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer0))
            oKbs.AssignShortcut("CopyBuffer1", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer1))
            oKbs.AssignShortcut("CopyBuffer2", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer2))
            oKbs.AssignShortcut("CopyBuffer3", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer3))
            oKbs.AssignShortcut("CopyBuffer4", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer4))
            oKbs.AssignShortcut("CopyBuffer5", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer5))
            oKbs.AssignShortcut("CopyBuffer6", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer6))
            oKbs.AssignShortcut("CopyBuffer7", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer7))
            oKbs.AssignShortcut("CopyBuffer8", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer8))
            oKbs.AssignShortcut("CopyBuffer9", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer9))
            oKbs.AssignShortcut("PasteBuffer0", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer0))
            oKbs.AssignShortcut("PasteBuffer1", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer1))
            oKbs.AssignShortcut("PasteBuffer2", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer2))
            oKbs.AssignShortcut("PasteBuffer3", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer3))
            oKbs.AssignShortcut("PasteBuffer4", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer4))
            oKbs.AssignShortcut("PasteBuffer5", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer5))
            oKbs.AssignShortcut("PasteBuffer6", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer6))
            oKbs.AssignShortcut("PasteBuffer7", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer7))
            oKbs.AssignShortcut("PasteBuffer8", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer8))
            oKbs.AssignShortcut("PasteBuffer9", oKbs.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer9))

        Catch oExc As Exception
            Globals.Utils.ExceptionMessage("Exception while re-setting the CodeSMART command shortcuts.", oExc)
        Finally
            oKbs = Nothing
            ' Also shown after a failure, right after the exception message, because it sits in
            ' Finally.
            MsgBox("Resetting the CodeSMART command shortcuts - done.", MsgBoxStyle.Information, "CodeSMART")
        End Try
    End Sub

#End Region
End Class
End Namespace
