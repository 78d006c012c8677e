' Adds the bookmark commands to the IDE's menus and runs them. UISetup_AddCommands registers four
' named commands, UISetup_AddToMenu puts buttons for all four into a popup submenu, and
' UISetup_AddToCodeWindowMenu puts three of them on the code-window bars. HandleCommand maps a
' command name to a private handler. Most handlers check that a project is open, that the active
' editor is a text document and that the language check passes, then build a fresh
' DalroTo.CBookmark, initialise it from the shared globals and call the matching action.
' SyvoRixException is passed up to the caller, while any other exception is reported to the user
' and swallowed inside the handler.
Option Strict On
Option Explicit On

Imports AxGlobals = SyvoRix.CodeSMART2008_2K3.Globals

Imports VB = Microsoft.VisualBasic

Imports EnvDTE
Imports Microsoft.Office.Core
Imports SyvoRix.Utility


Namespace AppCommandbars

Friend Class CbrBookmarks

    ''' <summary>
    ''' Ends with a dot so that each _ProcName reads as module plus procedure, e.g.
    ''' "SyvoRix.CodeSMART2008_2K3.Connector.CbrBookmarks.InsertBookmark".
    ''' </summary>
    Private Const _ModName As String = "SyvoRix.CodeSMART2008_2K3.Connector.CbrBookmarks."
    ''' <summary>
    ''' Start of the message each handler shows for an exception other than SyvoRixException. The
    ''' handler appends its own _ProcName, for example giving "...in: " followed by the module
    ''' prefix and "InsertCSBookmarks".
    ''' </summary>
    Private Const _GenericErrorMsg As String = "Exception caught by the generic procedure handler in: "

#Region " UI Setup Routines "

    ''' <summary>
    ''' Creates the bookmark popup under ParentCommandbar and adds a button for each of the four
    ''' commands. The command name strings used here must match the Case labels in HandleCommand;
    ''' otherwise HandleCommand returns False for that button.
    ''' </summary>
    Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)

        '
        ' Add the Bookmarks menu to the parent menu ("CodeSMART")
        '
        Dim oPopupMenu As CommandBar

        ' Each AddButton call below uses the bar returned here as its parent, so the buttons
        ' appear inside the new submenu rather than directly on ParentCommandbar.
        oPopupMenu = AxGlobals.CmbUtils.AddPopupMenu(g_dteMain, ParentCommandbar, "Boo&kmarks", _
                                                    "AXCS070b", True, 0)

        '
        ' Add commands to the Bookmarks menu
        '
        AxGlobals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopupMenu, _
                        "InsertBookmark", "Insert &Bookmark", _
                        "Inserts a new Bookmark at the current line", AxGlobals.EResImage.eciInsertBookmark)

        AxGlobals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopupMenu, _
                        "InsertCSBookmarks", "&Insert Control Statement Bookmarks...", _
                        "Opens the 'Insert Control Statement Bookmarks' dialog box", , , True)

        AxGlobals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopupMenu, _
                        "RemoveCSBookmarks", "&Remove Control Statement Bookmarks...", _
                        "Opens the 'Remove Control Statement Bookmarks' dialog box")

        AxGlobals.CmbUtils.AddButton(g_dteMain, g_addinMain, oPopupMenu, _
                        "FindBookmarks", "&Find Bookmarks and Task List tokens...", _
                        "Searches for CodeSMART bookmarks and VS Task List tokens...", _
                        AxGlobals.EResImage.eciFindBookmarks, , True)
    End Sub

    ''' <summary>
    ''' Registers the same four command names, with the same captions and tooltips the menu buttons
    ''' use. A caption changed in one place should be changed in the other so that both stay the
    ''' same.
    ''' </summary>
    Public Sub UISetup_AddCommands()

        AxGlobals.CmbUtils.AddCommand(g_dteMain, g_addinMain, _
                        "InsertBookmark", "Insert &Bookmark", _
                        "Inserts a new Bookmark at the current line", AxGlobals.EResImage.eciInsertBookmark)

        AxGlobals.CmbUtils.AddCommand(g_dteMain, g_addinMain, _
                        "InsertCSBookmarks", "&Insert Control Statement Bookmarks...", _
                        "Opens the 'Insert Control Statement Bookmarks' dialog box")

        AxGlobals.CmbUtils.AddCommand(g_dteMain, g_addinMain, _
                        "RemoveCSBookmarks", "&Remove Control Statement Bookmarks...", _
                        "Opens the 'Remove Control Statement Bookmarks' dialog box")

        AxGlobals.CmbUtils.AddCommand(g_dteMain, g_addinMain, _
                        "FindBookmarks", "&Find Bookmarks and Task List tokens...", _
                        "Searches for CodeSMART bookmarks and VS Task List tokens...", AxGlobals.EResImage.eciFindBookmarks)
    End Sub

    ''' <summary>
    ''' Applies the same three buttons to both bars. Either bar may be Nothing, because the private
    ''' overload returns at once for a missing bar.
    ''' </summary>
    Public Sub UISetup_AddToCodeWindowMenu(ByVal CodeWindowCommandbar As CommandBar, _
                                           ByVal PopupCommandbar As CommandBar)

        UISetup_AddToCodeWindowMenu(CodeWindowCommandbar)
        UISetup_AddToCodeWindowMenu(PopupCommandbar)
    End Sub

    ''' <summary>
    ''' Adds only the insert, insert-control-statement and remove-control-statement commands. Find
    ''' is not placed on code-window bars. Unlike the popup menu, the captions here have no trailing
    ''' ellipsis.
    ''' </summary>
    Private Sub UISetup_AddToCodeWindowMenu(ByVal ParentCommandbar As CommandBar)

        Const _ProcName As String = _ModName & "UISetup_AddToCodeWindowMenu"

        ' Skips a bar that is missing, so the public overload can pass both bars without checking
        ' them first.
        If ParentCommandbar Is Nothing Then Exit Sub

        '
        ' Add commands to the parent menu
        '
        AxGlobals.CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
                        "InsertBookmark", "Insert &Bookmark", _
                        "Inserts a new Bookmark at the current line", AxGlobals.EResImage.eciInsertBookmark, _
                        "CodeSMART_D_8", True)

        AxGlobals.CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
                        "InsertCSBookmarks", "&Insert Control Statement Bookmarks", _
                        "Opens the 'Insert Control Statement Bookmarks' dialog box", , "CodeSMART_D_9")

        AxGlobals.CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
                        "RemoveCSBookmarks", "&Remove Control Statement Bookmarks", _
                        "Opens the 'Remove Control Statement Bookmarks' dialog box", , "CodeSMART_D_10")
    End Sub

