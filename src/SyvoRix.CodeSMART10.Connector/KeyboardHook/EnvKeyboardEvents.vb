Option Explicit On

Imports SyvoRix.CodeSMART10.Various
Imports SyvoRix.CodeSMART10.Various.SubsystemAutoText


Namespace KeyboardHook

    ''' <summary>
    ''' Processes keyboard events for editor windows
    ''' </summary>
    Friend Class EnvKeyboardEvents

        ''' <summary>reusable string constants used by IDE autotext</summary>
        Const RW_SELBEGIN As String = "{SB}"
        Const RW_SELEND As String = "{SE}"
        Const RW_CURSOR As String = "{C}"

        ''' <summary>CodeSMART SharedFunctions object</summary>
        Private m_oSF As AxCsTinyToolsNet10.CStatus

        ''' <summary>If an autotext alias exists at the cursor it is stored here</summary>
        Private m_sAutoTextAlias As String = ""
        ''' <summary>If an autotext alias exists at the cursor its body stored here</summary>
        Private m_sAutoTextBody As String = ""
        ''' <summary>If an autotext alias exists at the cursor the macro id is stored here</summary>
        Private m_iMacroID As Integer

        ''' <summary>Used to check whether key repeat occurs</summary>
        Private last_KeyCode As Short
        Private last_Shift As Short

        Private m_oKeyMapCollection As KeyMapCollection

        Private WithEvents m_oCmdSpy As EnvDTE.CommandEvents

        ''' <summary>gets the current vbi readonly documents behavior </summary>
        Private m_bCanEditReadOnlyFiles As Boolean = False

        Private WithEvents m_oWindowEvents As EvveTia.CWindowHandler

        Private m_tdActiveTextDocument As EnvDTE.TextDocument
        Private m_bReadOnly As Boolean

        Private WithEvents m_oAutoText As AutoText = Nothing
        Private m_sLang As String = ""
        Private m_bLangIsOK As Boolean = False
        Private m_bEscPressed As Boolean

