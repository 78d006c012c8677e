' Registers the multiple copy-and-paste buffer commands with the IDE and carries them out. Ten
' copy commands store the active document's selected text in a numbered buffer, ten paste commands
' insert a stored buffer at the caret, and one command opens a dialog that lists the buffers.
' HandleCommand matches the same name strings that UISetup_AddCommands registers and returns False
' for any other name, so that name can go to another handler. The buffer index comes from the last
' character of the command name. Storage goes through CMCPBuffers, keyed by g_oDbServer.gDbCode.
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports EnvDTE
Imports Extensibility
Imports Microsoft.Office.Core
Imports SolvaRen
Imports AxCsDialogsNet2K3

Imports SyvoRix.Utility

Namespace AppCommandbars

''' <summary>
''' Keeps no fields of its own; every method works through shared globals such as g_dteMain,
''' g_addinMain, g_oKeybShortcuts, g_oDbServer and g_oTextSuggest.
''' </summary>
Friend Class CbrMcpBuffers

    'initializing our command bars - pass our parent command bars to this.
    Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)
        ' Puts only the view command on the given bar; the copy and paste commands are registered
        ' but get no button here. In the caption, "&V" marks the menu accelerator, and "&&" in the
        ' tooltip shows as a single literal ampersand.
        Globals.CmbUtils.AddButton(g_dteMain, g_addinMain, ParentCommandbar, _
                                                            "ViewMultipleCopyAndPasteBuffers", _
                                                            "Multiple Copy-and-Paste Buffers &View...", _
                                                            "Shows the 'Multiple Copy && Paste Buffers' dialog box", _
                                                            Globals.EResImage.eciMultipleCopyAndPaste, _
                                                            "", _
                                                            True, _
                                                            MsoButtonStyle.msoButtonIconAndCaption, _
                                                            "", _
                                                            0, _
                                                            False)
    End Sub

    Public Sub UISetup_AddCommands()
        ' Registers 21 commands: the view command with its resource image and no shortcut, then
        ' ten copy and ten paste commands. The name strings must stay identical to the Case labels
        ' in HandleCommand, or the command will no longer be routed.
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, _
                                    "ViewMultipleCopyAndPasteBuffers", _
                                    "Multiple Copy-and-Paste Buffers &View...", _
                                    "Shows the 'Multiple Copy && Paste Buffers' dialog box", _
                                    Globals.EResImage.eciMultipleCopyAndPaste, _
                                    "")

        ' Each copy and paste command passes -1 where the view command passes an image, and it
        ' fetches its shortcut text by its own enum member. The trailing digit of each name is
        ' parsed later as the buffer index, so a renamed command must keep its digit last.
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "CopyBuffer0", "Copy Buffer &0...", "Copy Buffer 0", -1, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer0))
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "CopyBuffer1", "Copy Buffer &1...", "Copy Buffer 1", -1, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer1))
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "CopyBuffer2", "Copy Buffer &2...", "Copy Buffer 2", -1, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer2))
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "CopyBuffer3", "Copy Buffer &3...", "Copy Buffer 3", -1, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer3))
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "CopyBuffer4", "Copy Buffer &4...", "Copy Buffer 4", -1, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer4))
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "CopyBuffer5", "Copy Buffer &5...", "Copy Buffer 5", -1, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer5))
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "CopyBuffer6", "Copy Buffer &6...", "Copy Buffer 6", -1, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer6))
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "CopyBuffer7", "Copy Buffer &7...", "Copy Buffer 7", -1, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer7))
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "CopyBuffer8", "Copy Buffer &8...", "Copy Buffer 8", -1, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer8))
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "CopyBuffer9", "Copy Buffer &9...", "Copy Buffer 9", -1, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer9))
        ' The paste commands follow the same pattern as the copy commands; "PasteBuffer3" will
        ' read buffer 3, which "CopyBuffer3" wrote.
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "PasteBuffer0", "Paste Buffer &0...", "Paste Buffer 0", -1, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer0))
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "PasteBuffer1", "Paste Buffer &1...", "Paste Buffer 1", -1, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer1))
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "PasteBuffer2", "Paste Buffer &2...", "Paste Buffer 2", -1, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer2))
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "PasteBuffer3", "Paste Buffer &3...", "Paste Buffer 3", -1, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer3))
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "PasteBuffer4", "Paste Buffer &4...", "Paste Buffer 4", -1, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer4))
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "PasteBuffer5", "Paste Buffer &5...", "Paste Buffer 5", -1, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer5))
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "PasteBuffer6", "Paste Buffer &6...", "Paste Buffer 6", -1, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer6))
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "PasteBuffer7", "Paste Buffer &7...", "Paste Buffer 7", -1, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer7))
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "PasteBuffer8", "Paste Buffer &8...", "Paste Buffer 8", -1, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer8))
        Globals.CmbUtils.AddCommand(g_dteMain, g_addinMain, "PasteBuffer9", "Paste Buffer &9...", "Paste Buffer 9", -1, g_oKeybShortcuts.GetShortcutString(Globals.KeyboardShortcuts.CommandsWithShortcuts.PasteBuffer9))
    End Sub

    ''' <summary>
    ''' Empty; there is nothing to prepare before commands are handled.
    ''' </summary>
    Public Sub Initialize()
    End Sub

    ''' <summary>
    ''' Returns True once a command in this class has run, even if the handler exited early or
    ''' reported an error. It returns False only for names this class does not recognise.
    ''' </summary>
    Public Function HandleCommand(ByVal CmdName As String) As Boolean

        ' ------------------------------------------
        ' 1) Address commands handled in this module
        ' ------------------------------------------
        Select Case CmdName

            ' All ten copy names share one branch because CopyBuffer reads the index from the name
            ' itself.
            Case "CopyBuffer0", _
                    "CopyBuffer1", _
                    "CopyBuffer2", _
                    "CopyBuffer3", _
                    "CopyBuffer4", _
                    "CopyBuffer5", _
                    "CopyBuffer6", _
                    "CopyBuffer7", _
                    "CopyBuffer8", _
                    "CopyBuffer9"
                CopyBuffer(CmdName)

            Case "PasteBuffer0", _
                    "PasteBuffer1", _
                    "PasteBuffer2", _
                    "PasteBuffer3", _
                    "PasteBuffer4", _
                    "PasteBuffer5", _
                    "PasteBuffer6", _
                    "PasteBuffer7", _
                    "PasteBuffer8", _
                    "PasteBuffer9"
                PasteBuffer(CmdName)

            Case "ViewMultipleCopyAndPasteBuffers"
                ShowMCPB()

            ' An unknown name leaves without doing anything, so that another handler can take it.
            Case Else
                'pass it to the next module in the chain
                Return False

        End Select

        'command was handled
        Return True

    End Function

    ''' <summary>
    ''' Copies the active text document's selection into buffer N, where N is the last character of
    ''' the command name; with no text document or an empty selection it does nothing.
    ''' </summary>
    Private Sub CopyBuffer(ByVal CmdName As String)

        ' Hides the text suggestion window first; any error here is swallowed so it cannot block
        ' the copy.
        Try
            If g_oTextSuggest.Visible = True Then
                g_oTextSuggest.Hide()
            End If
        Catch
        End Try

        Try
            Dim lIdx As Short
            Dim sMcpBuff As String
            Dim oTD As TextDocument
            sMcpBuff = ""

            ' For "CopyBuffer7", Right returns "7" and CShort gives 7; a non-digit last character
            ' would make CShort throw, which the generic handler below reports.
            lIdx = CShort(Right(CmdName, 1))
            If (lIdx >= 0 And lIdx <= 9) Then
                'get the selected text, if any
                Try
                    ' Fails when there is no active document or it is not a text document; either
                    ' case is turned into Nothing so the method exits quietly.
                    oTD = g_dteMain.ActiveDocument.Object("TextDocument")
                Catch Ex As Exception
                    oTD = Nothing
                End Try
                If oTD Is Nothing Then Exit Sub

                Try
                    sMcpBuff = ""
                    sMcpBuff = oTD.Selection.Text
                Catch
                    sMcpBuff = ""
                End Try
                ' An empty selection, or a failure reading it, leaves the stored buffer as it was
                ' instead of overwriting it with empty text.
                If sMcpBuff.Length = 0 Then Exit Sub

                With New CMCPBuffers
                    ' A fresh CMCPBuffers is created for each call, so no buffer state is held in
                    ' this class; the database code selects where the text is saved.
                    .LetMCPBuffer(g_oDbServer.gDbCode, lIdx, sMcpBuff)
                End With
            End If

        Catch ex As SyvoRixException
            ' SyvoRixException goes up to the caller unchanged, while any other exception is shown
            ' through ExceptionMessage and then swallowed.
            Throw

        Catch ex As System.Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                          "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrMcpBuffers.CopyBuffer", _
                                          ex)
        End Try

    End Sub

    ''' <summary>
    ''' Inserts buffer N at the caret of the active text document, replacing any selection, as one
    ''' undoable action.
    ''' </summary>
    Private Sub PasteBuffer(ByVal CmdName As String)

        Try
            If g_oTextSuggest.Visible = True Then
                g_oTextSuggest.Hide()
            End If
        Catch
        End Try

        Try
            Dim lOffsetLine As Integer
            Dim lOffsetCurrent As Integer
            Dim EPStart As EditPoint
            Dim lIdx As Short
            Dim sMcpBuff As String
            Dim oTD As TextDocument
            sMcpBuff = ""

            lIdx = CShort(Right(CmdName, 1))
            If (lIdx >= 0 And lIdx <= 9) Then
                'get the active text document
                Try
                    oTD = g_dteMain.ActiveDocument.Object("TextDocument")
                Catch Ex As Exception
                    oTD = Nothing
                End Try
                If oTD Is Nothing Then Exit Sub

                '92021 do it w/ SCC mods
                Dim bOK As Boolean
                ' The document is checked for being modifiable before the buffer is read; if the
                ' check fails, the user gets the standard source-control message and nothing
                ' changes.
                bOK = IdeSupport.InsureDocumentIsModifiable(oTD.DTE, oTD.Parent)
                If bOK = False Then
                    MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, vbExclamation + vbOKOnly, "CodeSMART")
                    Exit Sub
                End If

                With New CMCPBuffers
                    sMcpBuff = .GetMCPBuffer(g_oDbServer.gDbCode, lIdx)
                End With

                ' An empty buffer means there is nothing to paste, so the document and selection
                ' are left untouched.
                If sMcpBuff.Length > 0 Then
                    Try
                        ' The edit point is taken at the caret before any selection is deleted; if
                        ' it cannot be created, the paste is skipped rather than failing.
                        EPStart = oTD.Selection.ActivePoint.CreateEditPoint
                    Catch Ex As Exception
                        EPStart = Nothing
                    End Try
                    ' Bug 110096
                    If EPStart IsNot Nothing Then
                        ' Opening an undo context makes the deletion of the selection and the
                        ' insertion undo together; Finally closes it even when an edit throws.
                        g_dteMain.UndoContext.Open("Paste from extended buffer")
                        Try
                            'If the selection is not zero-length, then delete it
                            If oTD.Selection.Text.Length > 0 Then
                                oTD.Selection.Delete()
                            End If
                            With oTD.Selection.ActivePoint
                                ' Both offsets are read after the delete. They differ when the
                                ' caret sits in virtual space past the end of the line.
                                lOffsetLine = .LineCharOffset
                                lOffsetCurrent = .VirtualCharOffset
                            End With
                            If lOffsetLine = lOffsetCurrent Then
                                EPStart.Insert(sMcpBuff)
                            Else
                                ' If the caret is in virtual space, spaces are added to reach its
                                ' column. For example, with LineCharOffset 5 and VirtualCharOffset
                                ' 9, four spaces go before the buffer text.
                                EPStart.Insert(Space(lOffsetCurrent - lOffsetLine) & sMcpBuff)
                                ' Only the padded branch moves the selection to the edit point;
                                ' the plain branch leaves the caret wherever the insert leaves it.
                                oTD.Selection.MoveToPoint(EPStart)
                            End If
                        Finally
                            g_dteMain.UndoContext.Close()
                        End Try
                    End If
                End If
            End If


        Catch ex As SyvoRixException
            Throw

        Catch ex As System.Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                          "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrMcpBuffers.PasteBuffer", _
                                          ex)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the buffer list dialog, but only when InsureDbOpened(False) returns True. Init must
    ''' run before ShowMCPBuffers so the dialog gets the IDE object, the user settings and the
    ''' database code.
    ''' </summary>
    Private Sub ShowMCPB()

        Try
            If g_oTextSuggest.Visible = True Then
                g_oTextSuggest.Hide()
            End If
        Catch
        End Try

        Try
            With New CDialogs
                If g_oDbServer.InsureDbOpened(False) = True Then
                    .Init(g_dteMain, g_oAppSettings_HKCU, g_oDbServer.gDbCode)
                    .ShowMCPBuffers()
                End If
            End With

        Catch ex As SyvoRixException
            Throw

        Catch ex As System.Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                                          "SyvoRix.CodeSMART2008_2K3.Connector.AppCommandbars.CbrMcpBuffers.ShowMCPB_t", _
                                          ex)
        End Try

    End Sub

End Class

End Namespace
