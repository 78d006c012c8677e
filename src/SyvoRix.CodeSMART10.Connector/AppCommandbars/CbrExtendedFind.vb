' Registers the extended find-and-replace, find-selection, find-references and results-pane
' commands with the IDE, places buttons for them on menus, toolbars and code-window bars, and
' turns incoming command names into actions. The setup methods pass the same name strings to
' CommandbarGlobals.AddCommand and AddButton, and HandleCommand selects on those strings, so a
' renamed command must change in all three places. Each action delegates to a shared global object
' (g_oExtFind, g_oXRefs, g_oBmk or g_oDifferences) inside the same handler shape: SyvoRixException
' propagates, and any other exception goes to ExceptionMessage. Two Boolean fields stop the two
' find operations from re-entering themselves.
Imports EnvDTE
Imports Microsoft.VisualStudio.CommandBars

Imports DraraRen
Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Utility

Namespace AppCommandbars

    ''' <summary>
    ''' Holds no data of its own apart from the two reentrancy flags; all work is forwarded to
    ''' globals imported from SyvoRix.CodeSMART10.Globals.
    ''' </summary>
    Class CbrExtendedFind
#Region "UI Settings"

        'Add buttons to a popup menu
        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)
            ' The single image variable is reassigned before each AddButton call, so each button
            ' takes the icon number set just above it; the integer literals convert to EResImage.
            Dim image As EResImage = 13
            ' Only this first button passes True for the Boolean argument; the four that follow
            ' pass False.
            Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "FindAndReplace", "Extended &Find and Replace...", "Open the 'Extended Find and Replace' dialog box", image, True, MsoButtonStyle.msoButtonIconAndCaption)

            image = 16
            ' FindLocally and FindLocally2 differ only in the icon and in the pane number that
            ' HandleCommand later passes (1 or 2).
            Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "FindLocally", "Find Selection (Current Document, Green)", "Find selected text in the current document (unattended), green highlight", image, False, MsoButtonStyle.msoButtonIconAndCaption)
            image = 17
            Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "FindLocally2", "Find Selection (Current Document, Yellow)", "Find selected text in the current document (unattended), yellow highlight", image, False, MsoButtonStyle.msoButtonIconAndCaption)
            image = 18
            Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "FindLocallySol", "Find Selection (Entire Solution, Last Color)", "Find selected text in the entire solution (unattended), last used highlight", image, False, MsoButtonStyle.msoButtonIconAndCaption)
            image = 60
            ' Icon 60 is shared by FindReferences and the code-window FindReferencesCW button.
            Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "FindReferences", "Find &References in Code...", "Find the current code element's references in code", image, False, MsoButtonStyle.msoButtonIconAndCaption)
        End Sub

        'Add the main window command
        Public Sub UISetup_AddCommands()
            ' Arguments are command name, caption, tooltip, icon number and key-binding text; the
            ' icon numbers match those used for the same names in the AddButton calls.
            Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                "FindAndReplace", "Extended &Find and Replace...", "Open the 'Extended Find and Replace' dialog box", 13, "Ctrl+Shift+F")

            ' Of all the commands registered here, only FindAndReplace, FindLocally and
            ' FindLocally2 pass a key-binding string with content.
            Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                "FindLocally", "Find Selection (Current Document, Green)", "Find selected text in the current document (unattended), green highlight", 16, "Ctrl+Shift+G")
            Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                "FindLocally2", "Find Selection (Current Document, Yellow)", "Find selected text in the current document (unattended)", 17, "Ctrl+Shift+Y")
            Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                "FindLocallySol", "Find Selection (Entire Solution)", "Find selected text in the entire solution (unattended)", 18, "")
            Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                "FindReferences", "Find &References in Code...", "Finds the current code element's references in code", 60, "")
            ' Registered separately from FindReferences so that the code-window button can
            ' dispatch to BrowseRefs(True) rather than BrowseRefs(False).
            Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                "FindReferencesCW", "&Find References in Code", "Find current code element references in code", 60, "")

            ' Icons 14 and 15 mark pane 1 and pane 2 and are reused by FindAndReplace1 and
            ' FindAndReplace2 below.
            Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                "FindReplace1Pane", "Find and Replace Results &1", "Show or set the focus to the Extended Find and Replace Pane 1", 14, "")
            Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                "FindReplace2Pane", "Find and Replace Results &2", "Show or set the focus to the Extended Find and Replace Pane 2", 15, "")
            Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                "FindReferencesPane", "Find &References Results", "Show or set the focus to the Find References results window", 0, "")
            Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                "FindBookmarksPane", "Find &Bookmarks Results", "Show or set the focus to the Find Bookmarks results window", 0, "")

            Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                "FindAndReplace1", "&New Find and Replace (pane 1)...", "Open the 'Extended Find and Replace' dialog box", 14, "")
            Globals.CommandbarGlobals.AddCommand(g_dteMain, g_addinMain, _
                "FindAndReplace2", "&New Find and Replace (pane 2)...", "Open the 'Extended Find and Replace' dialog box", 15, "")
        End Sub

        'Add to the Toolbar
        Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)
            'NOTE: these buttons are used to get free buttons

            Dim image As EResImage = 13
            'Replace
            Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "FindAndReplace", "Extended &Find and Replace...", "Open the 'Extended Find and Replace' dialog box", image, True, MsoButtonStyle.msoButtonIcon)

            '----
            image = 16
            ' Find locally
            Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "FindLocally", "Find Selection (Current Document, Green)", "Find the selected text in the current document (unattended), green highlight", image, False, MsoButtonStyle.msoButtonIcon)
            ' The toolbar uses msoButtonIcon, so only the icon shows; the menu version of the same
            ' buttons shows both icon and caption.
            image = 17
            ' Find locally yellow
            Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "FindLocally2", "Find Selection (Current Document, Yellow)", "Find the selected text in the current document (unattended), yellow highlight", image, False, MsoButtonStyle.msoButtonIcon)
            image = 18
            ' Find locally sol
            Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "FindLocallySol", "Find Selection (Entire Solution, Last Color)", "Find the selected text in the entire solution (unattended), last used highlight", image, False, MsoButtonStyle.msoButtonIcon)

            image = 60
            Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "FindReferences", "Find &References in Code...", "Find the current code element's references in code", image, False, MsoButtonStyle.msoButtonIcon)

            ' The results-pane buttons go into this new "Results" popup instead of straight onto
            ' the toolbar, which is why the calls below pass cbResults as the parent.
            Dim cbResults As CommandBar = Globals.CommandbarGlobals.AddPopupMenu(g_dteMain, ParentCommandbar, "Results", False, 0)

            ' Inside the popup the style returns to icon plus caption so the pane entries can be
            ' told apart.
            image = 14
            Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbResults, "FindReplace1Pane", "Find and Replace Results &1", "Shows or sets the focus to the Extended Find and Replace Pane 1", image, False, MsoButtonStyle.msoButtonIconAndCaption)
            image = 15
            Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbResults, "FindReplace2Pane", "Find and Replace Results &2", "Shows or sets the focus to the Extended Find and Replace Pane 2", image, False, MsoButtonStyle.msoButtonIconAndCaption)
            ' Both FindReferencesPane and FindBookmarksPane keep icon 0, set once here.
            image = 0
            Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbResults, "FindReferencesPane", "Find &References Results", "Shows or sets the focus to the Find References results window", image, True, MsoButtonStyle.msoButtonIconAndCaption)
            Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, cbResults, "FindBookmarksPane", "Find &Bookmarks Results", "Shows or sets the focus to the Find Bookmarks results window", image, False, MsoButtonStyle.msoButtonIconAndCaption)

        End Sub

        ''' <summary>
        ''' Returns True when CmdName matched a case here and its action was invoked, even if that
        ''' action then caught and reported its own exception; False lets the caller know the name
        ''' was not handled.
        ''' </summary>
        Public Function HandleCommand(ByVal CmdName As String) As Boolean

            ' When LastApiError on the HKLM settings is zero, a warning is shown and the method
            ' returns False before any command is dispatched.
            If g_oAppSettings_HKLM.LastApiError = 0 Then
                Call New DraraRen.CSuppGlobalClass().ShowWarning("")
                Return False
            End If

            ' Set before the Select so that every matched case returns True without assigning it;
            ' only Case Else resets it.
            HandleCommand = True

            Select Case CmdName
                ' Replace
                Case "FindAndReplace" : Me.PerformFindReplace()

                    ' Find Locally
                Case "FindLocally" : Me.PerformFindLocally(False)
                ' Example: "FindLocally2" gives entireSol False and paneNo 2, searching the
                ' current document into pane 2; "FindLocally" leaves paneNo at its default of 1.
                Case "FindLocally2" : Me.PerformFindLocally(False, 2)
                ' Named arguments: "FindLocallySol" searches the whole solution with paneNo
                ' defaulting to 1, while "FindLocallySol2" sends results to pane 2.
                Case "FindLocallySol" : Me.PerformFindLocally(entireSol:=True)
                Case "FindLocallySol2" : Me.PerformFindLocally(entireSol:=True, paneNo:=2)
                Case "FindReplace1Pane" : Me.ShowPane1()
                Case "FindReplace2Pane" : Me.ShowPane2()
                Case "FindReferences" : Me.FindTypeRefs()
                Case "FindReferencesCW" : Me.FindTypeRefsCW()

                Case "FindReferencesPane" : Me.ShowCrossRefPane()
                ' Builds a fresh Differences object on each call.
                Case "ShowDifferences" : Me.Differences()

                ' Any name without a case, including FindBookmarksPane, FindAndReplace1 and
                ' FindAndReplace2 registered above, ends up here.
                Case Else : HandleCommand = False
            End Select

        End Function

#End Region

#Region "'Find Locally' handling (Find and Replace expanded)"

        Private Sub ShowPane1()
            Try
                ' The second argument is False in each ShowResults call in this class.
                g_oExtFind.ShowResults(1, False)

                ' The size adjustment uses the window of the same pane that was just shown;
                ' ShowPane2 follows the same order with Window2.
                g_oToolWindows.AdjustSizeIfNull(g_oExtFind.Window1)


            Catch oEx As SyvoRixException
                ' SyvoRixException passes up unchanged; any other exception is reported here and
                ' not rethrown.
                Throw
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrExtendedFind.ShowPane1", ex)
            End Try
        End Sub

        Private Sub ShowPane2()
            Try
                g_oExtFind.ShowResults(2, False)
                g_oToolWindows.AdjustSizeIfNull(g_oExtFind.Window2)
            Catch oEx As SyvoRixException
                Throw
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrExtendedFind.ShowPane2", ex)
            End Try
        End Sub

        ''' <summary>
        ''' True only while PerformFindLocally is running; it lets a second call made during that
        ''' time return at once.
        ''' </summary>
        Private m_bFindLocalStarted As Boolean
        ''' <summary>
        ''' entireSol selects the current document or the whole solution, and paneNo selects the
        ''' results pane; both pass straight through to g_oExtFind.FindLocally.
        ''' </summary>
        Private Sub PerformFindLocally(ByVal entireSol As Boolean, Optional ByVal paneNo As Short = 1)
            'PROCEDURE level control to avoid reentrancy problems

            If m_bFindLocalStarted Then Return
            Try

                m_bFindLocalStarted = True

                ' Exit Sub inside the Try still runs the Finally block, so the flag is cleared
                ' even when no project is open.
                If Not IsProjectOpen(g_dteMain, False) Then Exit Sub

                ' Errors other than SyvoRixException are reported below and the flag is still
                ' cleared in Finally.
                g_oExtFind.FindLocally(entireSol, paneNo)

            Catch oEx As SyvoRixException
                ' A bare Throw keeps the original stack trace, and the Finally block still resets
                ' the flag before the exception leaves this method.
                Throw
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrExtendedFind.PerformFindLocally", ex)
            Finally

                'PROCEDURE level control to avoid reentrancy problems

                m_bFindLocalStarted = False
            End Try
        End Sub

        ''' <summary>
        ''' Plays the same role as m_bFindLocalStarted, but for PerformFindReplace.
        ''' </summary>
        Private m_bFindReplaceStarted As Boolean
        Private Sub PerformFindReplace()
            'PROCEDURE level control to avoid reentrancy problems

            If m_bFindReplaceStarted Then Return
            Try

                ' Only writes a trace message; execution goes on to the project check and the
                ' ShowFindDialog call.
                If g_oExtFind Is Nothing Then
                    Trace.Write("CS10: goe is null")
                End If

                ' A separate flag from m_bFindLocalStarted, so find-replace and find-locally do not block
                ' each other.
                m_bFindReplaceStarted = True

                ' With no open project the dialog is not shown, and the Finally block clears the
                ' flag.
                If Not IsProjectOpen(g_dteMain, False) Then Exit Sub

                g_oExtFind.ShowFindDialog()

            Catch oEx As SyvoRixException
                Throw
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrExtendedFind.PerformFindReplace", ex)
            Finally

                'PROCEDURE level control to avoid reentrancy problems

                m_bFindReplaceStarted = False
            End Try
        End Sub
