' Intercepts editor key-down and key-up events and sends each key to one of several handlers:
' autotext expansion, the suggestion list in g_oTextSuggest, auto-bracket handling, XML comment
' insertion or the form designer. OnKeyDown first decodes the packed modifier value. It stops when
' a completion popup or modal window is showing, or when the active document has no recognised
' language. It then classifies the key through the KeyPriorityLevel_ functions in a fixed order,
' and translates any remaining key through KeyMapCollection first. A key that was handled is
' reported back by zeroing the ByRef KeyCode. For Delete/Backspace, OnKeyDown sets
' m_bCanProcessKeyUp so that OnKeyUp re-reads the alias once the edit is in the buffer. Whether
' read-only documents may be edited is cached from a registry setting and refreshed after one
' watched command.
Option Strict Off
Option Explicit On
Imports AxCsTinyToolsNet2K3
Imports EnvDTE
Imports System.Runtime.InteropServices
Imports CyreDex
Imports System.Windows.Forms
Imports SolvaRen
Imports SyvoRix.CodeSMART2008_2K3.Various
Imports SyvoRix.Utility
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.CodeBuilders
Namespace KeyboardHook
Friend Class EnvKeyboardEvents

    ' Hooking handler for the editor keyboard events
    ' ----------------------------------------------

    Private Const RW_SELBEGIN As String = "{SB}"
    ''' <summary>
    ''' HandleAutoText strips these markers from an autotext body. Text between {SB} and {SE} ends
    ''' up selected after insertion, and {C} marks the caret position when the body has no {SB}.
    ''' </summary>
    Private Const RW_SELEND As String = "{SE}"
    Private Const RW_CURSOR As String = "{C}"
    Private Const S_REG_KEY As String = "AutoBrackets"

    ''' <summary>
    ''' Declared WithEvents, so the assignment in New attaches m_oCmdSpy_AfterExecute, and setting
    ''' the field to Nothing in Shutdown detaches it.
    ''' </summary>
    Private WithEvents m_oCmdSpy As CCommandsSpy

    Private m_oSF As CStatus
    ''' <summary>
    ''' These hold the alias and expansion found for the current key. They are reset at the start of
    ''' every OnKeyDown and passed on to g_oTextSuggest.ProcessKey.
    ''' </summary>
    Private m_sAutoTextAlias As String = ""
    Private m_sAutoTextBody As String = ""
    ''' <summary>
    ''' OnKeyDown resets this to False and sets it to True only in the Delete/Backspace branch,
    ''' because the ExtendedAlphas test always returns False. OnKeyUp reads it, so key-up work
    ''' depends on the matching key-down having reached that branch.
    ''' </summary>
    Private m_bCanProcessKeyUp As Boolean

    Private m_oKeyMapCollection As KeyMapCollection

    ''' <summary>
    ''' Cached result of GetDocReadOnlyBehavior. CanEditDocument falls back to it for read-only
    ''' documents that are not under source control.
    ''' </summary>
    Private m_bCanEditReadOnlyFiles As Boolean = False


    ' Mono can't hand over Nothing for a ByVal String of a Declare; as LPStr it goes as a null pointer.
    Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" ( _
          ByVal hWnd1 As Integer, _
          ByVal hWnd2 As Integer, _
          ByVal lpsz1 As String, _
          <MarshalAs(UnmanagedType.LPStr)> ByVal lpsz2 As String) _
          As Integer


    ''' <summary>
    ''' Returns nonzero when the window is visible; IsIntelliTypeVisible turns that result into a
    ''' Boolean.
    ''' </summary>
    Private Declare Function IsWindowVisible Lib "user32" ( _
          ByVal hwnd As Integer) As Integer


    Private Declare Function GetParent Lib "user32" ( _
          ByVal hwnd As Long) As Long

    Private Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" ( _
          ByVal lpOutputString As String)

    Public Sub OnKeyDown(ByRef KeyCode As Short, ByRef AsciiAndShift As Short)

        Dim iMod As Short
        Dim iModEx As Short
        Dim dType As String
        Dim sKeyStr As String
        Dim lModEx As Short
        Dim lKeyCodeEx As Short
        Dim bDocIsReadOnly As Boolean

        m_sAutoTextAlias = ""
        m_sAutoTextBody = ""
        m_bCanProcessKeyUp = False
        bDocIsReadOnly = False

        ' AsciiAndShift packs the modifier into its last decimal digit, so 123 gives iMod 3 and
        ' iModEx 12. The modifier-name comparisons below show that iMod 0 means no modifier, 1
        ' means Shift and 2 means Ctrl.
        iMod = AsciiAndShift Mod 10
        iModEx = (AsciiAndShift - iMod) / 10

        dType = ""

        ' While the completion popup is showing, keys are left entirely to it.
        If IsIntelliTypeVisible() Then Exit Sub

        'Performance: skip the analysis of the key when a modal window is displayed.

        If IdeSupport.IsModalWindowDisplayed(g_dteMain) Then Exit Sub

        Dim tdX As TextDocument
        Try
            ' Any exception while reaching the active document leaves tdX as Nothing, and the key
            ' is then ignored.
            tdX = CType(g_dteMain.ActiveWindow.Document.Object("TextDocument"), TextDocument)
        Catch
            tdX = Nothing
        End Try
        If tdX Is Nothing Then Exit Sub

        'Check if the document is ReadOnly
        Try
            ' If CanEditDocument throws, dType is never assigned and stays empty. The
            ' empty-language check below then ends processing, so a failure here never reaches the
            ' key handlers.
            bDocIsReadOnly = Not CanEditDocument(tdX.Parent)
            dType = DocumentLanguage(tdX, False)
        Catch
        End Try
        If dType.Trim.Length = 0 Then Exit Sub

        ' Only text editors and designers are handled; keys in any other window type pass through
        ' unchanged.
        If g_WindowHandler.ActiveEditorWindowType = ActiveEditorWindowTypeEnum.wtTextDocument Then

            ' Translation is needed only for keys that are not a letter, Space, Delete or
            ' Backspace. The branch chain below tests those three first, so lKeyCodeEx, lModEx and
            ' sKeyStr are read only when they were filled here.
            If Not KeyPriorityLevel_Alphas(KeyCode, iMod) Then

                If Not KeyPriorityLevel_Space(KeyCode, iMod) Then

                    If Not KeyPriorityLevel_DelBksp(KeyCode, iMod) Then

                        ' The map is rebuilt for a changed keyboard layout before the key is
                        ' looked up, so the translation reflects the current layout.
                        m_oKeyMapCollection.RebuildCollectionIfKbLayoutChanged()
                        m_oKeyMapCollection.CheckKeyDataExistence(iModEx, KeyCode, iMod)

                        Try
                            m_oKeyMapCollection.USKBCharKeyCodeAndShift(KeyCode, iMod, sKeyStr, lKeyCodeEx, lModEx)
                        Catch
                            ' A value of -1 marks a failed translation. It makes the catch-all
                            ' branch below fail, so the key falls to the untranslated branch.
                            lKeyCodeEx = -1
                            lModEx = -1
                            sKeyStr = ""
                        End Try

                    End If
                End If
            End If


            ' Branch order sets the priority, and a key is handled only by the first test it
            ' passes. The order is: letters, Space, Delete/Backspace, digits, XML keys, Enter,
            ' translated keys, then untranslated keys.
            If KeyPriorityLevel_Alphas(KeyCode, iMod) Then
                If bDocIsReadOnly Then Exit Sub

                ' At key-down the letter is not yet in the buffer. GetAutoTextAliasAndBody
                ' therefore appends it itself, so the suggestion list sees the word as it will be
                ' once the key lands.
                Call GetAutoTextAliasAndBody(KeyCode, iMod, m_sAutoTextAlias, m_sAutoTextBody)

                g_oTextSuggest.ProcessKey(KeyCode, iMod, m_sAutoTextAlias, m_sAutoTextBody)

            ElseIf KeyPriorityLevel_Space(KeyCode, iMod) Then
                If bDocIsReadOnly Then Exit Sub

                If Not g_oTextSuggest.Visible Then
                    If g_oAutoText.SpaceKeyEnabled Then
                        ' The configured modifier name must match the pressed modifier. Plain
                        ' Space needs "No Modifier", Ctrl+Space (iMod 2) needs "Ctrl" and
                        ' Shift+Space (iMod 1) needs "Shift". A mismatch leaves the key alone.
                        If iMod = 0 And g_oAutoText.SpaceModifier.Equals("No Modifier") Then
                            HandleAutoText(tdX, KeyCode)

                        ElseIf iMod = 2 And g_oAutoText.SpaceModifier.Equals("Ctrl") Then
                            HandleAutoText(tdX, KeyCode)

                        ElseIf iMod = 1 And g_oAutoText.SpaceModifier.Equals("Shift") Then
                            HandleAutoText(tdX, KeyCode)

                        End If
                    End If
                Else
                    ' While the suggestion list is open, Space goes to the list instead of
                    ' triggering autotext.
                    g_oTextSuggest.ProcessKey(KeyCode, iMod, "", "")
                End If

            ElseIf KeyPriorityLevel_DelBksp(KeyCode, iMod) Then
                If bDocIsReadOnly Then Exit Sub

                ' The deletion has not happened yet at key-down, so the alias refresh is deferred
                ' to OnKeyUp.
                m_bCanProcessKeyUp = True

            ElseIf KeyPriorityLevel_Numbers(lKeyCodeEx, lModEx) Then
                If bDocIsReadOnly Then Exit Sub

                ' Digits are judged on the translated code. A translated code of 0 is passed back
                ' to the caller as KeyCode 0.
                g_oTextSuggest.ProcessKey(lKeyCodeEx, lModEx, "", "")

                If lKeyCodeEx = 0 Then KeyCode = 0

            ElseIf KeyPriorityLevel_ExtendedAlphas(KeyCode, iMod) Then
                If bDocIsReadOnly Then Exit Sub

                m_bCanProcessKeyUp = True

            ElseIf Not bDocIsReadOnly AndAlso Not g_oTextSuggest.Visible AndAlso dType <> "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}" AndAlso g_oXmlCommentsInserter.IsXMLSpecialKey(lKeyCodeEx, lModEx, sKeyStr, tdX, dType) Then
                KeyCode = 0

            ElseIf KeyPriorityLevel_Enter(KeyCode, iMod) Then
                If bDocIsReadOnly Then Exit Sub

                If Not g_oTextSuggest.Visible Then
                    If g_oAutoText.EnterKeyEnabled Then
                        ' Enter uses the same modifier-name matching as Space, against its own
                        ' EnterModifier setting.
                        If iMod = 0 And g_oAutoText.EnterModifier.Equals("No Modifier") Then
                            HandleAutoText(tdX, KeyCode)

                        ElseIf iMod = 2 And g_oAutoText.EnterModifier.Equals("Ctrl") Then
                            HandleAutoText(tdX, KeyCode)

                        ElseIf iMod = 1 And g_oAutoText.EnterModifier.Equals("Shift") Then
                            HandleAutoText(tdX, KeyCode)
                        End If
                    End If
                Else
                    g_oTextSuggest.ProcessKey(KeyCode, iMod, "", "")
                End If


            ElseIf lKeyCodeEx <> -1 And lModEx <> -1 Then
                '''Catchall.

                If lModEx = 0 Then
                    If bDocIsReadOnly Then Exit Sub

                    ' With no modifier, only codes 186–192 and 219–222 are acted on; other
                    ' translated keys fall through untouched. HandleAutoText zeroes lKeyCodeEx
                    ' when it inserts text, so bracket handling runs only when no expansion
                    ' happened.
                    If (lKeyCodeEx >= 186 And lKeyCodeEx <= 192) OrElse (lKeyCodeEx >= 219 And lKeyCodeEx <= 222) Then
                        'keycode /Numbers

                        If Not g_oTextSuggest.Visible Then
                            If g_oAutoText.IsAutoTextKey(sKeyStr) Then
                                HandleAutoText(tdX, lKeyCodeEx)
                                If lKeyCodeEx > 0 Then
                                    g_oAutoBrackets.HandleBracket(tdX, dType, lKeyCodeEx, False)
                                End If
                            Else
                                g_oAutoBrackets.HandleBracket(tdX, dType, lKeyCodeEx, False)
                            End If
                        Else
                            g_oTextSuggest.ProcessKey(lKeyCodeEx, lModEx, "", "")
                        End If

                    End If

                ElseIf lModEx = 1 Then
                    If bDocIsReadOnly Then Exit Sub

                    ' Shifted keys follow the same autotext-then-bracket path, with the shifted
                    ' flag set to True. While the list is visible, every sub-branch forwards the
                    ' key to ProcessKey with the same arguments.
                    If Not g_oTextSuggest.Visible Then

                        If g_oAutoText.IsAutoTextKey(sKeyStr) Then
                            HandleAutoText(tdX, lKeyCodeEx)
                            If lKeyCodeEx > 0 Then
                                g_oAutoBrackets.HandleBracket(tdX, dType, lKeyCodeEx, True)
                            End If
                        Else
                            g_oAutoBrackets.HandleBracket(tdX, dType, lKeyCodeEx, True)
                        End If

                    ElseIf lKeyCodeEx = 190 OrElse lKeyCodeEx = 188 OrElse lKeyCodeEx = 186 OrElse lKeyCodeEx = 187 OrElse lKeyCodeEx = 222 Then
                        g_oTextSuggest.ProcessKey(lKeyCodeEx, lModEx, "", "")

                    ElseIf (lKeyCodeEx >= System.Windows.Forms.Keys.D0 And lKeyCodeEx <= System.Windows.Forms.Keys.D9) Then
                        g_oTextSuggest.ProcessKey(lKeyCodeEx, lModEx, "", "")
                    Else
                        g_oTextSuggest.ProcessKey(lKeyCodeEx, lModEx, "", "")

                    End If
                End If

                '''Catch all part stops here.

                If lKeyCodeEx = 0 Then
                    ' A translated code of zero means the key was consumed, so the caller's
                    ' KeyCode is zeroed as well.
                    KeyCode = 0
                End If

            Else

                '''Start priority level part, keys with no translation.

                If iMod = 0 Then
                    If bDocIsReadOnly Then Exit Sub

                    ' Unmodified Tab, LineFeed, Clear, Escape and keys from NumPad0 through Divide
                    ' in Keys order can trigger autotext when the list is hidden. When the list is
                    ' visible, each of them, Tab included, goes to ProcessKey.
                    If KeyCode = System.Windows.Forms.Keys.Tab OrElse _
                        KeyCode = System.Windows.Forms.Keys.LineFeed OrElse _
                        KeyCode = System.Windows.Forms.Keys.Clear OrElse _
                        KeyCode = System.Windows.Forms.Keys.Escape OrElse (KeyCode >= System.Windows.Forms.Keys.NumPad0 And _
                        KeyCode <= System.Windows.Forms.Keys.Divide) Then
                        If Not g_oTextSuggest.Visible Then
                            If g_oAutoText.IsAutoTextKey(KeyCode, iMod) Then
                                HandleAutoText(tdX, KeyCode)
                            End If
                        Else
                            If KeyCode = System.Windows.Forms.Keys.Tab Then
                                g_oTextSuggest.ProcessKey(KeyCode, iMod, "", "")
                            Else
                                g_oTextSuggest.ProcessKey(KeyCode, iMod, "", "")
                            End If
                        End If
                    ElseIf KeyCode = System.Windows.Forms.Keys.Up OrElse KeyCode = System.Windows.Forms.Keys.Down OrElse KeyCode = System.Windows.Forms.Keys.PageUp OrElse KeyCode = System.Windows.Forms.Keys.PageDown OrElse KeyCode = System.Windows.Forms.Keys.Left OrElse KeyCode = System.Windows.Forms.Keys.Right OrElse KeyCode = System.Windows.Forms.Keys.Home OrElse KeyCode = System.Windows.Forms.Keys.End Then
                        ' With the list hidden, a navigation key can expand autotext or reach
                        ' bracket handling. With the list visible, the key is forwarded to the
                        ' list.
                        If Not g_oTextSuggest.Visible Then
                            If g_oAutoText.IsAutoTextKey(KeyCode, iMod) Then
                                HandleAutoText(tdX, KeyCode)
                            Else
                                g_oAutoBrackets.HandleBracket(tdX, dType, KeyCode, False)
                            End If
                        Else
                            g_oTextSuggest.ProcessKey(KeyCode, iMod, "", "")

                            ' If the list is still open after ProcessKey, Up, Down, PageUp and
                            ' PageDown are zeroed so they move within the list instead of the
                            ' caret. Left, Right, Home and End still reach the editor.
                            If g_oTextSuggest.Visible Then
                                If KeyCode = System.Windows.Forms.Keys.Up OrElse KeyCode = System.Windows.Forms.Keys.Down OrElse KeyCode = System.Windows.Forms.Keys.PageUp OrElse KeyCode = System.Windows.Forms.Keys.PageDown Then
                                    KeyCode = 0
                                End If
                            End If
                        End If
                    Else
                        ' Any other unmodified, untranslated key closes the suggestion list.
                        If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()
                    End If

                ElseIf iMod = 2 Then
                    ' Untranslated Ctrl combinations are not acted on beyond the read-only exit.
                    If bDocIsReadOnly Then Exit Sub

                ElseIf iMod = 1 Then

                    ' This branch has no read-only check, so Shift combinations close the list in
                    ' read-only documents too.
                    If g_oTextSuggest.Visible Then g_oTextSuggest.Hide()

                End If

            End If

        ElseIf g_WindowHandler.ActiveEditorWindowType = ActiveEditorWindowTypeEnum.wtDesigner Then
            If g_oFormDesignerHook IsNot Nothing Then
                ' Arrow keys with Ctrl, Shift or Ctrl+Shift are passed to the form designer hook
                ' and then zeroed.
                If KeyCode = System.Windows.Forms.Keys.Right OrElse KeyCode = System.Windows.Forms.Keys.Down OrElse KeyCode = System.Windows.Forms.Keys.Left OrElse KeyCode = System.Windows.Forms.Keys.Up Then
                    If iMod = 2 Then
                        g_oFormDesignerHook.CtrlKeyPressedForDesigner(KeyCode)
                        KeyCode = 0 'prevents editing the code directly
                    ElseIf iMod = 1 Then
                        g_oFormDesignerHook.ShiftKeyPressedForDesigner(KeyCode)
                        KeyCode = 0 'prevents editing the code directly
                    ElseIf (iMod And 2) > 0 AndAlso (iMod And 1) > 0 AndAlso (iMod And 4) = 0 Then
                        g_oFormDesignerHook.CtrlShiftKeyPressedForDesigner(KeyCode)
                        KeyCode = 0 'prevents editing the code directly
                    End If
                End If
            End If
        End If
    End Sub

    Public Sub OnKeyUp(ByRef KeyCode As Short, ByRef AsciiAndShift As Short)

        Dim tdX As TextDocument
        Dim Shift As Short
        Dim iMod As Short
        Dim dType As String

        ' When a popup or modal window is up, key-up only closes an open suggestion list and does
        ' nothing else.
        If IsIntelliTypeVisible() OrElse IdeSupport.IsModalWindowDisplayed(g_dteMain) Then
            If g_oTextSuggest.Visible Then
                g_oTextSuggest.Hide()
                Exit Sub
            End If

        Else

            ' The names are swapped relative to OnKeyDown: here Shift holds the last decimal
            ' digit, which is the modifier, and iMod holds the rest.
            Shift = AsciiAndShift Mod 10
            iMod = (AsciiAndShift - Shift) / 10

            If m_bCanProcessKeyUp Then
                'this var is set to True on KeyDown

                dType = ""

                Try
                    tdX = CType(g_dteMain.ActiveWindow.Document.Object("TextDocument"), TextDocument)
                    dType = DocumentLanguage(tdX, False)
                Catch
                    dType = ""
                End Try

                If dType.Trim.Length > 0 Then

                    If KeyAnalyzer.KeyIsAlpha(KeyCode, Shift) Then
                        ' By key-up the edit is already in the buffer. Passing 0, 0 stops
                        ' GetAutoTextAliasAndBody from appending a character, so it simply
                        ' re-reads the word at the caret.
                        Call GetAutoTextAliasAndBody(0, 0, m_sAutoTextAlias, m_sAutoTextBody)
                        g_oTextSuggest.ProcessKey(KeyCode, Shift, m_sAutoTextAlias, m_sAutoTextBody)

                    ElseIf KeyAnalyzer.KeyIsDelBksp(KeyCode, Shift) Then
                        ' For Delete/Backspace, the alias and body fields are refreshed without a
                        ' ProcessKey call.
                        Call GetAutoTextAliasAndBody(0, 0, m_sAutoTextAlias, m_sAutoTextBody)

                    End If
                End If

            End If
        End If


    End Sub

    Private Sub GetAutoTextAliasAndBody(ByVal KeyCode As Short, ByVal Shift As Short, ByRef sAlias As String, ByRef sBody As String)

        ' Fills sAlias and sBody with the word before the caret and its expansion. Both stay empty
        ' in these cases: autotext disabled, no text document, unrecognised language, no caret
        ' point, empty word, caret inside a string, caret in a comment while comments are
        ' disabled, or no matching entry.
        Dim ptCursor As EditPoint
        Dim iCount As Integer

        Dim sWord As String = ""
        Dim sBodyTmp As String = ""
        Dim sAliasTmp As String = ""

        sAlias = ""
        sBody = ""

        If Not g_oAutoText.Enabled Then Exit Sub

        Dim tdX As TextDocument
        Try
            tdX = CType(g_dteMain.ActiveWindow.Document.Object("TextDocument"), TextDocument)
        Catch ex As Exception
            tdX = Nothing
        End Try
        If tdX Is Nothing Then Exit Sub


        If Not IsDocLangOKEx(tdX) Then Exit Sub

        Try
            ptCursor = tdX.Selection.ActivePoint.CreateEditPoint()
        Catch ex As Exception
            ptCursor = Nothing
        End Try

        If ptCursor Is Nothing Then Exit Sub

        ' GetLastWordEx loads the LastWord, IsInString and IsInComment state on the shared
        ' g_oAutoText, so it must run before any of them is read.
        g_oAutoText.GetLastWordEx(tdX)

        If KeyCode > 0 Then
            If Shift = 0 Or Shift = 1 Then

                ' The pending letter is appended in lowercase. Keys.A is 65, and 65 + 32 = 97,
                ' which is "a". Codes 97–122 are already lowercase ASCII and are used unchanged.
                ' Shift 0 and Shift 1 both give lowercase.
                If KeyCode >= System.Windows.Forms.Keys.A And KeyCode <= System.Windows.Forms.Keys.Z Then
                    sAliasTmp = Chr(KeyCode + 32)
                ElseIf KeyCode >= 97 And KeyCode <= 122 Then
                    sAliasTmp = Chr(KeyCode)
                End If
            End If
        End If

        ' This changes LastWord on the shared g_oAutoText object, not a local copy, so the
        ' appended letter stays there for whoever reads LastWord next.
        g_oAutoText.LastWord += sAliasTmp
        sWord = g_oAutoText.LastWord


        If sWord.Length = 0 Then Exit Sub

        If g_oAutoText.IsInString Then Exit Sub

        If Not g_oAutoText.EnabledInComments Then
            If g_oAutoText.IsInComment Then Exit Sub
        End If

        ' An empty result from CheckForAutoCode means the word has no autotext entry.
        sBodyTmp = g_oAutoText.CheckForAutoCode(tdX.Parent, iCount, True)

        If sBodyTmp.Length = 0 Then Exit Sub


        sAlias = sWord
        sBody = sBodyTmp

    End Sub

    'Function returns True if the text is posted inside a document
    ' other than CodeWindow
    Private Function HandleAutoText(ByVal tdX As TextDocument, ByRef KeyCode As Short) As Boolean

        ' Returns True only after an expansion has been inserted and KeyCode zeroed. Every early
        ' exit, and any exception during editing (which is swallowed), leaves the result False.
        Dim iCount As Integer
        Dim ptBeginningOfWord As EditPoint
        Dim ptEndOfAutoText As EditPoint
        Dim ptCursorPos As EditPoint
        Dim ptSelB As EditPoint
        Dim ptSelE As EditPoint
        Dim selX As TextSelection
        Dim ptTmp As EditPoint
        Dim uCtx As CUndoContext

        Dim sWord As String = ""
        Dim sBody As String = ""
        Dim sSB As String = ""
        Dim sSS As String = ""
        Dim sSE As String = ""
        Dim iSB As Integer
        Dim iSE As Integer
        Dim bResult As Boolean

        bResult = False

        If g_oAutoText.Enabled = True Then

            If IsDocLangOKEx(tdX) = True Then

                Try
                    ptBeginningOfWord = tdX.Selection.ActivePoint.CreateEditPoint
                Catch ex As Exception
                    ptBeginningOfWord = Nothing
                End Try

                If ptBeginningOfWord Is Nothing Then
                    Exit Function
                End If

                ' ptBeginningOfWord is the caret position captured before any edit, and the alias
                ' deletion below counts backwards from it.
                g_oAutoText.GetLastWordEx(tdX)
                sWord = g_oAutoText.LastWord


                If sWord.Length = 0 Then Exit Function

                If g_oAutoText.IsInString = True Then Exit Function

                If Not g_oAutoText.EnabledInComments Then
                    If g_oAutoText.IsInComment Then Exit Function
                End If


                ' CheckForAutoCode fills iCount, and ParseUDParameters receives that same value
                ' below.
                sBody = g_oAutoText.CheckForAutoCode(tdX.Parent, iCount, True)

                'List of words has been initialized with the cursor immediately after the alias to be replaced

                If sBody.Trim.Length <= 0 Then
                    Exit Function
                End If


                ' Formatting and parameter substitution run before the markers are parsed, so the
                ' marker positions refer to the final text.
                sBody = g_oAutoText.FormatCodeStringEx(sBody)
                sBody = g_oAutoText.ParseUDParameters(iCount, sBody)

                iSB = InStr(1, sBody, RW_SELBEGIN)

                If iSB > 0 Then

                    sBody = Replace(sBody, RW_SELBEGIN, "")
                    sBody = Replace(sBody, RW_CURSOR, "")

                    iSE = InStrRev(sBody, RW_SELEND)

                    If iSE > 0 Then
                        ' Only the last {SE} counts. Earlier copies are removed from the text
                        ' before it, then its position is found again. For example, "If
                        ' {SB}cond{SE} Then" gives sSB "If ", sSS "cond" and sSE " Then".
                        sBody = Replace(Mid(sBody, 1, iSE - 1), RW_SELEND, "") & Mid(sBody, iSE)
                        iSE = InStrRev(sBody, RW_SELEND)
                        sBody = Replace(sBody, RW_SELEND, "")
                    Else
                        ' With no {SE}, the selection runs to the end of the body. For example,
                        ' "x{SB}y" gives sSB "x", sSS "y" and sSE "".
                        iSE = sBody.Length + 1
                    End If
                    sSB = Mid(sBody, 1, iSB - 1)
                    sSS = Mid(sBody, iSB, iSE - iSB)
                    sSE = Mid(sBody, iSE)
                Else

                    sBody = Replace(sBody, RW_SELEND, "") 'if there is an end mark, but no begin mark
                    ' Without {SB}, {C} alone places the caret. For example, "Foo({C})" gives sSB
                    ' "Foo(" and sSS ")". Because iSE equals iSB, nothing is selected and the
                    ' caret lands between the parentheses.
                    iSB = InStr(sBody, RW_CURSOR)

                    If iSB > 0 Then
                        iSE = iSB
                        sBody = Replace(sBody, RW_CURSOR, "")
                        sSB = Mid(sBody, 1, iSB - 1)
                        sSS = Mid(sBody, iSB)
                        sSE = ""
                    End If
                End If

                selX = tdX.Selection
                ptCursorPos = selX.ActivePoint.CreateEditPoint

                uCtx = New CUndoContext
                uCtx.Init(g_dteMain)
                ' A single undo context makes the deletion and all insertions undo as one step.
                ' The Finally block closes it even if an edit throws.
                uCtx.OpenContext("Insert autotext entry: " & sWord, False)

                Try
                    'Delete the alias on the inserting document
                    ptCursorPos.MoveToPoint(ptBeginningOfWord)
                    ' A negative count deletes backwards, which removes the alias typed before the
                    ' caret.
                    ptCursorPos.Delete(0 - sWord.Length)

                    ' An empty "()" directly after the alias is deleted together with the alias.
                    If ptCursorPos.GetText(2).Equals("()") Then
                        ptCursorPos.Delete(2)
                    End If

                    If iSB > 0 Then
                        ' Edit points captured between the inserts mark the start of the expansion
                        ' (ptSelB), the start of the selected part (ptSelE) and its end
                        ' (ptEndOfAutoText).
                        ptSelB = ptCursorPos.CreateEditPoint

                        ptCursorPos.Insert(sSB)

                        ptSelE = ptCursorPos.CreateEditPoint

                        ptCursorPos.Insert(sSS)

                        ptEndOfAutoText = ptCursorPos.CreateEditPoint

                        ptCursorPos.Insert(sSE)

                        ptTmp = ptCursorPos.CreateEditPoint

                        ' SmartFormat reformats the whole inserted range, from ptSelB to the point
                        ' after sSE.
                        ptSelB.SmartFormat(CType(ptTmp, TextPoint))

                        ' The caret moves to the start of sSS, and the selection extends to its
                        ' end only when {SB} and {SE} enclosed text.
                        selX.MoveToPoint(CType(ptSelE, TextPoint), False)

                        If iSB < iSE Then
                            selX.MoveToPoint(CType(ptEndOfAutoText, TextPoint), True)
                        End If

                        KeyCode = 0
                        bResult = True

                    ElseIf Not sBody Is Nothing Then

                        ' With no markers, the body is inserted as it is and the caret ends after
                        ' it.
                        ptCursorPos.Insert(sBody)
                        KeyCode = 0
                        bResult = True
                    End If

                Catch ex As Exception

                Finally
                    If uCtx.IsOpen Then uCtx.CloseContext()
                    uCtx = Nothing
                End Try

            End If
        End If

        Return bResult

    End Function


    Private Function KeyPriorityLevel_Alphas(ByVal KeyCode As Short _
        , ByVal Shift As Short) As Boolean

        ' A-Z counts only with no modifier or Shift; any other modifier value fails this test.
        If KeyCode >= System.Windows.Forms.Keys.A And _
            KeyCode <= System.Windows.Forms.Keys.Z Then

            If Shift = 0 Or _
                Shift = 1 Then
                Return True
            End If

        ElseIf 0 And KeyCode >= System.Windows.Forms.Keys.D0 And _
            KeyCode <= System.Windows.Forms.Keys.D9 AndAlso _
            Shift = 0 Then
            Return True
        End If

        Return False

    End Function


    Private Function KeyPriorityLevel_Numbers(ByVal KeyCode As Short _
        , ByVal Shift As Short) As Boolean

        ' Called with the translated code and modifier, and accepts only the top-row D0-D9 with no
        ' modifier.
        If (KeyCode >= System.Windows.Forms.Keys.D0 And _
            KeyCode <= System.Windows.Forms.Keys.D9 AndAlso _
            Shift = 0) Then
            Return True
        End If

        Return False

    End Function


    Private Function KeyPriorityLevel_ExtendedAlphas(ByVal KeyCode As Short _
        , ByVal Shift As Short) As Boolean
        Return False 'disabled. not used

    End Function


    Private Function KeyPriorityLevel_Space(ByVal KeyCode As Short _
        , ByVal Shift As Short) As Boolean

        ' Space is accepted with modifier 0, 1 or 2; Ctrl+Shift (3) is rejected.
        If KeyCode = Keys.Space Then

            If (Shift = 0 Or Shift = 2) Or _
                Shift = 1 Then
                Return True
            End If

        End If

        Return False

    End Function


    Private Function KeyPriorityLevel_DelBksp(ByVal KeyCode As Short _
        , ByVal Shift As Short) As Boolean

        ' Backspace qualifies with any modifier, but Delete only when unmodified or with Shift.
        If KeyCode = Keys.Back Then 'bksp
            Return True

        ElseIf KeyCode = Keys.Delete Then 'del
            If (Shift = 0 Or _
                Shift = 1) Then
                Return True
            End If

        End If

        Return False

    End Function


    Private Function KeyPriorityLevel_Enter(ByVal KeyCode As Short _
        , ByVal Shift As Short) As Boolean

        ' Enter is accepted with modifier 0, 1 or 2, like Space.
        If KeyCode = Keys.Enter Then

            If (Shift = 0 Or Shift = 2) Or _
                Shift = 1 Then
                Return True
            End If

        End If

        Return False

    End Function


    Private Function IsDocLangOKEx(ByVal tdX As TextDocument) As Boolean

        ' A non-empty language string is what marks a document as supported.
        Return DocumentLanguage(tdX, False).Length > 0

    End Function

    ' Tests whether the intellitype box is currently visible
    ' so that the code smart window isnt shown.

    Private Function IsIntelliTypeVisible() As Boolean

        Dim lngIntellitype As Integer
        Dim blnIsVisible As Boolean

        blnIsVisible = False

        'window with name="VsCompletorPane" is drop down box,

        lngIntellitype = FindWindowEx(0, 0, "VsCompletorPane", vbNullString)

        ' FindWindowEx returns 0 when no top-level window of that class exists. A window that
        ' exists but is hidden also counts as not visible.
        If lngIntellitype > 0 Then
            blnIsVisible = IsWindowVisible(lngIntellitype) <> 0
        End If

        Return blnIsVisible

    End Function


    Private Sub GoToNextCodeFunction(ByVal tdX As TextDocument)

        If Not Globals.Utils.IsDocLangOK(tdX.Parent, True) Then Exit Sub

        Dim pt As EditPoint
        Dim iLastLine As Integer
        Dim iCallerStartLN As Integer
        Dim oCf As CodeElement
        Dim iStartLine As Integer

        Dim supp As CSuppGlobal
        Dim eArrow As Boolean

        ' Moves the caret to the first code element below the one that contains it. The search
        ' starts one line past the end of the containing element, or at the caret when there is
        ' none.
        iLastLine = tdX.EndPoint.Line
        iCallerStartLN = tdX.Selection.ActivePoint.Line

        supp = New CSuppGlobal

        oCf = supp.CEFP(tdX.Parent, tdX.Selection.ActivePoint, CEFP_MaxDepth.depthFields)

        If Not oCf Is Nothing Then
            Try
                pt = oCf.EndPoint.CreateEditPoint
                pt.LineDown()
            Catch ep As Exception
                'Moving to the next member from between members of "group 1"
            End Try
        End If

        If pt Is Nothing Then pt = tdX.Selection.ActivePoint.CreateEditPoint

        oCf = supp.CEFP_FirstBelow(tdX.Parent, eArrow, pt.CreateEditPoint, CEFP_MaxDepth.depthFields)

        If Not oCf Is Nothing Then

            Try
                iStartLine = oCf.StartPoint.Line
                If iStartLine > iCallerStartLN Then
                    tdX.Selection.LineDown(False, iStartLine - iCallerStartLN)
                    tdX.Selection.StartOfLine(vsStartOfLineOptions.vsStartOfLineOptionsFirstText, False)
                End If
            Catch ep As Exception
            End Try
        End If

    End Sub


    Public Sub New(ByVal oCmdSpy As CCommandsSpy)

        ' The key map and the read-only setting are prepared before m_oCmdSpy is assigned, so both
        ' exist when the first AfterExecute event arrives.
        m_oSF = New CStatus
        m_oSF.Init(g_dteMain)
        m_oKeyMapCollection = New KeyMapCollection
        m_oKeyMapCollection.Init()

        m_bCanEditReadOnlyFiles = GetDocReadOnlyBehavior()

        m_oCmdSpy = oCmdSpy

    End Sub

    Public Sub Shutdown()

        ' On Error Resume Next lets each later release run even if an earlier one throws.
        On Error Resume Next

        m_oSF = Nothing

        If Not m_oCmdSpy Is Nothing Then
            m_oCmdSpy.Shutdown()
            m_oCmdSpy = Nothing
        End If

        If Not m_oKeyMapCollection Is Nothing Then
            m_oKeyMapCollection.ShutDown()
            m_oKeyMapCollection = Nothing
        End If
    End Sub


    Public Function HandleCommand(ByVal CmdName As String) As Boolean

        Dim bRes As Boolean

        bRes = True

        ' The Select has only Case Else, so every command name returns False.
        Select Case CmdName
            Case Else
                bRes = False
        End Select

        Return bRes

    End Function

    Private Function CanEditDocument(ByVal docX As EnvDTE.Document) As Boolean

        Dim bIsSavableDoc As Boolean

        bIsSavableDoc = False
        ' A Nothing document returns the default False.
        If docX Is Nothing Then Exit Function

        bIsSavableDoc = Not docX.ReadOnly

        If Not bIsSavableDoc Then
            ' A read-only document under source control is treated as editable. Any other
            ' read-only document follows the cached registry setting.
            If Not docX.ProjectItem Is Nothing AndAlso g_dteMain.SourceControl.IsItemUnderSCC(docX.ProjectItem.FileNames(1)) Then
                bIsSavableDoc = True
            Else
                bIsSavableDoc = m_bCanEditReadOnlyFiles
            End If
        End If

        CanEditDocument = bIsSavableDoc

    End Function


    Private Function GetDocReadOnlyBehavior() As Boolean

        ' Any failure while reading the setting leaves bValue False, which treats read-only files
        ' as not editable.
        On Error Resume Next

        Dim settings As CAppSettings
        Dim bValue As Boolean
        Dim oDefaultSetting As Object
        Dim bIsDoVS70 As Boolean

        settings = New CAppSettings
        bValue = False

        ' Any version string containing "7.0" reads the 7.0 key; every other version reads the 7.1
        ' key.
        bIsDoVS70 = g_dteMain.Version.IndexOf("7.0") >= 0

        settings.Init("Microsoft", "VisualStudio")
        settings.RootKey = ESettingsRoot.HKEY_CURRENT_USER

        If bIsDoVS70 Then
            oDefaultSetting = 0
            ' A missing value falls back to 0, which becomes False. Option Strict Off lets the
            ' returned value convert to Boolean implicitly.
            bValue = settings.GetSetting("7.0\SourceControl", "AllowUncontrolledInMemoryEditing", oDefaultSetting)
        Else
            oDefaultSetting = 0
            bValue = settings.GetSetting("7.1\SourceControl", "AllowUncontrolledInMemoryEditing", oDefaultSetting)
        End If

        settings = Nothing

        Return bValue

    End Function


    Private Sub m_oCmdSpy_AfterExecute(ByVal Guid As String, ByVal ID As Integer, ByVal CustomIn As Object, ByVal CustomOut As Object) Handles m_oCmdSpy.AfterExecute

        ' After the command with this GUID and ID 264 finishes, the registry flag is re-read, so
        ' CanEditDocument uses the value current after that command.
        If Guid = "{5EFC7975-14BC-11CF-9B2B-00AA00573819}" Then
            If ID = 264 Then m_bCanEditReadOnlyFiles = GetDocReadOnlyBehavior()
        End If

    End Sub

End Class
End Namespace