#End Region

#Region " Miscellaneous "

    Public Sub SetEditCommandButtonsVisibility()

        With g_oAppSettings_HKCU
        End With
    End Sub

    ''' <summary>
    ''' Returns True after running the handler whose name matches CmdName, and False for any other
    ''' name. For example, "FindBookmarks" gives True, while "Find" gives False and runs nothing. If
    ''' a handler rethrows a SyvoRixException, that exception passes through here and no value is
    ''' returned.
    ''' </summary>
    Public Function HandleCommand(ByVal CmdName As String) As Boolean

        ' Starts as True so that each matched Case needs no assignment. Only Case Else clears it.
        Dim bCmdProcessed As Boolean = True

        Select Case CmdName

            Case "InsertBookmark"
                InsertBookmark()
            Case "InsertCSBookmarks"
                InsertCSBookmarks()
            Case "RemoveCSBookmarks"
                RemoveCSBookmarks()
            Case "FindBookmarks"
                FindBookmarks()

            Case Else
                bCmdProcessed = False

        End Select

        Return bCmdProcessed
    End Function

#End Region

#Region " SyvoRix Bookmark Support "

    ''' <summary>
    ''' Runs the shared checks and then inserts control statement bookmarks. Each failed check ends
    ''' the command silently or with the standard no-document message.
    ''' </summary>
    Private Sub InsertCSBookmarks()

        Const _ProcName As String = _ModName & "InsertCSBookmarks"

        '------------------
        'Dismiss TextSuggest
        '------------------
        Try
            ' Any exception from hiding the suggestion window is discarded in this separate Try,
            ' so the command itself still runs.
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        ' A closed project ends the command with no message. A wrong editor type or an unsupported
        ' language shows the standard message instead.
        Try

            '------------------
            'Is there a project open in VS?
            '------------------
            If Not AxGlobals.Utils.IsProjectOpen(g_dteMain) Then Exit Sub

            '------------------
            'Is there a document open in VS?
            '------------------
            If g_WindowHandler.ActiveEditorWindowType _
                <> ActiveEditorWindowTypeEnum.wtTextDocument Then

                ' Shown when the active editor window is anything other than a text document.
                AxGlobals.Utils.StdNoDocActiveMessage()
                Exit Sub
            End If

            '------------------
            'Is active document VB/C# ???
            '------------------
            If Not AxGlobals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, AxGlobals.ELanguageType.eltCSharp) Then

                ' The same no-document message is reused when the language check fails, so the
                ' user sees one message for both cases.
                AxGlobals.Utils.StdNoDocActiveMessage()
                Exit Sub
            End If


            Dim oBookmark As DalroTo.CBookmark
            ' A new CBookmark is created on every call. Init hands it the shared DTE, add-in and
            ' HKCU settings objects before the action is called.
            oBookmark = New DalroTo.CBookmark()
            oBookmark.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU)
            oBookmark.InsertCSBookmarks()

            'Release objects
            oBookmark = Nothing

        Catch ex As SyvoRixException

            ' SyvoRixException is passed up to the caller unchanged. Any other exception is shown
            ' to the user and swallowed here.
            Throw

        Catch ex As Exception

            ' Reports the error with the full procedure name and swallows it, so the caller of
            ' HandleCommand sees a normal return with True.
            AxGlobals.Utils.ExceptionMessage(_GenericErrorMsg & _ProcName, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Uses the same checks and error handling as InsertCSBookmarks, but does not hide the
    ''' suggestion window first.
    ''' </summary>
    Private Sub RemoveCSBookmarks()

        Const _ProcName As String = _ModName & "RemoveCSBookmarks"

        Try

            '------------------
            'Is there a project open in VS?
            '------------------
            If Not AxGlobals.Utils.IsProjectOpen(g_dteMain) Then Exit Sub

            '------------------
            'Is there a document open in VS?
            '------------------
            If g_WindowHandler.ActiveEditorWindowType _
                <> ActiveEditorWindowTypeEnum.wtTextDocument Then

                AxGlobals.Utils.StdNoDocActiveMessage()
                Exit Sub
            End If

            '------------------
            'Is active document VB/C# ???
            '------------------
            If Not AxGlobals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, AxGlobals.ELanguageType.eltCSharp) Then

                AxGlobals.Utils.StdNoDocActiveMessage()
                Exit Sub
            End If

            Dim oBookmark As DalroTo.CBookmark
            oBookmark = New DalroTo.CBookmark()
            oBookmark.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU)
            oBookmark.RemoveCSBookmarks()

            'Release objects
            oBookmark = Nothing

        Catch ex As SyvoRixException

            ' A bare Throw rethrows the same exception object with its original stack trace.
            Throw

        Catch ex As Exception

            AxGlobals.Utils.ExceptionMessage(_GenericErrorMsg & _ProcName, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Inserts a single bookmark at the caret line. It uses the same dismiss, check, create and
    ''' Init sequence as InsertCSBookmarks.
    ''' </summary>
    Private Sub InsertBookmark()

        Const _ProcName As String = _ModName & "InsertBookmark"

        '------------------
        'Dismiss TextSuggest
        '------------------
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try

            '------------------
            'Is there a project open in VS?
            '------------------
            If Not AxGlobals.Utils.IsProjectOpen(g_dteMain) Then Exit Sub

            '------------------
            'Is there a document open in VS?
            '------------------
            If g_WindowHandler.ActiveEditorWindowType _
                <> ActiveEditorWindowTypeEnum.wtTextDocument Then

                AxGlobals.Utils.StdNoDocActiveMessage()
                Exit Sub
            End If

            '------------------
            'Is active document VB/C# ???
            '------------------
            If Not AxGlobals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, AxGlobals.ELanguageType.eltCSharp) Then

                AxGlobals.Utils.StdNoDocActiveMessage()
                Exit Sub
            End If

            Dim oBookmark As DalroTo.CBookmark
            oBookmark = New DalroTo.CBookmark()
            oBookmark.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU)
            oBookmark.InsertBookmark()

            'Release objects
            oBookmark = Nothing

        Catch ex As SyvoRixException

            Throw

        Catch ex As Exception

            AxGlobals.Utils.ExceptionMessage(_GenericErrorMsg & _ProcName, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Set while g_oBmk.FindBookmarks runs, so a second Find command that arrives before the first
    ''' one returns is ignored.
    ''' </summary>
    Private bBusy_FindBookmarks As Boolean

    Private Sub FindBookmarks()

        Const _ProcName As String = _ModName & "FindBookmarks"

        '------------------
        'Dismiss TextSuggest
        '------------------
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        ' The check sits outside the Try. An ignored second call therefore never reaches Finally
        ' and cannot clear the flag owned by the call still running.
        If bBusy_FindBookmarks Then Exit Sub
        Try
            bBusy_FindBookmarks = True

            ' Uses the shared g_oBmk instead of a new CBookmark. It also skips the project,
            ' document and language checks, so it runs with no document open.
            g_oBmk.FindBookmarks()

        Catch ex As SyvoRixException

            Throw

        Catch ex As Exception

            AxGlobals.Utils.ExceptionMessage(_GenericErrorMsg & _ProcName, ex)

        Finally

            ' Clears the flag after success, after a reported error and after a rethrown
            ' SyvoRixException alike, so one failed search does not block later ones.
            bBusy_FindBookmarks = False

        End Try

    End Sub

#End Region

#Region " g_oCmbInfoCache_Cw Bookmark OSDC and ControlClicked Handlers "

    ''' <summary>
    ''' Matches InsertCSBookmarks step for step, except that it calls the CBookmark method with the
    ''' argument True.
    ''' </summary>
    Private Sub cbeInsertCSBookmarks_cw_Click()

        Const _ProcName As String = _ModName & "cbeInsertCSBookmarks_cw_Click"

        '------------------
        'Dismiss TextSuggest
        '------------------
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try

            '------------------
            'Is there a project open in VS?
            '------------------
            If Not AxGlobals.Utils.IsProjectOpen(g_dteMain) Then Exit Sub

            '------------------
            'Is there a document open in VS?
            '------------------
            If g_WindowHandler.ActiveEditorWindowType _
                <> ActiveEditorWindowTypeEnum.wtTextDocument Then

                AxGlobals.Utils.StdNoDocActiveMessage()
                Exit Sub
            End If

            '------------------
            'Is active document VB/C# ???
            '------------------
            If Not AxGlobals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, AxGlobals.ELanguageType.eltCSharp) Then

                AxGlobals.Utils.StdNoDocActiveMessage()
                Exit Sub
            End If

            Dim oBookmark As DalroTo.CBookmark
            oBookmark = New DalroTo.CBookmark()
            oBookmark.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU)
            oBookmark.InsertCSBookmarks(True)

            'Release objects
            oBookmark = Nothing

        Catch ex As SyvoRixException

            Throw

        Catch ex As Exception

            AxGlobals.Utils.ExceptionMessage(_GenericErrorMsg & _ProcName, ex)

        End Try

    End Sub

    ''' <summary>
    ''' Matches RemoveCSBookmarks but passes True to the CBookmark method. Unlike that handler, it
    ''' also hides the suggestion window first.
    ''' </summary>
    Private Sub cbeRemoveCSBookmarks_cw_Click()

        Const _ProcName As String = _ModName & "cbeRemoveCSBookmarks_cw_Click"

        '------------------
        'Dismiss TextSuggest
        '------------------
        Try
            If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
        Catch
        End Try

        Try

            '------------------
            'Is there a project open in VS?
            '------------------
            If Not AxGlobals.Utils.IsProjectOpen(g_dteMain) Then Exit Sub

            '------------------
            'Is there a document open in VS?
            '------------------
            If g_WindowHandler.ActiveEditorWindowType _
                <> ActiveEditorWindowTypeEnum.wtTextDocument Then

                AxGlobals.Utils.StdNoDocActiveMessage()
                Exit Sub
            End If

            '------------------
            'Is active document VB/C# ???
            '------------------
            If Not AxGlobals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, AxGlobals.ELanguageType.eltCSharp) Then

                AxGlobals.Utils.StdNoDocActiveMessage()
                Exit Sub
            End If

            Dim oBookmark As DalroTo.CBookmark
            oBookmark = New DalroTo.CBookmark()
            oBookmark.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU)
            oBookmark.RemoveCSBookmarks(True)

            'Release objects
            oBookmark = Nothing

        Catch ex As SyvoRixException

            Throw

        Catch ex As Exception

            AxGlobals.Utils.ExceptionMessage(_GenericErrorMsg & _ProcName, ex)

        End Try

    End Sub

#End Region

End Class

End Namespace