#End Region

#Region "Find References"

        ''' <summary>
        ''' FindTypeRefs and FindTypeRefsCW differ only in the Boolean passed to BrowseRefs: False
        ''' for the general command and True for the code-window command.
        ''' </summary>
        Private Sub FindTypeRefs()
            Try
                g_oXRefs.BrowseRefs(False)
            Catch oEx As SyvoRixException
                Throw
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrExtendedFind.FindTypeRefs", ex)
            End Try
        End Sub

        Private Sub FindTypeRefsCW()
            Try
                g_oXRefs.BrowseRefs(True)
            Catch oEx As SyvoRixException
                Throw
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrExtendedFind.FindTypeRefsCW", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Follows the same order as ShowPane1: the results window is shown first, then its window
        ''' is passed to AdjustSizeIfNull.
        ''' </summary>
        Private Sub ShowCrossRefPane()
            Try
                g_oXRefs.ShowResults(False)

                g_oToolWindows.AdjustSizeIfNull(g_oXRefs.Window)

            Catch oEx As SyvoRixException
                Throw
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in:" & _
                    "SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrExtendedFind.ShowCrossRefPane", ex)
            End Try
        End Sub

#End Region

#Region "Find Bookmarks (not used)"

        ''' <summary>
        ''' Forwards to the bookmarks global with the same exception handling as the other actions;
        ''' HandleCommand has no case that calls this method.
        ''' </summary>
        Private Sub m_cbeFindBookmarks_Toolbar()
            Try
                g_oBmk.FindBookmarks()
            Catch oEx As SyvoRixException
                Throw
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.CbrExtendedFind.m_cbeFindBookmarks_Toolbar", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Mirrors ShowCrossRefPane for the bookmarks results window held in g_oBmk.Window.
        ''' </summary>
        Private Sub m_cbeShowBookmarksPane_Toolbar()
            Try
                g_oBmk.ShowResults(False)

                g_oToolWindows.AdjustSizeIfNull(g_oBmk.Window)

            Catch oEx As SyvoRixException
                Throw
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.CbrExtendedFind.m_cbeShowBookmarksPane_Toolbar", ex)
            End Try
        End Sub

        'Add the find/show references buttons to the code window (old: BlueCommandbar) / Pop-up code menus
        Sub UISetup_AddToCodeWindowMenu(ByVal CodeWindowCommandbar As CommandBar, _
                                                   ByVal PopupCommandbar As CommandBar)
            ' Each bar is handled by the private overload, which ignores a Nothing argument, so a
            ' caller may pass only one of the two bars.
            UISetup_AddToCodeWindowMenu(CodeWindowCommandbar)
            UISetup_AddToCodeWindowMenu(PopupCommandbar)
        End Sub

        Private Sub UISetup_AddToCodeWindowMenu(ByVal ParentCommandbar As CommandBar)
            ' Returning early on Nothing lets the public overload pass bars that may not exist
            ' without checking them first.
            If ParentCommandbar Is Nothing Then Exit Sub

            ' Adds the FindReferencesCW command; the True argument matches the first button in the
            ' other setup methods.
            Dim image As EResImage = 60
            'Add the blue commandbar icons as Command from the already defined Commands
            Globals.CommandbarGlobals.AddButton(g_dteMain, g_addinMain, ParentCommandbar, "FindReferencesCW", "&Find References in Code", "Find current code element references in code", image, True, MsoButtonStyle.msoButtonIconAndCaption)
        End Sub

        Private Sub Differences()
            Try
                ' A new instance replaces whatever g_oDifferences held before, and it gets the IDE
                ' object and the HKCU settings.
                g_oDifferences = New Various.SubsystemDifferences.Differences(g_dteMain, g_oAppSettings_HKCU)
                ' Init is called on the newly stored instance, so g_oDifferences is already
                ' replaced even if Init throws.
                g_oDifferences.Init()

            Catch oEx As SyvoRixException
                Throw
            Catch ex As Exception
                ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrExtendedFind.Differences", ex)
            End Try
        End Sub
#End Region

    End Class

End Namespace