#Region " PUBLIC MEMBERS "
        ''' <summary>
        ''' Initialization takes place here
        ''' </summary>
        Public Sub New()
            m_oSF = New AxCsTinyToolsNet10.CStatus
            m_oSF.Init(GlobalTypes.g_dteMain)

            m_oKeyMapCollection = New KeyMapCollection
            m_oKeyMapCollection.Init()

            ' The read-only setting is read once here and again only when the Options dialog
            ' closes.
            m_bCanEditReadOnlyFiles = GetDocReadOnlyBehavior()

            m_oCmdSpy = GlobalTypes.g_dteMain.Events.CommandEvents("{00000000-0000-0000-0000-000000000000}", 0)

            m_oWindowEvents = New EvveTia.CWindowHandler
            m_oWindowEvents.Init(GlobalTypes.g_dteMain)

        End Sub

        ''' <summary>
        ''' Make sure nothing breaks upon shutdown.
        ''' </summary>
        Public Sub Shutdown()
            ' Each cleanup step is attempted even if an earlier one throws.
            On Error Resume Next

            m_oWindowEvents.Shutdown()

            m_oSF = Nothing
            m_oCmdSpy = Nothing
            m_oAutoText = Nothing

            If Not m_oKeyMapCollection Is Nothing Then
                m_oKeyMapCollection.ShutDown()
                m_oKeyMapCollection = Nothing
            End If

        End Sub

        Public Sub OnKeyDown(ByRef KeyCode As Short, ByRef AsciiAndShift As Short)
            If m_bReadOnly Then
                Exit Sub
            End If

            If m_tdActiveTextDocument Is Nothing Then
                Exit Sub
            End If

            If Not m_bLangIsOK Then
                Exit Sub
            End If

            If GlobalTypes.g_WindowHandler.ActiveEditorWindowType <> Utility.ActiveEditorWindowTypeEnum.wtTextDocument Then
                Exit Sub
            End If

            ' The shared AutoText object is bound to the WithEvents field the first time it
            ' exists, and it is never replaced after that.
            If m_oAutoText Is Nothing Then
                If Not GlobalTypes.g_oAutoText Is Nothing Then
                    m_oAutoText = GlobalTypes.g_oAutoText
                End If
            End If

            'in the rest of the code below the KEYSHIFT value is expanded to its components
            Dim KEYSHIFT As Short
            ' AsciiAndShift packs the character code and the shift state as code * 10 + shift, so
            ' the shift state must be a single digit. For example, 651 gives shift 1 and character
            ' 65.
            KEYSHIFT = CShort(AsciiAndShift Mod 10)

            Dim KEYASCII As Short
            ' Subtracting the shift digit first keeps the division exact: (651 - 1) / 10 = 65.
            KEYASCII = CShort((AsciiAndShift - KEYSHIFT) / 10)

            Dim sKeyChar As String = ""

            'we turn off any potentially highlighted matches
            'so they don't persist during editing
            m_bEscPressed = False
            ' Esc keeps the current highlights and records the press, so OnKeyUp does not reopen
            ' the tip window.
            If KeyCode <> 27 Then '27=esc
                GlobalTypes.g_oAutoText.ClearHighlights()
            Else
                m_bEscPressed = True
            End If

            GlobalTypes.g_oAutoText.HideTipWindow()

            ' Navigation keys (arrows, page, home, end) skip everything below, so the last alias
            ' found is kept.
            If KeyCode <> 40 Then           'down
                If KeyCode <> 38 Then       'up
                    If KeyCode <> 37 Then   'left
                        If KeyCode <> 39 Then   'right
                            If KeyCode <> 34 Then   'pgdn
                                If KeyCode <> 33 Then   'pgup
                                    If KeyCode <> 36 Then   'home
                                        If KeyCode <> 35 Then   'end
                                            ' Any other key clears the pending alias before it is
                                            ' analysed again.
                                            m_sAutoTextAlias = ""
                                            m_sAutoTextBody = ""

                                            If Not Utility.IdeSupport.IsModalWindowDisplayed(GlobalTypes.g_dteMain) Then

                                                'here we test to see if the entry is NOT any kind of alpha char nor any kind of space nor any kind of delete or backspace
                                                Dim iUSKBKeyCode As Int16
                                                Dim iUSKBShift As Int16

                                                ' Only keys that are not letters, spaces, delete or
                                                ' backspace are looked up in the keymaps. Letters
                                                ' and the rest keep iUSKBKeyCode and iUSKBShift at
                                                ' 0.
                                                If KeyAnalyzer.KeyIsAlpha(KeyCode, KEYSHIFT) Then
                                                    'skip keys that are alpha
                                                ElseIf KeyAnalyzer.KeyIsSpace(KeyCode, KEYSHIFT) Then
                                                    'skip keys that are space
                                                ElseIf KeyAnalyzer.KeyIsDelBksp(KeyCode, KEYSHIFT) Then
                                                    'skip keys that are a delete or a backspace
                                                Else
                                                    'if the key is anything else then it must be some kind of numeric, punctuation or text formatting key
                                                    '  so we look the symbol up in the keymaps

                                                    'test to see if keyboard layout or inputlanguage has changed
                                                    m_oKeyMapCollection.RebuildCollectionIfKbLayoutChanged()
                                                    'checks whether the keymap for the given lang exists (builds it on the fly if needed)
                                                    m_oKeyMapCollection.CheckKeyDataExistence(KEYASCII, KeyCode, KEYSHIFT)

                                                    'get the char replacement value for the given key
                                                    Try
                                                        m_oKeyMapCollection.USKBCharKeyCodeAndShift(KeyCode, KEYSHIFT, sKeyChar, iUSKBKeyCode, iUSKBShift)
                                                    Catch
                                                        ' -1 marks a failed lookup, which excludes the
                                                        ' bracket branch below.
                                                        iUSKBKeyCode = -1
                                                        iUSKBShift = -1
                                                    End Try
                                                End If

                                                If KeyAnalyzer.KeyIsAlpha(KeyCode, KEYSHIFT) Then
                                                    'CASE KEY IS ALPHA
                                                    'get the new autotext bits if any depending on the new KeyCode and Shift
                                                    GetAutoTextAliasAndBody(KeyCode, KEYSHIFT)
                                                    last_KeyCode = KeyCode
                                                    last_Shift = KEYSHIFT

                                                Else
                                                    If KeyAnalyzer.KeyIsSpace(KeyCode, KEYSHIFT) Then
                                                        'CASE KEY IS SPACE

                                                    ElseIf KeyAnalyzer.KeyIsDelBksp(KeyCode, KEYSHIFT) Then
                                                        'CASE KEY IS DELETE OR BACKSPACE

                                                    ElseIf KeyAnalyzer.KeyIsEnter(KeyCode, KEYSHIFT) Then
                                                        'CASE KEY IS ENTER

                                                    ElseIf KeyAnalyzer.KeyIsNumber(iUSKBKeyCode, iUSKBShift) Then
                                                        'CASE KEY IS NUMERIC
                                                        'handle here the case of numeric characters

                                                        'this way numbers get included in the last word at the caret position
                                                        If iUSKBKeyCode = 0 Then
                                                            ' A key that maps to no printable value is returned
                                                            ' as 0.
                                                            KeyCode = 0
                                                        End If

                                                        GlobalTypes.g_oAutoText.GetLastWordEx(m_tdActiveTextDocument, False)

                                                    ElseIf m_sLang.Trim.Length > 0 AndAlso m_sLang <> "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}" AndAlso GlobalTypes.g_oXmlCommentsInserter.IsXMLSpecialKey(iUSKBKeyCode, iUSKBShift, sKeyChar, m_tdActiveTextDocument, m_sLang) Then
                                                        'CASE KEY IS AN XML COMMENT SPECIAL KEY

                                                        KeyCode = 0

                                                    ElseIf iUSKBKeyCode = 190 And iUSKBShift = 0 Then
                                                        'CASE KEY IS PUNCTUATION POINT/FULLSTOP/PERIOD character

                                                        InsertAutoTextIfNeeded(m_tdActiveTextDocument, KeyCode, True)

                                                    ElseIf iUSKBKeyCode <> -1 AndAlso iUSKBShift <> -1 Then

                                                        If m_sLang.Trim.Length > 0 AndAlso (iUSKBKeyCode = 57 OrElse iUSKBKeyCode = 219 OrElse iUSKBKeyCode = 222) Then
                                                            'CASE KEY IS '('  OR  '['  OR '"'
                                                            Dim IsLeftBracket As Boolean = CBool(IIf(iUSKBShift = 0, False, IIf(iUSKBShift = 1, True, False)))
                                                            GlobalTypes.g_oAutoBrackets.HandleBracket(m_tdActiveTextDocument, m_sLang, iUSKBKeyCode, IsLeftBracket)
                                                        End If


                                                        If iUSKBKeyCode = 0 Then
                                                            KeyCode = 0
                                                        End If
                                                    ElseIf KeyCode = 9 AndAlso KEYSHIFT = 1 Then
                                                        'For some reason SHift+Tab raises event BEFORE key value is nullified
                                                        InsertAutoTextIfNeeded(m_tdActiveTextDocument, KeyCode, False)
                                                    End If

                                                End If

                                            End If

                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            End If

        End Sub

        Public Sub OnKeyUp(ByRef KeyCode As Short, ByRef AsciiAndShift As Short)
            If m_bReadOnly Then
                Exit Sub
            End If

            If Not m_bLangIsOK Then
                Exit Sub
            End If

            Dim KEYSHIFT As Short
            KEYSHIFT = CShort(AsciiAndShift Mod 10)

            If KeyAnalyzer.KeyIsAlpha(KeyCode, KEYSHIFT) Then
                'if the key differs from the previous keystroke but the shift is the same
                'then we must get the changed autotext contents if any
                If KeyCode <> last_KeyCode Then
                    If KEYSHIFT = last_Shift Then

                        'get the new autotext bits if any
                        GetAutoTextAliasAndBody(0, 0)
                    End If
                End If

                'CASE KEY IS ALPHA

                'if an autotext alias was found then we start showing the marks
                If (m_sAutoTextAlias.Length > 0) Then
                    If Not GlobalTypes.g_oAutoText Is Nothing Then
                        GlobalTypes.g_oAutoText.HiglightLastAT()
                        ' Esc pressed on key-down shows the highlight but not the tip window.
                        If Not m_bEscPressed Then
                            GlobalTypes.g_oAutoText.ShowTipWindow(m_sAutoTextBody, GlobalTypes.g_oAutoText.LastWord, GlobalTypes.g_dteMain.MainWindow.HWnd)
                        End If
                    End If
                End If


            ElseIf KeyAnalyzer.KeyIsDelBksp(KeyCode, KEYSHIFT) Then
                'CASE KEY IS DELETE OR BACKSPACE
                'refresh the last word at the caret position

                If Not GlobalTypes.g_oAutoText Is Nothing Then
                    GlobalTypes.g_oAutoText.GetLastWordEx(m_tdActiveTextDocument, False)
                End If
            End If

        End Sub

#End Region

#Region " UTILITY PROPERTIES AND THEIR METHODS "

        Private Sub GetAutoTextAliasAndBody(ByVal KeyCode As Short, ByVal Shift As Short, Optional ByVal NextCharIsPoint As Boolean = False)
            Dim sLastWord As String = ""
            Dim sAutoTextBody As String = ""
            Dim iMacroID As Integer
            Dim sTempKeyChar As String = ""

            ' The alias and body are cleared first, so every early exit leaves no stale expansion
            ' behind.
            m_sAutoTextAlias = ""
            m_sAutoTextBody = ""

            If Not GlobalTypes.g_oAutoText.Enabled Then
                'if autotext is disabled we quit
                Exit Sub
            End If
            If Not m_bLangIsOK Then
                'if the lang is not supported by this extension we quit
                Exit Sub
            End If


            If GlobalTypes.g_oAutoText.GetLastWordEx(m_tdActiveTextDocument, NextCharIsPoint) Then

                ' On key-down the typed letter is appended here. Callers that pass 0 rely on the
                ' word as it already reads in the document.
                If KeyCode > 0 Then
                    If Shift = 0 OrElse Shift = 1 Then
                        ' A-Z is lowered by adding 32, so KeyCode 80 becomes "p". Only shift
                        ' states 0 and 1 append a letter.
                        If (KeyCode >= 65 AndAlso KeyCode <= 90) Then
                            'implicit non-English characters conversion (if input language is different)
                            'convert uppercase to lowercase (most autotext entries are lowercase so keep this consistent)
                            sTempKeyChar = Chr(KeyCode + 32)

                        ElseIf (KeyCode >= 97 AndAlso KeyCode <= 122) Then
                            'implicit non-English characters conversion (if input language is different)
                            'if in lowercase do nothing...
                            sTempKeyChar = Chr(KeyCode)
                        End If
                    End If
                End If

                GlobalTypes.g_oAutoText.LastWord &= sTempKeyChar

                sLastWord = GlobalTypes.g_oAutoText.LastWord

                ' A non-zero length counts as True here.
                If sLastWord.Length Then

                    'gets the autotext body for the last word if any
                    sAutoTextBody = GlobalTypes.g_oAutoText.GetAutoTextBodyIfAny(m_tdActiveTextDocument.Parent, iMacroID)

                    If sAutoTextBody.Length Then

                        'remember the autotext to be shown if found
                        m_sAutoTextAlias = sLastWord
                        m_sAutoTextBody = sAutoTextBody
                        m_iMacroID = iMacroID
                    End If

                End If
            End If


        End Sub

        Private Function InsertAutoTextIfNeeded(ByVal tdX As EnvDTE.TextDocument, ByRef KeyCode As Short, Optional ByVal NextCharIsPoint As Boolean = False) As Boolean
            ' Only one trigger is active: the period when UseShiftTab is off, and Shift+Tab when
            ' it is on. Any other call returns False without changes.
            If Not GlobalTypes.g_oAutoText.UseShiftTab Then
                If NextCharIsPoint Then
                    GetAutoTextAliasAndBody(0, 0, NextCharIsPoint)
                Else
                    Return False
                End If
            Else
                If Not NextCharIsPoint Then
                    GetAutoTextAliasAndBody(0, 0)
                Else
                    Return False
                End If
            End If
            Dim srcString As String = m_sAutoTextBody
            Dim sPref As String = ""
            Dim sSel As String = ""
            Dim sSub As String = ""
            Dim UserPos As Integer
            Dim iRWSelEnd As Integer

            Dim oEP1 As EnvDTE.EditPoint
            Dim oEP2 As EnvDTE.EditPoint
            Dim oEP3 As EnvDTE.EditPoint
            Dim oEP4 As EnvDTE.EditPoint
            Dim DoDelete As Boolean = False

            ' A body that is empty or only whitespace inserts nothing.
            If Not (srcString.Trim.Length > 0) Then
                Return False
            End If

            Dim tsR As EnvDTE.TextSelection
            Dim ucR As DraraRen.CUndoContext
            Dim oEPX As EnvDTE.EditPoint

            Try
                ' The caret position is captured before the body is processed. If no edit point
                ' can be made, nothing is inserted.
                oEPX = tdX.Selection.ActivePoint.CreateEditPoint
            Catch
                Trace.Write("EnvKeyboardEvents.InsertAutoTextIfNeeded: EXITING, could not create edit point at active position")
                Return False
            End Try

            'handling of the autotext body if any

            srcString = GlobalTypes.g_oAutoText.FormatCodeStringEx(srcString)
            srcString = GlobalTypes.g_oAutoText.ParseUDParameters(m_iMacroID, srcString)

            UserPos = InStr(1, srcString, RW_SELBEGIN, CompareMethod.Binary)

            If UserPos > 0 Then

                'remove Selection Start marker if any
                srcString = Replace(srcString, RW_SELBEGIN, "", , , CompareMethod.Binary)

                'remove cursor marker placeholder if any
                srcString = Replace(srcString, RW_CURSOR, "", , , CompareMethod.Binary)

                'remove Selection End marker if any
                iRWSelEnd = InStrRev(srcString, RW_SELEND, , CompareMethod.Binary)
                If iRWSelEnd > 0 Then
                    ' This drops every {SE} except the last one. For example, "a{SE}b{SE}c"
                    ' becomes "ab{SE}c".
                    srcString = Replace(Mid(srcString, 1, iRWSelEnd - 1), RW_SELEND, "", , , CompareMethod.Binary) & Mid(srcString, iRWSelEnd)

                    ' Searching again gives the last {SE} position in the marker-free text, which
                    ' is 3 for "ab{SE}c", so it can be used as a Mid index once the marker is
                    ' gone.
                    iRWSelEnd = InStrRev(srcString, RW_SELEND, , CompareMethod.Binary)
                    srcString = Replace(srcString, RW_SELEND, "", , , CompareMethod.Binary)
                Else
                    ' With no {SE}, the selection runs to the end of the body and sSub is empty.
                    iRWSelEnd = srcString.Length + 1
                End If

                ' UserPos is where {SB} was, so after removing it UserPos is the first character
                ' of the selected part. For "x{SB}y{SE}z": sPref "x", sSel "y", sSub "z".
                sPref = Mid(srcString, 1, UserPos - 1)
                sSel = Mid(srcString, UserPos, iRWSelEnd - UserPos)
                sSub = Mid(srcString, iRWSelEnd)

            Else

                'remove Selection End marker if any
                srcString = Replace(srcString, RW_SELEND, "", , , CompareMethod.Binary)

                UserPos = InStr(srcString, RW_CURSOR, CompareMethod.Binary)
                If UserPos > 0 Then

                    ' The selection end equals the start, so the caret is placed at the {C}
                    ' position and nothing is selected.
                    iRWSelEnd = UserPos

                    'remove cursor marker
                    srcString = Replace(srcString, RW_CURSOR, "", , , CompareMethod.Binary)

                    sPref = Mid(srcString, 1, UserPos - 1)
                    sSel = Mid(srcString, UserPos)
                    sSub = ""
                End If

            End If


            ucR = New DraraRen.CUndoContext
            ucR.Init(GlobalTypes.g_dteMain)

            ' All edits happen inside one undo context, so a single undo reverts the whole
            ' expansion.
            ucR.OpenContext("Insert autotext entry: " & m_sAutoTextAlias, True)
            Try
                tsR = tdX.Selection

                If KeyCode = 0 Then
                    tsR.Insert(" ", 1)
                    tsR.Delete(-1)
                End If

                oEP1 = tsR.ActivePoint.CreateEditPoint
                oEP1.MoveToPoint(oEPX)
                If Not GlobalTypes.g_oAutoText.UseShiftTab And NextCharIsPoint Then
                    ' When a period triggers the expansion, one character more than the alias is
                    ' removed. For alias "prop", 5 characters are deleted. This count must match
                    ' the word that GetLastWordEx finds with NextCharIsPoint set.
                    oEP1.Delete(-m_sAutoTextAlias.Length - 1)
                Else
                    oEP1.Delete(-m_sAutoTextAlias.Length)
                End If


                ' A "()" right after the alias is removed so it does not follow the expanded text.
                If oEP1.GetText(2).Equals("()") Then
                    'Delete trailling parentheses if any
                    oEP1.Delete(2)
                End If

                ' UserPos is 0 only when the body had neither {SB} nor {C}, and then the whole
                ' body is inserted as is.
                If UserPos > 0 Then

                    Dim oEPStart As EnvDTE.EditPoint = oEP1.CreateEditPoint
                    oEP1.Insert(sPref)

                    oEP3 = oEP1.CreateEditPoint
                    oEP1.Insert(sSel)

                    oEP4 = oEP1.CreateEditPoint
                    oEP1.Insert(sSub)

                    'perform smart format
                    oEP2 = oEP1.CreateEditPoint

                    ' Formatting covers everything just inserted, from before sPref to after sSub.
                    oEPStart.SmartFormat(oEP2)

                    'move the cursor to the selection start
                    'and select up to the selection end if iRWSelEnd > UserPos
                    tsR.MoveToPoint(oEP3, False)
                    ' The selection is extended only when the selected part is not empty.
                    ' Otherwise the caret is simply left at oEP3.
                    If UserPos < iRWSelEnd Then
                        tsR.MoveToPoint(oEP4, True)
                    End If

                    ' KeyCode is ByRef here and in OnKeyDown, so the caller gets 0 back in place
                    ' of the key that triggered the expansion.
                    KeyCode = 0

                    DoDelete = True

                ElseIf Not srcString Is Nothing Then

                    oEP1.Insert(srcString)

                    KeyCode = 0

                    DoDelete = True
                End If

            Catch
            Finally
                ' The undo context is closed even when an edit throws, so it is never left open.
                If Not ucR Is Nothing Then
                    If ucR.IsOpen Then
                        ucR.CloseContext()
                    End If
                End If
            End Try

            Return DoDelete

        End Function


        ''' <summary>
        ''' Verifies that the document can be edited
        ''' </summary>
        Private Function CanEditDocument(ByVal docX As EnvDTE.Document) As Boolean
            Dim bCanEdit As Boolean = False

            If Not docX Is Nothing Then
                bCanEdit = Not docX.ReadOnly

                If Not bCanEdit Then

                    ' FileNames is 1-based. A read-only file under source control is always
                    ' treated as editable.
                    If Not docX.ProjectItem Is Nothing AndAlso GlobalTypes.g_dteMain.SourceControl.IsItemUnderSCC(docX.ProjectItem.FileNames(1)) Then
                        bCanEdit = True
                    Else
                        ' Any other read-only file is editable only if the IDE setting allows
                        ' in-memory editing.
                        bCanEdit = m_bCanEditReadOnlyFiles
                    End If
                End If
            End If

            Return bCanEdit
        End Function

        ''' <summary>
        ''' Gets the current readonly documents behavior
        ''' </summary>
        Private Function GetDocReadOnlyBehavior() As Boolean
            ' Any failure leaves bResult False, so read-only files are then treated as not editable.
            On Error Resume Next

            Dim appsetX As DraraRen.CAppSettings = New DraraRen.CAppSettings
            Dim bResult As Boolean = False

            With appsetX
                .Init("Microsoft", "VisualStudio")
                .RootKey = DraraRen.ESettingsRoot.eSettingsRoot_HKeyCurrentUser
                Dim sVS As String = "8.0"

                ' Only the 9.0 registry root is detected, and every other root reads the 8.0 key.
                If GlobalTypes.g_dteMain.RegistryRoot.EndsWith("9.0") Then
                    sVS = "9.0"
                Else
                End If

                bResult = CBool(.GetSetting(sVS & "\SourceControl", "AllowUncontrolledInMemoryEditing", 0))
            End With
            appsetX = Nothing

            Return bResult
        End Function

#End Region

#Region "EVENT HANDLERS"

        Private Sub m_oCmdSpy_AfterExecute(ByVal Guid As String, ByVal ID As Integer, ByVal CustomIn As Object, ByVal CustomOut As Object) Handles m_oCmdSpy.AfterExecute
            ' The setting is read again when the Options dialog closes, so a change applies
            ' without reloading.
            If Guid = "{5EFC7975-14BC-11CF-9B2B-00AA00573819}" AndAlso ID = 264 Then
                '{#264, Tools.Options Dialog close}

                m_bCanEditReadOnlyFiles = GetDocReadOnlyBehavior()
                Exit Sub
            End If

            'when receiving character commands
            If Guid.Equals("{1496A755-94DE-11D0-8C3F-00C04FC2AAE2}") Then
                'we react only to those keys that could have changed the current method/property/event

                Select Case ID

                    ' Only these command IDs refresh the XML preview.
                    Case 7, 9, 11, 13, 27, 29

                        If Not GlobalTypes.g_oPreviewXML Is Nothing Then
                            GlobalTypes.g_oPreviewXML.OnKeyUp()
                        End If

                End Select

            End If

        End Sub

        Private Sub m_oAutoText_ShowAutoTextManager(ByVal seek As Boolean) Handles m_oAutoText.ShowAutoTextManager
            If Not GlobalTypes.g_oAutoText Is Nothing Then
                GlobalTypes.g_oAutoText.ShowManager(seek, False)
            End If
        End Sub

        Private Sub m_oWindowEvents_WindowActivated(ByVal GotFocus As EnvDTE.Window, ByVal LostFocus As EnvDTE.Window) Handles m_oWindowEvents.WindowActivated

            ' The document is reset first, so a window with no text document leaves it Nothing and
            ' OnKeyDown then does nothing.
            m_tdActiveTextDocument = Nothing
            Dim docX As EnvDTE.Document = Nothing

            Try
                docX = GotFocus.Document

            Catch

            End Try

            If Not docX Is Nothing Then

                Try
                    m_tdActiveTextDocument = CType(docX.Object("TextDocument"), EnvDTE.TextDocument)

                Catch

                    m_tdActiveTextDocument = Nothing
                End Try

                If Not m_tdActiveTextDocument Is Nothing Then

                    m_sLang = ""

                    Try
                        ' Both calls share one Try. If the first throws, m_sLang stays empty and
                        ' the check below decides.
                        m_bReadOnly = Not CanEditDocument(m_tdActiveTextDocument.Parent)

                        m_sLang = KeyboardHook.DocumentLanguage(m_tdActiveTextDocument, False)
                    Catch

                    End Try


                    ' With no known language, AutoText decides whether the document is supported,
                    ' and an exception counts as not supported.
                    If m_sLang.Trim.Length = 0 Then
                        m_bLangIsOK = False
                        Try
                            m_bLangIsOK = GlobalTypes.g_oAutoText.IsDocumentOK(m_tdActiveTextDocument)

                        Catch

                        End Try
                    Else
                        m_bLangIsOK = True
                    End If


                    If m_bLangIsOK Then
                        If Not GlobalTypes.g_oPreviewXML Is Nothing Then
                            GlobalTypes.g_oPreviewXML.OnKeyUp()
                        End If
                    End If

                End If

            End If

        End Sub

        Private Sub m_oWindowEvents_WindowClosing(ByVal Window As EnvDTE.Window) Handles m_oWindowEvents.WindowClosing
            ' Key-down processing stays off until another window is activated.
            m_tdActiveTextDocument = Nothing
        End Sub

#End Region

    End Class


End Namespace
