' Registers the extended find, find-references and results-pane commands with the add-in host and
' places buttons for them on a given menu bar, on a toolbar with a Results popup, and on
' code-window context menus. It also routes clicks back to the find, cross-reference and
' subsystem-differences objects held in GlobalTypes. UISetup_AddCommands creates the named
' commands, and the UISetup_AddTo* methods place buttons that refer to those same names. A command
' name therefore has to match across registration, placement and the Select Case in HandleCommand.
' HandleCommand maps a name to a private worker that calls one global subsystem object. Every
' worker rethrows SyvoRixException unchanged and reports any other exception through
' Utils.ExceptionMessage rather than letting it escape.
#Region " References "

Imports SyvoRix.CodeSMART2008_2K5.SpChecker
Imports SyvoRix.CodeSMART2008_2K5.ExtFind
Imports SyvoRix.CodeSMART2008_2K5.Utility
Imports SyvoRix.CodeSMART2008_2K5.FindRefs
Imports SyvoRix.CodeSMART2008_2K5.MarkerServer
Imports SyvoRix.CodeSMART2008_2K5.SolExplorer
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Various.SubsystemDifferences

Imports System
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualStudio.CommandBars

#End Region

Namespace AppCommandbars

    '******************************************************************

    Class CbrExtendedFind

