' Line and code-model helpers for the error-handling code. They recognise comment and #line
' directive lines, and count project items recursively. They also find the first real code line of
' a VB function and decide which functions to leave alone. Only GetFirstVbCodeLine changes state:
' it moves the edit point passed to it.
Option Strict On
Option Explicit On

Imports EnvDTE

Imports SyvoRix.CodeSMART2008_2K3.Globals

Friend Class LocalUtils


    ''' <summary>
    ''' Checks the trimmed line. C# needs a leading '//'. VB needs an apostrophe or 'REM ' in any
    ''' case: 'rem x' counts as a comment, but 'Remark' does not, because its first four upper-cased
    ''' characters are 'REMA'.
    ''' </summary>
    Public Shared Function IsCommentLine(ByVal sLine As String, ByVal LanguageType As ELanguageType) As Boolean
        Dim bRet As Boolean = False
        Select Case LanguageType
            Case ELanguageType.eltCSharp
                If Left$(sLine.Trim(), 2).Equals("//") Then
                    bRet = True
                End If
                Return bRet
            Case ELanguageType.eltVBasic
                If Left$(sLine.Trim(), 1).Equals("'") or Left$(sLine.Trim.ToUpper(), 4).Equals("REM ") Then
                    bRet = True
                End If
                Return bRet
        Case else
                ' Unknown language
                Return False
        End Select
    End Function

    Public Shared Function IsDiezLine(ByVal sLine As String) As Boolean
        Dim bRet As Boolean = False
        Dim sTrimmedLine As String = ""
        sTrimmedLine = sLine.Trim()
        ' The length test guards Substring, so '#lin' gives False instead of throwing. The match
        ' is case-sensitive.
        If sTrimmedLine.Length >= 5 AndAlso sTrimmedLine.Substring(0, 5).Equals("#line") Then
            bRet = True
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Counts each item plus every item nested beneath it, so a folder holding two files counts 3.
    ''' Nothing gives 0.
    ''' </summary>
    Public Shared Function EstimateProjectItems(ByVal piXs As EnvDTE.ProjectItems) As Integer
        ' A call that fails on an item just skips that statement, and counting continues.
        On Error Resume Next
        Dim iCount As Integer
        Dim piX As EnvDTE.ProjectItem
        Dim piXs1 As EnvDTE.ProjectItems
        If piXs Is Nothing Then
            Exit Function
        End If
        For Each piX In piXs
            ' Items that report a different parent collection are ignored.
            If piX.Collection Is piXs Then
                piXs1 = Nothing
                piXs1 = piX.ProjectItems
                If piXs1 IsNot Nothing Then
                    If piXs1.Count > 0 Then
                        iCount = iCount + EstimateProjectItems(piXs1)
                    End If
                End If
                iCount = iCount + 1
            End If
        Next
        EstimateProjectItems = iCount
    End Function

    ' function get very first line of code in function it can be first line of function
    Public Shared Function GetFirstVbCodeLine(ByVal cfX As EnvDTE.CodeFunction, ByRef epX As EnvDTE.EditPoint) As Utils.LineInfo
        Dim liX As New Utils.LineInfo

        Dim sLine As String = ""
        Dim sCode As String = ""
        ' epX is left on the line found. The scan stops before the body's end line. If no code is
        ' found, LineNumber is that end line and the texts come from the last scanned line, or are
        ' empty if no line was scanned.
        epX.MoveToLineAndOffset(cfX.GetStartPoint(vsCMPart.vsCMPartBody).Line, 1)
        ' get the very first line in function code 
        Do While epX.Line < cfX.GetEndPoint(vsCMPart.vsCMPartBody).Line
            sLine = epX.GetText(epX.LineLength)
            sCode = Utils.GetLineWithoutComment(sLine).PureCodeLine.Trim()
            If sCode.Length > 0 Then
                Exit Do
            End If
            epX.LineDown()
        Loop
        liX.OriginalLine = sLine
        liX.PureCodeLine = sCode
        liX.LineNumber = epX.Line
        GetFirstVbCodeLine = liX
    End Function

    ''' <summary>
    ''' Gives True for Nothing, for abstract members, for members that throw when inspected, for VB
    ''' or C# API declarations and for other languages. Only ordinary VB and C# functions give
    ''' False.
    ''' </summary>
    Public Shared Function SkipThisFunction(ByVal cfX As EnvDTE.CodeFunction) As Boolean
        If Not cfX Is Nothing Then
            Try
                'If for some reason function can not be recognized skip it
                If (cfX.MustImplement()) Then 'do not process abstract methods in C#
                    Return True
                End If
            Catch e As Exception
                Return True
            End Try
            Select Case cfX.Language
                Case CodeModelLanguageConstants.vsCMLanguageVB
                    If Not Utils.IsVBAPIDeclaration(cfX) Then
                        Return False
                    End If
                Case CodeModelLanguageConstants.vsCMLanguageCSharp
                    If Not Utils.IsCSAPIDeclaration(cfX) Then
                        Return False
                    End If
            End Select
        End If
        Return True
    End Function

End Class
