' Adds AutoText expansion, suggestion-list popups and bracket handling to the active text editor
' window by reacting to key-down and key-up events passed in from a keyboard hook.
' Window-activation events from the window handler record the current text document, whether it
' may be edited and its language, and every key handler checks that state before doing anything.
' On key down, the key is sorted as a letter, space, delete, enter, digit, special XML key, dot,
' other mapped key or the key-code-9 variants, and each case signals an edit, updates the AutoText
' last word, opens SmartComplete, or expands an AutoText entry. The alias and body looked up on
' key down are kept in fields so that key up can highlight the alias and show a tip window.
' Expansion replaces the typed alias with the entry body inside one undo context and places the
' caret or a selection from markers in the body.
#Region " Namespaces "
Imports System.Diagnostics.Debug
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports EnvDTE80
#End Region

Namespace KeyboardHook
    ''' <summary>
    ''' Owns the per-window editing state shared by the key handlers, so OnKeyDown and OnKeyUp
    ''' depend on the window-activation handler having run first for the focused document.
    ''' </summary>
    Class EnvKeyboardEvents

#Region " Constants "
        ''' <summary>
        ''' Markers inside an AutoText body: text between {SB} and {SE} is selected after insertion,
        ''' and {C} alone only places the caret.
        ''' </summary>
        Private Const RW_SELBEGIN As String = "{SB}"
        Private Const RW_SELEND As String = "{SE}"
        Private Const RW_CURSOR As String = "{C}"
#End Region


#Region " Placeholders "
        Private m_oSF As AxCsTinyToolsNet2K5.CStatus
        ''' <summary>
        ''' Alias and body found for the word being typed; cleared on each key down and filled by
        ''' GetAutoTextAliasAndBody, then read by OnKeyUp and InsertAutoTextIfNeeded.
        ''' </summary>
        Private m_sAutoTextAlias As String = ""
        Private m_sAutoTextBody As String = ""
        Private m_iMacroID As Int32
        ''' <summary>
        ''' Key code and lower digit of the last letter key seen on key down, compared on key up to
        ''' decide whether the lookup must run again.
        ''' </summary>
        Private last_KeyCode As Short
        Private last_Shift As Short
        Private m_oKeyMapCollection As KeyMapCollection
        ''' <summary>
        ''' WithEvents, so assigning the command event source hooks AfterExecute, which refreshes
        ''' m_bCanEditReadOnlyFiles.
        ''' </summary>
        Private WithEvents m_oCmdSpy As EnvDTE.CommandEvents
        Private m_bCanEditReadOnlyFiles As Boolean = False

        Private WithEvents m_oWindowEvents As PelvoRio.CWindowHandler

        ''' <summary>
        ''' Set when a window with a text document gains focus and cleared when a window closes;
        ''' Nothing makes OnKeyDown do nothing.
        ''' </summary>
        Private m_tdActiveTextDocument As EnvDTE.TextDocument
        Private m_bReadOnly As Boolean
        Private m_bSmartCompleteEnabled As Boolean
        Private m_bAddControlStatements As Boolean
        Private m_bAddStandardStatements As Boolean
        Private m_bAddUserDefinedStatements As Boolean
        Private m_oSC As SyvoRix.CodeSMART2008_2K5.SmartComplete.SmartComplete = Nothing

        Private WithEvents m_oAutoText As SyvoRix.CodeSMART2008_2K5.Various.SubsystemAutoText.AutoText = Nothing

        ''' <summary>
        ''' Language string of the active document; empty means DocumentLanguage failed or returned
        ''' nothing, and then m_bLangIsOK comes from the AutoText check instead.
        ''' </summary>
        Private m_sLang As String = ""
        Private m_bLangIsOK As Boolean = False
        ''' <summary>
        ''' Set on key down when key code 27 arrives and read on key up to stop the tip window from
        ''' being shown for that key.
        ''' </summary>
        Private m_bEscPressed As Boolean
#End Region