#Region " Commandbar Creations "

        ''' <summary>
        ''' Places three icon-and-caption buttons on the given bar, each bound by name to a command
        ''' from UISetup_AddCommands. The first two show shortcut text looked up from
        ''' g_oKeybShortcuts with the same CommandsWithShortcuts entries used when those commands
        ''' are registered, so button text and registration draw on one source. FindReferences
        ''' passes an empty shortcut string.
        ''' </summary>
        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)

            ' These constants are used only as button captions; the ampersand marks the access-key
            ' letter of each menu item.
            Const sCaptionFind As String = "Extended &Find and Replace..."
            Const sCaptionFindLocally As String = "Find Selection &Locally"
            Const sCaptionCodeCrossref As String = "Find &References in Code..."

            ' Add the Extended Find and Replace command
            CmbUtils.AddButton( _
            GlobalTypes.g_dteMain, _
            GlobalTypes.g_addinMain, _
            ParentCommandbar, _
            "FindAndReplace", _
            sCaptionFind, _
            "Opens the 'Extended Find and Replace' dialog box", _
            EResImage.eciExtendedFind, _
            "AXCS080", _
            True, _
            MsoButtonStyle.msoButtonIconAndCaption, _
            GlobalTypes.g_oKeybShortcuts.GetShortcutString( _
                KeyboardShortcuts.CommandsWithShortcuts.m_eExtFind), _
            0, _
            False, _
            Nothing)

            ' Add the Find Locally command
            CmbUtils.AddButton( _
            GlobalTypes.g_dteMain, _
            GlobalTypes.g_addinMain, _
            ParentCommandbar, _
            "FindLocally", _
            sCaptionFindLocally, _
            "Find the currently selected text in the active document (unattended)", _
            EResImage.eciExtendedFindLocally, _
            "AXCS081", _
            False, _
            MsoButtonStyle.msoButtonIconAndCaption, _
            GlobalTypes.g_oKeybShortcuts.GetShortcutString( _
                KeyboardShortcuts.CommandsWithShortcuts.m_eFindLoc), _
            0, _
            False, _
            Nothing)

            ' Add the Find Code Crossreference command
            CmbUtils.AddButton(GlobalTypes.g_dteMain, _
            GlobalTypes.g_addinMain, _
            ParentCommandbar, _
            "FindReferences", _
            sCaptionCodeCrossref, _
            "Finds the current code element's references in code", _
            EResImage.eciFindTypeRefs, _
            "AXCS085", _
            False, _
            MsoButtonStyle.msoButtonIconAndCaption, _
            "", _
            0, _
            False, _
            Nothing)

        End Sub

        ''' <summary>
        ''' Registers the named commands with the add-in host, each with a caption, tooltip, image
        ''' and shortcut text. The UISetup_AddTo* methods bind buttons to these same names, and
        ''' HandleCommand dispatches on them. Renaming a command here means changing it in those
        ''' places too.
        ''' </summary>
        Public Sub UISetup_AddCommands()

            ' ----------------------------------------
            ' Main Commands
            '-----------------------------------------

            CmbUtils.AddCommand( _
                GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
                "FindAndReplace", "Extended &Find and Replace...", _
                "Opens the 'Extended Find and Replace' dialog box", _
                EResImage.eciExtendedFind, _
                GlobalTypes.g_oKeybShortcuts.GetShortcutString( _
                    KeyboardShortcuts.CommandsWithShortcuts.m_eExtFind))

            ' Uses the m_eFindLoc shortcut entry, the same one the FindLocally menu button reads
            ' its shortcut text from.
            CmbUtils.AddCommand( _
                GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
                "FindLocally", "Local &Find", _
                "Find the currently selected text in the active component code (unattended)", _
                EResImage.eciExtendedFindLocally, _
                GlobalTypes.g_oKeybShortcuts.GetShortcutString( _
                    KeyboardShortcuts.CommandsWithShortcuts.m_eFindLoc))

            CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
                "FindReferences", "Find &References in Code...", _
                "Finds the current code element's references in code", _
                EResImage.eciFindTypeRefs, _
                "")

            ' This is the code-window counterpart of FindReferences, with the same image.
            ' HandleCommand sends it to BrowseRefs(True) instead of BrowseRefs(False), and
            ' UISetup_AddToCodeWindowMenu places its button.
            CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
                "FindReferencesCW", "&Find References in Code", _
                "Find current code element references in code", _
                EResImage.eciFindTypeRefs, _
                "")

            ' ----------------------------------------
            ' Results Window (tool windows)
            '-----------------------------------------

            ' We need 2 commands, one for window 1 and another for window 2
            CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
                "FindReplace1Pane", "Find and Replace Results &1", _
                "Shows or sets the focus to the Extended Find and Replace Pane 1", _
                EResImage.eciExtendedFind1, _
                "")

            ' Pane 2 gets its own name and image, eciExtendedFind2. HandleCommand turns the two
            ' pane names into the numbers 1 and 2 passed to ExtFind.ShowResults.
            CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
                "FindReplace2Pane", "Find and Replace Results &2", _
                "Shows or sets the focus to the Extended Find and Replace Pane 2", _
                EResImage.eciExtendedFind2, _
                "")

            CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
                "FindReferencesPane", "Find &References Results", _
                "Shows or sets the focus to the Find References results window", _
                EResImage.eciFindTypeRefs, _
                "")

            CmbUtils.AddCommand(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
                "FindBookmarksPane", "Find &Bookmarks Results", _
                "Shows or sets the focus to the Find Bookmarks results window", _
                EResImage.eciFindBookmarks, _
                "")

            ' ----------------------------------------
            ' Results Window Navigation (dropdown commands - no UISetup_AddToMenu is responsible of the button placement)
            '-----------------------------------------

            ' Used for navigating the Pane1's results history
            CmbUtils.AddCommand( _
            GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
            "FindAndReplace1", "&New Find and Replace...", _
            "Opens the 'Extended Find and Replace' dialog box", _
            EResImage.eciExtendedFind1, _
            "")

            ' Used for navigating the Pane2's results history
            CmbUtils.AddCommand( _
            GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
            "FindAndReplace2", "&New Find and Replace...", _
            "Opens the 'Extended Find and Replace' dialog box", _
            EResImage.eciExtendedFind2, _
            "")

        End Sub

        ''' <summary>
        ''' Builds the toolbar form of the same commands as icon-only buttons (msoButtonIcon) with
        ''' no shortcut text. It then creates a Results popup with AddPopupMenu and fills the
        ''' returned CommandBar with icon-and-caption buttons for the results panes.
        ''' </summary>
        Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)

            ' Add the Extended Find and Replace
            CmbUtils.AddButton( _
            GlobalTypes.g_dteMain, _
            GlobalTypes.g_addinMain, _
            ParentCommandbar, _
            "FindAndReplace", _
            "Perform a &Find and Replace...", _
            "Opens the 'Extended Find and Replace' dialog box", _
            EResImage.eciExtendedFind, _
            "A_3", _
            True, _
            MsoButtonStyle.msoButtonIcon, _
            "", _
            0, _
            False, _
            Nothing)

            CmbUtils.AddButton( _
            GlobalTypes.g_dteMain, _
            GlobalTypes.g_addinMain, _
            ParentCommandbar, _
            "FindLocally", _
            "Perform a &Local Find", _
            "Find the currently selected text in the active document code (unattended)", _
            EResImage.eciExtendedFindLocally, _
            "A_15", _
            False, _
            MsoButtonStyle.msoButtonIcon, _
            "", _
            0, _
            False, _
            Nothing)

            ' Shares the command name FindReferences with the menu button, so both reach
            ' FindTypeRefs through HandleCommand.
            CmbUtils.AddButton(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
                        ParentCommandbar, _
            "FindReferences", _
            "Find &References in Code...", _
            "Finds the current code element's references in code", _
            EResImage.eciFindTypeRefs, _
            "A_4", _
            False, _
            MsoButtonStyle.msoButtonIcon, _
            "", _
            0, _
            False, _
            Nothing)

            ' Add the Bookmarks command
            CmbUtils.AddButton( _
            GlobalTypes.g_dteMain, _
            GlobalTypes.g_addinMain, _
            ParentCommandbar, _
            "FindBookmarks", _
            "Find &Bookmarks and Task List tokens...", _
            "Find bookmarks and Task List tokens in code at a specified scope", _
            EResImage.eciFindBookmarks, _
            "A_14", _
            False, _
            MsoButtonStyle.msoButtonIcon, _
            "", _
            0, _
            False, _
            Nothing)

            ' Create the Results popupmenu
            Dim ResPopupCommandbar As CommandBar = CmbUtils.AddPopupMenu( _
                GlobalTypes.g_dteMain, _
                ParentCommandbar, "Results", "A_6", _
                False, 0)

            ' Add the Pane1 command
            CmbUtils.AddButton(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
                            ResPopupCommandbar, _
                        "FindReplace1Pane", _
                        "Find and Replace Results &1", _
                        "Shows or sets the focus to the Extended Find and Replace Pane 1", _
                        EResImage.eciExtendedFind1, _
                        "", _
                        False, _
                        MsoButtonStyle.msoButtonIconAndCaption, _
                        "", _
                        0, _
                        False, _
                        Nothing)

            ' Add the Pane2 command
            CmbUtils.AddButton(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
                            ResPopupCommandbar, _
                        "FindReplace2Pane", _
                        "Find and Replace Results &2", _
                        "Shows or sets the focus to the Extended Find and Replace Pane 2", _
                        EResImage.eciExtendedFind2, _
                        "", _
                        False, _
                        MsoButtonStyle.msoButtonIconAndCaption, _
                        "", _
                        0, _
                        False, _
                        Nothing)

            ' Add the Cross Reference command
            CmbUtils.AddButton(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
                        ResPopupCommandbar, _
                "FindReferencesPane", _
                "Find &References Results", _
                "Shows or sets the focus to the Find References results window", _
                EResImage.eciFindTypeRefs, _
                "", _
                True, _
                MsoButtonStyle.msoButtonIconAndCaption, _
                "", _
                0, _
                False, _
                Nothing)

            ' Add the Bookmarks command
            CmbUtils.AddButton(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
                        ResPopupCommandbar, _
                "FindBookmarksPane", _
                "Find &Bookmarks Results", _
                "Shows or sets the focus to the Find Bookmarks results window", _
                EResImage.eciFindBookmarks, _
                "", _
                False, _
                MsoButtonStyle.msoButtonIconAndCaption, _
                "", _
                0, _
                False, _
                Nothing)

        End Sub

