' Inspects the caret's line in an EnvDTE TextDocument to tell what context typing happens in:
' after a declaration keyword, right after # or a quote, inside a comment or string literal, or
' inside a word. Each public check builds an EditPoint at the selection's active point and returns
' True when none can be made. The column-based checks then read the caret line and test the text
' before the caret. IsInString supplies the quote-parity test that IsInComment also relies on.
Option Strict On
Option Explicit On
Imports EnvDTE
Imports Microsoft.VisualBasic

Namespace KeyboardHook
Friend Class PositionValidity

	Public Shared Function IsDeclaratorName(ByVal tdX As TextDocument) As Boolean

		Dim ep As EditPoint
		Dim sLn As String
		Dim iIdx As Integer

		sLn = ""
		On Error Resume Next
		ep = tdX.Selection.ActivePoint.CreateEditPoint()
		On Error GoTo 0
		If (ep Is Nothing) Then Return True

		' LineCharOffset is 1-based, so iIdx is the number of characters before the caret; at
		' column 1 nothing precedes it.
		iIdx = ep.LineCharOffset - 1
		If (iIdx = 0) Then Return False

		' GetLines with Line and Line+1 returns only the caret's line. iIdx is clamped to its
		' length before the text up to the caret is cut out.
		sLn = ep.GetLines(ep.Line, ep.Line + 1)
		If (iIdx > Len(sLn)) Then iIdx = Len(sLn)
		sLn = sLn.Substring(0, iIdx).ToLower()

		' Lower-cased match including the trailing space, so "Private " typed before the caret
		' counts but "Privat" does not.
		Return (sLn.EndsWith("dim ") OrElse sLn.EndsWith("private ") OrElse sLn.EndsWith("public ") _
			OrElse sLn.EndsWith("function ") OrElse sLn.EndsWith("sub ") OrElse sLn.EndsWith("friend ") _
			OrElse sLn.EndsWith("property ") OrElse sLn.EndsWith("class ") OrElse sLn.EndsWith("shared ") OrElse sLn.EndsWith(" as ") _
			OrElse sLn.EndsWith("byval ") OrElse sLn.EndsWith("byref ") OrElse sLn.EndsWith("enum ") OrElse sLn.EndsWith("structure ") _
			OrElse sLn.EndsWith("namespace ") OrElse sLn.EndsWith("module "))

	End Function

	Public Shared Function AfterDiez(ByVal tdX As TextDocument) As Boolean

		Dim ep As EditPoint
		Dim sLn As String

		On Error Resume Next
		ep = tdX.Selection.ActivePoint.CreateEditPoint()
		On Error GoTo 0

		If (ep Is Nothing) Then Return True

		sLn = ""
		On Error Resume Next
		' GetText(-1) reads the one character just before the caret.
		sLn = ep.GetText(-1)
		On Error GoTo 0

		Return (sLn = "#")

	End Function

	Public Shared Function AfterQuotes(ByVal tdX As TextDocument) As Boolean

		Dim ep As EditPoint
		Dim sLn As String

		On Error Resume Next
		ep = tdX.Selection.ActivePoint.CreateEditPoint()
		On Error GoTo 0

		If (ep Is Nothing) Then Return True

		sLn = ""
		On Error Resume Next
		sLn = ep.GetText(-1)
		On Error GoTo 0

		Return (sLn = """")

	End Function

	Public Shared Function InCommentOrInString(ByVal tdX As TextDocument) As Boolean

		Dim ep As EditPoint
		Dim sLn As String
		Dim iIdx As Integer

		sLn = ""
		On Error Resume Next
		ep = tdX.Selection.ActivePoint.CreateEditPoint()
		On Error GoTo 0
		If (ep Is Nothing) Then Return True

		iIdx = ep.LineCharOffset - 1
		If (iIdx <= 0) Then Return False

		sLn = ep.GetLines(ep.Line, ep.Line + 1)
		If (iIdx > Len(sLn)) Then iIdx = Len(sLn)

		If (IsInComment(sLn, iIdx) OrElse IsInString(sLn, iIdx)) Then Return True
		Return False

	End Function

	Private Shared Function IsInString(ByVal Line As String, ByVal Column As Integer) As Boolean

		Dim sBfr As String

		sBfr = ""
		IsInString = False

		' Trimmed text up to Column; an odd StrCount of quote characters means a literal is still
		' open, as in x = "ab, which has one.
		sBfr = Trim(Left(Line, Column))

		If (Len(sBfr) > 0) Then
			If ((SyvoRix.CodeSMART10.Globals.Utils.StrCount(sBfr, """") Mod 2) <> 0) Then IsInString = True
		End If

	End Function

	Private Shared Function IsInComment(ByVal Line As String, _
									   ByVal Column As Integer) As Boolean

		Dim idx As Integer

		' Starts at the last apostrophe at or before Column and skips any that lie inside a string
		' by searching further left. In s = "it's" the only apostrophe is inside the string, so
		' the result is False.
		idx = InStrRev(Line, "'", Column)
		If (idx = 0) Then Return False
		Do While (idx > 0)
			If IsInString(Line, idx) Then
				idx = InStrRev(Line, "'", idx - 1)
			Else
				Exit Do
			End If
		Loop

		If (idx > 0) Then Return True
		Return False

	End Function

	Public Shared Function InWord(ByVal tdX As TextDocument) As Boolean
		Dim ep As EditPoint
		Dim sLn As String
		Dim iIdx As Integer

		sLn = ""
		On Error Resume Next
		ep = tdX.Selection.ActivePoint.CreateEditPoint()
		On Error GoTo 0
		If (ep Is Nothing) Then Return True

		iIdx = ep.LineCharOffset - 1
		If (iIdx = 0) Then Return False

		sLn = ep.GetLines(ep.Line, ep.Line + 1)
		If (iIdx > Len(sLn)) Then Return False
		' True when the character just before the caret is a letter, digit or underscore; an
		' offset past the line's end has already returned False.
		Return (Char.IsLetter(sLn, iIdx - 1)) Or _
			   (Char.IsNumber(sLn, iIdx - 1)) Or _
			   (sLn.Chars(iIdx - 1) = "_")

	End Function

End Class
End Namespace
