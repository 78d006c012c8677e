Option Strict Off
Option Explicit On

Partial Public Class XmlCommentsInserter

    ''' <summary>
    ''' Handles VB ''' comments: inserting a template on command, continuing comment lines on Enter,
    ''' expanding a template when the third quote is typed, and closing tags after "&lt;/".
    ''' </summary>
    Private Class XmlCommentsVB

#Region "Private constants"
        Private Const S_XMLCommentStart As String = "'''"

#End Region

#Region "Private types and class-wide variables"

        ''' <summary>
        ''' AEndTags holds the end tags met during CompleteEndTag's backward scan. Entries 1 to
        ''' iEndTagsCount are used; index 0 is never used.
        ''' </summary>
        Private iEndTagsCount As Integer

        Private Structure TagElement
            Dim TagName As String
            Dim Passed As Boolean
        End Structure

        Private AEndTags(10) As TagElement

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' If the element at the caret already has an XML comment block, the caret moves to the end
        ''' of that block instead of a second block being inserted.
        ''' </summary>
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


            'Check to see if the VB.NET XML comments are enabled or not.
            '-----------------------------------------------------------
            If Not m_bEnableXMLVB Then
                ' Accepting the prompt writes the switch to the registry before enabling it, so
                ' the next ReadSettings keeps it on.
                sResp = MsgBox("Currently the CodeSMART support for VB.NET XML comments is disabled. Do you want to enable it now?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "CodeSMART")
                If sResp = MsgBoxResult.Yes Then
                    ' save to registry first.
                    m_oAppSettings_HKCU.SaveSetting(S_REG_XML, "EnableTemplatesSupportVB", 1)
                    m_bEnableXMLVB = True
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
                        ' An element found at the caret counts only if it starts on the caret's
                        ' line. Otherwise the first element below the caret is used.
                        If selX.ActivePoint.Line <> SyvoRix.CodeSMART10.Globals.Utils.GetStartPoint(celX).Line Then
                            celX = Nothing
                        End If
                    End If

                    If celX Is Nothing Then
                        celX = cgX.CEFP_FirstBelow(tdX.Parent, bNamespace, selX.ActivePoint, DraraRen.CEFP_MaxDepth.depthFields)
                    End If

                    If celX Is Nothing Then

                        ' Throw the message that cannot be inserted here
                        '-----------------------------------------------

                        ' Get rid of the EDG problem of the message box stealing the command processor, or
                        ' the TAB key, depending on the OS running
                        If Not IsInXMLComment(epX.GetLines(iStartLine, iStartLine + 1)) Then
                            ' The warning is skipped when the caret is on a ''' line, so typing
                            ' inside an existing comment does not raise it.
                            MsgBox("You cannot insert XML comments here.", MsgBoxStyle.Exclamation, "CodeSMART")
                        End If
                        Exit Sub

                    End If

                    ' Long series of steps presented here due to
                    ' circustance of insertion code directly after
                    ' the codeElement
                    '------------------------------------------------

                    ' 1.  Determine if has an end line.  If it does,
                    '     then move the cursor to the end line
                    '-----------------------------------------------
                    iXMLEndLine = GetXMLCommentEndLine(celX)
                    If iXMLEndLine > 0 Then
                        ' 2.  If has an end line, move to that line
                        '-------------------------------------------
                        iXMLEndLength = epX.GetLines(iXMLEndLine, iXMLEndLine + 1).Length
                        ' Offset length + 1 is just past the last character. Example: "    '''
                        ' </summary>" has 18 characters, so the caret goes to offset 19.
                        selX.MoveToLineAndOffset(iXMLEndLine, iXMLEndLength + 1)
                        selX.ActivePoint.TryToShow()
                    Else

                        ' The template is indented like the element's own start line.
                        iStartLine = SyvoRix.CodeSMART10.Globals.Utils.GetStartPoint(celX).Line
                        ' 3.  Get the template
                        '----------------------
                        sLineIndent = GetLineIndentString(epX.GetLines(iStartLine, iStartLine + 1))
                        ' Modify the auto generated tempate and use new default
                        '--------------------------------------------------------
                        sTemplate = GetCustomXMLTemplate(celX)

                        ' An empty template inserts nothing. This includes unsupported kinds, for
                        ' which GetDefaultXMLTemplate returns "".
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
                        ' Insertion starts at the beginning of the element's line and ends with a
                        ' CrLf, so the element moves below the new block.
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

        End Sub

        ''' <summary>
        ''' Returns False, leaving Enter to the editor, when the caret is inside a function or
        ''' property, or when the line is a bare ''' and the next line is not a ''' line.
        ''' </summary>
        Public Function HandleEnterKey(ByVal tdX As EnvDTE.TextDocument) As Boolean
            ' Purpose   : Handles insertion and formatting of the VB.Net XMLComment marker when
            '             tdX.Selection is at CrLf in a commment
            ' Inputs    : tdX - the current textdocument
            ' Outputs   : Returns True if did insertion of XMLComment marker

            'Local variables
            '---------------
            Dim iColPos As Integer
            Dim iLine As Integer
            Dim sLine As String = ""
            Dim sInsert As String = ""
            Dim sLineOld As String = ""
            Dim sTrimmedLineOld As String = ""
            Dim celX As EnvDTE.CodeElement
            Dim epX As EnvDTE.EditPoint

            ' Global class
            '-------------
            Dim cgX As New DraraRen.CSuppGlobal

            HandleEnterKey = False

            If tdX Is Nothing Then
                Exit Function
            End If
            epX = tdX.Selection.ActivePoint.CreateEditPoint()

            If epX Is Nothing Then
                Exit Function
            End If
            iLine = epX.Line

            ' Get the line minus the CrLf added from the click of the Enter key
            '------------------------------------------------------------------
            sLine = epX.GetLines(iLine, iLine + 1)
            ' Keeps only the text left of the caret. Example: with the caret at offset 9 on "
            ' ''' ab", this keeps "    ''' ".
            sLine = sLine.Substring(0, epX.LineCharOffset - 1)

            If Not IsInXMLComment(sLine) Then
                Exit Function
            End If

            If sLine.Trim.Equals(S_XMLCommentStart) Then
                Try
                    sLineOld = epX.GetLines(iLine + 1, iLine + 2).Trim
                Catch
                    sLineOld = ""
                End Try

                ' Don't add the next comment line, a comment line was already added above
                '------------------------------------------------------------------------
                If Not sLineOld.StartsWith(S_XMLCommentStart) Then
                    Exit Function
                End If
            End If

            celX = cgX.CEFP(tdX.Parent, tdX.Selection.ActivePoint, DraraRen.CEFP_MaxDepth.depthMethods)
            If Not celX Is Nothing Then
                Select Case celX.Kind
                    Case EnvDTE.vsCMElement.vsCMElementFunction, EnvDTE.vsCMElement.vsCMElementProperty
                        Exit Function
                    Case Else
                End Select
            End If

            sInsert = ""
            ' IsInXMLComment has already guaranteed that ''' is present, so iColPos is never -1.
            ' Anything before it is the indentation to repeat.
            iColPos = sLine.IndexOf(S_XMLCommentStart)
            If iColPos > 0 Then
                sInsert = sLine.Substring(0, iColPos)
            End If

            sTrimmedLineOld = sLine.Substring(iColPos + S_XMLCommentStart.Length)

            ' if not an empty comment line, preserve the spacing
            '---------------------------------------------------
            If sTrimmedLineOld.Length > 0 Then
                ' Only the whitespace right after ''' is carried over. Example: "    '''   text"
                ' inserts a CrLf followed by "    '''   ".
                sTrimmedLineOld = sTrimmedLineOld.Substring(0, sTrimmedLineOld.Length - sTrimmedLineOld.TrimStart.Length)
            End If

            epX.Insert(vbCrLf & sInsert & S_XMLCommentStart & sTrimmedLineOld)

            HandleEnterKey = True

        End Function

        ''' <summary>
        ''' Runs when a quote is typed on a line holding only two quotes, so this keystroke
        ''' completes '''. Returns True only after a template was inserted; any exception gives
        ''' False.
        ''' </summary>
        Public Function HandleQuoteKey(ByVal tdX As EnvDTE.TextDocument) As Boolean

            Dim bNamespace As Boolean
            Dim bCheckFunc As Boolean
            Dim sLine As String = ""
            Dim sSearchLine As String = ""
            Dim sIndent As String = ""
            Dim sXMLTemplate As String = ""
            Dim iSearchPos As Integer
            Dim iLine As Integer
            Dim iCurLength As Integer
            Dim iColPos As Integer
            Dim celX As EnvDTE.CodeElement
            Dim celNamespaceX As EnvDTE.CodeElement
            Dim epX As EnvDTE.EditPoint
            Dim epCurX As EnvDTE.EditPoint
            Dim cgX As New DraraRen.CSuppGlobal

            ' Only do this if the text directly preceeds the selection is a
            ' vb.net xmlcomment starting three single quotes, ie '''
            '-----------------------------------------------------------------
            Try

                If tdX Is Nothing Then
                    HandleQuoteKey = False
                    Exit Function
                End If
                epX = tdX.Selection.ActivePoint.CreateEditPoint()
                epCurX = epX.CreateEditPoint

                iLine = epX.Line
                sLine = epX.GetLines(iLine, iLine + 1)
                If Not sLine.Trim.Equals(S_XMLCommentStart.Substring(0, 2)) Then
                    HandleQuoteKey = False
                    Exit Function
                End If

                ' If the line preceeding this line is a VB.Net XMLComment,
                ' then exit.
                '---------------------------------------------------------------
                If iLine > 1 Then
                    ' A ''' line directly above means a block already exists, so no template is
                    ' expanded.
                    sLine = epX.GetLines(iLine - 1, iLine)
                    If IsInXMLComment(sLine) Then
                        ' Only activate this option if there is an xml comment
                        ' with three single quotes on the line above this one
                        '	if there is a line above this one
                        '---------------------------------------------------------------
                        HandleQuoteKey = False
                        Exit Function
                    End If
                End If

                ' Now loop through the section below this VB.NET XMLComment,
                ' if any of those lines have a code element that is not
                ' a function, insert a template at this location
                '----------------------------------------------------------------
                iSearchPos = iLine + 1
                sSearchLine = epX.GetLines(iLine, iLine + 1)

                ' Every branch taken on a non-empty line exits, so the loop only moves past blank
                ' lines.
                Do

                    ' Parse line...can have trailing white space
                    '-------------------------------------------
                    Try
                        sLine = epX.GetLines(iSearchPos, iSearchPos + 1).Trim
                    Catch
                    End Try

                    If sLine.Length > 0 Then
                        If IsInXMLComment(sLine) Then
                            'If line is a VB.NET XMLComment, exit from this routine
                            '-------------------------------------------------------
                            HandleQuoteKey = False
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
                                    HandleQuoteKey = False
                                    Exit Function
                                Case Else
                            End Select
                        End If

                        ' Else see if that next element is a valid element to add
                        ' an XMLComment template, exclude namespaces
                        '---------------------------------------------------------
                        celX = Nothing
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
                            ' Set up the vb.net XMLComment template here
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

                            ' SkipFirstCommentMarkers is True because two quotes are already
                            ' typed. The template goes in at the saved caret position, epCurX.
                            sXMLTemplate = PrependTemplate(sXMLTemplate, sIndent, S_XMLCommentStart, True)
                            epX.MoveToPoint(epCurX)
                            InsertXMLComment(epX, sXMLTemplate)
                            HandleQuoteKey = True

                            Exit Function

                        End If

                    End If
                    iSearchPos = iSearchPos + 1

                Loop While iSearchPos <= tdX.EndPoint.Line
            Catch
            End Try
            HandleQuoteKey = False

        End Function

        ''' <summary>
        ''' Writes the slash itself and returns True on any ''' line, so the editor must not insert
        ''' it again. The tag is completed only when the text before the caret ends in "&lt;/", the
        ''' caret is not inside a function or property, and a code element follows below.
        ''' </summary>
        Public Function HandleSlashKey(ByVal tdX As EnvDTE.TextDocument) As Boolean
            ' Purpose   : If handles the first slash of a closing XML tag:
            '             If the auto-insert XML tag is turned on:
            '             Completes the closing tag
            ' Inputs    : tdX - current textdocument
            ' Outputs   : Returns True if did something with the first slash
            '               of the close XMLComment tag
            '               This prevents the editor from inserting another slash
            Dim bNamespace As Boolean
            Dim epX As EnvDTE.EditPoint
            Dim sLine As String = ""
            Dim iLine As Integer
            Dim iCol As Integer
            Dim iCurrentPos As Integer
            Dim sCharsBefore As String = ""
            Dim iColumn As Integer
            Dim selX As EnvDTE.TextSelection
            Dim celX As EnvDTE.CodeElement
            Dim celNamespaceX As EnvDTE.CodeElement
            Dim epActOffsetEP As EnvDTE.EditPoint
            Dim vpsX As EnvDTE.VirtualPoint

            ' Global class
            '------------
            Dim cgX As New DraraRen.CSuppGlobal

            ' See if the previous characters typed on this line
            ' was </, then check to see if could check for a namespace,first as a code element
            '-----------------------------------------------------------------------------------

            HandleSlashKey = False

            If tdX Is Nothing Then
                HandleSlashKey = False
            Else
                selX = tdX.Selection
                iLine = selX.ActivePoint.Line
                iCurrentPos = selX.ActivePoint.AbsoluteCharOffset
                epX = selX.ActivePoint.CreateEditPoint()
                If Not epX Is Nothing Then
                    sLine = epX.GetLines(iLine, iLine + 1)
                    If Not IsInXMLComment(sLine) Then
                        Exit Function
                    End If

                    selX.Text = "/"
                    HandleSlashKey = True
                    epX.MoveToPoint(selX.ActivePoint)
                    ' GetText(-2) reads the two characters ending at the caret: the "<" and the
                    ' slash just written.
                    If epX.GetText(-2).Equals("</") Then
                        Dim iIndex As Integer = iLine + 1
                        epX.StartOfLine()
                        Dim vpEndX As EnvDTE.VirtualPoint = selX.TopPoint
                        ' sCharsBefore is the current line from its start up to the selection.
                        ' Together with the comment lines above, it is the text searched for an
                        ' open tag.
                        sCharsBefore = epX.GetText(vpEndX)
                        Do
                            ' Check to see if on the next line is a procedure or function declaration

                            Try
                                sLine = epX.GetLines(iIndex, iIndex + 1)
                                sLine = Replace(sLine, vbTab, "")
                                sLine = Trim(sLine)
                            Catch
                                sLine = ""
                            End Try

                            If sLine.Length > 0 Then
                                If Not IsInXMLComment(sLine) Then
                                    'This prevents the xml tag from redoing the method comment
                                    '----------------------------------------------------------
                                    celNamespaceX = cgX.CEFP(tdX.Parent, tdX.Selection.ActivePoint, DraraRen.CEFP_MaxDepth.depthMethods)
                                    If Not (celNamespaceX) Is Nothing Then
                                        Select Case celNamespaceX.Kind
                                            Case EnvDTE.vsCMElement.vsCMElementFunction, EnvDTE.vsCMElement.vsCMElementProperty
                                                Exit Function
                                            Case Else
                                        End Select
                                    End If

                                    celX = cgX.CEFP_FirstBelow(tdX.Parent, bNamespace, tdX.Selection.ActivePoint, DraraRen.CEFP_MaxDepth.depthFields)
                                    If Not celX Is Nothing Then
                                        If Not celNamespaceX Is celX Then


                                            ' Determine the special characters before </ and continue
                                            ' with the start Then do the text insertion
                                            '-----------------------------------------------------------
                                            Dim sTextStart As String = ""
                                            Dim sStartingStr As String = ""

                                            sStartingStr = GetPartialXMLBlockAbove(epX, iLine) & sCharsBefore
                                            ' The trailing "</" is cut so the end tag being typed
                                            ' is not read as a tag. Example: "''' <summary>" &
                                            ' vbCrLf & "''' text</" gives "summary", which is
                                            ' inserted as "summary>".
                                            sTextStart = CompleteEndTag(Mid(sStartingStr, 1, sStartingStr.Length - 2))

                                            If sTextStart.Length > 0 Then
                                                Dim epF As EnvDTE.EditPoint = selX.TopPoint.CreateEditPoint()
                                                selX.TopPoint.CreateEditPoint().Insert(sTextStart & ">")
                                                selX.MoveToPoint(epF, False)
                                            End If
                                            Exit Do
                                        Else
                                            Exit Do
                                        End If
                                    Else
                                        Exit Do
                                    End If
                                Else 'No action case
                                End If
                            End If
                            iIndex = iIndex + 1
                        Loop Until iIndex > tdX.EndPoint.Line
                    Else 'No action case
                    End If
                Else
                    HandleSlashKey = False
                End If
            End If
        End Function

        ''' <summary>
        ''' Inserts "&lt;/name&gt;" after a typed "&gt;" when the last tag before the caret is a
        ''' start tag. It uses the same guards as HandleSlashKey.
        ''' </summary>
        Public Function HandleTagCloseKey(ByVal tdX As EnvDTE.TextDocument) As Boolean
            ' Purpose   : If handles the closing of an XML tag: ">"
            '             If the auto-insert XML tag is turned on:
            '             Inserts the closing tag description
            ' Inputs    : tdX - current textdocument
            ' Outputs   : Returns True if did something with the closed tag
            '               This prevents the editor from inserting another ">"
            Dim bNamespace As Boolean
            Dim epX As EnvDTE.EditPoint
            Dim sLine As String = ""
            Dim iLine As Integer
            Dim iCol As Integer
            Dim iCurrentPos As Integer
            Dim sCharsBefore As String = ""
            Dim iColumn As Integer
            Dim selX As EnvDTE.TextSelection
            Dim celX As EnvDTE.CodeElement
            Dim celNamespaceX As EnvDTE.CodeElement
            Dim epActOffsetEP As EnvDTE.EditPoint
            Dim vpsX As EnvDTE.VirtualPoint

            ' Global class
            '------------
            Dim cgX As New DraraRen.CSuppGlobal

            HandleTagCloseKey = False
            If tdX Is Nothing Then
                HandleTagCloseKey = False
            Else
                selX = tdX.Selection
                iLine = selX.ActivePoint.Line
                iCurrentPos = selX.ActivePoint.AbsoluteCharOffset
                epX = selX.ActivePoint.CreateEditPoint()
                If Not epX Is Nothing Then
                    sLine = epX.GetLines(iLine, iLine + 1)
                    If Not IsInXMLComment(sLine) Then
                        Exit Function
                    End If

                    selX.Text = ">"
                    HandleTagCloseKey = True

                    Dim iIndex As Integer = iLine + 1
                    epX.StartOfLine()
                    Dim vpEndX As EnvDTE.VirtualPoint = selX.TopPoint
                    sCharsBefore = epX.GetText(vpEndX)
                    Do
                        ' Check to see if on the next line is a procedure or function declaration

                        Try
                            sLine = epX.GetLines(iIndex, iIndex + 1)
                            sLine = Replace(sLine, vbTab, "")
                            sLine = Trim(sLine)
                        Catch
                            sLine = ""
                        End Try

                        If sLine.Length > 0 Then
                            If Not IsInXMLComment(sLine) Then
                                'This prevents the xml tag from redoing the method comment
                                '----------------------------------------------------------
                                celNamespaceX = cgX.CEFP(tdX.Parent, tdX.Selection.ActivePoint, DraraRen.CEFP_MaxDepth.depthMethods)
                                If Not (celNamespaceX) Is Nothing Then
                                    Select Case celNamespaceX.Kind
                                        Case EnvDTE.vsCMElement.vsCMElementFunction, EnvDTE.vsCMElement.vsCMElementProperty
                                            Exit Function
                                        Case Else
                                    End Select
                                End If

                                celX = cgX.CEFP_FirstBelow(tdX.Parent, bNamespace, tdX.Selection.ActivePoint, DraraRen.CEFP_MaxDepth.depthFields)
                                If Not celX Is Nothing Then
                                    If Not celNamespaceX Is celX Then


                                        ' Determine the special characters before </ and continue
                                        ' with the start Then do the text insertion
                                        '-----------------------------------------------------------
                                        Dim sTextStart As String = ""
                                        Dim sStartingStr As String = ""

                                        sStartingStr = GetPartialXMLBlockAbove(epX, iLine) & sCharsBefore
                                        ' Example: "''' <summary>" yields "summary", so
                                        ' "</summary>" is inserted at the selection.
                                        sTextStart = GenerateEndTag(sStartingStr)

                                        If sTextStart.Length > 0 Then
                                            Dim epF As EnvDTE.EditPoint = selX.TopPoint.CreateEditPoint()
                                            selX.TopPoint.CreateEditPoint().Insert("</" & sTextStart & ">")
                                            selX.MoveToPoint(epF, False)
                                            Exit Do
                                        End If
                                    Else
                                        Exit Do
                                    End If
                                Else
                                    Exit Do
                                End If
                            Else 'No action case
                            End If
                        End If
                        iIndex = iIndex + 1
                    Loop Until iIndex > tdX.EndPoint.Line
                End If
            End If
        End Function

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' Scans the "&lt;" positions from the end backwards. End tags are collected in AEndTags,
        ''' and each start tag is checked with TagHasCloseTag. The first start tag for which that
        ''' returns False ends the scan, and its name is returned; "" is returned when no such tag
        ''' exists.
        ''' </summary>
        Private Function CompleteEndTag(ByVal XMLText As String) As String
            Dim iStartOfTag As Integer
            Dim iLastPosition As Integer
            Dim sTag As String = ""

            ' erase all objects in AEndtages
            '-------------------------------
            AEndTags = Nothing
            iEndTagsCount = 0

            iStartOfTag = InStrRev(XMLText, "<")
            While iStartOfTag > 0
                sTag = GetTagFromString(Mid(XMLText, iStartOfTag + 1))
                If Not IsEndTag(sTag) Then
                    If Not TagHasCloseTag(sTag) Then
                        iStartOfTag = 0
                        If sTag.Length > 2 Then
                            ' Example: "<summary>" becomes "summary"; a tag of two characters or
                            ' fewer yields "".
                            sTag = Mid(sTag, 2, sTag.Length - 2)
                        Else
                            sTag = ""
                        End If
                    Else
                        sTag = ""
                        iLastPosition = iStartOfTag - 1
                        If iLastPosition <= 0 Then
                            iStartOfTag = 0
                        Else
                            iStartOfTag = InStrRev(XMLText, "<", iLastPosition)
                        End If
                    End If
                Else
                    iEndTagsCount = iEndTagsCount + 1
                    ReDim Preserve AEndTags(iEndTagsCount)
                    AEndTags(iEndTagsCount).TagName = sTag
                    AEndTags(iEndTagsCount).Passed = False
                    iLastPosition = iStartOfTag - 1
                    iStartOfTag = InStrRev(XMLText, "<", iLastPosition)
                End If
            End While
            Return sTag
        End Function

        ''' <summary>
        ''' Returns the name of the last tag in XMLText when it is a start tag, otherwise "".
        ''' Example: "''' &lt;param name=""a""&gt;" gives "param". "&lt;/summary&gt;" gives ""
        ''' because the name begins with "/". Text whose last "&lt;" comes after its last "&gt;"
        ''' also gives "".
        ''' </summary>
        Private Function GenerateEndTag(ByVal XMLText As String) As String
            Dim iFirstOpenBrace As Integer
            Dim iFirstCloseBrace As Integer
            Dim iCount As Integer
            Dim bNotFoundName As Boolean
            Dim sAns As String = ""
            Dim sTest As String = ""
            Dim sXMLText As String = ""

            iFirstCloseBrace = InStrRev(XMLText, ">")
            iFirstOpenBrace = InStrRev(XMLText, "<")


            ' if no tag string, exit
            '----------------------
            If iFirstOpenBrace > 0 And iFirstOpenBrace < iFirstCloseBrace Then

                sXMLText = Mid(XMLText, iFirstOpenBrace + 1, iFirstCloseBrace - iFirstOpenBrace)

                Dim iLastPos As Integer = sXMLText.Length
                sAns = ""
                iCount = 1
                Dim bWhile As Boolean = True
                Do While bWhile

                    sTest = Mid(sXMLText, iCount, 1)

                    ' Not found character yet.
                    '-------------------------
                    If Not bNotFoundName Then
                        If sTest.Equals("/") Then
                            bWhile = False
                            sAns = ""
                        ElseIf sTest.Equals(">") Then
                            bWhile = False
                            If iCount < iLastPos Then
                                sAns = ""
                            End If
                        ElseIf Not sTest.Equals(" ") Then
                            bNotFoundName = True
                            sAns = sAns & sTest
                        End If
                    Else
                        ' found character already
                        '------------------------
                        If sTest.Equals(">") Then
                            bWhile = False
                            If iCount < iLastPos Then
                                sAns = ""
                            End If
                        ElseIf sTest.Equals(" ") Or sTest.Equals(vbCr) Then
                            bWhile = False
                        Else
                            sAns = sAns & sTest
                        End If
                    End If
                    iCount = iCount + 1

                    If bWhile Then
                        bWhile = iCount < iLastPos
                    End If

                Loop
            End If
            Return sAns

        End Function

        ''' <summary>
        ''' Collects the run of ''' lines directly above iEndLine, top first, ending with a CrLf,
        ''' and includes the line where the scan stopped. Returns "" when the line above is not a
        ''' ''' line or when iEndLine is 1 or 2.
        ''' </summary>
        Private Function GetPartialXMLBlockAbove(ByVal epX As EnvDTE.EditPoint, ByVal iEndLine As Integer) As String
            Dim iLine As Integer
            Dim sTemp As String = ""

            If iEndLine = 1 Then
                Return ""
            End If

            For iLine = iEndLine - 1 To 2 Step -1
                Try
                    sTemp = epX.GetLines(iLine, iLine + 1)
                Catch
                    sTemp = ""
                End Try
                If Not IsInXMLComment(sTemp) Then
                    Exit For
                End If
            Next iLine

            If iLine = iEndLine - 1 Then
                Return ""
            End If

            Return epX.GetLines(iLine, iEndLine) & vbCrLf

        End Function

        ''' <summary>
        ''' Rebuilds "&lt;name&gt;" from the text after a "&lt;", dropping attributes. Example:
        ''' "param name=""a""&gt;" gives "&lt;param&gt;", and "/summary&gt;" gives
        ''' "&lt;/summary&gt;", which IsEndTag recognises.
        ''' </summary>
        Private Function GetTagFromString(ByVal sLine As String) As String
            Dim sAns As String = ""
            Dim i As Integer
            Dim bCloseFound As Boolean

            Dim bFoundName As Boolean
            Dim bWhile As Boolean
            Dim sTest As String = ""

            sAns = "<"
            i = 1
            bWhile = True

            Do While bWhile
                sTest = Mid(sLine, i, 1)
                If Not bFoundName Then
                    If sTest.Equals(">") Then
                        bWhile = False
                    ElseIf Not sTest.Equals(" ") Then
                        bFoundName = True
                    End If
                    sAns = sAns & sTest
                Else
                    If sTest.Equals(">") Or sTest.Equals(" ") Then
                        bWhile = False
                        sAns = sAns & Trim(sTest)
                    ElseIf sTest.Equals(vbCr) Then
                        bWhile = False
                    Else
                        sAns = sAns & Trim(sTest)
                    End If
                End If
                i = i + 1
                If i > Len(sLine) Then
                    bWhile = False
                End If
            Loop
            If Left(sAns, 1).Equals("<") And Not Right(sAns, 1).Equals(">") Then
                sAns = sAns & ">"
            End If
            Return sAns
        End Function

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

                ' The ''' test must come before IsInComment, because IsInComment also matches '''
                ' lines.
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

        ''' <summary>
        ''' Spaces are removed first, so "&lt; /x&gt;" also counts as an end tag.
        ''' </summary>
        Private Function IsEndTag(ByVal Tag As String) As Boolean
            IsEndTag = Left(Replace(Tag, " ", ""), 2).Equals("</")
        End Function

        Private Function IsInComment(ByVal Line As String) As Boolean
            ' "REM " matches only in upper case and only with a trailing space.
            Return Line.TrimStart.StartsWith("'") OrElse Line.TrimStart.StartsWith("REM ")
        End Function

        ''' <summary>
        ''' Leading spaces and tabs are ignored. A Nothing line throws inside the Try and gives
        ''' False.
        ''' </summary>
        Private Function IsInXMLComment(ByVal Line As String) As Boolean
            ' Check for triple quotes at line start(ignoring whitespaces and tabs)...
            '-----------------------------------------------
            Dim bIsInXMLComment As Boolean = False

            Try
                bIsInXMLComment = Line.TrimStart.StartsWith(S_XMLCommentStart)
            Catch
            End Try

            Return bIsInXMLComment

        End Function

        ''' <summary>
        ''' The comparison ignores case and spaces, and only end tags not yet passed are considered.
        ''' A match marks that end tag as passed.
        ''' </summary>
        Private Function TagHasCloseTag(ByVal Tag As String) As Boolean
            Dim i As Integer
            Dim sStartTag As String = ""
            Dim sEndTag As String = ""

            TagHasCloseTag = False

            For i = 1 To iEndTagsCount
                If AEndTags(i).Passed = False Then
                    sStartTag = LCase(Replace(Mid(Tag, 2), " ", ""))
                    sEndTag = LCase(Replace(AEndTags(i).TagName, " ", ""))
                    If "</" & sStartTag = sEndTag Then
                        AEndTags(i).Passed = True
                        TagHasCloseTag = True
                        Exit For
                    End If
                End If
            Next
        End Function

#End Region

    End Class
End Class