#End Region

#Region " Commandbar State "

        Public Sub SetToolbarButtonsVisibility()

            Dim oAppSettings As CyvaTor.CAppSettings
            oAppSettings = GlobalTypes.g_oAppSettings_HKCU
            oAppSettings = Nothing
        End Sub

#End Region

#Region " Commandbar Clicks "

        ''' <summary>
        ''' Dispatches a command name to its worker. Returns True when the name is one of the listed
        ''' cases and False otherwise, which tells the caller the command was not handled here.
        ''' </summary>
        Public Function HandleCommand(ByVal CmdName As String) As Boolean

            ' Starts True so each matched branch needs no assignment; only Case Else clears it.
            ' The workers swallow exceptions other than SyvoRixException, so a matched name still
            ' returns True when its work failed and was reported.
            Dim nodeExists As Boolean = True

            Select Case CmdName

                Case "FindAndReplace" ' Extended find and replace
                    PerformFindReplace()

                Case "FindLocally"
                    'CR 03079, If a previous attended Find Locally is still open, ignore the latest request.
                    PerformFindLocally()

                ' Both pane commands go to the single g_oExtFind object and differ only in the
                ' pane number they pass.
                Case "FindReplace1Pane"  ' Toggle the Find and Replace 1 pane
                    ShowPane1()

                Case "FindReplace2Pane"  ' Toggle the Find and Replace 2 pane
                    ShowPane2()

                Case "FindReferences"    ' Browse the code code element references
                    FindTypeRefs()

                Case "FindReferencesCW"  ' Browse the code code element references in CW
                    FindTypeRefsCW()

                Case "FindReferencesPane"    ' Toggle the Find MDR pane
                    ShowCrossRefPane()

                Case "ShowDifferences"    ' Show the Subsystem Differences UI
                    Differences()

                ' Any name not listed above lands here, including FindAndReplace1 and
                ' FindAndReplace2 registered above, and the method returns False.
                Case Else   ' No match found
                    nodeExists = False

            End Select

            Return nodeExists

        End Function