#Region " Constructor / Destructor "

        ''' <summary>
        ''' Relies on g_dteMain already being set, since the status object, the command events and
        ''' the window handler are all built from it.
        ''' </summary>
        Public Sub New()

            m_oSF = New AxCsTinyToolsNet2K5.CStatus
            m_oSF.Init(g_dteMain)

            m_oKeyMapCollection = New KeyMapCollection
            m_oKeyMapCollection.Init()

            m_bCanEditReadOnlyFiles = GetDocReadOnlyBehavior()

            ' The read-only editing setting is read once above and then re-read only when the
            ' command watched in AfterExecute runs.
            m_oCmdSpy = g_dteMain.Events.CommandEvents("{00000000-0000-0000-0000-000000000000}", 0)

            m_oWindowEvents = New PelvoRio.CWindowHandler
            m_oWindowEvents.Init(g_dteMain)

            'Settings related to SmartComplete setting changed (TextSuggest\EnableTextSuggestList)
            m_bSmartCompleteEnabled = g_oAppSettings_HKCU.[GetSetting]("TextSuggest", "EnableTextSuggestList", 1)
            ' GetSetting defaults to 1, so a missing setting turns SmartComplete and each
            ' statement group on; when it is off, m_oSC stays Nothing.
            If m_bSmartCompleteEnabled Then
                m_bAddControlStatements = g_oAppSettings_HKCU.[GetSetting]("TextSuggest", "AddControlStatements", 1)
                m_bAddStandardStatements = g_oAppSettings_HKCU.[GetSetting]("TextSuggest", "AddStandardStatements", 1)
                m_bAddUserDefinedStatements = g_oAppSettings_HKCU.[GetSetting]("TextSuggest", "AddUserDefinedStatements", 1)
                m_oSC = New SmartComplete.SmartComplete(g_dteMain, g_oDbServer, g_oCodeEngine, g_oAppSettings_HKCU, m_bAddControlStatements,
                                                        m_bAddStandardStatements, m_bAddUserDefinedStatements)
            End If

        End Sub

        Public Sub Shutdown()
            ' With On Error Resume Next every release step still runs if an earlier one throws,
            ' for example when the window handler is already gone.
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

#End Region

