' Locates where code can be inserted inside a function body, using the Visual Studio code model.
' GetStartAndEndPoints relies on GetStartPoint and GetEndPoint. For property get/set accessors,
' those two scan from the raw body bounds to the '{' and '}'. If both points fall on the same
' line, line breaks are inserted into the document first, so calling it edits source.
Option Strict On
Option Explicit On

Imports EnvDTE


Friend Class CsFunctionPoints

    ''' <summary>
    ''' Any exception leaves both ByRef outputs untouched. That includes a Nothing point from either
    ''' helper, so callers must check the outputs.
    ''' </summary>
    Public Shared Sub GetStartAndEndPoints(ByVal cfX As EnvDTE.CodeFunction, _
                                           ByRef StartPoint As EnvDTE.EditPoint, ByRef EndPoint As EnvDTE.EditPoint)
        Try
            Dim pStart As EnvDTE.EditPoint = CsFunctionPoints.GetStartPoint(cfX).CreateEditPoint()
            Dim pEnd As EnvDTE.EditPoint = CsFunctionPoints.GetEndPoint(cfX).CreateEditPoint()
            ' A one-line body is split. For a multi-line accessor, the start moves to the
            ' beginning of the line after the one holding '{'.
            If pStart.Line >= pEnd.Line Then
                ' One line only
                ReformatCSSingleLineFunction(cfX, pStart, pEnd)
            Else
                If cfX.FunctionKind = vsCMFunction.vsCMFunctionPropertyGet Or cfX.FunctionKind = vsCMFunction.vsCMFunctionPropertySet Then
                    pStart.LineDown()
                    pStart.StartOfLine()
                End If
            End If
            StartPoint = pStart.CreateEditPoint()
            EndPoint = pEnd.CreateEditPoint()
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Function GetStartPoint(ByVal cfX As EnvDTE.CodeFunction) As EnvDTE.EditPoint
        GetStartPoint = Nothing
        Dim sLine As String = ""
        Dim pStart As EnvDTE.EditPoint = Nothing
        If cfX.Kind = EnvDTE.vsCMElement.vsCMElementFunction Then
            ' this function takes start point of the body and for property accessors goes past '{'
            pStart = cfX.GetStartPoint(EnvDTE.vsCMPart.vsCMPartBody).CreateEditPoint
            If (cfX.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionPropertyGet) Or (cfX.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionPropertySet) Then
                ' The point steps right before each read, so the character at the body start is
                ' never tested. The scan stops on '{', at the end of the document, or once it
                ' passes the function's end point.
                Do
                    pStart.CharRight(1)
                    sLine = pStart.GetText(1)
                Loop Until sLine.Equals("{") OrElse pStart.AtEndOfDocument OrElse pStart.GreaterThan(cfX.EndPoint)
                ' No '{' inside the accessor: give Nothing.
                If Not sLine.Equals("{") Then Exit Function
                ' Moving past the brace puts the returned point just inside the accessor body.
                pStart.CharRight()
            End If
            GetStartPoint = pStart
        End If
    End Function

    Public Shared Function GetEndPoint(ByVal cfX As EnvDTE.CodeFunction) As EnvDTE.EditPoint
        GetEndPoint = Nothing
        Dim sLine As String = ""
        Dim pEnd As EnvDTE.EditPoint = Nothing
        If cfX.Kind = EnvDTE.vsCMElement.vsCMElementFunction Then
            ' this function takes end point of the body and for property accessors goes back to '}'
            pEnd = cfX.GetEndPoint(EnvDTE.vsCMPart.vsCMPartBody).CreateEditPoint()
            If (cfX.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionPropertyGet) Or (cfX.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionPropertySet) Then
                Do
                    pEnd.CharLeft(1)
                    sLine = pEnd.GetText(1)
                Loop Until sLine.Equals("}") Or pEnd.Line = 1
            End If
            GetEndPoint = pEnd
        End If
    End Function

    Private Shared Sub ReformatCSSingleLineFunction(ByVal cfX As EnvDTE.CodeFunction, _
                                                    ByRef StartPoint As EnvDTE.EditPoint, ByRef EndPoint As EnvDTE.EditPoint)
        Dim pTemp As EnvDTE.EditPoint
        Select Case cfX.FunctionKind
            Case vsCMFunction.vsCMFunctionPropertyGet, _
                 vsCMFunction.vsCMFunctionPropertySet
                pTemp = StartPoint.CreateEditPoint
                pTemp.CharLeft(1)
                ' The end is split before the start. Text inserted at the end lies after the
                ' start, so the start is not shifted.
                EndPoint.Insert(vbNewLine)
                StartPoint.Insert(vbNewLine)

            Case Else
                pTemp = StartPoint.CreateEditPoint
                pTemp.CharLeft(1)
                EndPoint.Insert(vbNewLine)
                StartPoint.Insert(vbNewLine)
                ' pTemp sits one character before the body start. The breaks at pTemp and
                ' StartPoint put that single character on a line of its own.
                pTemp.Insert(vbNewLine)
        End Select
    End Sub

End Class
