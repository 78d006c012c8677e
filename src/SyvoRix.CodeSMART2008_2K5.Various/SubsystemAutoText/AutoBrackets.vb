' Completes a bracket or quote pair as the user types. LoadOptions reads the on/off flags from the
' HKCU settings. HandleBracket then filters the key and checks the caret with CommentOrString,
' which relies on IsInInlineComment and IsBlockComment. If all checks pass, it inserts the pair
' inside an undo context. HandleBracket does nothing until LoadOptions has run, because every flag
' starts as False.
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports CyvaTor

Namespace SubsystemAutoText
	''' <summary>
	''' Automatically inserts the closing bracket or quote when the opening one is typed.
	''' </summary>
	Public Class AutoBrackets

#Region " Used APIs "

		' Mono can't hand over Nothing for a ByVal String of a Declare; as LPStr it goes as a null pointer.
		Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, ByVal lpsz1 As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpsz2 As String) As Integer
		Private Declare Function IsWindowVisible Lib "user32" (ByVal hwnd As Integer) As Integer

#End Region

#Region " Class level Variables "

		''' <summary>
		''' Settings section shared by all five option values read in LoadOptions.
		''' </summary>
		Private Const S_REG_KEY As String = "AutoBrackets"

		Private m_DTE As EnvDTE.DTE
		Private m_App_HKCU As CAppSettings

		' Options
		Private m_bEnabled As Boolean
		Private m_bRoundEnabled As Boolean
		Private m_bSquareEnabled As Boolean
		Private m_bCurlyEnabled As Boolean
		Private m_bQuoteEnabled As Boolean

#End Region

#Region " Constructor "

		Public Sub New(ByVal oDTE As EnvDTE.DTE, ByVal oAPP_HKCU As CAppSettings)
			' Save references
			m_DTE = oDTE
			m_App_HKCU = oAPP_HKCU
		End Sub

#End Region