#End Region

#Region " Find and Replace "

        ''' <summary>
        ''' Shows results pane 1 first and then passes that pane's Window1 to AdjustSizeIfNull, so
        ''' the size check runs after the pane has been shown.
        ''' </summary>
        Private Sub ShowPane1()
            ' Catch order matters here. SyvoRixException derives from Exception, so it must come
            ' first or the general clause would take it. It is rethrown with a bare Throw, which
            ' keeps its stack trace, while any other exception is shown through ExceptionMessage
            ' and then swallowed.
            Try
                GlobalTypes.g_oExtFind.ShowResults(1, False)
                GlobalTypes.g_oToolWindows.AdjustSizeIfNull(GlobalTypes.g_oExtFind.Window1)
            Catch exc As Utility.SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrExtendedFind.ShowPane1", _
                    ex)
            End Try
        End Sub

        ''' <summary>
        ''' Mirrors ShowPane1 for pane 2. The number passed to ShowResults and the window passed to
        ''' AdjustSizeIfNull, Window2, must stay paired.
        ''' </summary>
        Private Sub ShowPane2()
            Try
                GlobalTypes.g_oExtFind.ShowResults(2, False)
                GlobalTypes.g_oToolWindows.AdjustSizeIfNull(GlobalTypes.g_oExtFind.Window2)
            Catch exc As Utility.SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrExtendedFind.ShowPane2", _
                    ex)
            End Try
        End Sub


        'CR 03079, If a previous attended Find Locally is still open, ignore the latest request.
        Dim m_bFindLocalStarted As Boolean

        ' Perform the quick find only if there is a project open
        Private Sub PerformFindLocally()
            ' A second Find Locally request arriving while one is still in progress returns here
            ' at once and leaves the flag untouched.
            If m_bFindLocalStarted Then Exit Sub
            Try
                ' The flag is set inside the Try so the Finally clears it on every way out: the
                ' no-project Exit Sub, a normal return, a rethrown SyvoRixException or a reported
                ' exception. Otherwise one failure would block every later Find Locally.
                m_bFindLocalStarted = True
                ' With no project open the search is skipped; an Exit Sub inside Try still runs
                ' Finally, so the flag returns to False.
                If Not Globals.Utils.IsProjectOpen(GlobalTypes.g_dteMain, False) Then Exit Sub

                GlobalTypes.g_oExtFind.FindLocally()
            Catch exc As Utility.SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrExtendedFind.PerformFindLocally", _
                    ex)
            Finally
                m_bFindLocalStarted = False
            End Try
        End Sub


        'CR 03079, If a previous attended Find and Replace is still open,  ignore the latest request.

        Dim m_bFindReplaceStarted As Boolean

        ' Perform the find and replace only if there is a project open
        Private Sub PerformFindReplace()

            ' Uses the same re-entry guard as PerformFindLocally but with its own flag. A running
            ' Find and Replace therefore does not block a Find Locally, and the reverse also
            ' holds.
            If m_bFindReplaceStarted Then Exit Sub
            Try

                m_bFindReplaceStarted = True
                If Not Globals.Utils.IsProjectOpen(GlobalTypes.g_dteMain, False) Then Exit Sub

                ' The flag stays True until this call returns. A FindAndReplace command that
                ' arrives during it is dropped at the guard above.
                GlobalTypes.g_oExtFind.ShowFindDialog()

            Catch exc As Utility.SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrExtendedFind.PerformFindReplace", _
                    ex)

            Finally
                m_bFindReplaceStarted = False
            End Try

        End Sub

        ''' <summary>
        ''' Both reference commands call the same BrowseRefs. The Boolean is False here and True in
        ''' FindTypeRefsCW, which is the only difference between the two workers.
        ''' </summary>
        Private Sub FindTypeRefs()
            Try
                GlobalTypes.g_oXRefs.BrowseRefs(False)
            Catch exc As Utility.SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrExtendedFind.FindTypeRefs", _
                    ex)
            End Try
        End Sub

        Private Sub FindTypeRefsCW()
            Try
                GlobalTypes.g_oXRefs.BrowseRefs(True)
            Catch exc As Utility.SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrExtendedFind.FindTypeRefsCW", _
                    ex)
            End Try
        End Sub