#Region " Main interface members implementation "

        ''' <summary>
        ''' Called for each key press; KeyCode is ByRef, so setting it to zero in a branch passes
        ''' the zero back to the hook caller.
        ''' </summary>
        Public Sub OnKeyDown(ByRef KeyCode As Short, ByRef AsciiAndShift As Short)

            If m_bReadOnly Then Return

            If m_tdActiveTextDocument Is Nothing Then Return
            If Not m_bLangIsOK Then Return

            If (GlobalTypes.g_WindowHandler.ActiveEditorWindowType <> Utility.ActiveEditorWindowTypeEnum.wtTextDocument) Then Return

            ' Binding the shared AutoText object to the WithEvents field is what hooks its
            ' ShowAutoTextManager event, and it is done lazily because the global may not exist
            ' when the constructor runs.
            If m_oAutoText Is Nothing Then
                If GlobalTypes.g_oAutoText IsNot Nothing Then
                    Me.m_oAutoText = GlobalTypes.g_oAutoText
                End If
            End If

            ' The packed value keeps one part in the units digit and the rest in the tens; for
            ' example 21 gives AsciiCode 1 and Shift (21 - 1) / 10 = 2.
            Dim AsciiCode As Short = AsciiAndShift Mod 10
            Dim Shift As Int16 = (AsciiAndShift - AsciiCode) / 10
            Dim m_sCharAsKey As String = ""
            Dim iUSKBKeyCode As Short
            Dim iUSKBShift As Short
            m_bEscPressed = False

            ' Every later step uses the shared AutoText object, so nothing happens without it; old
            ' highlights are cleared on each key except 27.
            If GlobalTypes.g_oAutoText Is Nothing Then Return

            If KeyCode <> 27 Then
                GlobalTypes.g_oAutoText.ClearHighlights()
            Else
                m_bEscPressed = True
            End If

            GlobalTypes.g_oAutoText.HideTipWindow()

            ' These eight key codes leave before the alias fields are cleared, so an alias found
            ' earlier stays available for OnKeyUp.
            If (KeyCode = 40) Then Return
            If (KeyCode = 38) Then Return
            If (KeyCode = 37) Then Return
            If (KeyCode = 39) Then Return
            If (KeyCode = 34) Then Return
            If (KeyCode = 33) Then Return
            If (KeyCode = 36) Then Return
            If (KeyCode = 35) Then Return


            ' Cleared here so a stale alias from an earlier key cannot be shown or inserted after
            ' this key.
            m_sAutoTextAlias = ""
            m_sAutoTextBody = ""

            If (Utility.IdeSupport.IsModalWindowDisplayed(GlobalTypes.g_dteMain)) Then
                Return
            End If


            ' Only keys that are not letters, space or delete are mapped to a keyboard-independent
            ' key code and shift; if the mapping throws, both become -1, so the number, dot and
            ' mapped-key branches below skip the key.
            If (KeyAnalyzer.KeyIsAlpha(KeyCode, AsciiCode) = False AndAlso KeyAnalyzer.KeyIsSpace(KeyCode, AsciiCode) = False AndAlso KeyAnalyzer.KeyIsDelBksp(KeyCode, AsciiCode) = False) Then
                m_oKeyMapCollection.RebuildCollectionIfKbLayoutChanged()
                m_oKeyMapCollection.CheckKeyDataExistence(Shift, KeyCode, AsciiCode)

                Try
                    m_oKeyMapCollection.USKBCharKeyCodeAndShift(KeyCode, AsciiCode, m_sCharAsKey, iUSKBKeyCode, iUSKBShift)
                Catch
                    iUSKBKeyCode = -1 ' CSS 1.2.2  bug #665
                    iUSKBShift = -1 ' CSS 1.2.2  bug #665
                End Try
            End If


            ' Branches are tested in order and only the first match runs; a letter key looks up
            ' the alias with the pending letter added and remembers the key for OnKeyUp.
            If KeyAnalyzer.KeyIsAlpha(KeyCode, AsciiCode) = True Then

                GetAutoTextAliasAndBody(KeyCode, AsciiCode)
                last_KeyCode = KeyCode
                last_Shift = AsciiCode

                ' the last word object has to be populated anyway, for later use
                If m_sLang = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Then
                    ' SMART COMPLETE new code **********************************************************
                    If m_bSmartCompleteEnabled AndAlso Not m_oSC Is Nothing Then
                        Dim bValToUse As Boolean = False
                        bValToUse = PositionValidity.InWord(m_tdActiveTextDocument)
                        ' The list opens when the caret is not inside a word, or inside a word
                        ' only if the list is already active, and never in comments, strings,
                        ' declarator names or after '#' or quotes.
                        If bValToUse = False OrElse (bValToUse And m_oSC.IsActive()) Then
                            If PositionValidity.InCommentOrInString(m_tdActiveTextDocument) = False AndAlso _
                               PositionValidity.IsDeclaratorName(m_tdActiveTextDocument) = False AndAlso _
                               PositionValidity.AfterDiez(m_tdActiveTextDocument) = False AndAlso _
                               PositionValidity.AfterQuotes(m_tdActiveTextDocument) = False Then

                                m_oSC.ShowSC(m_tdActiveTextDocument, Chr(KeyCode), GlobalTypes.g_oAutoText.LastWord)
                            End If
                        End If
                    End If
                    ' **********************************************************************************

                End If

                SignalEditToCodeExplorer(AsciiCode)

            ElseIf KeyAnalyzer.KeyIsSpace(KeyCode, AsciiCode) = True Then

                SignalEditToCodeExplorer(AsciiCode)

            ElseIf KeyAnalyzer.KeyIsDelBksp(KeyCode, AsciiCode) = True Then

                SignalEditToCodeExplorer(AsciiCode)

            ElseIf KeyAnalyzer.KeyIsEnter(KeyCode, AsciiCode) = True Then

                SignalEditToCodeExplorer(AsciiCode)

            ElseIf KeyAnalyzer.KeyIsNumber(iUSKBKeyCode, iUSKBShift) Then
                ' A mapped key code of zero is also passed back as zero before the last word is
                ' rebuilt.
                If iUSKBKeyCode = 0 Then
                    KeyCode = 0
                End If
                GlobalTypes.g_oAutoText.GetLastWordEx(m_tdActiveTextDocument, False)

                SignalEditToCodeExplorer(AsciiCode)

            ElseIf m_sLang.Trim.Length > 0 AndAlso m_sLang <> "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}" AndAlso g_oXmlCommentsInserter.IsXMLSpecialKey(iUSKBKeyCode, iUSKBShift, m_sCharAsKey, m_tdActiveTextDocument, m_sLang) Then    ' CSS 1.2.2  bug #666

                ' The XML comment inserter decides whether the key is handled; if so, zero is
                ' passed back to the caller.
                SignalEditToCodeExplorer(AsciiCode)
                KeyCode = 0

            ElseIf (iUSKBKeyCode = 190) And iUSKBShift = 0 Then     ' is it a dot?

                ' A dot tries to expand an AutoText alias typed just before it, which only happens
                ' when UseShiftTab is off.
                InsertAutoTextIfNeeded(m_tdActiveTextDocument, KeyCode, True)

            ElseIf iUSKBKeyCode <> -1 AndAlso iUSKBShift <> -1 Then

                ' Any other key that mapped without error signals an edit; mapped codes 57, 219
                ' and 222 are also given to the bracket handler when the language is known.
                SignalEditToCodeExplorer(AsciiCode)

                If m_sLang.Trim.Length > 0 AndAlso (iUSKBKeyCode = 57 OrElse iUSKBKeyCode = 219 OrElse iUSKBKeyCode = 222) Then
                    ' The shift flag is true only for a mapped shift of exactly 1; 0 or any other
                    ' value gives false.
                    Dim bIsShift As Boolean = IIf(iUSKBShift = 0, False, IIf(iUSKBShift = 1, True, False))

                    g_oAutoBrackets.HandleBracket(m_tdActiveTextDocument, m_sLang, iUSKBKeyCode, bIsShift)
                End If

                If iUSKBKeyCode = 0 Then
                    KeyCode = 0
                End If

            ElseIf KeyCode = 9 AndAlso AsciiCode = 0 Then

                ' **************** new code ****************
                If m_sLang = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" AndAlso m_bSmartCompleteEnabled Then
                    ' While the suggestion list is active, this key is passed back as zero and an
                    ' Enter keystroke is sent in its place.
                    If m_oSC.IsActive() Then
                        KeyCode = 0
                        System.Windows.Forms.SendKeys.Send("{ENTER}")

                    End If

                End If
                ' ******************************************

            ElseIf KeyCode = 9 AndAlso AsciiCode = 1 Then


                ' Key code 9 with lower digit 1 expands an alias only when UseShiftTab is on;
                ' InsertAutoTextIfNeeded returns False otherwise.
                InsertAutoTextIfNeeded(m_tdActiveTextDocument, KeyCode)


            End If

        End Sub

        ''' <summary>
        ''' Reads the alias and escape flag left by OnKeyDown, so the two must be called in pairs
        ''' for the same key.
        ''' </summary>
        Public Sub OnKeyUp(ByRef KeyCode As Short, ByRef AsciiAndShift As Short)


            If m_bReadOnly Then Return

            If Not m_bLangIsOK Then Return

            Dim AsciiCode As Short = AsciiAndShift Mod 10

            If KeyAnalyzer.KeyIsAlpha(KeyCode, AsciiCode) Then
                ' A fresh lookup without a pending letter runs only when the key code differs from
                ' the last key down but the lower digit matches.
                If Not KeyCode = last_KeyCode AndAlso AsciiCode = last_Shift Then
                    GetAutoTextAliasAndBody(0, 0)
                End If


                If m_sAutoTextAlias.Length > 0 Then
                    If Not GlobalTypes.g_oAutoText Is Nothing Then
                        GlobalTypes.g_oAutoText.HiglightLastAT()
                        ' The alias is highlighted even after key 27, but the tip window is not
                        ' shown.
                        If m_bEscPressed Then Return

                        GlobalTypes.g_oAutoText.ShowTipWindow(m_sAutoTextBody, GlobalTypes.g_oAutoText.LastWord, GlobalTypes.g_oTextDocumentAssist.GetActiveWindowHandle())
                    End If
                End If

            ElseIf KeyAnalyzer.KeyIsDelBksp(KeyCode, AsciiCode) Then

                If Not GlobalTypes.g_oAutoText Is Nothing Then
                    GlobalTypes.g_oAutoText.GetLastWordEx(m_tdActiveTextDocument, False)
                End If

            End If

        End Sub


        ''' <summary>
        ''' The command is sent only when the value is 0 or 1; callers pass the lower digit of the
        ''' packed key value.
        ''' </summary>
        Private Sub SignalEditToCodeExplorer(ByVal Shift As Short)
            If Shift = 0 OrElse Shift = 1 Then
                If Not GlobalTypes.g_oSolExp Is Nothing Then
                    GlobalTypes.g_oSolExp.ExecuteCommand(5, Nothing)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Fills the alias, body and macro id only when an entry is found; each early exit leaves
        ''' the alias and body empty.
        ''' </summary>
        Private Sub GetAutoTextAliasAndBody(ByVal KeyCode As Short, ByVal Shift As Short, Optional ByVal NextCharIsPoint As Boolean = False)

            Dim lMacroID As Int32
            Dim sLastWordTemp As String = ""
            Dim sAutoTextBody As String = ""

            m_sAutoTextAlias = ""
            m_sAutoTextBody = ""

            ' GetLastWordEx refreshes the shared LastWord from the document; when it returns False
            ' nothing is looked up.
            If GlobalTypes.g_oAutoText Is Nothing OrElse Not GlobalTypes.g_oAutoText.Enabled Then
                Exit Sub
            ElseIf Not m_bLangIsOK Then
                Exit Sub
            ElseIf Not GlobalTypes.g_oAutoText.GetLastWordEx(m_tdActiveTextDocument, NextCharIsPoint) Then
                Exit Sub
            End If


            ' Pending variables
            Dim sPendingChar As String = ""

            ' The key being pressed is not in the document yet, so it is added to the last word as
            ' lowercase; for example key code 72 gives Chr(104), "h", and codes 97 to 122 are kept
            ' as they are.
            If KeyCode > 0 Then
                If Shift = 0 OrElse Shift = 1 Then
                    If KeyCode >= 65 AndAlso KeyCode <= 90 Then
                        sPendingChar = Chr(KeyCode + 32)
                    ElseIf KeyCode >= 97 AndAlso KeyCode <= 122 Then
                        sPendingChar = Chr(KeyCode)
                    End If
                End If
            End If

            ' This changes the shared AutoText LastWord, which SmartComplete also reads in
            ' OnKeyDown.
            GlobalTypes.g_oAutoText.LastWord &= sPendingChar 'CSS 1.2.2

            sLastWordTemp = GlobalTypes.g_oAutoText.LastWord ' CSS 1.2.2 bug #684

            If sLastWordTemp.Length > 0 Then

                sAutoTextBody = GlobalTypes.g_oAutoText.GetAutoTextBodyIfAny(m_tdActiveTextDocument.Parent(), lMacroID)

                If sAutoTextBody.Length = 0 Then
                    Exit Sub
                End If

                ' go on setting properties
                m_sAutoTextAlias = sLastWordTemp
                m_sAutoTextBody = sAutoTextBody
                m_iMacroID = lMacroID

            End If

        End Sub

        ''' <summary>
        ''' Returns True only when text was inserted, and then also sets KeyCode to zero; which
        ''' trigger is allowed depends on UseShiftTab.
        ''' </summary>
        Private Function InsertAutoTextIfNeeded(ByVal tdX As EnvDTE.TextDocument, ByRef KeyCode As Short, Optional ByVal NextCharIsPoint As Boolean = False) As Boolean

            ' With UseShiftTab off only the dot trigger looks up the alias; with it on only the
            ' non-dot trigger does, so each setting answers one trigger.
            If GlobalTypes.g_oAutoText.UseShiftTab = False Then
                If NextCharIsPoint Then
                    GetAutoTextAliasAndBody(0, 0, NextCharIsPoint)
                Else
                    Return False
                End If
            Else
                If NextCharIsPoint Then Return False

                GetAutoTextAliasAndBody(0, 0)
            End If

            Dim bResult As Boolean = False

            Dim lAutoTextBody As String = m_sAutoTextBody
            Dim oStartOfInsertionPoint As EnvDTE.EditPoint
            Dim oStartOfFormatPoint As EnvDTE.EditPoint
            Dim oStartOfSelectionPoint As EnvDTE.EditPoint
            Dim oEndOfSelectionPoint As EnvDTE.EditPoint
            Dim oEndOfFormatPoint As EnvDTE.EditPoint
            Dim oEndOfInsertionPoint As EnvDTE.EditPoint

            Dim lBegin As Integer
            Dim lEnd As Integer
            Dim ts As EnvDTE.TextSelection

            Dim sBeforeSelection As String = ""
            Dim sMiddleSelection As String = ""
            Dim sBottomSelection As String = ""

            ' A body holding only whitespace is not inserted.
            If lAutoTextBody.Trim.Length = 0 Then
                Return False
            End If

            Try
                oStartOfInsertionPoint = tdX.Selection.ActivePoint.CreateEditPoint
            Catch
                Return False
            End Try

            ' reformat body string, e.g. expand Tabs
            lAutoTextBody = GlobalTypes.g_oAutoText.FormatCodeStringEx(lAutoTextBody)
            ' parse the UserDefined parameters
            lAutoTextBody = GlobalTypes.g_oAutoText.ParseUDParameters(m_iMacroID, lAutoTextBody)

            ' When {SB} is found, its position becomes the start of the selection once it is
            ' removed; for "If {SB}x{SE} Then", lBegin is 4.
            lBegin = InStr(1, lAutoTextBody, RW_SELBEGIN)   ' CSS 1.2.2 bug #687
            If lBegin > 0 Then
                lAutoTextBody = Replace(lAutoTextBody, RW_SELBEGIN, "") ' {SB}
                lAutoTextBody = Replace(lAutoTextBody, RW_CURSOR, "") ' {c}

                lEnd = InStrRev(lAutoTextBody, RW_SELEND)   ' {SE}
                If lEnd > 0 Then
                    ' Every {SE} but the last is dropped, then the last one's position ends the
                    ' selection; the example leaves "If x Then", lEnd 5, before "If ", middle "x",
                    ' bottom " Then".
                    lAutoTextBody = Replace(Mid(lAutoTextBody, 1, lEnd - 1), RW_SELEND, "") & Mid(lAutoTextBody, lEnd)
                    lEnd = InStrRev(lAutoTextBody, RW_SELEND)   ' {SE}
                    lAutoTextBody = Replace(lAutoTextBody, RW_SELEND, "")

                Else
                    ' Without {SE}, the selection runs from the {SB} position to the end of the
                    ' body.
                    lEnd = lAutoTextBody.Length + 1
                End If

                sBeforeSelection = Mid(lAutoTextBody, 1, lBegin - 1)
                sMiddleSelection = Mid(lAutoTextBody, lBegin, lEnd - lBegin)
                sBottomSelection = Mid(lAutoTextBody, lEnd)


            Else
                lAutoTextBody = Replace(lAutoTextBody, RW_SELEND, "")
                ' Without {SB}, any {SE} is dropped and {C} only marks the caret; for "Dim x{C}",
                ' lBegin and lEnd are both 6, so the middle part is empty and nothing is selected.
                lBegin = InStr(lAutoTextBody, RW_CURSOR)
                If lBegin > 0 Then
                    lEnd = lBegin
                    lAutoTextBody = Replace(lAutoTextBody, RW_CURSOR, "")
                    sBeforeSelection = Mid(lAutoTextBody, 1, lBegin - 1)
                    sMiddleSelection = Mid(lAutoTextBody, lBegin)
                    sBottomSelection = ""
                End If
            End If

            ' All edits below share one undo context named after the alias, so one undo step
            ' reverses the whole expansion.
            Dim ctx As CyvaTor.CUndoContext = New CyvaTor.CUndoContext
            ctx.Init(GlobalTypes.g_dteMain)
            ctx.OpenContext("Insert autotext entry: " & m_sAutoTextAlias, False)

            Try

                ts = tdX.Selection

                ' When KeyCode is already zero, a space is inserted and deleted again through the
                ' selection before the edit points are taken.
                If KeyCode = 0 Then
                    ts.Insert(" ", 1)
                    ts.Delete(-1)
                End If

                oEndOfInsertionPoint = ts.ActivePoint.CreateEditPoint

                ' Going back to the caret position saved before formatting and deleting backwards
                ' removes the typed alias; on the dot trigger with UseShiftTab off, one more
                ' character is removed.
                oEndOfInsertionPoint.MoveToPoint(oStartOfInsertionPoint)
                If GlobalTypes.g_oAutoText.UseShiftTab = False And NextCharIsPoint = True Then
                    oEndOfInsertionPoint.Delete(-(m_sAutoTextAlias.Length) - 1)
                Else
                    oEndOfInsertionPoint.Delete(-(m_sAutoTextAlias.Length))
                End If

                ' Empty parentheses right after the removed alias are deleted too.
                If oEndOfInsertionPoint.GetText(2).Equals("()") Then oEndOfInsertionPoint.Delete(2)

                ' Each part is inserted in turn with an edit point created after it, so the
                ' selection bounds stay on the right text when SmartFormat reformats the whole
                ' inserted range.
                If lBegin > 0 Then
                    ' need to select some code

                    oStartOfFormatPoint = oEndOfInsertionPoint.CreateEditPoint
                    oEndOfInsertionPoint.Insert(sBeforeSelection)
                    oStartOfSelectionPoint = oEndOfInsertionPoint.CreateEditPoint
                    oEndOfInsertionPoint.Insert(sMiddleSelection)
                    oEndOfSelectionPoint = oEndOfInsertionPoint.CreateEditPoint
                    oEndOfInsertionPoint.Insert(sBottomSelection)
                    oEndOfFormatPoint = oEndOfInsertionPoint.CreateEditPoint

                    oStartOfFormatPoint.SmartFormat(oEndOfFormatPoint)

                    ' The caret goes to the start of the middle part and the text is selected only
                    ' when it is not empty.
                    ts.MoveToPoint(oStartOfSelectionPoint, False)
                    If lBegin < lEnd Then
                        ts.MoveToPoint(oEndOfSelectionPoint, True)
                    End If

                    KeyCode = 0
                    bResult = True

                ElseIf Not lAutoTextBody Is Nothing Then

                    ' Without markers the body goes in as it is, without the SmartFormat pass.
                    oEndOfInsertionPoint.Insert(lAutoTextBody)

                    KeyCode = 0
                    bResult = True

                End If

                ' SMART COMPLETE - need hiding it when AutoText is inserted ************************
                If Not m_oSC Is Nothing Then
                    If m_oSC.CertainCompletorVisible = True Then
                        m_oSC.HideSC()
                    End If
                End If
                ' **********************************************************************************

            Catch
            Finally
                ' Runs even when the Catch hides an edit error, so the undo context is never left
                ' open.
                If Not ctx Is Nothing Then
                    If ctx.IsOpen Then ctx.CloseContext()
                End If
            End Try

            Return bResult

        End Function


        ''' <summary>
        ''' A document counts as editable when it is not read-only, when it is under source control,
        ''' or when the read-only setting allows editing; Nothing gives False.
        ''' </summary>
        Private Function CanEditDocument(ByVal docX As EnvDTE.Document) As Boolean
            Dim bCanEdit As Boolean = False
            If Not docX Is Nothing Then
                bCanEdit = Not docX.ReadOnly
                If Not bCanEdit Then
                    bCanEdit = g_dteMain.SourceControl.IsItemUnderSCC(docX.FullName) = True
                    If Not bCanEdit Then
                        bCanEdit = m_bCanEditReadOnlyFiles
                    End If
                End If
            End If
            Return bCanEdit
        End Function

        ''' <summary>
        ''' Reads the user's source control setting from the 8.0 key, or the 9.0 key when the IDE
        ''' registry root ends in "9.0"; any error leaves the result False.
        ''' </summary>
        Private Function GetDocReadOnlyBehavior() As Boolean
            On Error Resume Next

            Dim sReg As CyvaTor.CAppSettings = New CyvaTor.CAppSettings
            Dim bResult As Boolean = False
            Dim sVS As String
            Dim key As CyvaTor.CAppSettings = sReg
            ' retrieve read-only behaviour
            key.Init("Microsoft", "VisualStudio")
            key.RootKey = CyvaTor.ESettingsRoot.HKEY_CURRENT_USER
            sVS = "8.0"
            If g_dteMain.RegistryRoot.EndsWith("9.0") Then sVS = "9.0"
            bResult = key.GetSetting(sVS & "\SourceControl", "AllowUncontrolledInMemoryEditing", 0)
            key = Nothing

            sReg = Nothing

            Return bResult
        End Function

        ''' <summary>
        ''' Re-reads the read-only setting after one specific command runs, so a change to it is
        ''' used without a restart.
        ''' </summary>
        Private Sub m_oCmdSpy_AfterExecute(ByVal Guid As String, ByVal ID As Integer, ByVal CustomIn As Object, ByVal CustomOut As Object) Handles m_oCmdSpy.AfterExecute
            If Guid = "{5EFC7975-14BC-11CF-9B2B-00AA00573819}" AndAlso _
               ID = 264 Then
                m_bCanEditReadOnlyFiles = GetDocReadOnlyBehavior()
            End If

        End Sub

        ''' <summary>
        ''' Handled only after OnKeyDown has copied the shared AutoText object into m_oAutoText.
        ''' </summary>
        Private Sub m_oAutoText_ShowAutoTextManager() Handles m_oAutoText.ShowAutoTextManager
            If Not GlobalTypes.g_oAutoText Is Nothing Then
                GlobalTypes.g_oAutoText.ShowManager()
            End If

        End Sub

        ''' <summary>
        ''' Applies changed suggestion settings at runtime: the list object is made if missing or
        ''' rebuilt with the new flags, and turning the list off drops it.
        ''' </summary>
        Public Sub EnableSmartCompleteSettingsChanged()
            If Not GlobalTypes.g_oAppSettings_HKCU Is Nothing Then
                m_bSmartCompleteEnabled = g_oAppSettings_HKCU.[GetSetting]("TextSuggest", "EnableTextSuggestList", 1)
                If m_bSmartCompleteEnabled = True Then
                    m_bAddControlStatements = g_oAppSettings_HKCU.[GetSetting]("TextSuggest", "AddControlStatements", 1)
                    m_bAddStandardStatements = g_oAppSettings_HKCU.[GetSetting]("TextSuggest", "AddStandardStatements", 1)
                    m_bAddUserDefinedStatements = g_oAppSettings_HKCU.[GetSetting]("TextSuggest", "AddUserDefinedStatements", 1)

                    If m_oSC Is Nothing Then
                        m_oSC = New SmartComplete.SmartComplete(GlobalTypes.g_dteMain, GlobalTypes.g_oDbServer, GlobalTypes.g_oCodeEngine, GlobalTypes.g_oAppSettings_HKCU, m_bAddControlStatements, m_bAddStandardStatements, m_bAddUserDefinedStatements)
                    Else
                        m_oSC.RebuildOnSettingsChanged(m_bAddControlStatements, m_bAddStandardStatements, m_bAddUserDefinedStatements)
                    End If
                Else
                    m_oSC = Nothing
                End If
            End If

        End Sub

        ''' <summary>
        ''' Resets the document first, so if the focused window has no text document the key
        ''' handlers see Nothing and stay idle.
        ''' </summary>
        Private Sub m_oWindowEvents_WindowActivated(ByVal GotFocus As EnvDTE.Window, ByVal LostFocus As EnvDTE.Window) Handles m_oWindowEvents.WindowActivated

            m_tdActiveTextDocument = Nothing
            Dim documentX As EnvDTE.Document = Nothing
            Try
                documentX = GotFocus.Document
            Catch
            End Try

            If documentX Is Nothing Then Exit Sub
            Try
                m_tdActiveTextDocument = CType(documentX.Object("TextDocument"), EnvDTE.TextDocument)
            Catch
                m_tdActiveTextDocument = Nothing
            End Try

            If m_tdActiveTextDocument Is Nothing Then Exit Sub

            m_sLang = ""
            Try
                ' If either call throws, m_bReadOnly keeps its value from the last window and
                ' m_sLang stays empty.
                m_bReadOnly = Not CanEditDocument(m_tdActiveTextDocument.Parent)
                m_sLang = DocumentLanguage(m_tdActiveTextDocument, False)
            Catch
            End Try

            ' A document with no language is still accepted when the AutoText object reports it as
            ' OK; any error here leaves it rejected.
            If m_sLang.Trim.Length = 0 Then
                m_bLangIsOK = False

                Try
                    m_bLangIsOK = GlobalTypes.g_oAutoText.IsDocumentOK(m_tdActiveTextDocument)
                Catch
                End Try
            Else
                m_bLangIsOK = True
            End If


        End Sub

        ''' <summary>
        ''' Any window closing clears the document, so the key handlers stay idle until another
        ''' window is activated.
        ''' </summary>
        Private Sub m_oWindowEvents_WindowClosing(ByVal Window As EnvDTE.Window) Handles m_oWindowEvents.WindowClosing

            m_tdActiveTextDocument = Nothing

        End Sub

#End Region


    End Class
End Namespace
