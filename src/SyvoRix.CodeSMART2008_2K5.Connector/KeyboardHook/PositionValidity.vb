' Decides, from the line text before the caret of a TextDocument's selection, whether the caret
' follows a declaration keyword, sits right after "#" or a quote, lies inside a comment or string,
' or is inside a word. Each public check makes its own EditPoint at the active point and returns
' True when it cannot. Column values are LineCharOffset - 1, the number of characters before the
' caret. InCommentOrInString relies on the private IsInComment and IsInString, which scan that
' line prefix.
Imports SyvoRix.CodeSMART2008_2K5.Globals


Namespace KeyboardHook
Class PositionValidity

    Public Shared Function IsDeclaratorName(ByVal tdX As EnvDTE.TextDocument) As Boolean
        Dim epX As EnvDTE.EditPoint, lColX As Integer
        Dim sX As String = ""

        On Error Resume Next
            epX = tdX.Selection.ActivePoint.CreateEditPoint()
        On Error GoTo 0

        If epX Is Nothing Then
            Return True
        End If

        ' A caret at offset 1 has no text before it, so no keyword can precede it.
        lColX = epX.LineCharOffset - 1
        If lColX = 0 Then
            Return False
        End If

        ' GetLines from Line to Line + 1 returns only the current line; the column is then clamped
        ' to its length.
        sX = epX.GetLines(epX.Line, epX.Line + 1)
        If lColX > Len(sX) Then lColX = Len(sX)
        sX = sX.Substring(0, lColX).ToLower()

        ' The prefix must end in a keyword plus space: a caret after "    Dim " gives "    dim ",
        ' which ends with "dim ". " as " carries a leading space, so a name ending in "as" does
        ' not match.
        Return sX.EndsWith("dim ") OrElse sX.EndsWith("private ") OrElse _
            sX.EndsWith("public ") OrElse sX.EndsWith("function ") OrElse _
            sX.EndsWith("sub ") OrElse sX.EndsWith("friend ") OrElse _
            sX.EndsWith("property ") OrElse sX.EndsWith("class ") OrElse _
            sX.EndsWith("shared ") OrElse sX.EndsWith(" as ") OrElse _
            sX.EndsWith("byval ") OrElse sX.EndsWith("byref ") OrElse _
            sX.EndsWith("enum ") OrElse sX.EndsWith("structure ") OrElse _
            sX.EndsWith("namespace ") OrElse sX.EndsWith("module ")
    End Function

    Public Shared Function AfterDiez(ByVal tdX As EnvDTE.TextDocument) As Boolean
        Dim epX As EnvDTE.EditPoint, sX As String = ""

        On Error Resume Next
            epX = tdX.Selection.ActivePoint.CreateEditPoint()
        On Error GoTo 0

        If epX Is Nothing Then
            Return True
        End If

        On Error Resume Next
            ' GetText(-1) reads the one character before the caret; if it fails, sX stays "" and
            ' the result is False.
            sX = epX.GetText(-1)
        On Error GoTo 0

        Return sX = "#"
    End Function

    Public Shared Function AfterQuotes(ByVal tdX As EnvDTE.TextDocument) As Boolean
        Dim epX As EnvDTE.EditPoint, sX As String = ""

        On Error Resume Next
            epX = tdX.Selection.ActivePoint.CreateEditPoint()
        On Error GoTo 0

        If epX Is Nothing Then
            Return True
        End If

        On Error Resume Next
            sX = epX.GetText(-1)
        On Error GoTo 0

        Return sX = Chr(34)
    End Function

    ' PURPOSE:  This function searches for comments and strings within a string into the textpoint specified.
    ' RETURNS:  True if the char is in a comment or in a string.

    Public Shared Function InCommentOrInString( _
                                        ByVal tdX As EnvDTE.TextDocument _
                                        ) As Boolean
        Dim eptX As EnvDTE.EditPoint
        Dim lColX As Integer
        Dim strLine As String = ""


        On Error Resume Next
            eptX = tdX.Selection.ActivePoint.CreateEditPoint()
        On Error GoTo 0

        If eptX Is Nothing Then
            Return True
        End If

        lColX = eptX.LineCharOffset - 1
        If lColX <= 0 Then
            Return (False)
        End If

        strLine = eptX.GetLines(eptX.Line, eptX.Line + 1)
        If lColX > Len(strLine) Then lColX = Len(strLine)


        If IsInComment(strLine, lColX) OrElse IsInString(strLine, lColX) _
            Then
            Return (True)
        Else
            Return (False)
        End If
    End Function


    Private Shared Function IsInString( _
                                ByVal Line As String, _
                                ByVal Column As Integer _
                                ) As Boolean
        Dim strLine As String = ""
        Dim blInString As Boolean = False


        strLine = Trim$(Left$(Line, Column))


        If (Len(strLine) > 0) Then
            ' The Integer is used as a Boolean: an odd result of Utils.StrCount for Chr(34) in the
            ' prefix marks an open string literal at Column.
            If (Utils.StrCount(strLine, Chr(34)) Mod 2) Then
                blInString = True
            End If
        End If
        Return (blInString)

    End Function


    Private Shared Function IsInComment( _
                                    ByVal Line As String, _
                                    ByVal Column As Integer _
                                    ) As Boolean
        Dim Index As Integer


        ' InStrRev gives the 1-based position of the last apostrophe at or before Column, or 0 if
        ' there is none.
        Index = InStrRev(Line, "'", Column)


        If Index Then
            ' Apostrophes inside a string literal are skipped by searching further left, and the
            ' first one outside a literal starts a comment; in s = "it's" the apostrophe follows
            ' one quote, so it is skipped.
            Do While (Index)
                If (IsInString(Line, Index)) Then
                    Index = InStrRev(Line, "'", Index - 1)
                Else
                    Exit Do
                End If
            Loop


            If (Index > 0) Then
                IsInComment = True
            Else
                IsInComment = False
            End If
        Else
            IsInComment = False
        End If
    End Function

    Public Shared Function InWord(ByVal tdX As EnvDTE.TextDocument) As Boolean
        Dim epX As EnvDTE.EditPoint, lColX As Integer
        Dim sX As String = ""

        On Error Resume Next
            epX = tdX.Selection.ActivePoint.CreateEditPoint()
        On Error GoTo 0

        If epX Is Nothing Then
            Return True
        End If

        lColX = epX.LineCharOffset - 1
        If lColX = 0 Then
            Return False
        End If

        sX = epX.GetLines(epX.Line, epX.Line + 1)
        ' Unlike the other checks, a column past the end of the line gives False instead of being
        ' clamped.
        If lColX > Len(sX) Then Return False

        ' Tests the character just before the caret (index lColX - 1); Or evaluates all three
        ' tests.
        Return Char.IsLetter(sX, lColX - 1) Or Char.IsNumber(sX, lColX - 1) Or sX.Chars(lColX - 1) = "_"
    End Function


End Class
End Namespace
