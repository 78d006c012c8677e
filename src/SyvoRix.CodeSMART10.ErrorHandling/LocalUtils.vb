Imports EnvDTE
Imports SyvoRix.CodeSMART10.Globals

''' <summary>
''' Line and member tests shared by TryCatchHandler and BulkProcessor.
''' </summary>
Friend Class LocalUtils

    ''' <summary>
    ''' The comment marker must be the first text of the line, so code followed by a comment is
    ''' not a comment line. Other languages give False.
    ''' </summary>
    Public Shared Function IsCommentLine(ByVal sLine As String, ByVal LanguageType As ELanguageType) As Boolean
        Select Case LanguageType
            Case ELanguageType.eltVBasic
                Return sLine.Trim().StartsWith("'") Or sLine.Trim().ToUpper().StartsWith("REM ")
            Case ELanguageType.eltCSharp
                Return sLine.Trim().StartsWith("//")
        End Select
        Return False
    End Function

    ''' <summary>
    ''' A C# "#line" directive (case-sensitive, after trimming).
    ''' </summary>
    Public Shared Function IsDiezLine(ByVal sLine As String) As Boolean
        Return sLine.Trim().StartsWith("#line", StringComparison.Ordinal)
    End Function

    ''' <summary>
    ''' Moves epX to the first line of the body that holds code and returns that line. When there is
    ''' none, the line is the body's end line and its PureCodeLine is empty.
    ''' </summary>
    Public Shared Function GetFirstVbCodeLine(ByVal cfX As EnvDTE.CodeFunction, ByRef epX As EnvDTE.EditPoint) As Utils.LineInfo
        Dim sLine As String = ""
        Dim sCode As String = ""
        epX.MoveToLineAndOffset(cfX.GetStartPoint(vsCMPart.vsCMPartBody).Line, 1)
        Do While epX.Line < cfX.GetEndPoint(vsCMPart.vsCMPartBody).Line
            sLine = epX.GetText(epX.LineLength)
            sCode = Utils.GetLineWithoutComment(sLine).PureCodeLine.Trim()
            If sCode.Length > 0 Then Exit Do
            epX.LineDown()
        Loop
        Dim liX As New Utils.LineInfo
        liX.OriginalLine = sLine
        liX.PureCodeLine = sCode
        liX.LineNumber = epX.Line
        Return liX
    End Function

    ''' <summary>
    ''' True when the member is left alone: Nothing, abstract (or unreadable), an API declaration,
    ''' or in a language other than VB and C#.
    ''' </summary>
    Public Shared Function SkipThisFunction(ByVal cfX As EnvDTE.CodeFunction) As Boolean
        If cfX Is Nothing Then Return True
        Try
            If cfX.MustImplement Then Return True
        Catch
            Return True
        End Try
        Select Case cfX.Language
            Case CodeModelLanguageConstants.vsCMLanguageVB
                Return Utils.IsVBAPIDeclaration(cfX)
            Case CodeModelLanguageConstants.vsCMLanguageCSharp
                Return Utils.IsCSAPIDeclaration(cfX)
        End Select
        Return True
    End Function

End Class

''' <summary>
''' The points between which a C# member's try..catch header and footer go: the body's start and end.
''' </summary>
Friend Class CsFunctionPoints

    ''' <summary>
    ''' A body on one line is first broken over lines, so the points always lie on distinct lines. On
    ''' a failure the points are left as they came.
    ''' </summary>
    Public Shared Sub GetStartAndEndPoints(ByVal cfX As EnvDTE.CodeFunction, ByRef StartPoint As EnvDTE.EditPoint, ByRef EndPoint As EnvDTE.EditPoint)
        Try
            If cfX.Kind <> vsCMElement.vsCMElementFunction Then Exit Sub
            Dim epStart As EnvDTE.EditPoint = cfX.GetStartPoint(vsCMPart.vsCMPartBody).CreateEditPoint()
            Dim epEnd As EnvDTE.EditPoint = cfX.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint()
            If epStart.Line >= epEnd.Line Then
                ' Breaks go in from right to left, so each insert leaves the points still to use.
                Dim epBrace As EnvDTE.EditPoint = epStart.CreateEditPoint()
                epBrace.CharLeft()
                epEnd.Insert(vbCrLf)
                epStart.Insert(vbCrLf)
                If cfX.FunctionKind <> vsCMFunction.vsCMFunctionPropertyGet And cfX.FunctionKind <> vsCMFunction.vsCMFunctionPropertySet Then
                    epBrace.Insert(vbCrLf)
                End If
            End If
            StartPoint = epStart.CreateEditPoint()
            EndPoint = epEnd.CreateEditPoint()
        Catch
        End Try
    End Sub

End Class