#Region " Methods "

		''' <summary>
		''' Reads the auto-bracket options from the registry.
		''' </summary>
		Public Sub LoadOptions()
			With m_App_HKCU
				' A missing value reads as 0, so each option is off unless its stored value is
				' nonzero; m_bEnabled is the master switch checked first in HandleBracket.
				m_bEnabled = (CInt(.GetSetting(S_REG_KEY, "EnableAutoBrackets", 0)) <> 0)
				m_bRoundEnabled = (CInt(.GetSetting(S_REG_KEY, "EnableRound", 0)) <> 0)
				m_bSquareEnabled = (CInt(.GetSetting(S_REG_KEY, "EnableSquare", 0)) <> 0)
				m_bCurlyEnabled = (CInt(.GetSetting(S_REG_KEY, "EnableCurly", 0)) <> 0)
				m_bQuoteEnabled = (CInt(.GetSetting(S_REG_KEY, "EnableQuote", 0)) <> 0)
			End With
		End Sub

		''' <summary>
		''' Inserts the matching closing bracket or quote for the typed key.
		''' </summary>
		''' <param name="KeyCode">
		''' Key that was pressed; set to 0 when the key has been handled.
		''' </param>
		Public Sub HandleBracket(ByVal tdX As EnvDTE.TextDocument, ByVal sLanguage As String, ByRef KeyCode As Short, ByVal IsShift As Boolean)
			Dim bNewLines As Boolean
			Dim bCurly As Boolean
			Dim epActive As EnvDTE.EditPoint
			Dim epInsert As EnvDTE.EditPoint
			Dim oUndo As CUndoContext
			Dim tsSel As EnvDTE.TextSelection
			Dim sIndent As String
			Dim sLine As String
			Dim sInsert As String = ""

			sIndent = ""
			sLine = ""
			oUndo = Nothing

			If Not m_bEnabled Then
				Return
			End If

			If tdX Is Nothing Then
				Return
			End If

			' Shift decides the character: 219 gives { with Shift and [ without, while 57 and 222
			' are only completed when Shift is held, giving ( and the double quote.
			Select Case KeyCode
				Case 219 ' [ or {
					If IsShift Then
						If Not m_bCurlyEnabled Then
							Return
						End If
					Else
						If Not m_bSquareEnabled Then
							Return
						End If
					End If
					' An open completion list keeps the key, so no pair is inserted.
					If IsIntelliTypeVisible() Then
						Return
					End If
				Case 57 ' (
					If IsShift And m_bRoundEnabled Then
						If IsIntelliTypeVisible() Then
							Return
						End If
					Else
						Return
					End If
				Case 222 ' "
					If IsShift And m_bQuoteEnabled Then
						If IsIntelliTypeVisible() Then
							Return
						End If
					Else
						Return
					End If
				Case Else
					Return
			End Select

			Try
				' Failing to get the caret point is treated like having no caret.
				epActive = tdX.Selection.ActivePoint.CreateEditPoint()
			Catch ex As Exception
				epActive = Nothing
			End Try

			If epActive Is Nothing Then
				Return
			End If

			' Only at the end of the line
			If Not epActive.AtEndOfLine Then
				Return
			End If

			If CommentOrString(tdX, sLanguage) Then
				Return
			End If

			bCurly = False
			bNewLines = False

			Try
				' Each branch opens its own undo context so the insertion undoes in one step; the
				' Finally block closes it.
				If KeyCode = 57 And IsShift Then
					oUndo = New CUndoContext
					oUndo.Init(m_DTE)
					oUndo.OpenContext("Insert auto-brace entry: (", False)
					sInsert = "()"
				ElseIf KeyCode = 222 And IsShift Then
					oUndo = New CUndoContext
					oUndo.Init(m_DTE)
					oUndo.OpenContext("Insert auto-brace entry: """, False)
					sInsert = """"""
				ElseIf KeyCode = 219 And IsShift Then
					bCurly = True
					oUndo = New CUndoContext
					oUndo.Init(m_DTE)
					oUndo.OpenContext("Insert auto-brace entry: {", False)
					If sLanguage = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}" OrElse sLanguage = "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}" Then
						' GetLines(n, n + 1) returns only line n, the caret's line.
						sLine = epActive.GetLines(epActive.Line, epActive.Line + 1)
						sLine = sLine.Replace(vbTab, " ")
						sLine = sLine.Trim()
						' Worked cases: a blank line gets an indented block, "int[] a =" ends in
						' "=" and gets "{}", and "if (x)" gets the block on a new line.
						If sLine.Length = 0 Then
							sInsert = "{" & Environment.NewLine & Environment.NewLine & "}"
							bNewLines = True
						ElseIf sLine.LastIndexOf("=") = sLine.Length - 1 Then
							sInsert = "{}"
						Else
							sInsert = Environment.NewLine & "{" & Environment.NewLine & Environment.NewLine & "}"
							bNewLines = True
						End If
					Else
						sInsert = "{}"
					End If
				ElseIf KeyCode = 219 And Not IsShift Then
					oUndo = New CUndoContext
					oUndo.Init(m_DTE)
					oUndo.OpenContext("Insert auto-brace entry: [", False)
					sInsert = "[]"
				Else
					Return
				End If

				tsSel = tdX.Selection
				' Short pairs are inserted collapsed to the end, then CharLeft(1) puts the caret
				' between them, e.g. "(|)".
				If bCurly = False OrElse bNewLines = False Then
					Try
						tsSel.Insert(sInsert, EnvDTE.vsInsertFlags.vsInsertFlagsCollapseToEnd)
						tsSel.CharLeft(False, 1)
					Catch ex As Exception
						' On failure KeyCode stays unchanged, so the key is still processed
						' normally.
						Return
					End Try
				Else
					Try
						' Insert leaves epInsert after the closing brace. SmartFormat re-indents
						' the range, and the display column found there sets the indent. LineUp
						' then moves to the empty middle line, which gets that indent plus a tab
						' and receives the caret.
						epInsert = epActive.CreateEditPoint()
						epInsert.Insert(sInsert)
						epActive.SmartFormat(epInsert)
						sIndent = Space(epInsert.DisplayColumn)
						epInsert.LineUp(1)
						epInsert.Insert(sIndent & vbTab)
						tsSel.MoveToPoint(epInsert, False)
					Catch ex As Exception
					Finally
						epInsert = Nothing
					End Try
				End If

				' Key handled
				KeyCode = 0
			Catch ex As Exception
			Finally
				epActive = Nothing
				tsSel = Nothing
				' Runs on every exit once a context is open, including early Return and
				' exceptions.
				If oUndo IsNot Nothing AndAlso oUndo.IsOpen Then
					oUndo.CloseContext()
				End If
			End Try
		End Sub

		''' <summary>
		''' Checks if the cursor is inside a string or a comment.
		''' </summary>
		Private Function CommentOrString(ByVal tdX As EnvDTE.TextDocument, ByVal sLanguage As String) As Boolean
			Dim bResult As Boolean
			Dim epActive As EnvDTE.EditPoint
			Dim iLine As Integer
			Dim sLine As String = ""

			bResult = False

			If tdX IsNot Nothing Then
				With tdX
					Try
						epActive = .Selection.ActivePoint.CreateEditPoint()
					Catch ex As Exception
						Return bResult
					End Try

					If epActive Is Nothing Then
						Return bResult
					End If

					iLine = epActive.Line
					sLine = epActive.GetLines(iLine, iLine + 1)
					' LineCharOffset is 1-based, so this keeps exactly the text before the caret.
					sLine = sLine.Substring(0, epActive.LineCharOffset - 1)
					sLine = sLine.Replace(vbTab, " ").Trim()

					' Inside a string
					If Utils.StrCount(sLine, """") Mod 2 <> 0 Then
						' An odd quote count before the caret means an open string, e.g. x = "ab
						' has one quote.
						Return True
					End If

					' Leading comment markers are tested on the trimmed text, so indentation does
					' not hide them.
					If sLanguage.Equals("{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}") Or sLanguage.Equals("{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}") Then
						If sLine.StartsWith("//") OrElse sLine.StartsWith("/*") OrElse IsInInlineComment(sLine, "//") OrElse IsBlockComment(tdX, sLine, "/*") Then
							Return True
						End If
					ElseIf sLanguage.Equals("{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}") Then
						' Lines starting with REM followed by a space also count as comments in
						' this language.
						If sLine.StartsWith("'") OrElse sLine.StartsWith("REM ") OrElse IsInInlineComment(sLine, "'") Then
							Return True
						End If
					End If

					epActive = Nothing
				End With
			End If

			Return bResult
		End Function

		''' <summary>
		''' Checks if the cursor is inside a block comment, looking up at most 20 lines.
		''' </summary>
		Private Function IsBlockComment(ByVal tdX As EnvDTE.TextDocument, ByVal Line As String, ByVal CommentPrefix As String) As Boolean
			Dim iLen As Integer
			Dim bResult As Boolean

			Try
				Dim epActive As EnvDTE.EditPoint
				Dim iLine As Integer
				Dim iCol As Integer
				Dim iPrevLine As Integer
				Dim iStart As Integer
				Dim iEnd As Integer
				Dim sPrevLine As String
				Dim sEnd As String = ""

				sPrevLine = ""
				sEnd = "*/"
				bResult = False

				If tdX Is Nothing Then
					Return bResult
				End If

				Try
					epActive = tdX.Selection.ActivePoint.CreateEditPoint()
				Catch ex As Exception
					Return bResult
				End Try

				iCol = epActive.LineCharOffset
				iLine = epActive.Line

				iStart = Line.IndexOf(CommentPrefix)
				If iStart > 0 Then
					iEnd = Line.IndexOf(sEnd)
					If iEnd <= 0 Then
						bResult = True
					ElseIf Utils.StrCount(Line, "/*") - Utils.StrCount(Line, "*/") > 0 Then
						bResult = True
					Else
						bResult = False
					End If
				Else
					iStart = 0
					If epActive.Line > 1 Then
						iEnd = 0
						Dim iCount As Integer = 0

						' Look up for the start or the end of a block comment
						Do While (iCount < 20 AndAlso iStart <= 0) And iEnd <= 0 And epActive.Line > 1
							iCount = iCount + 1
							epActive.LineUp(1)
							iPrevLine = epActive.Line
							sPrevLine = epActive.GetLines(iPrevLine, iPrevLine + 1)
							' iLen is the length of the topmost line read, so IndexOf("//") < iLen
							' below means a // lies on that line, which is then treated as not a
							' block comment.
							iLen = sPrevLine.Length
							Line = sPrevLine & Line
							iEnd = Line.IndexOf(sEnd)
							iStart = Line.IndexOf(CommentPrefix)
						Loop

						If epActive.AtStartOfDocument And iStart <= 0 And iEnd <= 0 Then
							bResult = False
						ElseIf iStart > 0 And iEnd <= 0 And Line.IndexOf("//") > 0 And Line.IndexOf("//") < iLen Then
							bResult = False
						ElseIf iStart > 0 And iEnd > 0 And Line.IndexOf("//") > 0 And Line.IndexOf("//") < iLen Then
							bResult = False
						ElseIf iStart > 0 And iEnd <= 0 Then
							bResult = True
						ElseIf iStart <= 0 And iEnd > 0 Then
							bResult = False
						ElseIf iStart > 0 And iEnd > 0 Then
							If Utils.StrCount(Line, "/*") - Utils.StrCount(Line, "*/") > 0 Then
								bResult = True
							Else
								bResult = False
							End If
						End If
					Else
						bResult = False
					End If
				End If
			Catch ex As Exception
				' Any failure while scanning counts as not inside a block comment.
				bResult = False
			End Try

			Return bResult
		End Function

		''' <summary>
		''' Checks if the line ends in a comment that starts outside a string.
		''' </summary>
		Private Function IsInInlineComment(ByVal Line As String, ByVal CommentPrefix As String) As Boolean
			Dim iPos As Integer
			Dim bResult As Boolean = False

			iPos = Line.IndexOf(CommentPrefix)
			' Position 0 is skipped because StartsWith covered it; an occurrence counts only with
			' an even number of quotes before it. For example, s = "a//b" has one quote before its
			' //, so it is skipped.
			Do While iPos > 0
				If Utils.StrCount(Line.Substring(0, iPos), """") Mod 2 = 0 Then
					bResult = True
					Exit Do
				End If
				iPos = Line.IndexOf(CommentPrefix, iPos + 1)
			Loop

			Return bResult
		End Function

		''' <summary>
		''' Checks if the completion list of the editor is visible.
		''' </summary>
		Private Function IsIntelliTypeVisible() As Boolean
			Dim bResult As Boolean = False
			Dim hWnd As Integer

			' Parent 0 searches top-level windows by the class name alone, so any window title
			' matches.
			hWnd = FindWindowEx(0, 0, "VsCompletorPane", vbNullString)
			' The list counts as visible only if the window exists and IsWindowVisible returns
			' nonzero.
			If hWnd > 0 Then
				bResult = (IsWindowVisible(hWnd) <> 0)
			End If

			Return bResult
		End Function

#End Region

	End Class
End Namespace
