' Registers the add-in's search, difference and clipboard commands with the IDE, places buttons
' for them on menus, a toolbar and code-window menus, and runs the right action when a command
' name comes back. The setup routines call CmbUtils with the shared globals g_dteMain and
' g_addinMain. The buttons refer to commands by name strings that also appear in
' UISetup_AddCommands and in each class's HandleCommand. Each action handler first hides the
' g_oTextSuggest window, ignoring any error from that step, then calls a global subsystem object
' such as g_oExtFind, g_oXRefs, g_oBmk or g_oDbServer. A SyvoRixException from that call is
' rethrown, while any other exception is reported through Utils.ExceptionMessage and goes no
' further.
#Region "Imports directives"

Imports System
Imports Extensibility
Imports EnvDTE
Imports SyvoRix.Utility.Forms
Imports SyvoRix.Utility.Types
Imports SyvoRix.Utility.WinAPI
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SolvaRen
Imports Microsoft.Office.Core

#End Region

#Region "Command Bars - Debug Menu"

Namespace AppCommandbars

''' <summary>
''' Builds the command-bar entries for the find, references, bookmarks and differences features and
''' dispatches their commands; its only instance state is the two busy flags that block re-entry
''' into local find and find/replace.
''' </summary>
Friend Class CbrExtendedFind

#Region "Setup routines"

    ''' <summary>
    ''' Adds four icon-and-caption buttons to the given menu. Only FindAndReplace and FindLocally
    ''' ask g_oKeybShortcuts for a shortcut string; the other two pass an empty string. The command
    ''' name in the fifth argument is what ties each button to its registered command and to a case
    ''' in HandleCommand.
    ''' </summary>
    Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)

        CmbUtils.AddButton(g_dteMain, g_addinMain, _
                   ParentCommandbar, "FindAndReplace", _
                   "Extended &Find and Replace...", _
                   "Opens the 'Extended Find and Replace' dialog box", _
                   Globals.EResImage.eciExtendedFind, _
                   "AXCS080", True, MsoButtonStyle.msoButtonIconAndCaption, _
                   g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.FindAndReplace), 0, False)

        CmbUtils.AddButton(g_dteMain, g_addinMain, _
                            ParentCommandbar, "FindLocally", _
                            "Find Selection &Locally", _
                            "Find the currently selected text in the active document (unattended)", _
                            Globals.EResImage.eciFindLocally, _
                            "AXCS081", False, MsoButtonStyle.msoButtonIconAndCaption, _
                            g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.FindLocally), 0, False)

        CmbUtils.AddButton(g_dteMain, g_addinMain, _
                    ParentCommandbar, "FindReferences", _
                    "Find &References in Code...", _
                    "Finds the current code element's references in code", _
                    Globals.EResImage.eciFindMemberRefs, _
                    "AXCS085", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)


        CmbUtils.AddButton(g_dteMain, g_addinMain, _
                                ParentCommandbar, "ShowDifferences", _
                                "&Show Differences...", _
                                "Opens the 'Show Differences' window", _
                                Globals.EResImage.eciShowDifferences, _
                                "AXCS090", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

    End Sub

    ''' <summary>
    ''' Registers commands by name so that the buttons added by the other setup routines have
    ''' commands to point at. Several commands share an image with a related one, for example
    ''' FindAndReplace1 and FindReplace1Pane both use eciExtendedFind1.
    ''' </summary>
    Public Sub UISetup_AddCommands()
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "FindAndReplace", "Extended &Find and Replace...", "Opens the 'Extended Find and Replace' dialog box", Globals.EResImage.eciExtendedFind, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.FindAndReplace))
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "FindLocally", "Locally &Find", "Find the currently selected text in the active component code (unattended)", Globals.EResImage.eciFindLocally, g_oKeybShortcuts.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.FindLocally))
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "FindReferences", "Find &References in Code...", "Finds the current code element's references in code", Globals.EResImage.eciFindMemberRefs, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "FindReferencesCW", "&Find References in Code", "Find current code element references in code", Globals.EResImage.eciFindMemberRefs, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "ShowDifferences", "&Show Differences...", "Opens the 'Show Differences' window", Globals.EResImage.eciShowDifferences, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "FindReplace1Pane", "Find and Replace Results &1", "Shows or sets the focus to the Extended Find and Replace Pane 1", Globals.EResImage.eciExtendedFind1, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "FindReplace2Pane", "Find and Replace Results &2", "Shows or sets the focus to the Extended Find and Replace Pane 2", Globals.EResImage.eciExtendedFind2, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "FindReferencesPane", "Find &References Results", "Shows or sets the focus to the Find References results window", Globals.EResImage.eciFindMemberRefs, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "FindBookmarksPane", "Find &Bookmarks Results", "Shows or sets the focus to the Find Bookmarks results window", Globals.EResImage.eciFindBookmarks, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "ShowDifferences", "&Show Differences...", "Opens the 'Show Differences' window", Globals.EResImage.eciShowDifferences, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "FindAndReplace1", "&New Find and Replace...", "Opens the 'Extended Find and Replace' dialog box", Globals.EResImage.eciExtendedFind1, "")
        CmbUtils.AddCommand(g_dteMain, g_addinMain, "FindAndReplace2", "&New Find and Replace...", "Opens the 'Extended Find and Replace' dialog box", Globals.EResImage.eciExtendedFind2, "")
    End Sub

    ''' <summary>
    ''' Toolbar buttons use the icon-only style, so their captions are not shown on the bar itself.
    ''' The four results-pane buttons go into a "Results" popup rather than onto the toolbar, and
    ''' inside that popup they show both icon and caption.
    ''' </summary>
    Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)

        CmbUtils.AddButton(g_dteMain, g_addinMain, _
                               ParentCommandbar, "FindAndReplace", _
                               "Perform a &Find and Replace...", _
                               "Opens the 'Extended Find and Replace' dialog box", _
                               Globals.EResImage.eciExtendedFind, _
                               "A_3", True, MsoButtonStyle.msoButtonIcon, "", 0, False)

        CmbUtils.AddButton(g_dteMain, g_addinMain, _
                           ParentCommandbar, "FindLocally", _
                           "Perform a &Local Find", _
                           "Find the currently selected text in the active document code (unattended)", _
                           Globals.EResImage.eciFindLocally, _
                           "A_15", False, MsoButtonStyle.msoButtonIcon, "", 0, False)

        CmbUtils.AddButton(g_dteMain, g_addinMain, _
            ParentCommandbar, "FindReferences", _
            "Find &References in Code...", _
            "Finds the current code element's references in code", _
            Globals.EResImage.eciFindMemberRefs, _
            "A_4", False, MsoButtonStyle.msoButtonIcon, "", 0, False)

        CmbUtils.AddButton(g_dteMain, g_addinMain, _
               ParentCommandbar, "FindBookmarks", _
               "Find &Bookmarks and Task List tokens...", _
               "Find bookmarks and Task List tokens in code at a specified scope", _
               Globals.EResImage.eciFindBookmarks, _
               "A_14", False, MsoButtonStyle.msoButtonIcon, "", 0, False)

        ' The popup is created on ParentCommandbar, and the CommandBar it returns becomes the
        ' parent for the pane buttons that follow.
        Dim cbpResultsMW As CommandBar = CmbUtils.AddPopupMenu( _
            g_dteMain, ParentCommandbar, "Results", "A_6", _
            False, 0)

        CmbUtils.AddButton(g_dteMain, g_addinMain, _
                                cbpResultsMW, "FindReplace1Pane", _
                                "Find and Replace Results &1", _
                                "Shows or sets the focus to the Extended Find and Replace Pane 1", _
                                Globals.EResImage.eciExtendedFind1, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

        CmbUtils.AddButton(g_dteMain, g_addinMain, _
                            cbpResultsMW, "FindReplace2Pane", _
                            "Find and Replace Results &2", _
                            "Shows or sets the focus to the Extended Find and Replace Pane 2", _
                            Globals.EResImage.eciExtendedFind2, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

        CmbUtils.AddButton(g_dteMain, g_addinMain, _
                            cbpResultsMW, "FindReferencesPane", _
                            "Find &References Results", _
                            "Shows or sets the focus to the Find References results window", _
                            Globals.EResImage.eciFindMemberRefs, "", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

        CmbUtils.AddButton(g_dteMain, g_addinMain, _
                            cbpResultsMW, "FindBookmarksPane", _
                            "Find &Bookmarks Results", _
                            "Shows or sets the focus to the Find Bookmarks results window", _
                            Globals.EResImage.eciFindBookmarks, "", False, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
    End Sub

    Public Sub SetToolbarButtonsVisibility()
        Dim oAppSettings As CAppSettings

        oAppSettings = g_oAppSettings_HKCU

        oAppSettings = Nothing
    End Sub

    ''' <summary>
    ''' Maps a command name to its handler and reports whether the name was one of this class's
    ''' commands. Names are compared against the literal strings below. For example
    ''' "FindReferencesCW" runs FindTypeRefsCW and returns True, while
    ''' "ViewMultipleCopyAndPasteBuffers" matches no case and returns False with nothing run,
    ''' leaving that name for another class.
    ''' </summary>
    Public Function HandleCommand( _
            ByVal CmdName As String _
        ) As Boolean

        ' The result starts as True so that each matching case only has to call its handler, and
        ' only Case Else has to set it to False.
        HandleCommand = True
        Select Case CmdName
            Case "FindAndReplace" : PerformFindReplace()
            Case "FindLocally" : PerformFindLocally()
            Case "FindReplace1Pane" : ShowPane1()
            Case "FindReplace2Pane" : ShowPane2()
            Case "FindReferences" : FindTypeRefs()
            Case "FindReferencesCW" : FindTypeRefsCW()
            Case "FindReferencesPane" : ShowCrossRefPane()
            Case "ShowDifferences" : Differences()
            Case Else : HandleCommand = False
        End Select
    End Function

    ''' <summary>
    ''' Shows results pane 1 of g_oExtFind. AdjustSizeIfNull then runs on the Window1 object after
    ''' ShowResults has been called.
    ''' </summary>
    Private Sub ShowPane1()
        ' The empty Catch swallows any error from hiding the suggestion window, so a failure there
        ' never stops the pane from being shown.
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            g_oExtFind.ShowResults(1, False)
            g_oToolWindows.AdjustSizeIfNull(g_oExtFind.Window1)
        Catch oEx As SyvoRix.Utility.SyvoRixException
            Throw
        Catch ex As Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                        "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrExtendedFind.ShowPane1", _
                                        ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as ShowPane1 but for pane 2: ShowResults gets 2, and the resize applies to
    ''' Window2.
    ''' </summary>
    Private Sub ShowPane2()

        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            g_oExtFind.ShowResults(2, False)
            g_oToolWindows.AdjustSizeIfNull(g_oExtFind.Window2)
        Catch oEx As SyvoRix.Utility.SyvoRixException
            Throw
        Catch ex As Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                        "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrExtendedFind.ShowPane2", _
                                        ex)
        End Try
    End Sub

    ''' <summary>
    ''' True while PerformFindLocally is running its search. A second call that arrives in that time
    ''' returns without doing anything.
    ''' </summary>
    Private m_FindLocallyIP As Boolean

    Private Sub PerformFindLocally()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        ' The guard is checked only after the suggestion window has been hidden, so a call that is
        ' turned away still hides it.
        If m_FindLocallyIP Then Exit Sub
        Try
            m_FindLocallyIP = True

            ' Leaving the method here still runs the Finally block, so the busy flag is cleared
            ' even when no project is open.
            If Not Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

            g_oExtFind.FindLocally()

        Catch oEx As SyvoRix.Utility.SyvoRixException
            Throw
        Catch ex As Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                        "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrExtendedFind.PerformFindLocally", _
                                        ex)
        Finally
            ' Clearing the flag in Finally means a thrown or rethrown exception can never leave
            ' local find blocked for later calls.
            m_FindLocallyIP = False
        End Try
    End Sub

    ''' <summary>
    ''' Busy flag for PerformFindReplace. It works the same way as m_FindLocallyIP: it is set inside
    ''' the Try, checked before it, and cleared in Finally.
    ''' </summary>
    Private m_FindReplaceIP As Boolean

    ''' <summary>
    ''' Opens the find-and-replace dialog, but only when Utils.IsProjectOpen reports an open
    ''' project. A second call made while one is still in progress returns at once.
    ''' </summary>
    Private Sub PerformFindReplace()

        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        If m_FindReplaceIP Then Return
        Try
            m_FindReplaceIP = True

            If Not Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

            g_oExtFind.ShowFindDialog()

        Catch oEx As SyvoRix.Utility.SyvoRixException
            Throw
        Catch ex As Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                        "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrExtendedFind.PerformFindReplace", _
                                        ex)
        Finally
            m_FindReplaceIP = False
        End Try
    End Sub

    ''' <summary>
    ''' Passes False to g_oXRefs.BrowseRefs. FindTypeRefsCW, the handler for the code-window variant
    ''' of this command, passes True instead.
    ''' </summary>
    Private Sub FindTypeRefs()

        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            g_oXRefs.BrowseRefs(False)

        Catch oEx As SyvoRix.Utility.SyvoRixException
            Throw
        Catch ex As Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                        "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrExtendedFind.FindTypeRefs", _
                                        ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handler for FindReferencesCW, the command added to the code-window menus by
    ''' UISetup_AddToCodeWindowMenu. It differs from FindTypeRefs only in passing True.
    ''' </summary>
    Private Sub FindTypeRefsCW()

        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try

            g_oXRefs.BrowseRefs(True)

        Catch oEx As SyvoRix.Utility.SyvoRixException
            Throw
        Catch ex As Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                        "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrExtendedFind.FindTypeRefsCW", _
                                        ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the cross-reference results through g_oXRefs.ShowResults, then passes g_oXRefs.Window
    ''' to AdjustSizeIfNull.
    ''' </summary>
    Private Sub ShowCrossRefPane()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            g_oXRefs.ShowResults(False)
            g_oToolWindows.AdjustSizeIfNull(g_oXRefs.Window)


        Catch oEx As SyvoRix.Utility.SyvoRixException
            Throw
        Catch ex As Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in:" & _
                                        "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrExtendedFind.ShowCrossRefPane", _
                                        ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs a bookmark search through g_oBmk.FindBookmarks, using the same hide-then-call pattern
    ''' and the same exception handling as the other handlers.
    ''' </summary>
    Private Sub m_cbeFindBookmarks_Toolbar()

        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            g_oBmk.FindBookmarks()

        Catch oEx As SyvoRix.Utility.SyvoRixException
            Throw
        Catch ex As Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                    "SyvoRix.CodeSMART2008_2K3.Connector.CbrExtendedFind.m_cbeFindBookmarks_Toolbar", _
                                    ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the bookmark results and then runs AdjustSizeIfNull on g_oBmk.Window, in the same
    ''' order as the other pane handlers.
    ''' </summary>
    Private Sub m_cbeShowBookmarksPane_Toolbar()

        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            g_oBmk.ShowResults(False)
            g_oToolWindows.AdjustSizeIfNull(g_oBmk.Window)

        Catch oEx As SyvoRix.Utility.SyvoRixException
            Throw
        Catch ex As Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                            "SyvoRix.CodeSMART2008_2K3.Connector.CbrExtendedFind.m_cbeShowBookmarksPane_Toolbar", _
                                            ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the same FindReferencesCW button to both command bars. Either bar may be Nothing,
    ''' because the private overload skips a missing bar.
    ''' </summary>
    Public Sub UISetup_AddToCodeWindowMenu(ByVal CodeWindowCommandbar As CommandBar, ByVal PopupCommandbar As CommandBar)
        UISetup_AddToCodeWindowMenu(CodeWindowCommandbar)
        UISetup_AddToCodeWindowMenu(PopupCommandbar)

    End Sub
    ''' <summary>
    ''' Overload resolution picks this one-argument version for each call above. The Nothing check
    ''' lets the public overload pass bars that are missing without raising an error.
    ''' </summary>
    Private Sub UISetup_AddToCodeWindowMenu(ByVal ParentCommandbar As CommandBar)

        If ParentCommandbar Is Nothing Then Exit Sub

        CmbUtils.AddButton(g_dteMain, g_addinMain, _
                 ParentCommandbar, "FindReferencesCW", _
                 "&Find References in Code", _
                 "Find current code element references in code", _
                 Globals.EResImage.eciFindMemberRefs, _
                 "CodeSMART_D_11", True, MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)

    End Sub

    Public Sub SetEditCommandButtonsVisibility()
        Dim oAppSettings As CAppSettings

        oAppSettings = g_oAppSettings_HKCU

        oAppSettings = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' Builds a new Differences object on every call and stores it in the global g_oDifferences,
    ''' replacing any earlier instance, before calling Init. The object is given the DTE and the
    ''' current-user settings.
    ''' </summary>
    Private Sub Differences()
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            ' Init is called only after the global has been assigned, so the global already holds
            ' the new object when Init runs.
            g_oDifferences = New Various.SubsystemDifferences.Differences(g_dteMain, g_oAppSettings_HKCU)
            g_oDifferences.Init()

        Catch oEx As SyvoRix.Utility.SyvoRixException
            Throw
        Catch ex As Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                            "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrExtendedFind.Differences", _
                                            ex)
        End Try
    End Sub
End Class

''' <summary>
''' Handles the single command for the multiple copy-and-paste buffers. It uses the same
''' hide-then-call pattern and the same exception handling as CbrExtendedFind.
''' </summary>
Friend Class CbrExtendedClipboard

#Region "Setup routines"

    Public Sub AddToMenubar(ByVal cbp_menu_Main As CommandBarPopup)

    End Sub

    Public Sub RemoveFromMenubar()
        Exit Sub
        On Error Resume Next
        cbbShowMCPB_m.Delete()

    End Sub

    ''' <summary>
    ''' Returns True and shows the buffers only for "ViewMultipleCopyAndPasteBuffers". For any other
    ''' name it returns False, so the caller can offer the name to another handler.
    ''' </summary>
    Public Function HandleCommand(ByVal CmdName As String) As Boolean

        HandleCommand = True

        Select Case CmdName
            Case "ViewMultipleCopyAndPasteBuffers" : cbeShowMCPB_Click()
            Case Else : HandleCommand = False
        End Select
    End Function

#End Region

#Region "Multiple copy & paste buffers"

    Private WithEvents cbeShowMCPB_m As CommandBarEvents
    Private cbbShowMCPB_m As CommandBarButton

    ''' <summary>
    ''' Creates a new CDialogs object on each call. It is initialised and shown only when
    ''' g_oDbServer.InsureDbOpened(False) returns True. Otherwise the method ends quietly, with no
    ''' message from this code.
    ''' </summary>
    Private Sub cbeShowMCPB_Click()

        Dim oDialogs As AxCsDialogsNet2K3.CDialogs

        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try
            oDialogs = New AxCsDialogsNet2K3.CDialogs

            If g_oDbServer.InsureDbOpened(False) Then
                ' Init receives g_oDbServer.gDbCode, and that is read only after InsureDbOpened
                ' has succeeded.
                oDialogs.Init(g_dteMain, g_oAppSettings_HKCU, g_oDbServer.gDbCode)
                oDialogs.ShowMCPBuffers()
            End If

            ' Dropping the local reference here happens only on the success path. If an exception
            ' is thrown, the reference is released when the method exits.
            oDialogs = Nothing

        Catch oEx As SyvoRix.Utility.SyvoRixException
            Throw
        Catch ex As Exception
            Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                            "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrExtendedClipboard.cbeShowMCPB_Click (System.Object, System.Boolean, System.Boolean)", _
                                            ex)
        End Try
    End Sub

#End Region

End Class

End Namespace

#End Region