#End Region

#Region " Cross Reference "

        ' Show the MDR window
        Private Sub ShowCrossRefPane()

            Try

                ' Follows the same show-then-AdjustSizeIfNull order as the find panes, here for
                ' the single cross-reference window g_oXRefs.Window.
                GlobalTypes.g_oXRefs.ShowResults(False)
                GlobalTypes.g_oToolWindows.AdjustSizeIfNull(GlobalTypes.g_oXRefs.Window)

            Catch ex As Utility.SyvoRixException
                Throw

            Catch ex As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in:" & _
                    "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrExtendedFind.ShowCrossRefPane", _
                    ex)
            End Try

        End Sub

#End Region

        '---Bookmarks-------------------------------------------------------------------------


        Private Sub m_cbeFindBookmarks_Toolbar()

            Try

                ' Starts a bookmark search through the global g_oBmk object, with the same
                ' rethrow-or-report exception handling as the find workers.
                GlobalTypes.g_oBmk.FindBookmarks()

            Catch exc As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K5.Connector.CbrExtendedFind.m_cbeFindBookmarks_Toolbar", _
                    ex)
            End Try

        End Sub

        Private Sub m_cbeShowBookmarksPane_Toolbar()

            Try

                ' Shows the bookmark results window first, then passes g_oBmk.Window to
                ' AdjustSizeIfNull, matching the other pane methods.
                GlobalTypes.g_oBmk.ShowResults(False)
                GlobalTypes.g_oToolWindows.AdjustSizeIfNull(GlobalTypes.g_oBmk.Window)

            Catch ex As Utility.SyvoRixException
                Throw

            Catch ex As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K5.Connector.CbrExtendedFind.m_cbeShowBookmarksPane_Toolbar", _
                    ex)

            End Try

        End Sub

        ''' <summary>
        ''' Adds the code-window reference button to both bars by calling the single-bar overload
        ''' twice. Either argument may be Nothing, because that overload returns early for it.
        ''' </summary>
        Public Sub UISetup_AddToCodeWindowMenu(ByVal CodeWindowCommandbar As CommandBar, _
            ByVal PopupCommandbar As CommandBar)

            UISetup_AddToCodeWindowMenu(CodeWindowCommandbar)
            UISetup_AddToCodeWindowMenu(PopupCommandbar)

        End Sub

        ''' <summary>
        ''' Being Friend, this single-bar overload can be called directly only from within the same
        ''' assembly. Outside callers use the two-bar Public overload. The Nothing check turns a
        ''' missing context menu into a no-op.
        ''' </summary>
        Friend Sub UISetup_AddToCodeWindowMenu(ByVal ParentCommandbar As CommandBar)

            If ParentCommandbar Is Nothing Then Exit Sub

            ' Binds the button to FindReferencesCW, which HandleCommand sends to BrowseRefs(True).
            CmbUtils.AddButton(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
                            ParentCommandbar, _
                        "FindReferencesCW", _
                        "&Find References in Code", _
                        "Find current code element references in code", _
                        EResImage.eciFindTypeRefs, _
                        "CodeSMART_D_11", _
                        True, _
                        MsoButtonStyle.msoButtonIconAndCaption, _
                        "", _
                        0, _
                        False, _
                        Nothing)

        End Sub

        Public Sub SetEditCommandButtonsVisibility()

            Dim oAppSettings As CyvaTor.CAppSettings
            oAppSettings = GlobalTypes.g_oAppSettings_HKCU
            oAppSettings = Nothing
        End Sub

        ''' <summary>
        ''' Each ShowDifferences command builds a new Differences object from the DTE and the HKCU
        ''' settings, stores it in GlobalTypes.g_oDifferences in place of any earlier one, and only
        ''' then calls Init on it.
        ''' </summary>
        Private Sub Differences()
            Try
                ' If the constructor throws, the assignment never happens and the global keeps its
                ' previous object. The exception is then rethrown or reported like in the other
                ' workers.
                GlobalTypes.g_oDifferences = New Differences(GlobalTypes.g_dteMain, GlobalTypes.g_oAppSettings_HKCU)
                GlobalTypes.g_oDifferences.Init()
            Catch exc As Utility.SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage( _
                    "Exception caught by the generic procedure handler in: " & _
                    "SyvoRix.CodeSMART2008_2K5.Connector.AppCommandbars.CbrExtendedFind.Differences", _
                    ex)
            End Try
        End Sub
        '-----------------------------------------------------------------------------

    End Class

End Namespace
