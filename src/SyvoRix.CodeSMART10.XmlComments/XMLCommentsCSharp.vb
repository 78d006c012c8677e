Option Strict Off
Option Explicit On

Partial Public Class XmlCommentsInserter
    ''' <summary>
    ''' Handles C# /// comments: inserting a template on command and expanding one when the third
    ''' slash is typed.
    ''' </summary>
    Private Class XMLCommentsCSharp

#Region "Private constants"

        Private Const S_XMLCommentStart As String = "///"

#End Region

#Region "Public functions"

        Public Sub InsertXMLCommentsInActiveDocument()

            Dim bNamespace As Boolean
            Dim iStartLine As Integer
            Dim iXMLEndLine As Integer
            Dim iXMLEndLength As Integer
            Dim sLineIndent As String = ""
            Dim sTemplate As String = ""
            Dim celX As EnvDTE.CodeElement
            Dim epX As EnvDTE.EditPoint
            Dim tdX As EnvDTE.TextDocument
            Dim selX As EnvDTE.TextSelection
            Dim cgX As New DraraRen.CSuppGlobal
            Dim undoX As New DraraRen.CUndoContext
            Dim sResp As MsgBoxResult

            ' Check to see if the C# xml comments are enabled or not.
            '------------------------------------------------------------
            If Not m_bEnableXMLCSharp Then
                ' Accepting the prompt writes the C# switch to the registry before enabling it.
                sResp = MsgBox("Currently the CodeSMART support for C# .NET XML comments is disabled. Do you want to enable it now?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "CodeSMART")
                If sResp = MsgBoxResult.Yes Then
                    ' save to registry first.
                    m_oAppSettings_HKCU.SaveSetting(S_REG_XML, "EnableTemplatesSupportCSharp", 1)
                    m_bEnableXMLCSharp = True
                Else
                    Exit Sub
                End If
            End If

            Try
                tdX = m_dteMain.ActiveDocument.Object("TextDocument")
            Catch
                tdX = Nothing
            End Try
            If Not tdX Is Nothing Then
                If cgX.CanModifySingleDocument(tdX.Parent, True) Then

                    ' Find the codeElement from selection
                    '------------------------------------
                    selX = tdX.Selection
                    epX = selX.ActivePoint.CreateEditPoint
                    iStartLine = epX.Line

                    celX = cgX.CEFP(tdX.Parent, selX.ActivePoint, DraraRen.CEFP_MaxDepth.depthFields)
                    If Not celX Is Nothing Then
                        ' Uses _GetStartPoint so that enum members are compared at their navigate
                        ' point.
                        If selX.ActivePoint.Line <> _GetStartPoint(celX).Line Then
                            celX = Nothing
                        End If
                    End If
                    celX = cgX.CEFP_FirstBelow(tdX.Parent, bNamespace, selX.ActivePoint, DraraRen.CEFP_MaxDepth.depthFields)
                    If celX Is Nothing Then

                        ' Throw the message that cannot be inserted here
                        '-----------------------------------------------

                        ' Get rid of the EDG problem of the message box stealing the command processor, or
                        ' the TAB key, depending on the OS running
                        '---------------------------------------------
                        If Not IsInXMLComment(epX.GetLines(iStartLine, iStartLine + 1)) Then
                            ' The warning is skipped when the caret is on a /// line.
                            MsgBox("You cannot insert XML comments here.", MsgBoxStyle.Exclamation, "CodeSMART")
                        End If
                        Exit Sub

                    Else

                        ' Long series of steps presented here due to
                        ' circustance of insertion code directly after
                        ' the codeElement
                        '-------------------------------------------------

                        ' 1.  Determine if has an end line.  If it does,
                        '     then move the cursor to the end line
                        '-----------------------------------------------
                        iXMLEndLine = GetXMLCommentEndLine(celX)
                        If iXMLEndLine > 0 Then
                            ' Has a value for the end line of
                            ' an XMLcomment, need to move to this location
                            '----------------------------------------------
                            iXMLEndLength = epX.GetLines(iXMLEndLine, iXMLEndLine + 1).Length
                            ' The offset is one past the last character of the block's final line.
                            selX.MoveToLineAndOffset(iXMLEndLine, iXMLEndLength + 1)
                            selX.ActivePoint.TryToShow()
                        Else

                            ' The template is indented like the element's own start line.
                            iStartLine = _GetStartPoint(celX).Line
                            ' 3.  Get the template
                            '----------------------
                            sLineIndent = GetLineIndentString(epX.GetLines(iStartLine, iStartLine + 1))
                            ' Modify the auto generated tempate and use new default
                            '--------------------------------------------------------
                            sTemplate = GetCustomXMLTemplate(celX)

                            ' An empty template inserts nothing.
                            If sTemplate.Trim.Length = 0 Then
                                ' Currently there is no template, do not hurt anything,
                                ' because may decide to add in customized insertion
                                ' routine(s).
                                ' 
                                ' If user does not want a template, make sure and
                                ' deactivate options dialog box XML comments templates,
                                ' or in this ActiveX Template tab, disable this automatic
                                ' inserter
                                '-----------------------------------------------------
                                Exit Sub
                            End If

                            ' 4.  Need to parse out the Template here
                            '-----------------------------------------
                            sTemplate = ParseTemplate(sTemplate, celX)
                            ' The cascading effect of the append to the xml
                            ' comment wild card for parameters and return types
                            ' in the ParseTemplate method. 
                            '------------------------------------------------    
                            sTemplate = PrependTemplate(sTemplate, sLineIndent, S_XMLCommentStart, False)

                            ' 5.  Move to the column 1 in the the given line for
                            '     the insertion point
                            '-----------------------------------------------------
                            epX.MoveToLineAndOffset(iStartLine, 1)
                            ' Insertion starts at the element's line and ends with a CrLf, which
                            ' pushes the element below the new block.
                            epX.StartOfLine()

                            ' Smart format does not handle indented block
                            ' comments in IDE.
                            '------------------------------------------------
                            ' 6.  Finally, insert the xml template and have it automatically
                            '     smart formatted
                            '----------------------------------------------------
                            InsertXMLComment(epX, sTemplate, True)

                        End If

                    End If

                End If
            End If

        End Sub


        ''' <summary>
        ''' Runs when a slash is typed on a line holding only "//", so this keystroke completes
        ''' "///". Returns True only after a template was inserted; otherwise the editor handles the
        ''' slash.
        ''' </summary>
        Public Function HandleSlashKey(ByVal tdX As EnvDTE.TextDocument) As Boolean

            Dim bNamespace As Boolean
            Dim bCheckFunc As Boolean
            Dim sLine As String = ""
            Dim sSearchLine As String = ""
            Dim sIndent As String = ""
            Dim sXMLTemplate As String = ""
            Dim iSearchPos As Integer
            Dim iLine As Integer
            Dim iColPos As Integer
            Dim celX As EnvDTE.CodeElement
            Dim celNamespaceX As EnvDTE.CodeElement
            Dim epX As EnvDTE.EditPoint
            Dim epCurX As EnvDTE.EditPoint
            Dim cgX As New DraraRen.CSuppGlobal

            ' Only do this if the text directly preceeds the selection is a
            ' C# xmlcomment starting with slashes, ie //
            '-----------------------------------------------------------------
            HandleSlashKey = False
            If tdX Is Nothing Then
                HandleSlashKey = False
            Else
                epX = tdX.Selection.ActivePoint.CreateEditPoint()
                epCurX = epX.CreateEditPoint
                iLine = epX.Line
                sLine = epX.GetLines(iLine, iLine + 1)

                If sLine.Trim.Equals(S_XMLCommentStart.Substring(0, 2)) Then

                    ' If the line preceeding this line is a C# XMLComment,
                    ' then exit.
                    '---------------------------------------------------------------
                    If iLine > 1 Then
                        ' A /// line directly above means a block already exists.
                        sLine = epX.GetLines(iLine - 1, iLine)
                        If IsInXMLComment(sLine) Then
                            Exit Function
                        End If
                    End If

                    ' Now loop through the section below this C# XMLComment,
                    ' if any of those lines have a code element that is not
                    ' a function, insert a template at this location
                    '----------------------------------------------------------------
                    iSearchPos = iLine + 1
                    sSearchLine = epX.GetLines(iLine, iLine + 1)

                    ' Every branch on a non-empty line exits, so the loop only moves past blank
                    ' lines.
                    Do

                        ' Parse line...can have trailing white space
                        '-------------------------------------------
                        Try
                            sLine = epX.GetLines(iSearchPos, iSearchPos + 1).Trim
                        Catch
                            ' A line that cannot be read counts as blank.
                            sLine = ""
                        End Try

                        If sLine.Length > 0 Then
                            If IsInXMLComment(sLine) Then
                                'If line is a C# XMLComment, exit from this routine
                                '-------------------------------------------------------
                                Exit Function
                            End If

                            ' Get the current code element, if has one...
                            '--------------------------------------------
                            celNamespaceX = cgX.CEFP(tdX.Parent, tdX.Selection.ActivePoint, DraraRen.CEFP_MaxDepth.depthMethods)

                            ' No template is expanded while the caret is inside a function or
                            ' property.
                            If Not celNamespaceX Is Nothing Then
                                Select Case celNamespaceX.Kind
                                    Case EnvDTE.vsCMElement.vsCMElementFunction, EnvDTE.vsCMElement.vsCMElementProperty
                                        Exit Function
                                    Case Else
                                End Select
                            End If

                            ' Else see if that next element is a valid element to add
                            ' an XMLComment template, exclude namespaces
                            '---------------------------------------------------------
                            celX = cgX.CEFP_FirstBelow(tdX.Parent, bCheckFunc, tdX.Selection.ActivePoint, DraraRen.CEFP_MaxDepth.depthFields)

                            If celX Is Nothing Then

                                ' Nothing cascades below
                                '-------------------------------------------------------
                                Exit Function

                            ElseIf celNamespaceX Is celX Then
                                ' if celNamespaceX was a codeElement, and celX is the same
                                ' namespace, then needs to be on a different line
                                '----------------------------------------------------------
                                Exit Function

                            ElseIf celX.Kind = EnvDTE.vsCMElement.vsCMElementFunction And bCheckFunc Then

                                ' If the first thing below this line is a function, and cascading
                                ' below a function is not allowed, exit
                                '------------------------------------------------------------------
                                Exit Function

                            Else

                                ' Set up the C# XMLComment template here
                                '-------------------------------------------
                                sIndent = ""
                                iColPos = sSearchLine.IndexOf(S_XMLCommentStart.Substring(0, 2))
                                If iColPos > 0 Then
                                    sIndent = sSearchLine.Substring(0, iColPos)
                                End If
                                sXMLTemplate = GetCustomXMLTemplate(celX)

                                If sXMLTemplate.Trim.Length = 0 Then
                                    ' Currently there is no template, do not hurt anything,
                                    ' because may decide to add in customized insertion
                                    ' routine(s).
                                    ' 
                                    ' If user does not want a template, make sure and
                                    ' deactivate options dialog box XML comments templates,
                                    ' or in this ActiveX Template tab, disable this automatic
                                    ' inserter
                                    '-----------------------------------------------------
                                    Exit Function
                                End If

                                sXMLTemplate = ParseTemplate(sXMLTemplate, celX)

                                ' The first two slashes are cut because they are already typed.
                                ' Insertion happens at the caret position saved in epCurX.
                                sXMLTemplate = PrependTemplate(sXMLTemplate, sIndent, S_XMLCommentStart, True)
                                epX.MoveToPoint(epCurX)
                                InsertXMLComment(epX, sXMLTemplate)

                                HandleSlashKey = True

                                Exit Function

                            End If

                        End If
                        iSearchPos = iSearchPos + 1
                    Loop While iSearchPos <= tdX.EndPoint.Line
                End If
            End If
        End Function


#End Region

#Region "Private functions"

        Private Function GetXMLCommentEndLine(ByVal celX As EnvDTE.CodeElement) As Integer
            ' Purpose   : return zero if there are no XML comments, or the line number
            '           of the last comment line if XML comments exist.
            ' Inputs    : celX - the codeelement to get the XML comments block end line for
            Dim bReturning As Boolean
            Dim bPastNonblankLine As Boolean
            Dim bXMLCommentsExist As Boolean
            Dim iXMLCommentEndLine As Integer
            Dim iXMLCommentStartLine As Integer
            Dim iCheckLine As Integer
            Dim sLine As String = ""

            If celX Is Nothing Then
                Return 0
            End If

            Dim epX As EnvDTE.EditPoint
            Try
                epX = SyvoRix.CodeSMART10.Globals.Utils.GetStartPoint(celX).CreateEditPoint()
            Catch
                epX = Nothing
            End Try

            If epX Is Nothing Then
                Return 0
            End If

            iXMLCommentEndLine = 0
            iXMLCommentStartLine = 0

            ' Current line is the code element line being evaluated
            '------------------------------------------------------
            iCheckLine = epX.Line
            bXMLCommentsExist = False

            ' bReturning means looking for the next line of an Xml comment block
            '-------------------------------------------------------------------
            bReturning = iCheckLine > 1

            ' Check each line of the XMLComment until either beginning of the file,
            ' a blank line, or a code line that is not part of the XML Comments
            '------------------------------------------------------------------
            While bReturning

                ' Reached beginning of file, ends looking for xmlcomments comment block
                If iCheckLine = 1 Then
                    Exit While
                End If

                iCheckLine -= 1
                sLine = epX.GetLines(iCheckLine, iCheckLine + 1).Trim

                If IsInXMLComment(sLine) Then
                    If Not bPastNonblankLine Then
                        bXMLCommentsExist = True
                        bPastNonblankLine = True
                        iXMLCommentEndLine = iCheckLine
                        iXMLCommentStartLine = iCheckLine
                    Else
                        iXMLCommentStartLine -= 1
                    End If


                ElseIf IsInComment(sLine) Or sLine.Length = 0 Then

                    ' Comment lines/blank lines in between the XMLComments block are ok
                    '------------------------------------------------------------------

                    If bPastNonblankLine Then
                        bReturning = False
                    End If


                Else
                    ' This is a code line 
                    '---------------------
                    bReturning = False
                End If

            End While


            ' Checking to see if a sample block has been established by the method above
            '--------------------------------------------------------------------------
            If iXMLCommentStartLine > 0 And iXMLCommentEndLine > 0 And iXMLCommentEndLine >= iXMLCommentStartLine Then
                GetXMLCommentEndLine = iXMLCommentEndLine
            Else
                GetXMLCommentEndLine = 0
            End If

        End Function

        Private Function IsInComment(ByVal Line As String) As Boolean
            Return Line.TrimStart.StartsWith("//") OrElse Line.TrimStart.StartsWith("/* ")
        End Function

        Private Function IsInXMLComment(ByVal Line As String) As Boolean
            ' Check for triple slashes at line start(ignoring whitespaces and tabs)...
            '-----------------------------------------------
            Dim bIsInXMLComment As Boolean = False

            Try
                bIsInXMLComment = Line.TrimStart.StartsWith(S_XMLCommentStart)
            Catch
                bIsInXMLComment = False
            End Try

            Return bIsInXMLComment

        End Function

        ''' <summary>
        ''' Enum members use their navigate point; all other elements use Utils.GetStartPoint.
        ''' </summary>
        Private Function _GetStartPoint(ByVal ceX As EnvDTE.CodeElement) As EnvDTE.EditPoint
            ' For a codeEnum member, it is possible to return the end of the
            ' statement on earlier versions of Visual Studio.NET.  This
            ' override was added to get around this issue.
            '------------------------------------------------------------
            Dim epX As EnvDTE.EditPoint = Nothing

            If SyvoRix.CodeSMART10.Globals.Utils.CSEnumMember_IsIt(ceX) Then
                epX = ceX.GetStartPoint(EnvDTE.vsCMPart.vsCMPartNavigate).CreateEditPoint
            Else
                epX = SyvoRix.CodeSMART10.Globals.Utils.GetStartPoint(ceX).CreateEditPoint
            End If

            Return epX

        End Function

#End Region

    End Class

End Class
