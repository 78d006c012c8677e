' Adds and auto-completes XML documentation comments in the IDE editor for VB and C# code files.
' The outer class decides whether a typed key or an explicit command applies. It checks the
' focused window, the enable settings and the file's code-model language, then passes the text
' document to a nested per-language handler. Handlers find the target code element through
' CSuppGlobal and fetch a template from the DAO XMLComments table or a built-in default. They
' expand placeholders with ParseTemplate, ParseParameters and ParseReturnType, add comment markers
' with PrependTemplate and write the result with InsertXMLComment in one undo context. The shared
' DTE, settings and database fields are set only by the constructor, so an instance must exist
' before any handler or shared helper runs.
Option Strict Off
Option Explicit On

Imports EnvDTE

Imports DAO
Imports SolvaRen
Imports SyvoRix.Utility
Imports SyvoRix.CodeSMART2008_2K3.Globals

''' <summary>
''' The host-facing entry points are IsXMLSpecialKey for a typed character and
''' InsertXMLCommentsInActiveDocument for the explicit command. Both do nothing when the document's
''' language matches neither of the two identifiers handled here.
''' </summary>
Public Class XmlCommentsInserter

    ''' <summary>
    ''' Handles the three-quote VB marker: the insertion command, continuing a block on Enter,
    ''' building a block when the third quote is typed, and closing tags on "/" and "&gt;".
    ''' </summary>
    Private Class XmlCommentsVB

        Private Const S_XMLCommentStart As String = "'''"
        ''' <summary>
        ''' Number of entries in AEndTags; CompleteEndTag resets it to zero at the start of each
        ''' run, and TagHasCloseTag reads it during the same run.
        ''' </summary>
        Private iEndTagsCount As Integer
        ''' <summary>
        ''' End tags collected while CompleteEndTag scans backwards; entries are used from index 1
        ''' up to iEndTagsCount, and slot 0 stays empty.
        ''' </summary>
        Private AEndTags(10) As TagElement

        ''' <summary>
        ''' One end tag seen during the backward scan; Passed becomes True once an opening tag has
        ''' been paired with it, so a single end tag can close only one opening tag.
        ''' </summary>
        Private Structure TagElement
            Dim TagName As String
            Dim Passed As Boolean
        End Structure

        ''' <summary>
        ''' Moves the caret to the end of an existing doc block above the target element, or else
        ''' inserts a new expanded template directly above that element. Running the command twice
        ''' on the same element therefore only navigates the second time.
        ''' </summary>
        Public Sub InsertXMLCommentsInActiveDocument()

            Dim celX As CodeElement = Nothing
            Dim epX As EditPoint
            Dim iEndLine As Integer
            Dim iStartLine As Integer
            Dim iSkipLines As Integer
            Dim oSuppGlobal As CSuppGlobal
            Dim oUndoContext As CUndoContext
            Dim tsX As TextSelection
            Dim sIndent As String = ""
            Dim sComment As String = ""
            Dim sAllXMLCommentsLines As String = ""

            oSuppGlobal = New CSuppGlobal()
            oUndoContext = New CUndoContext()

            '' first check if we want the XML comments in VB.NET documents
            If m_bEnableXMLVB = False Then
                ' Declining leaves the document untouched. Accepting stores 1 under the settings
                ' key that ReadSettings reads and sets the shared flag, so VB key handling also
                ' becomes active.
                If MsgBox("Currently the CodeSMART support for VB.NET XML comments is disabled. " + _
                            "Do you want to enable it now?", vbQuestion Or vbYesNo, "CodeSMART") <> vbYes Then
                    Return
                Else
                    '' enable the template support for VB.NET
                    m_oAppSettings_HKCU.SaveSetting(S_REG_XML, "EnableTemplatesSupportVB", 1)
                    m_bEnableXMLVB = True
                End If
            End If

            Dim tdX As TextDocument
            Try
                ' When there is no active document, or it exposes no text document, the failure is
                ' caught and the command ends quietly at the check below.
                tdX = CType(m_dteMain.ActiveDocument.Object("TextDocument"), TextDocument)
            Catch oEx As Exception
                tdX = Nothing
            End Try
            If tdX Is Nothing Then Return

            ' Nothing is edited unless CanModifySingleDocument, called with True as its second
            ' argument, returns True.
            If oSuppGlobal.CanModifySingleDocument(tdX.Parent, True) <> True Then
                Return
            End If

            tsX = tdX.Selection
            epX = tsX.ActivePoint.CreateEditPoint
            iStartLine = epX.Line

            ' The element at the caret is kept only when its declaration starts on the caret's own
            ' line. Otherwise the first element below the caret is used, so a caret on a blank
            ' line above a member targets that member.
            celX = oSuppGlobal.CEFP(tdX.Parent, tsX.ActivePoint, CEFP_MaxDepth.depthFields)
            If celX IsNot Nothing Then
                If tsX.ActivePoint.Line <> celX.StartPoint.Line Then
                    celX = Nothing
                End If
            End If
            If celX Is Nothing Then
                celX = oSuppGlobal.CEFP_FirstBelow(tdX.Parent, False, tsX.ActivePoint, CEFP_MaxDepth.depthFields)
            End If

            ' With no element to document the command ends here either way; the warning appears
            ' only when the caret line is not already a ''' line.
            If celX Is Nothing Then
                '' we are not located near a code element, let's see if we are inside an XML comment
                If IsInXMLComment(epX.GetLines(iStartLine, iStartLine + 1)) = False Then
                    MsgBox("You cannot insert XML comments here.", vbExclamation, "CodeSMART")
                    Return
                End If
                Return
            End If

            '' if there's already an XML comment block above then let's simply automatically skip to the end of it
            Dim iXMLCommentEndLine As Integer
            ' A positive value is the last line of a doc block sitting directly above the element;
            ' zero means there is none.
            iXMLCommentEndLine = GetXMLCommentEndLine(celX)
            If iXMLCommentEndLine > 0 Then
                ' The line's length plus one is the column just after its last character. For "
                ' ''' </summary>" (18 characters) the caret lands at offset 19 of that line.
                iSkipLines = epX.GetLines(iXMLCommentEndLine, iXMLCommentEndLine + 1).Length
                tsX.MoveToLineAndOffset(iXMLCommentEndLine, iSkipLines + 1, False)
                tsX.ActivePoint.TryToShow()
                Return
            End If

            ' ----------------------------------------------------------
            ' Insert XML Comments
            ' ----------------------------------------------------------

            iStartLine = celX.StartPoint.Line
            ' The indent is copied from the element's first line so the generated lines align with
            ' the declaration.
            sIndent = GetLineIndentString(epX.GetLines(iStartLine, iStartLine + 1))
            sAllXMLCommentsLines = GetCustomXMLTemplate(celX)

            ' Element kinds with neither a stored nor a default template yield an empty string,
            ' and nothing is inserted.
            If sAllXMLCommentsLines.Trim.Length = 0 Then Return

            sAllXMLCommentsLines = ParseTemplate(sAllXMLCommentsLines, celX)
            ' False keeps the full marker and a space on the first line, because insertion starts
            ' on a fresh line rather than after characters already typed.
            sAllXMLCommentsLines = PrependTemplate(sAllXMLCommentsLines, sIndent, S_XMLCommentStart, False)

            ' Insertion starts at column 1 of the declaration line, which pushes the declaration
            ' down. True asks InsertXMLComment to end with a line break so the declaration keeps
            ' its own line.
            epX.MoveToLineAndOffset(iStartLine, 1)
            epX.StartOfLine()
            XmlCommentsInserter.InsertXMLComment(epX, sAllXMLCommentsLines, True)

        End Sub

        ''' <summary>
        ''' Returns True after inserting a line break followed by the indent, the marker and the
        ''' spacing that followed the marker on the current line. Returns False when it leaves Enter
        ''' alone.
        ''' </summary>
        Public Function HandleEnterKey(ByVal tdX As TextDocument) As Boolean

            Dim celX As CodeElement
            Dim epX As EditPoint
            Dim iLine As Integer
            Dim iPos As Integer
            Dim oSuppGlobal As CSuppGlobal
            Dim sBefore As String = ""
            Dim sAfter As String = ""
            Dim sIndent As String = ""
            Dim sPrefix As String = ""

            oSuppGlobal = New CSuppGlobal()

            HandleEnterKey = False

            If tdX Is Nothing Then Return False
            epX = tdX.Selection.ActivePoint.CreateEditPoint()
            If epX Is Nothing Then Return False

            iLine = epX.Line
            sBefore = epX.GetLines(iLine, iLine + 1)
            ' Keeps only the text left of the caret. LineCharOffset is 1-based, so at offset 9 on
            ' "    ''' x" the first 8 characters, "    ''' ", are kept.
            sBefore = sBefore.Substring(0, (epX.LineCharOffset - 1))

            If IsInXMLComment(sBefore) = False Then Return False
            ' There is somthing with xml comments that does not call this empty string as being in the xml comment
            If sBefore.Trim.Equals(S_XMLCommentStart) Then
                Try
                    sAfter = epX.GetLines(iLine + 1, iLine + 2).Trim
                Catch oEx As Exception
                    sAfter = ""
                End Try
                If sAfter.StartsWith(S_XMLCommentStart) = False Then Return False
            End If

            ' Inside a function or property body no continuation is added and False is returned.
            celX = oSuppGlobal.CEFP(tdX.Parent, tdX.Selection.ActivePoint, CEFP_MaxDepth.depthMethods)
            If celX IsNot Nothing Then
                Select Case celX.Kind
                    Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementProperty
                        Return False
                End Select
            End If

            ' If this line contains an XML comment then enter with the correct indentation
            sIndent = ""
            ' The marker is known to be present here. Text before it becomes the new line's
            ' indent; a marker at column 0 gives no indent.
            iPos = sBefore.IndexOf(S_XMLCommentStart)
            If iPos > 0 Then
                sIndent = sBefore.Substring(0, iPos)
            End If

            ' Keeps the whitespace between the marker and the text. For "    '''   text" the part
            ' after the marker is "   text" and its trimmed form has 4 characters, so the 3
            ' leading spaces are reused.
            sPrefix = sBefore.Substring(iPos + S_XMLCommentStart.Length)
            If sPrefix.Length > 0 Then
                sPrefix = sPrefix.Substring(0, sPrefix.Length - sPrefix.TrimStart().Length)
            End If
            ' The insertion happens at the caret, so any text to the right of the caret moves onto
            ' the new comment line after the prefix.
            epX.Insert(vbCrLf & sIndent & S_XMLCommentStart & sPrefix)
            Return True

        End Function

        ''' <summary>
        ''' Acts when the caret line holds exactly two quotes as the third is typed. It looks down
        ''' past blank lines for the next declaration. If one exists and no doc block is in the way,
        ''' it inserts that declaration's expanded template after the two quotes and returns True;
        ''' the third quote comes from the inserted text itself.
        ''' </summary>
        Public Function HandleQuoteKey(ByVal tdX As TextDocument) As Boolean

            Dim bPartOfCommentBlock As Boolean
            Dim celX1 As CodeElement
            Dim celX2 As CodeElement
            Dim epX As EditPoint
            Dim epXEnd As EditPoint
            Dim bFoundComment As Boolean
            Dim iLine As Integer
            Dim iPos As Integer
            Dim sLine As String = ""
            Dim sXMLBlock As String = ""
            Dim sPrefix As String = ""
            Dim sXMLComment As String = ""
            Dim sAllXMLCommentsLines As String = ""
            Dim oSuppGlobal As CSuppGlobal
            Dim tsX As TextSelection

            oSuppGlobal = New CSuppGlobal()
            HandleQuoteKey = False

            Try
                If tdX Is Nothing Then Return False

                tsX = tdX.Selection
                epX = tsX.ActivePoint.CreateEditPoint()
                epXEnd = epX.CreateEditPoint()

                iLine = epX.Line
                sLine = epX.GetLines(iLine, iLine + 1)
                ' The line must hold exactly the first two marker characters; any other text on
                ' it, including a third quote already present, makes the handler return False.
                If (sLine.Trim.Equals(S_XMLCommentStart.Substring(0, 2)) = False) Then Return False
                ' A ''' line directly above means the caret is already inside a block, so no new
                ' template is started.
                If (iLine > 1) Then
                    sLine = epX.GetLines((iLine - 1), iLine)
                    If IsInXMLComment(sLine) = True Then Return False
                End If

                ' Find the next empty line and look for a code element
                bFoundComment = False
                bPartOfCommentBlock = False
                ' Prepare to test for an existing code element, move one down from starting point
                '  Insert xml comments before the start of the function, above the selected line
                iLine = iLine + 1
                ' sXMLBlock supplies the indent for the inserted lines: the text in front of a
                ' three-quote marker found in it, if there is one, else nothing.
                sXMLBlock = sLine

                ' Blank lines are skipped one at a time. The first non-blank line decides the
                ' outcome, and the search gives up at the document end.
                Do
                    Try
                        sLine = epX.GetLines(iLine, iLine + 1).Trim()
                    Catch oEx As Exception
                    End Try

                    If sLine.Length > 0 Then
                        ' A doc block already present below the caret means nothing is inserted.
                        If IsInXMLComment(sLine) = True Then Return False
                        ' The element lookups use the caret position, not the scanned line. A
                        ' caret inside a function or property body stops the insertion.
                        celX1 = oSuppGlobal.CEFP(tdX.Parent, tdX.Selection.ActivePoint, CEFP_MaxDepth.depthMethods)
                        If celX1 IsNot Nothing Then
                            Select Case celX1.Kind
                                Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementProperty
                                    Return False
                            End Select
                        End If

                        celX2 = Nothing
                        celX2 = oSuppGlobal.CEFP_FirstBelow(tdX.Parent, bPartOfCommentBlock, tdX.Selection.ActivePoint, CEFP_MaxDepth.depthFields)
                        ' No element below the caret, or the same element that encloses the caret,
                        ' means there is no new declaration to document.
                        If celX2 Is Nothing Then Return False
                        If celX2 Is celX1 Then Return False
                        If celX2.Kind = vsCMElement.vsCMElementFunction And bPartOfCommentBlock = True Then Return False

                        sXMLComment = ""
                        iPos = sXMLBlock.IndexOf(S_XMLCommentStart)
                        If iPos > 0 Then
                            sXMLComment = sXMLBlock.Substring(0, iPos)
                        End If

                        ' Template choice, expansion and marker prefixing follow the same path as
                        ' the insertion command. True in PrependTemplate drops two marker
                        ' characters because two quotes are already on the line.
                        sAllXMLCommentsLines = GetCustomXMLTemplate(celX2)

                        If sAllXMLCommentsLines.Trim.Length = 0 Then Return False

                        sAllXMLCommentsLines = ParseTemplate(sAllXMLCommentsLines, celX2)
                        sAllXMLCommentsLines = PrependTemplate(sAllXMLCommentsLines, sXMLComment, S_XMLCommentStart, True)

                        'Move the Edit point for insertion, the to the end of the selection
                        epX.MoveToPoint(epXEnd)
                        ' No trailing line break is requested, because the blank or declaration
                        ' line below already supplies the next line.
                        XmlCommentsInserter.InsertXMLComment(epX, sAllXMLCommentsLines)
                        bFoundComment = True

                        Exit Do

                    Else
                        '' if this is an empty line advance the line number
                        iLine = iLine + 1
                        '  Don't search past the end of the document
                        If iLine > tdX.EndPoint.Line Then Return False
                    End If
                Loop

            Catch oEx As Exception

            End Try

            ' Any failure inside the block is caught, and the result stays False unless the
            ' insertion completed.
            Return bFoundComment

        End Function

        ''' <summary>
        ''' On a ''' line it types the "/" itself and from then on returns True. When that slash
        ''' completes "&lt;/", it looks for the nearest still-open tag above and writes that tag's
        ''' name and "&gt;", so the end tag is finished automatically.
        ''' </summary>
        Public Function HandleSlashKey(ByVal tdX As TextDocument) As Boolean

            Dim bPartOfCommentBlock As Boolean
            Dim celX1 As CodeElement
            Dim celX2 As CodeElement
            Dim epX As EditPoint
            Dim bFoundComment As Boolean
            Dim iLine As Integer
            Dim iNextLine As Integer
            Dim iOfX As Integer
            Dim sLine As String = ""
            Dim sXMLBlock As String = ""
            Dim sPrefix As String = ""
            Dim sXMLComment As String = ""
            Dim sAllXMLCommentsLines As String = ""
            Dim oSuppGlobal As CSuppGlobal
            Dim tsX As TextSelection

            oSuppGlobal = New CSuppGlobal()
            HandleSlashKey = False

            If tdX Is Nothing Then Return False

            tsX = tdX.Selection
            iLine = tsX.ActivePoint.Line
            iOfX = tsX.ActivePoint.AbsoluteCharOffset

            epX = tsX.ActivePoint.CreateEditPoint()
            If epX Is Nothing Then Return False

            sLine = epX.GetLines(iLine, iLine + 1)
            ' Outside a doc comment line the key is not handled and False is returned.
            If IsInXMLComment(sLine) = False Then Return False
            ' Assigning Text replaces the selection with the slash and moves the caret past it.
            tsX.Text = ("/")
            HandleSlashKey = True

            epX.MoveToPoint(tsX.ActivePoint)
            ' A negative count reads backwards, so this is the two characters just before the
            ' caret.
            sPrefix = epX.GetText(-2)
            If sPrefix.Equals("</") = False Then Return True

            iNextLine = iLine + 1
            epX.StartOfLine()
            ' The text from the start of the caret line up to the caret, now including the typed
            ' "</".
            sXMLBlock = epX.GetText(tsX.TopPoint)

            ' Lines below the caret are skipped while they are blank or part of the doc block. The
            ' first code line below decides whether completion happens, and the scan stops at the
            ' document end.
            Do
                Try
                    sLine = epX.GetLines(iNextLine, iNextLine + 1)
                    sLine = Trim(Replace(sLine, vbTab, ""))
                Catch oEx As Exception
                    sLine = ""
                End Try

                If sLine.Length > 0 AndAlso IsInXMLComment(sLine) = False Then

                    ' Inside a function or property body the slash stays as typed and no tag is
                    ' completed.
                    celX1 = oSuppGlobal.CEFP(tdX.Parent, tdX.Selection.ActivePoint, CEFP_MaxDepth.depthMethods)
                    If celX1 IsNot Nothing Then
                        Select Case celX1.Kind
                            Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementProperty
                                Return True
                        End Select
                    End If

                    ' Completion requires a declaration below the caret that differs from the one
                    ' enclosing it.
                    celX2 = oSuppGlobal.CEFP_FirstBelow(tdX.Parent, bPartOfCommentBlock, tdX.Selection.ActivePoint, CEFP_MaxDepth.depthFields)
                    If celX2 Is Nothing Then Exit Do
                    If celX2 Is celX1 Then Exit Do

                    Dim sPrefix2 As String
                    Dim sTag As String

                    sPrefix2 = ""
                    sTag = ""

                    ' The XML lines above the caret, plus the current line up to the caret, form
                    ' the text that is searched for an open tag.
                    sTag = GetPartialXMLBlockAbove(epX, iLine) & sXMLBlock

                    ' The trailing "</" just typed is cut off so it is not read as an end tag. For
                    ' "''' <summary>text</" the search sees "''' <summary>text" and returns
                    ' "summary".
                    sPrefix2 = CompleteEndTag(Mid(sTag, 1, sTag.Length - 2))

                    ' An empty result means every tag is already closed, and nothing more is
                    ' written.
                    If sPrefix2.Length <= 0 Then Exit Do

                    ' Both points start at the caret. The name and ">" are written at p2, and the
                    ' selection is then set to p1.
                    Dim p1 As EditPoint = tsX.TopPoint.CreateEditPoint
                    Dim p2 As EditPoint = tsX.TopPoint.CreateEditPoint

                    p2.Insert(sPrefix2 & ">")
                    tsX.MoveToPoint(p1, False)

                    Exit Do

                End If

                '' if this is an empty line or an XML comment line advance the line number
                iNextLine = iNextLine + 1
                '  Don't search past the end of the document
                If iNextLine > tdX.EndPoint.Line Then Exit Do
            Loop

        End Function

        ''' <summary>
        ''' On a ''' line it types "&gt;" itself and from then on returns True. When the "&gt;" ends
        ''' an opening tag and a declaration follows, the matching end tag is written after it, so
        ''' typing "&gt;" after "''' &lt;para" gives "''' &lt;para&gt;&lt;/para&gt;".
        ''' </summary>
        Public Function HandleTagCloseKey(ByVal tdX As TextDocument) As Boolean

            Dim bPartOfCommentBlock As Boolean
            Dim celX1 As CodeElement
            Dim celX2 As CodeElement
            Dim epX As EditPoint
            Dim bFoundComment As Boolean
            Dim iLine As Integer
            Dim iNextLine As Integer
            Dim iOfX As Integer
            Dim sLine As String = ""
            Dim sXMLBlock As String = ""
            Dim sPrefix As String = ""
            Dim sXMLComment As String = ""
            Dim sAllXMLCommentsLines As String = ""
            Dim oSuppGlobal As CSuppGlobal
            Dim tsX As TextSelection

            oSuppGlobal = New CSuppGlobal()
            HandleTagCloseKey = False

            If tdX Is Nothing Then Return False

            tsX = tdX.Selection
            iLine = tsX.ActivePoint.Line
            iOfX = tsX.ActivePoint.AbsoluteCharOffset

            epX = tsX.ActivePoint.CreateEditPoint()
            If epX Is Nothing Then Return False

            sLine = epX.GetLines(iLine, iLine + 1)
            If IsInXMLComment(sLine) = False Then Return False
            tsX.Text = (">")
            HandleTagCloseKey = True

            iNextLine = iLine + 1
            epX.StartOfLine()
            ' The current line up to the caret, ending with the ">" just typed.
            sXMLBlock = epX.GetText(tsX.TopPoint)

            Do
                Try
                    sLine = epX.GetLines(iNextLine, iNextLine + 1)
                    sLine = Trim(Replace(sLine, vbTab, ""))
                Catch oEx As Exception
                    sLine = ""
                End Try

                If sLine.Length > 0 AndAlso IsInXMLComment(sLine) = False Then

                    celX1 = oSuppGlobal.CEFP(tdX.Parent, tdX.Selection.ActivePoint, CEFP_MaxDepth.depthMethods)
                    If celX1 IsNot Nothing Then
                        Select Case celX1.Kind
                            Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementProperty
                                Return True
                        End Select
                    End If

                    celX2 = oSuppGlobal.CEFP_FirstBelow(tdX.Parent, bPartOfCommentBlock, tdX.Selection.ActivePoint, CEFP_MaxDepth.depthFields)
                    If celX2 Is Nothing Then Exit Do
                    If celX2 Is celX1 Then Exit Do

                    Dim sPrefix2 As String
                    Dim sTag As String

                    sPrefix2 = ""
                    sTag = ""

                    ' The lines above are joined in, but GenerateEndTag only uses the last "<" and
                    ' the last ">" in the combined text.
                    sTag = GetPartialXMLBlockAbove(epX, iLine) & sXMLBlock

                    ' End tags such as "</x>" and empty names give an empty string, so nothing is
                    ' inserted.
                    sPrefix2 = GenerateEndTag(sTag)

                    If sPrefix2.Length > 0 Then

                        Dim p1 As EditPoint = tsX.TopPoint.CreateEditPoint
                        Dim p2 As EditPoint = tsX.TopPoint.CreateEditPoint

                        ' The end tag goes in at p2, and the selection returns to p1, which was
                        ' created at the caret.
                        p2.Insert("</" & sPrefix2 & ">")
                        tsX.MoveToPoint(p1, False)

                        Exit Do
                    End If

                End If

                '' advance the line number
                iNextLine = iNextLine + 1
                '  Don't search past the end of the document
                If iNextLine > tdX.EndPoint.Line Then Exit Do
            Loop

        End Function

        ''' <summary>
        ''' Finds the innermost opening tag that has no end tag before the caret by walking the
        ''' "&lt;" positions from the end backwards. End tags are stacked in AEndTags, and an
        ''' opening tag that pairs with an unpaired stacked end tag is skipped. The first opening
        ''' tag that pairs with none is returned without its angle brackets; an empty string means
        ''' none was found.
        ''' </summary>
        Private Function CompleteEndTag(ByVal XMLText As String) As String

            Dim sTag As String = ""
            Dim iClosePos As Integer
            Dim iOpenPos As Integer

            ' Clears the shared stack so tags from a previous call cannot pair with this text; the
            ' ReDim Preserve below then builds a fresh array.
            AEndTags = Nothing
            iEndTagsCount = 0
            ' InStrRev is 1-based and returns 0 when no "<" remains, which ends the loop.
            iOpenPos = InStrRev(XMLText, "<")

            Do While (iOpenPos > 0)

                ' Draw the tag that is missing the end tag
                sTag = GetTagFromString(Mid(XMLText, iOpenPos + 1))

                ' Check if tag is end tag
                If IsEndTag(sTag) Then
                    ' Trace for "''' <summary><c>x</c>y": "</c>" is stacked, "<c>" pairs with it
                    ' and is skipped, and "<summary>" pairs with nothing, so "summary" is
                    ' returned.
                    iEndTagsCount = iEndTagsCount + 1
                    ReDim Preserve AEndTags(iEndTagsCount)
                    AEndTags(iEndTagsCount).TagName = sTag
                    AEndTags(iEndTagsCount).Passed = False
                    iClosePos = iOpenPos - 1
                    iOpenPos = InStrRev(XMLText, "<", iClosePos)

                ElseIf TagHasCloseTag(sTag) = False Then

                    ' If the tag we are on is the only thing without a close tag then exit
                    iOpenPos = 0  'exit
                    ' Strips the first and last characters, turning "<summary>" into "summary"; a
                    ' two-character tag such as "<>" gives an empty name.
                    If sTag.Length > 2 Then
                        sTag = Mid(sTag, 2, sTag.Length - 2)
                    Else
                        sTag = ""
                    End If
                Else

                    ' A paired opening tag leaves sTag empty, so if the scan runs out of "<"
                    ' characters the function returns an empty string.
                    sTag = ""
                    iClosePos = iOpenPos - 1

                    ' At the first character there is nothing left to scan.
                    If iClosePos <= 0 Then
                        iOpenPos = 0
                    Else
                        iOpenPos = InStrRev(XMLText, "<", iClosePos)
                    End If
                End If
            Loop

            '' return the last unbound end tag
            Return sTag

        End Function

        ''' <summary>
        ''' Returns the name of the opening tag that ends at the last "&gt;" in the text. It returns
        ''' an empty string when that tag is an end tag, when no "&gt;" follows the last "&lt;", or
        ''' when a "&gt;" appears before the end of the tag.
        ''' </summary>
        Private Function GenerateEndTag(ByVal XMLText As String) As String

            Dim bLoop As Boolean
            Dim bAlphaFoundFirst As Boolean
            Dim sTag As String = ""
            Dim sChar As String = ""
            Dim iClosePos As Integer
            Dim iOpenPos As Integer
            Dim sAlphaPart As String = ""
            Dim iLength As Integer

            ' Get last close tag
            iClosePos = InStrRev(XMLText, ">")

            ' Get last open tag
            iOpenPos = InStrRev(XMLText, "<")

            If iOpenPos < iClosePos Then

                ' Find open tag that does not have a close tag
                sAlphaPart = Mid(XMLText, iOpenPos + 1, iClosePos - iOpenPos)
                ' The loop continues while the position is below this length, so the final ">" is
                ' never read.
                iLength = sAlphaPart.Length

                ' Get the tag from the partial string
                sTag = ""
                iClosePos = 1
                bLoop = True
                bAlphaFoundFirst = False

                While (bLoop)

                    sChar = Mid(sAlphaPart, iClosePos, 1)

                    If (Not bAlphaFoundFirst) Then

                        ' if no alpha numeric has been pulled yet then remove ending slash, then end tag
                        If sChar.Equals("/") Then
                            bLoop = False  'exit
                            sTag = ""
                        ElseIf sChar.Equals(">") Then
                            bLoop = False  'exit
                            ' A ">" before the last character means the text after "<" was closed
                            ' earlier, so no name is returned.
                            If iClosePos < iLength Then
                                sTag = ""
                            End If
                        Else
                            ' Spaces ahead of the name are skipped.
                            If Not sChar.Equals(" ") Then
                                bAlphaFoundFirst = True
                                sTag = sTag & sChar
                            End If
                        End If
                    Else

                        ' Pull the rest of the tag out til end tag or white space 
                        If sChar.Equals(">") Then
                            bLoop = False  'exit
                            If iClosePos < iLength Then
                                sTag = ""
                            End If
                        ElseIf sChar.Equals(" ") Or sChar.Equals(vbCr) Then
                            bLoop = False  'exit
                        Else
                            sTag = sTag & sChar
                        End If
                    End If

                    iClosePos = iClosePos + 1

                    If bLoop = True Then
                        ' Trace for "para>": the length is 5, positions 1 to 4 collect "para", and
                        ' position 5 fails the test, which ends the loop.
                        bLoop = (iClosePos < iLength)
                    End If
                End While
            End If

            '' return the last unbound end tag
            Return sTag

        End Function

        Private Function GetPartialXMLBlockAbove(ByVal epX As EditPoint, ByVal iEndLine As Integer) As String

            Dim bIsInXml As Boolean
            Dim iStartLine As Integer
            Dim sLine As String = ""

            '  For Internal Use Only
            '
            '  Purpose   Called by HandleSlashKey and HandleTagCloseKey to find first ''' xml comment prior to
            '            location.

            If iEndLine = 1 Then Return ""

            iStartLine = iEndLine - 1
            bIsInXml = True

            Do While (iStartLine > 1)

                Try
                    sLine = epX.GetLines(iStartLine, iStartLine + 1)
                Catch oEx As Exception
                    sLine = ""
                End Try

                If IsInXMLComment(sLine) = False Then
                    Exit Do
                End If

                iStartLine = iStartLine - 1
            Loop

            ' The walk never got past the line directly above, so no text is returned.
            If iStartLine = (iEndLine - 1) Then
                Return ""
            Else
                Return epX.GetLines(iStartLine, iEndLine) & vbCrLf
            End If

        End Function

        ''' <summary>
        ''' Rebuilds a tag from text that starts just after a "&lt;". It takes the first non-space
        ''' character and the characters after it, up to a space, "&gt;", carriage return or the end
        ''' of the text, and wraps them in "&lt;" and "&gt;". "/c&gt;y" gives "&lt;/c&gt;", and
        ''' "param name=..." gives "&lt;param&gt;".
        ''' </summary>
        Private Function GetTagFromString(ByVal sLine As String) As String

            Dim bAlphaNumericFirstTime As Boolean
            Dim bLoop As Boolean
            Dim sTag As String = ""
            Dim sChar As String = ""
            Dim iLength As Integer

            ' sLine will have been cut already from the < to the end of the file
            sTag = "<"

            iLength = 1

            bLoop = True
            bAlphaNumericFirstTime = False

            Do While (bLoop)

                sChar = Mid(sLine, iLength, 1)

                If (Not bAlphaNumericFirstTime) Then

                    ' collect all chars until char after <
                    If (sChar.Equals(">")) Then
                        bLoop = False  'exit
                    ElseIf (Not sChar.Equals(" ")) Then
                        bAlphaNumericFirstTime = True
                    End If
                    sTag = sTag & sChar
                Else

                    ' Pull the rest of the tag out until closed or white space
                    If sChar.Equals(">") Or sChar.Equals(" ") Then
                        bLoop = False  'exit
                        sTag = sTag & Trim(sChar)

                    ElseIf sChar.Equals(vbCr) Or sChar.Length = 0 Then
                        bLoop = False  'exit
                    Else
                        sTag = sTag & Trim(sChar)
                    End If
                End If

                iLength = iLength + 1

            Loop

            ' Account for lines being cut off in the middle of a tag
            If Left(sTag, 1).Equals("<") And Not Right(sTag, 1).Equals(">") Then
                sTag = sTag & ">"
            End If

            Return sTag

        End Function

        Private Function GetXMLCommentEndLine(ByVal celX As CodeElement) As Integer

            Dim bLoopDone As Boolean
            Dim bIsInXml As Boolean
            Dim epX As EditPoint
            Dim iXMLCommentEndLine As Integer
            Dim iXMLCommentStartLine As Integer
            Dim iStartLine As Integer
            Dim sLine As String = ""

            If (Not celX Is Nothing) Then

                Try
                    ' If the element has no start point, the failure is caught and 0 is returned.
                    epX = celX.StartPoint.CreateEditPoint
                Catch ex As Exception
                    epX = Nothing
                End Try

                If Not (epX Is Nothing) Then

                    iXMLCommentStartLine = 0
                    iXMLCommentEndLine = 0
                    iStartLine = epX.Line
                    bIsInXml = False
                    bLoopDone = (iStartLine > 1)

                    Do While (bLoopDone)

                        If (iStartLine = 1) Then Exit Do

                        iStartLine = iStartLine - 1

                        sLine = epX.GetLines(iStartLine, iStartLine + 1).Trim

                        If (IsInXMLComment(sLine)) Then
                            If (bIsInXml = False) Then
                                bIsInXml = True
                                ' The first ''' line met, which is the one nearest the element, is
                                ' the block's last line.
                                iXMLCommentStartLine = iStartLine
                                iXMLCommentEndLine = iStartLine
                            Else
                                ' Moves the block start up one line for each further ''' line
                                ' above.
                                iXMLCommentStartLine = iXMLCommentStartLine - 1
                            End If

                        ElseIf (IsInComment(sLine) Or sLine.Length = 0) Then
                            If (bIsInXml) Then
                                '  exited xml comments
                                bLoopDone = False  'exit
                            End If
                        Else
                            bLoopDone = False  'exit
                        End If
                    Loop

                    ' Once a block was found, its start is at least 1 and never after its end, so
                    ' this test succeeds exactly when a block was recorded.
                    If ((iXMLCommentStartLine > 0) And (iXMLCommentEndLine > 0) And (iXMLCommentEndLine >= iXMLCommentStartLine)) Then
                        GetXMLCommentEndLine = iXMLCommentEndLine
                    Else
                        GetXMLCommentEndLine = 0
                    End If
                End If
            End If

        End Function

        ''' <summary>
        ''' Spaces are removed first, so "&lt; /x&gt;" counts as an end tag just as "&lt;/x&gt;"
        ''' does.
        ''' </summary>
        Private Function IsEndTag(ByVal Tag As String) As Boolean

            Dim sTagW As String = ""

            '  For Internal Use Only
            '
            '  Purpose   Called by CompleteEndTag to determine if the tag is
            '            an end tag

            sTagW = Replace(Tag, " ", "")

            IsEndTag = Left(sTagW, 2).Equals("</")

        End Function

        ''' <summary>
        ''' Also true for ''' lines, which is why callers test IsInXMLComment first.
        ''' </summary>
        Private Function IsInComment(ByVal Line As String) As Boolean

            '  For Internal Use Only
            '
            '  Purpose   Called by GetXMLCommentEndLine to determin if a line of
            '            code is commented out
            '
            '  Returns   True if the line of code is commented out

            Return ((Line.TrimStart.StartsWith("'") OrElse Line.TrimStart.StartsWith("REM ")))

        End Function

        ''' <summary>
        ''' Leading whitespace is ignored; a null line makes TrimStart fail, and the result stays
        ''' False.
        ''' </summary>
        Private Function IsInXMLComment(ByVal Line As String) As Boolean

            Dim bInXmlComment As Boolean = False

            Try
                bInXmlComment = Line.TrimStart.StartsWith(S_XMLCommentStart)
            Catch

            End Try

            Return bInXmlComment

        End Function

        ''' <summary>
        ''' Pairs an opening tag such as "&lt;c&gt;" with the first stacked end tag that is not yet
        ''' Passed and has the same name, ignoring case and spaces, then marks that end tag Passed.
        ''' Example: "&lt;C&gt;" becomes "c&gt;", and "&lt;/" &amp; "c&gt;" equals a stacked
        ''' "&lt;/c&gt;". In "&lt;c&gt;&lt;c&gt;x&lt;/c&gt;" only the inner "&lt;c&gt;" is paired,
        ''' so the outer one is reported as open.
        ''' </summary>
        Private Function TagHasCloseTag(ByVal Tag As String) As Boolean

            Dim iEndTagsCounter As Integer
            Dim sTagFound As String = ""     'tag found
            Dim sTagToBeFound As String = ""     'tag to be found
            Dim bFoundMatch As Boolean = False

            '  For Internal Use Only
            '
            '  Purpose   Called by CompleteEndTag to determin if a tag has a
            '            matching close

            For iEndTagsCounter = 1 To iEndTagsCount
                If Not AEndTags(iEndTagsCounter).Passed Then

                    '  Convert tags to lower case & remove spaces for comparision sake
                    sTagToBeFound = LCase(Replace(Mid(Tag, 2), " ", ""))
                    sTagFound = LCase(Replace(AEndTags(iEndTagsCounter).TagName, " ", ""))

                    'Find the match
                    If "</" & sTagToBeFound = sTagFound Then
                        AEndTags(iEndTagsCounter).Passed = True
                        bFoundMatch = True
                        Exit For
                    End If
                End If
            Next iEndTagsCounter
            Return bFoundMatch

        End Function

    End Class

    ''' <summary>
    ''' Handles the three-slash C# marker: the insertion command, and building a block when the
    ''' third slash is typed.
    ''' </summary>
    Private Class XMLCommentsCSharp

        Private Const S_XMLCommentStart As String = "///"

        ''' <summary>
        ''' Follows the same flow as the VB command, using the C# marker and settings key. It moves
        ''' the caret to the end of an existing block above the target element, or else inserts a
        ''' template above that element.
        ''' </summary>
        Public Sub InsertXMLCommentsInActiveDocument()

            Dim celX As CodeElement = Nothing
            Dim epX As EditPoint
            Dim iEndLine As Integer
            Dim iStartLine As Integer
            Dim iSkipLines As Integer
            Dim oSuppGlobal As CSuppGlobal
            Dim oUndoContext As CUndoContext
            Dim tsX As TextSelection
            Dim sIndent As String = ""
            Dim sComment As String = ""
            Dim sAllXMLCommentsLines As String = ""

            oSuppGlobal = New CSuppGlobal()
            oUndoContext = New CUndoContext()

            '' first check if we want the XML comments in C# documents
            If m_bEnableXMLCSharp = False Then
                ' Accepting stores 1 under the C# settings key and sets the shared flag.
                If MsgBox("Currently the CodeSMART support for C# .NET XML comments is disabled. " + _
                            "Do you want to enable it now?", vbQuestion Or vbYesNo, "CodeSMART") <> vbYes Then
                    Return
                Else
                    '' enable the template support for C#
                    m_oAppSettings_HKCU.SaveSetting(S_REG_XML, "EnableTemplatesSupportCSharp", 1)
                    m_bEnableXMLCSharp = True
                End If
            End If

            Dim tdX As TextDocument
            Try
                tdX = CType(m_dteMain.ActiveDocument.Object("TextDocument"), TextDocument)
            Catch oEx As Exception
                tdX = Nothing
            End Try
            If tdX Is Nothing Then Return

            If oSuppGlobal.CanModifySingleDocument(tdX.Parent, True) <> True Then
                Return
            End If

            tsX = tdX.Selection
            epX = tsX.ActivePoint.CreateEditPoint
            iStartLine = epX.Line

            celX = oSuppGlobal.CEFP(tdX.Parent, tsX.ActivePoint, CEFP_MaxDepth.depthFields)
            If celX IsNot Nothing Then
                If tsX.ActivePoint.Line <> _GetStartPoint(celX).Line Then
                    celX = Nothing
                End If
            End If
            ' The element the comment will precede is the first one CEFP_FirstBelow reports from
            ' the caret.
            celX = oSuppGlobal.CEFP_FirstBelow(tdX.Parent, False, tsX.ActivePoint, CEFP_MaxDepth.depthFields)

            If celX Is Nothing Then
                '' we are not located near a code element, let's see if we are inside an XML comment
                If IsInXMLComment(epX.GetLines(iStartLine, iStartLine + 1)) = False Then
                    MsgBox("You cannot insert XML comments here.", vbExclamation, "CodeSMART")
                    Return
                End If
                Return
            End If

            '' if there's already an XML comment block above then let's simply automatically skip to the end of it
            Dim iXMLCommentEndLine As Integer
            ' Same navigation as the VB command: the caret goes just after the last character of
            ' the block's last line.
            iXMLCommentEndLine = GetXMLCommentEndLine(celX)
            If iXMLCommentEndLine > 0 Then
                iSkipLines = epX.GetLines(iXMLCommentEndLine, iXMLCommentEndLine + 1).Length
                tsX.MoveToLineAndOffset(iXMLCommentEndLine, iSkipLines + 1, False)
                tsX.ActivePoint.TryToShow()
                Return
            End If

            ' ----------------------------------------------------------
            ' Insert XML Comments
            ' ----------------------------------------------------------

            iStartLine = _GetStartPoint(celX).Line
            ' The indent is copied from the declaration's first line, as _GetStartPoint reports
            ' that line.
            sIndent = GetLineIndentString(epX.GetLines(iStartLine, iStartLine + 1))
            sAllXMLCommentsLines = GetCustomXMLTemplate(celX)

            If sAllXMLCommentsLines.Trim.Length = 0 Then Return

            sAllXMLCommentsLines = ParseTemplate(sAllXMLCommentsLines, celX)
            sAllXMLCommentsLines = PrependTemplate(sAllXMLCommentsLines, sIndent, S_XMLCommentStart, False)

            epX.MoveToLineAndOffset(iStartLine, 1)
            epX.StartOfLine()
            ' The template starts at column 1 of the declaration line, and a trailing line break
            ' keeps the declaration on its own line.
            XmlCommentsInserter.InsertXMLComment(epX, sAllXMLCommentsLines, True)

        End Sub

        ''' <summary>
        ''' Acts when the caret line holds exactly "//" as the third slash is typed. It finds the
        ''' next declaration below and writes that declaration's expanded template right after the
        ''' two slashes, then returns True. It returns False whenever no template is written.
        ''' </summary>
        Public Function HandleSlashKey(ByVal tdX As TextDocument) As Boolean

            Dim bPartOfCommentBlock As Boolean
            Dim celX1 As CodeElement
            Dim celX2 As CodeElement
            Dim epX As EditPoint
            Dim epXEnd As EditPoint
            Dim bFoundComment As Boolean
            Dim iLine As Integer
            Dim iPos As Integer
            Dim iOfX As Integer
            Dim sLine As String = ""
            Dim sXMLBlock As String = ""
            Dim sPrefix As String = ""
            Dim sXMLComment As String = ""
            Dim sAllXMLCommentsLines As String = ""
            Dim oSuppGlobal As CSuppGlobal
            Dim tsX As TextSelection

            oSuppGlobal = New CSuppGlobal()
            HandleSlashKey = False

            If tdX Is Nothing Then Return False

            tsX = tdX.Selection
            epX = tsX.ActivePoint.CreateEditPoint()
            epXEnd = epX.CreateEditPoint()

            ' Check if this is the last slash before code, return False if not
            iLine = epX.Line
            sLine = epX.GetLines(iLine, iLine + 1)
            ' Only the first two marker characters may be on the line; any other text makes the
            ' handler return False.
            If (sLine.Trim.Equals(S_XMLCommentStart.Substring(0, 2)) = False) Then Return False

            If (iLine > 1) Then
                sLine = epX.GetLines((iLine - 1), iLine)
                ' A /// line directly above means the caret is already inside a block.
                If IsInXMLComment(sLine) Then Return False
            End If

            'Another battle with xml comments not realising something is not in an xml comment
            ' Find the next empty line and look for a code element
            bFoundComment = False
            bPartOfCommentBlock = False

            iLine = iLine + 1
            sXMLBlock = sLine

            Do
                Try
                    sLine = epX.GetLines(iLine, iLine + 1).Trim()
                Catch oEx As Exception
                    sLine = ""
                End Try

                If (sLine.Length > 0) Then
                    ' A /// line below means a block already exists there, so the scan stops
                    ' without inserting.
                    If (IsInXMLComment(sLine)) Then Exit Do

                    celX1 = oSuppGlobal.CEFP(tdX.Parent, tdX.Selection.ActivePoint, CEFP_MaxDepth.depthMethods)
                    If celX1 IsNot Nothing Then
                        Select Case celX1.Kind
                            Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementProperty
                                Return False
                        End Select
                    End If

                    ' Requires a declaration below the caret that differs from the one enclosing
                    ' it.
                    celX2 = oSuppGlobal.CEFP_FirstBelow(tdX.Parent, bPartOfCommentBlock, tdX.Selection.ActivePoint, CEFP_MaxDepth.depthFields)
                    If celX2 Is Nothing Then Exit Do

                    If (celX2 Is celX1) Then Exit Do
                    If (celX2.Kind = vsCMElement.vsCMElementFunction And bPartOfCommentBlock) Then Exit Do

                    sXMLComment = ""
                    iPos = sXMLBlock.IndexOf(S_XMLCommentStart)
                    If iPos > 0 Then
                        sXMLComment = sXMLBlock.Substring(0, iPos)
                    End If

                    sAllXMLCommentsLines = GetCustomXMLTemplate(celX2)
                    If sAllXMLCommentsLines.Trim.Length = 0 Then Exit Do

                    sAllXMLCommentsLines = ParseTemplate(sAllXMLCommentsLines, celX2)
                    ' True drops two characters, so the first line becomes "/ <summary>" after the
                    ' existing "//", giving "/// <summary>".
                    sAllXMLCommentsLines = PrependTemplate(sAllXMLCommentsLines, sXMLComment, S_XMLCommentStart, True)

                    'Move the Edit point for insertion, the to the end of the selection
                    epX.MoveToPoint(epXEnd)
                    ' epXEnd was copied from the caret before scanning, so the insertion goes
                    ' right after the typed slashes.
                    XmlCommentsInserter.InsertXMLComment(epX, sAllXMLCommentsLines)
                    bFoundComment = True

                    Exit Do
                Else
                    '' if this is an empty line advance the line number
                    iLine = iLine + 1
                    '  Don't search past the end of the document
                    If iLine > tdX.EndPoint.Line Then Exit Do
                End If
            Loop

            Return bFoundComment

        End Function

        ''' <summary>
        ''' Runs the same upward scan as the VB version but with C# comment rules; returns the last
        ''' line of a /// block above the element, or 0.
        ''' </summary>
        Private Function GetXMLCommentEndLine(ByVal celX As CodeElement) As Integer

            Dim bLoopDone As Boolean
            Dim bIsInXml As Boolean
            Dim epX As EditPoint
            Dim iXMLCommentEndLine As Integer
            Dim iXMLCommentStartLine As Integer
            Dim iStartLine As Integer
            Dim sLine As String = ""

            If (Not celX Is Nothing) Then

                Try
                    epX = celX.StartPoint.CreateEditPoint
                Catch ex As Exception
                    epX = Nothing
                End Try

                If Not (epX Is Nothing) Then

                    iXMLCommentStartLine = 0
                    iXMLCommentEndLine = 0
                    iStartLine = epX.Line
                    bIsInXml = False
                    bLoopDone = (iStartLine > 1)

                    Do While (bLoopDone)

                        If (iStartLine = 1) Then
                            Exit Do
                        End If

                        iStartLine = iStartLine - 1

                        sLine = epX.GetLines(iStartLine, iStartLine + 1).Trim

                        If (IsInXMLComment(sLine)) Then
                            If (bIsInXml = False) Then
                                bIsInXml = True
                                iXMLCommentStartLine = iStartLine
                                iXMLCommentEndLine = iStartLine
                            Else
                                iXMLCommentStartLine = iXMLCommentStartLine - 1
                            End If

                        ElseIf (IsInComment(sLine) Or sLine.Length = 0) Then
                            If (bIsInXml) Then
                                '  exited xml comments
                                bLoopDone = False  'exit
                            End If
                        Else
                            bLoopDone = False  'exit
                        End If
                    Loop

                    If ((iXMLCommentStartLine > 0) And (iXMLCommentEndLine > 0) And _
                            (iXMLCommentEndLine >= iXMLCommentStartLine)) Then
                        GetXMLCommentEndLine = iXMLCommentEndLine
                    Else
                        GetXMLCommentEndLine = 0
                    End If
                End If
            End If

        End Function

        Private Function IsInComment(ByVal Line As String) As Boolean

            '  For Internal Use Only
            '
            '  Purpose   Called by GetXMLCommentEndLine to determin if a line of
            '            code is commented out
            '
            '  Returns   True if the line of code is commented out

            Return ((Line.TrimStart.StartsWith("//") OrElse Line.TrimStart.StartsWith("/* ")))
        End Function

        ''' <summary>
        ''' Leading whitespace is ignored; a failure, such as a null line, gives False.
        ''' </summary>
        Private Function IsInXMLComment(ByVal Line As String) As Boolean

            Dim bInXmlComment As Boolean = False

            Try
                bInXmlComment = Line.TrimStart.StartsWith(S_XMLCommentStart)
            Catch oEx As Exception
                bInXmlComment = False

            End Try
            Return bInXmlComment

        End Function

        ''' <summary>
        ''' Returns the navigate point when Globals.Utils.CSEnumMember_IsIt accepts the element, and
        ''' StartPoint otherwise; either way the caller gets a new EditPoint.
        ''' </summary>
        Private Function _GetStartPoint(ByVal ceX As CodeElement) As EditPoint

            Dim epX As EditPoint = Nothing

            If Globals.Utils.CSEnumMember_IsIt(ceX) Then
                epX = ceX.GetStartPoint(vsCMPart.vsCMPartNavigate).CreateEditPoint
            Else
                epX = ceX.StartPoint.CreateEditPoint
            End If
            Return epX

        End Function

    End Class

    ''' <summary>
    ''' Template markers. Text between {SB} and {SE} is selected after insertion, and {C} marks the
    ''' caret position when no {SB} is present; InsertXMLComment removes all three from the written
    ''' text.
    ''' </summary>
    Private Const RW_SELBEGIN As String = "{SB}"
    Private Const RW_SELEND As String = "{SE}"
    Private Const RW_CURSOR As String = "{C}"

    ''' <summary>
    ''' Settings section that holds both enable values read by ReadSettings.
    ''' </summary>
    Private Const S_REG_XML As String = "XML Comments"

    ''' <summary>
    ''' GetFocus and GetClassName let IsXMLSpecialKey check the class of the focused window.
    ''' </summary>
    Private Declare Function GetFocus Lib "user32" () As Integer
    Private Declare Function GetClassName Lib "user32" Alias "GetClassNameA" (ByVal hwnd As Integer, ByVal lpClassName As String, ByVal nMaxCount As Integer) As Integer
    Private Declare Function VkKeyScan Lib "user32" Alias "VkKeyScanA" (ByVal AChar As Byte) As Short

    ''' <summary>
    ''' Values 1 to 10 are the keys looked up through the XMLCommentID index of the XMLComments
    ''' table; 0 stands for kinds that have no template.
    ''' </summary>
    Private Enum TemplateTypes
        TTNamespace = 1
        TTClass = TTNamespace + 1
        TTInterface = TTClass + 1
        TTStructure = TTInterface + 1
        TTEnum = TTStructure + 1
        TTDelegate = TTEnum + 1
        TTField = TTDelegate + 1
        TTProperty = TTField + 1
        TTMethod = TTProperty + 1
        TTEvent = TTMethod + 1
    End Enum

    ''' <summary>
    ''' Shared so the nested handlers can read them; ReadSettings refreshes them before each command
    ''' and each key dispatch.
    ''' </summary>
    Private Shared m_bEnableXMLVB As Boolean
    Private Shared m_bEnableXMLCSharp As Boolean

    Private m_oXMLCommentsVB As XmlCommentsVB
    Private m_oXMLCommentsCSharp As XMLCommentsCSharp
    Private m_oBuildEventsSpy As BuildEvents
    Private m_bFromCommandLine As Boolean

    ''' <summary>
    ''' Shared so the nested classes and the shared helpers can use them; each constructor call
    ''' overwrites them.
    ''' </summary>
    Private Shared m_dteMain As DTE
    Private m_addinMain As AddIn
    Private Shared m_oAppSettings_HKCU As CAppSettings
    Private m_oAppSettings_HKLM As CAppSettings
    Private Shared m_oDBServer As DbServer
    Private m_WindowHandler As WindowHandler

    ''' <summary>
    ''' Stores the host objects, creates one handler per language, loads the enable settings and
    ''' starts the BuildEvents helper with the same objects.
    ''' </summary>
    Public Sub New(ByVal oDTE As DTE, ByVal oAddIn As AddIn,
                    ByVal oAppSettings_HKCU As CAppSettings, ByVal oAppSettings_HKLM As CAppSettings,
                    ByVal oDbServer As DbServer, ByVal oWindowHandler As WindowHandler, _
                    ByVal bFromCommandLine As Boolean, ByVal oCmdSpy As CyreDex.CCommandsSpy)

        m_dteMain = oDTE
        m_addinMain = oAddIn
        m_oAppSettings_HKCU = oAppSettings_HKCU
        m_oAppSettings_HKLM = oAppSettings_HKLM
        m_oDBServer = oDbServer
        m_WindowHandler = oWindowHandler
        m_bFromCommandLine = bFromCommandLine

        m_oXMLCommentsVB = New XmlCommentsVB
        m_oXMLCommentsCSharp = New XMLCommentsCSharp
        ' Must follow the assignment of the settings object, because ReadSettings reads through
        ' it.
        ReadSettings()

        m_oBuildEventsSpy = New BuildEvents(oDTE, oAddIn, _
                        oAppSettings_HKCU, oAppSettings_HKLM, _
                        oDbServer, m_bFromCommandLine, _
                        oCmdSpy)

    End Sub

    ''' <summary>
    ''' Failures while stopping the build-events helper are ignored. Its reference is dropped in
    ''' every case, before the two handlers are released.
    ''' </summary>
    Public Sub Shutdown()

        Try
            m_oBuildEventsSpy.Shutdown()

        Catch oEx As Exception

        Finally
            m_oBuildEventsSpy = Nothing
        End Try

        Try
            m_oXMLCommentsVB = Nothing
        Catch e As Exception
        End Try

        Try
            m_oXMLCommentsCSharp = Nothing
        Catch oEx As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when a handler has dealt with the key. It acts only when a text document is
    ''' given and the focused window's class name starts with "VsTextEditPane", so keys typed in
    ''' other windows are left alone.
    ''' </summary>
    Public Function IsXMLSpecialKey(ByRef KeyCode As Short, ByRef Shift As Short, _
        ByVal sChar As String, ByVal tdX As TextDocument, ByVal sLanguage As String) As Boolean

        Dim iFocus As Integer
        Dim sClass As String
        Dim bResult As Boolean

        bResult = False

        '  Firstly check that the special key is allowed for xml comments
        If Not (tdX Is Nothing) Then
            iFocus = 0
            ' GetClassName writes into a caller-supplied buffer, so a 64-character string is
            ' prepared. If the calls fail, the class name is cleared and the key is not handled.
            sClass = Space(64)

            Try
                iFocus = GetFocus()
                GetClassName(iFocus, sClass, 64)
            Catch
                sClass = ""
            End Try

            ' Only handle it if it is from a text edit pane
            If sClass.StartsWith("VsTextEditPane") Then

                If IsXMLSpecialKeyEx(KeyCode, Shift, sChar, tdX, sLanguage) Then
                    bResult = True
                End If

            End If

        End If

        IsXMLSpecialKey = bResult

    End Function

    ''' <summary>
    ''' Reloads the settings, then passes the command to the handler that matches the file's
    ''' code-model language. Other languages, or a document without a code model, end quietly.
    ''' </summary>
    Public Sub InsertXMLCommentsInActiveDocument()

        Dim sLanguage As String = ""

        ReadSettings()

        Dim tdX As TextDocument
        Try
            tdX = CType(m_dteMain.ActiveDocument.Object("TextDocument"), TextDocument)
            ' A document without a project item or code model throws here, and the catch treats
            ' that the same as having no document.
            sLanguage = tdX.Parent.ProjectItem.FileCodeModel.Language
        Catch oEx As Exception
            tdX = Nothing
        End Try
        If tdX Is Nothing Then Return

        Select Case sLanguage
            Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
                m_oXMLCommentsVB.InsertXMLCommentsInActiveDocument()

            Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
                m_oXMLCommentsCSharp.InsertXMLCommentsInActiveDocument()

        End Select

    End Sub

    ''' <summary>
    ''' Maps the character to a handler call for the document's language. VB accepts Enter, "&gt;",
    ''' "/" and "'", while C# accepts "/" only. A disabled language, another character or an unknown
    ''' language returns False.
    ''' </summary>
    Private Function IsXMLSpecialKeyEx(ByVal KeyCode As Short, ByVal Shift As Short, _
        ByVal sChar As String, ByVal tdX As TextDocument, ByVal sLanguage As String) As Boolean

        Dim sSpecialKey As String = ""

        sSpecialKey = ""

        ReadSettings()

        Select Case sLanguage
            Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
                If m_bEnableXMLVB = True Then

                    ' determine what key has been pressed
                    Try
                        sSpecialKey = GetXMLSpecialKey(KeyCode, Shift, sChar, sLanguage)
                    Catch
                        sSpecialKey = ""
                    End Try

                    Select Case sSpecialKey
                        Case vbCr
                            Return (m_oXMLCommentsVB.HandleEnterKey(tdX))

                        Case ">"
                            Return (m_oXMLCommentsVB.HandleTagCloseKey(tdX))

                        Case "/"
                            Return (m_oXMLCommentsVB.HandleSlashKey(tdX))

                        Case "'"
                            Return (m_oXMLCommentsVB.HandleQuoteKey(tdX))

                    End Select
                End If

            Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
                If m_bEnableXMLCSharp = True Then

                    Try
                        sSpecialKey = GetXMLSpecialKey(KeyCode, Shift, sChar, sLanguage)
                    Catch
                        sSpecialKey = ""
                    End Try

                    Select Case sSpecialKey
                        Case "/"
                            Return (m_oXMLCommentsCSharp.HandleSlashKey(tdX))
                    End Select
                End If
        End Select

    End Function

    ''' <summary>
    ''' A missing setting defaults to 1, so both languages stay enabled until a stored 0 turns one
    ''' off; Option Strict Off converts the stored value to Boolean.
    ''' </summary>
    Private Sub ReadSettings()

        m_bEnableXMLVB = m_oAppSettings_HKCU.GetSetting(S_REG_XML, "EnableTemplatesSupportVB", 1)
        m_bEnableXMLCSharp = m_oAppSettings_HKCU.GetSetting(S_REG_XML, "EnableTemplatesSupportCSharp", 1)

    End Sub

    ''' <summary>
    ''' Passes the character through when it is one that the language's handler knows, and otherwise
    ''' returns an empty string; KeyCode and Shift are not read.
    ''' </summary>
    Private Function GetXMLSpecialKey(ByVal KeyCode As Short, ByVal Shift As Short, _
        ByVal sChar As String, ByVal CurrentLanguage As String) As String

        Try

            Select Case CurrentLanguage
                Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
                    If (sChar.Equals("'") OrElse sChar.Equals(vbCr) OrElse sChar.Equals(">") OrElse sChar.Equals("/")) Then
                        Return sChar
                    End If

                Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
                    If (sChar.Equals("/")) Then
                        Return sChar
                    End If

                Case Else
                    Return ""

            End Select

        Catch oEx As Exception

        End Try

        Return ""

    End Function

    ''' <summary>
    ''' Returns the leading whitespace; for a tab followed by four spaces and "Sub X", that is the
    ''' first five characters.
    ''' </summary>
    Private Shared Function GetLineIndentString(ByVal Line As String) As String

        GetLineIndentString = Line.Substring(0, (Line.Length - Line.TrimStart.Length))

    End Function

    ''' <summary>
    ''' Maps the element kind to a TemplateTypes key and reads the Comment field of the matching
    ''' XMLComments row. The built-in template from GetDefaultXMLTemplate is used instead in any of
    ''' these cases: the kind has no key, the database or table cannot be opened, no row matches, or
    ''' the field is null or empty.
    ''' </summary>
    Private Shared Function GetCustomXMLTemplate(ByVal celX As CodeElement) As String

        Dim iChoice As Integer
        Dim oRs As Recordset
        Dim sXMLBody As String = "", sXMLText As String = ""

        Select Case celX.Kind
            Case vsCMElement.vsCMElementNamespace
                iChoice = TemplateTypes.TTNamespace
            Case vsCMElement.vsCMElementClass
                iChoice = TemplateTypes.TTClass
            Case vsCMElement.vsCMElementInterface
                iChoice = TemplateTypes.TTInterface
            Case vsCMElement.vsCMElementStruct
                iChoice = TemplateTypes.TTStructure
            Case vsCMElement.vsCMElementEnum
                iChoice = TemplateTypes.TTEnum
            Case vsCMElement.vsCMElementDelegate
                iChoice = TemplateTypes.TTDelegate
            Case vsCMElement.vsCMElementVariable
                iChoice = TemplateTypes.TTField
            Case vsCMElement.vsCMElementProperty
                iChoice = TemplateTypes.TTProperty
            Case vsCMElement.vsCMElementFunction
                iChoice = TemplateTypes.TTMethod
            ' Events and event declarations share one stored template.
            Case vsCMElement.vsCMElementEvent, vsCMElement.vsCMElementEventsDeclaration
                iChoice = TemplateTypes.TTEvent
            Case Else
                iChoice = 0
        End Select

        sXMLText = ""

        If (iChoice > 0) Then
            ' The database is used only when InsureDbOpened(False) reports it open.
            If m_oDBServer.InsureDbOpened(False) Then

                Try
                    oRs = m_oDBServer.gDbTeam.OpenRecordset("XMLComments", RecordsetTypeEnum.dbOpenTable)
                Catch oEx As Exception
                    oRs = Nothing
                End Try

                If Not oRs Is Nothing Then
                    With oRs
                        .Index = "XMLCommentID"
                        ' Seek on the XMLCommentID index finds the row for this kind; NoMatch is
                        ' set when no such row exists.
                        .Seek("=", iChoice)
                        If Not .NoMatch Then
                            ' then read in the text
                            If Not IsDBNull(.Fields("Comment").Value) Then
                                sXMLText = .Fields("Comment").Value
                            End If
                        End If
                    End With
                    ' The recordset is closed right after the single read.
                    oRs.Close()
                    oRs = Nothing
                End If
            End If
        End If

        If sXMLText.Length = 0 Then
            sXMLText = GetDefaultXMLTemplate(celX)
        End If

        GetCustomXMLTemplate = sXMLText

    End Function

    ''' <summary>
    ''' The built-in template is a summary holding the caret marker, plus, for functions with
    ''' parameters, one param pattern line that ParseParameters repeats once per parameter, and a
    ''' returns line. Example: Function Add(a, b) As Integer gives the summary block, then
    ''' &lt;param name="{ParameterName}"&gt;&lt;/param&gt; and &lt;returns&gt;&lt;/returns&gt;.
    ''' </summary>
    Private Shared Function GetDefaultXMLTemplate(ByVal celX As CodeElement) As String

        Dim funcX As CodeFunction
        Dim sTemplate As String
        Dim cpX As CodeParameter
        Dim sPrototype As String
        Dim sParamList As String

        sTemplate = ""
        sPrototype = ""
        sParamList = ""
        GetDefaultXMLTemplate = ""

        ' Any kind not listed gives an empty template, and the callers then insert nothing.
        Select Case celX.Kind
            Case vsCMElement.vsCMElementNamespace, vsCMElement.vsCMElementClass, _
                        vsCMElement.vsCMElementFunction, _
                        vsCMElement.vsCMElementInterface, vsCMElement.vsCMElementStruct, _
                        vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementDelegate, _
                        vsCMElement.vsCMElementVariable, vsCMElement.vsCMElementProperty, _
                        vsCMElement.vsCMElementEvent, vsCMElement.vsCMElementEventsDeclaration
                sParamList = "<summary>" & vbCrLf
                sParamList = sParamList & "    " & RW_CURSOR & vbCrLf
                sParamList = sParamList & "</summary>"
                ' Fill in the parameters section
                If celX.Kind = vsCMElement.vsCMElementFunction Then
                    funcX = CType(celX, CodeFunction)
                    If funcX.Parameters.Count > 0 Then
                        sParamList = sParamList & vbCrLf & "<param name=""{ParameterName}""></param>"
                    End If
                    ' The type prototype is compared in lower case with a trailing space, so a
                    ' function whose prototype starts with "system.void " gets no returns line.
                    sPrototype = funcX.Prototype(vsCMPrototype.vsCMPrototypeType).ToLower
                    If Not sPrototype.StartsWith("system.void ") Then
                        sParamList = sParamList & vbCrLf & "<returns></returns>"
                    End If
                End If
                GetDefaultXMLTemplate = sParamList
        End Select

    End Function

    ''' <summary>
    ''' Writes XMLBody at epX inside one undo context, reformats the inserted range with
    ''' SmartFormat, and then places the caret or selection according to the markers. Marker
    ''' positions are measured after the markers are removed. Example: in "'''
    ''' &lt;summary&gt;\r\n'''     {C}\r\n''' &lt;/summary&gt;" the {C} position splits the body in
    ''' two, and afterwards the caret sits where {C} was, with nothing selected.
    ''' </summary>
    Private Shared Sub InsertXMLComment(ByVal epX As EditPoint, ByVal XMLBody As String, Optional ByVal bAddVbCrLf As Boolean = False)

        Dim iStartOfSelection As Integer
        Dim epXEndOfSelection As EditPoint
        Dim epXStartOfSelection As EditPoint
        Dim iEndOfSelection As Integer
        Dim epXEndOfDocument As EditPoint
        Dim sBeforeSelection As String = ""
        Dim sSelection As String = ""
        Dim sAfterSelection As String = ""
        Dim oSuppGlobal As CSuppGlobal
        Dim oUndoContext As CUndoContext

        oSuppGlobal = New CSuppGlobal()

        ' A blank body writes nothing and opens no undo context.
        If XMLBody.Trim.Length = 0 Then Return

        Try

            ' {SB} takes precedence; any {C} is then discarded.
            iStartOfSelection = XMLBody.IndexOf(RW_SELBEGIN)
            If iStartOfSelection >= 0 Then

                XMLBody = XMLBody.Replace(RW_SELBEGIN, "")
                XMLBody = XMLBody.Replace(RW_CURSOR, "")

                iEndOfSelection = XMLBody.LastIndexOf(RW_SELEND)
                If iEndOfSelection >= 0 Then
                    ' Only the last {SE} counts: earlier copies are removed, then the last one is
                    ' found again and removed. For "ab{SE}cd{SE}" this gives "abcd", with the
                    ' selection ending at index 4.
                    XMLBody = XMLBody.Substring(0, iEndOfSelection).Replace(RW_SELEND, "") + XMLBody.Substring(iEndOfSelection)
                    iEndOfSelection = XMLBody.LastIndexOf(RW_SELEND)
                    XMLBody = XMLBody.Replace(RW_SELEND, "")
                Else
                    ' Without {SE}, the selection runs to the end of the body.
                    iEndOfSelection = XMLBody.Length
                End If

                sBeforeSelection = XMLBody.Substring(0, iStartOfSelection)
                sSelection = XMLBody.Substring(iStartOfSelection, iEndOfSelection - iStartOfSelection)
                sAfterSelection = XMLBody.Substring(iEndOfSelection)
            Else
                ' Without {SB}, a stray {SE} is removed, and {C} marks a caret position with an
                ' empty selection.
                XMLBody = XMLBody.Replace(RW_SELEND, "")
                iStartOfSelection = XMLBody.IndexOf(RW_CURSOR)
                If iStartOfSelection >= 0 Then
                    iEndOfSelection = iStartOfSelection
                    XMLBody = XMLBody.Replace(RW_CURSOR, "")
                    sBeforeSelection = XMLBody.Substring(0, iStartOfSelection)
                    sSelection = XMLBody.Substring(iStartOfSelection)
                    sAfterSelection = ""
                End If
            End If

            oUndoContext = New CUndoContext
            oUndoContext.Init(m_dteMain)
            oUndoContext.OpenContext("Insert XML comment", False)
            ' Records where insertion starts; together with the point after the last insertion, it
            ' bounds the range passed to SmartFormat.
            epXEndOfDocument = epX.CreateEditPoint

            If iStartOfSelection >= 0 Then

                ' epX moves past each inserted piece, so the points created between inserts mark
                ' the start and end of the selection part.
                epX.Insert(sBeforeSelection)
                epXStartOfSelection = epX.CreateEditPoint
                epX.Insert(sSelection)
                epXEndOfSelection = epX.CreateEditPoint
                epX.Insert(sAfterSelection)
            Else
                ' Without markers the body is written in one piece, and the caret is not moved
                ' afterwards.
                epX.Insert(XMLBody)
            End If

            If bAddVbCrLf Then
                epX.Insert(vbCrLf)
            End If

            Dim epXFarEnd As EditPoint
            epXFarEnd = epX.CreateEditPoint
            ' The reformat runs before the undo context is closed, so it happens inside the same
            ' context as the insertion.
            epXEndOfDocument.SmartFormat(epXFarEnd)
            oUndoContext.CloseContext()

            If Not epXStartOfSelection Is Nothing Then
                epX.Parent.Selection.MoveToPoint(epXStartOfSelection, False)
                ' When {SB} and {SE} are apart, the second move extends the selection; with {C}
                ' both ends are equal and only the caret moves.
                If ((iStartOfSelection < iEndOfSelection) And Not (epXEndOfSelection Is Nothing)) Then
                    epX.Parent.Selection.MoveToPoint(epXEndOfSelection, True)
                End If
            End If

        Catch oEx As Exception
            ' A failure part-way through still closes an open undo context.
            If Not oUndoContext Is Nothing AndAlso oUndoContext.IsOpen Then oUndoContext.CloseContext()
        End Try

    End Sub

    ''' <summary>
    ''' Fills placeholders in the template text and then expands it. Each placeholder is looked up
    ''' only when it is present, and a lookup that throws replaces it with an empty string. After
    ''' the simple placeholders, ignore sections are cut out, then ParseParameters and
    ''' ParseReturnType expand the "&lt;param" and "&lt;returns" parts, in that order.
    ''' </summary>
    Private Shared Function ParseTemplate(ByVal Template As String, ByVal celX As CodeElement) As String

        Dim funcX As CodeFunction
        Dim iIgnoreStartPos As Integer
        Dim iIgnoreEndPos As Integer
        Dim oParser As CyvaTor.CParamParser
        Dim oSuppGlobal As CSuppGlobal
        Dim oUtils As SyvoRix.Utility.Utils
        Dim sCompName As String = ""                      ' if CustomComputerName contains something
        Dim sDate As String
        Dim sDateFormat As String = ""
        Dim sDocName As String = ""
        Dim sMemberName As String = ""
        Dim sMemberReturnType As String = ""
        Dim sMemberScope As String = ""           ' scope Dim
        Dim sMemberType As String = ""           ' member type Dim
        Dim sParsedLine As String = ""
        Dim sParsedString As String = ""           ' parsed string Dim
        Dim sProjectName As String = ""
        Dim sPrototype As String
        Dim sSolutionName As String = ""
        Dim sTime As String = ""
        Dim sTimeFormat As String = ""
        Dim sUserName As String = ""            ' if CustomUserName contains somthing
        Dim sValue As String = ""

        oSuppGlobal = New CSuppGlobal()
        oUtils = New SyvoRix.Utility.Utils()
        oParser = New CyvaTor.CParamParser()
        ' The parameter parser needs the shared DTE, so the constructor must already have run.
        oParser.Init(m_dteMain)
        sParsedLine = Template

        ' Replace the placeholders with the actual values
        If sParsedLine.IndexOf("{SolutionName}") >= 0 Then

            Try
                sSolutionName = oParser.GetSolutionName
            Catch oEx As Exception
                sSolutionName = ""
            End Try

            sParsedLine = sParsedLine.Replace("{SolutionName}", sSolutionName)
        End If

        If sParsedLine.IndexOf("{ProjectName}") >= 0 Then

            Try
                sProjectName = oParser.GetProjectName
            Catch oEx As Exception
                sProjectName = ""
            End Try

            sParsedLine = sParsedLine.Replace("{ProjectName}", sProjectName)
        End If

        If sParsedLine.IndexOf("{DocumentName}") >= 0 Then

            Try
                sDocName = oParser.GetDocumentName
            Catch oEx As Exception
                sDocName = ""
            End Try

            sParsedLine = sParsedLine.Replace("{DocumentName}", sDocName)
        End If

        If sParsedLine.IndexOf("{ClassName}") >= 0 Then
            Try
                sValue = oParser.GetClassName
            Catch oEx As Exception
                sValue = ""
            End Try

            sParsedLine = sParsedLine.Replace("{ClassName}", sValue)
        End If

        If sParsedLine.IndexOf("{MemberName}") >= 0 Then

            Try
                ' When the parser returns a blank name, the element's own Name is used.
                sMemberName = oParser.GetMemberName(celX)

                If sMemberName.Trim.Length = 0 Then
                    sMemberName = celX.Name
                End If

            Catch oEx As Exception
                sMemberName = ""
            End Try

            sParsedLine = sParsedLine.Replace("{MemberName}", sMemberName)
        End If

        If sParsedLine.IndexOf("{MemberType}") >= 0 Then

            Try
                Select Case celX.Kind
                    Case vsCMElement.vsCMElementNamespace
                        sMemberType = "namespace"
                    Case vsCMElement.vsCMElementClass
                        sMemberType = "class"
                    Case vsCMElement.vsCMElementInterface
                        sMemberType = "interface"
                    Case vsCMElement.vsCMElementStruct
                        ' The word for a structure depends on the language: "structure" for VB,
                        ' "struct" for C#, and empty otherwise.
                        Select Case celX.ProjectItem.FileCodeModel.Language
                            Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
                                sMemberType = "structure"
                            Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
                                sMemberType = "struct"
                            Case Else
                                sMemberType = ""
                        End Select
                    Case vsCMElement.vsCMElementEnum
                        sMemberType = "enum"
                    Case vsCMElement.vsCMElementDelegate
                        sMemberType = "delegate"
                    Case vsCMElement.vsCMElementVariable
                        sMemberType = "field"
                    Case vsCMElement.vsCMElementProperty
                        sMemberType = "property"
                    Case vsCMElement.vsCMElementEvent
                        sMemberType = "event"
                    Case vsCMElement.vsCMElementFunction
                        Select Case celX.ProjectItem.FileCodeModel.Language
                            Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
                                funcX = CType(celX, CodeFunction)
                                ' VB functions whose type prototype starts with "system.void" are
                                ' reported as "sub" and all others as "function"; C# always uses
                                ' "function".
                                sPrototype = funcX.Prototype(vsCMPrototype.vsCMPrototypeType).ToLower
                                If sPrototype.StartsWith("system.void") = True Then
                                    sMemberType = "sub"
                                Else
                                    sMemberType = "function"
                                End If
                            Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
                                sMemberType = "function"
                            Case Else
                                sMemberType = ""
                        End Select

                    Case Else
                        sMemberType = ""
                End Select
            Catch oEx As Exception
                sMemberType = ""
            End Try

            sParsedLine = sParsedLine.Replace("{MemberType}", sMemberType)
        End If

        If sParsedLine.IndexOf("{MemberScope}") >= 0 Then

            Dim eAccess As EnvDTE.vsCMAccess
            Try
                ' Only classes, functions and properties read an access level; every other kind
                ' ends with an empty scope.
                Select Case celX.Kind
                    Case vsCMElement.vsCMElementClass
                        eAccess = CType(celX, CodeClass).Access

                    Case vsCMElement.vsCMElementFunction
                        eAccess = CType(celX, CodeFunction).Access

                    Case vsCMElement.vsCMElementProperty
                        eAccess = CType(celX, CodeProperty).Access

                    Case Else
                        eAccess = vsCMAccess.vsCMAccessDefault

                End Select

                ' Each access level is written with the keyword and casing of the element's
                ' language, such as "Friend" for VB and "internal" otherwise.
                Select Case eAccess
                    Case vsCMAccess.vsCMAccessPrivate
                        If celX.ProjectItem.FileCodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Then
                            sMemberScope = "Private"
                        Else
                            sMemberScope = "private"
                        End If

                    Case vsCMAccess.vsCMAccessProject
                        If celX.ProjectItem.FileCodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Then
                            sMemberScope = "Friend"
                        Else
                            sMemberScope = "internal"
                        End If

                    Case vsCMAccess.vsCMAccessProjectOrProtected
                        If celX.ProjectItem.FileCodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Then
                            sMemberScope = "Protected Friend"
                        Else
                            sMemberScope = "protected internal"
                        End If

                    Case vsCMAccess.vsCMAccessProtected
                        If celX.ProjectItem.FileCodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Then
                            sMemberScope = "Protected"
                        Else
                            sMemberScope = "protected"
                        End If

                    Case vsCMAccess.vsCMAccessPublic
                        If celX.ProjectItem.FileCodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Then
                            sMemberScope = "Public"
                        Else
                            sMemberScope = "public"
                        End If

                    Case Else
                        sMemberScope = ""

                End Select

            Catch oEx As Exception
                sMemberScope = ""
            End Try
            sParsedLine = sParsedLine.Replace("{MemberScope}", sMemberScope)
        End If

        If sParsedLine.IndexOf("{MemberReturnType}") >= 0 Then
            Try
                Select Case celX.Kind
                    Case vsCMElement.vsCMElementFunction
                        Try
                            sMemberReturnType = CType(celX, CodeFunction).Prototype(vsCMPrototype.vsCMPrototypeType)
                        Catch oEx As Exception
                            sMemberReturnType = ""
                        End Try
                    Case vsCMElement.vsCMElementProperty
                        Try
                            sMemberReturnType = CType(celX, CodeProperty).Prototype(vsCMPrototype.vsCMPrototypeType)
                        Catch oEx As Exception
                            sMemberReturnType = ""
                        End Try
                    Case vsCMElement.vsCMElementVariable
                        sMemberReturnType = ""
                    Case Else
                        sMemberReturnType = ""
                End Select

                ' Keeps the text before the first space. IndexOf is 0-based and Mid is 1-based, so
                ' for "Integer Add" index 7 takes the first 7 characters, "Integer".
                If sMemberReturnType.Length > 0 Then
                    iIgnoreEndPos = sMemberReturnType.IndexOf(" ")
                    If iIgnoreEndPos > 0 Then
                        sMemberReturnType = Mid(sMemberReturnType, 1, iIgnoreEndPos)
                    End If
                End If

            Catch oEx As Exception
                sMemberReturnType = ""
            End Try

            sParsedLine = sParsedLine.Replace("{MemberReturnType}", sMemberReturnType)
        End If

        If sParsedLine.IndexOf("{ComputerName}") >= 0 Then

            Try
                ' A nonzero CustomComputerName flag selects the stored name; if the result is
                ' empty, the machine name from Utils is used.
                If (m_oAppSettings_HKCU.GetSetting("General", "CustomComputerName", 0)) Then
                    sCompName = m_oAppSettings_HKCU.GetSetting("General", "ComputerName", "")
                End If
                If sCompName.Length = 0 Then
                    sCompName = oUtils.GetComputerName()
                End If
            Catch oEx As Exception
                sCompName = ""
            End Try

            sParsedLine = sParsedLine.Replace("{ComputerName}", sCompName)
        End If

        If sParsedLine.IndexOf("{UserName}") >= 0 Then

            Try
                ' The user name follows the same rule: the stored name when CustomUserName is set
                ' and the name is non-empty, otherwise the name from Utils.
                If (m_oAppSettings_HKCU.GetSetting("General", "CustomUserName", 0)) Then
                    sUserName = m_oAppSettings_HKCU.GetSetting("General", "UserName", "")
                End If
                If sUserName.Length = 0 Then
                    sUserName = oUtils.GetUserName()
                End If
            Catch oEx As Exception
                sUserName = ""
            End Try

            sParsedLine = sParsedLine.Replace("{UserName}", sUserName)
        End If

        If sParsedLine.IndexOf("{Date}") >= 0 Then

            sDate = ""

            Try
                ' The parser's date is used only when a DateFormat setting exists. Otherwise, or
                ' when the lookup fails, the Finally block uses CStr(Today) in the current
                ' culture.
                sDateFormat = m_oAppSettings_HKCU.GetSetting("StandardParameters", "DateFormat", "")
                If sDateFormat.Length > 0 Then
                    sDate = oParser.GetCurrentDate
                End If
            Catch oEx As Exception
                sDate = ""
            Finally
                If sDate.Length = 0 Then
                    sDate = CStr(Today)
                End If
            End Try
            sParsedLine = sParsedLine.Replace("{Date}", sDate)
        End If

        If sParsedLine.IndexOf("{Time}") >= 0 Then
            Try
                ' The time follows the same rule: the parser's value when a TimeFormat setting
                ' exists, otherwise CStr(TimeOfDay).
                sTimeFormat = m_oAppSettings_HKCU.GetSetting("StandardParameters", "TimeFormat", "")
                If sTimeFormat.Length > 0 Then
                    sTime = oParser.GetCurrentTime
                End If
            Catch
                sTime = ""
            End Try

            If sTime.Length = 0 Then
                sTime = CStr(TimeOfDay)
            End If
            sParsedLine = sParsedLine.Replace("{Time}", sTime)
        End If

        If (sParsedLine.IndexOf("{Prompt}") >= 0) Then
            ' {Prompt} gets no value here and is simply removed.
            sParsedLine = sParsedLine.Replace("{Prompt}", "")
        End If

        ' Remove any xml ignore sections within the template
        iIgnoreStartPos = (sParsedLine.ToLower.IndexOf("<ignore>"))

        ' Cuts out each span from "<ignore>" through "</ignore>", searching a lower-case copy so
        ' letter case does not matter. For "a<ignore>x</ignore>b" the start is 1 and the end is
        ' 10; 10 plus the 9 characters of the end tag leaves "ab". An opening tag without a
        ' closing tag stops the loop.
        Do While (iIgnoreStartPos >= 0)
            iIgnoreEndPos = sParsedLine.ToLower.IndexOf("</ignore>", iIgnoreStartPos + 8)

            If iIgnoreEndPos >= 0 And iIgnoreEndPos > iIgnoreStartPos Then
                sParsedLine = sParsedLine.Substring(0, iIgnoreStartPos) & _
                    sParsedLine.Substring(iIgnoreEndPos + 9)
            Else
                Exit Do
            End If
            iIgnoreStartPos = (sParsedLine.ToLower.IndexOf("<ignore"))
        Loop

        ' Leftover ignore tags written in lower case are removed, and their content stays.
        sParsedLine = sParsedLine.Replace("<ignore>", "")
        sParsedLine = sParsedLine.Replace("</ignore>", "")

        ' check for <param>
        If sParsedLine.IndexOf("<param") >= 0 Then
            ' ParseParameters runs only when a param tag is present, and ParseReturnType likewise
            ' only when a returns tag is present.
            sParsedLine = ParseParameters(celX, sParsedLine)
        End If

        'check for <returns>
        If sParsedLine.IndexOf("<returns") >= 0 Then
            sParsedLine = ParseReturnType(celX, sParsedLine)
        End If

        ' cleanup
        oParser = Nothing
        sParsedString = sParsedLine
        ParseTemplate = sParsedString

    End Function

    ''' <summary>
    ''' Uses the first span from "&lt;param" through "&lt;/param&gt;" as a pattern and repeats it
    ''' once per parameter, with {ParameterName} and {ParameterType} filled in, joining the copies
    ''' with line breaks. For Function Add(a, b) the pattern `&lt;param
    ''' name="{ParameterName}"&gt;&lt;/param&gt;` becomes two lines, one for "a" and one for "b".
    ''' When no line is produced, the span and the two characters in front of it are removed.
    ''' </summary>
    Private Shared Function ParseParameters(ByVal celX As CodeElement, ByVal Template As String) As String

        Dim cdX As CodeDelegate
        Dim funcX As CodeFunction
        Dim cpX As CodeParameter
        Dim ppX As CodeProperty
        Dim iStartParams As Integer
        Dim iEndParams As Integer
        Dim sParamLine As String = ""   ' parameter line Dim
        Dim sParamList As String = ""           ' parameter list Dim
        Dim sParsedString As String = ""           ' parsed string Dim

        sParsedString = ""
        sParamLine = ""

        iStartParams = Template.IndexOf("<param")

        ' A pattern at index 0 skips the expansion, and only the two placeholders are blanked.
        If (iStartParams > 0) Then
            iEndParams = Template.IndexOf("</param>", iStartParams + 6)
            ' 8 is the length of "</param>", so the span ends with the closing tag.
            sParsedString = Template.Substring(iStartParams, iEndParams - iStartParams + 8)

            sParamList = ""

            Select Case celX.Kind

                ' Functions supply every declared parameter.
                Case vsCMElement.vsCMElementFunction
                    funcX = CType(celX, CodeFunction)
                    For Each cpX In funcX.Parameters
                        sParamLine = sParsedString.Replace("{ParameterName}", cpX.Name)
                        Try
                            sParamLine = sParamLine.Replace("{ParameterType}", cpX.Type.AsString)
                        Catch oEx As Exception
                            sParamLine = sParamLine.Replace("{ParameterType}", "Could not determine")
                        End Try

                        ' Take out any blank lines
                        If (sParamLine.Length > 0) Then
                            If (sParamList.Length > 0) Then
                                sParamList = sParamList & vbCrLf & sParamLine
                            Else
                                sParamList = sParamList & sParamLine
                            End If
                        End If
                    Next

                Case vsCMElement.vsCMElementEvent, vsCMElement.vsCMElementEventsDeclaration
                    Try
                        ' Event parameters come from the function found at the event's start
                        ' point, and only when that function's name equals the event's name,
                        ' ignoring case.
                        funcX = CType(celX.StartPoint.CodeElement(vsCMElement.vsCMElementFunction), CodeFunction)
                    Catch oEx As Exception
                        funcX = Nothing
                    End Try
                    ' Only get the parameters if the function name matches the event name
                    '  (i.e. we are in manual mode)
                    If (Not funcX Is Nothing) Then
                        If (funcX.Name.ToLower.Equals(celX.Name.ToLower)) Then
                            For Each cpX In funcX.Parameters
                                sParamLine = sParsedString.Replace("{ParameterName}", cpX.Name)

                                Try
                                    sParamLine = sParamLine.Replace("{ParameterType}", cpX.Type.AsString)
                                Catch oEx As Exception
                                    sParamLine = sParamLine.Replace("{ParameterType}", "Could not determine")
                                End Try

                                ' Take out any blank lines
                                If (sParamLine.Length > 0) Then
                                    If (sParamList.Length > 0) Then
                                        sParamList = sParamList & vbCrLf & sParamLine
                                    Else
                                        sParamList = sParamList & sParamLine
                                    End If
                                End If
                            Next
                        End If
                    End If

                Case vsCMElement.vsCMElementDelegate
                    ' Delegates supply their declared parameters.
                    cdX = CType(celX, CodeDelegate)

                    For Each cpX In cdX.Parameters
                        sParamLine = sParsedString.Replace("{ParameterName}", cpX.Name)

                        Try
                            sParamLine = sParamLine.Replace("{ParameterType}", cpX.Type.AsString)
                        Catch oEx As Exception
                            sParamLine = sParamLine.Replace("{ParameterType}", "Could not determine")
                        End Try

                        ' Take out any blank lines
                        If (sParamLine.Length > 0) Then
                            If (sParamList.Length > 0) Then
                                sParamList = sParamList & vbCrLf & sParamLine
                            Else
                                sParamList = sParamList & sParamLine
                            End If
                        End If
                    Next

                Case vsCMElement.vsCMElementProperty
                    ppX = CType(celX, CodeProperty)

                    Try
                        ' Properties take their parameters from the setter, or from the getter
                        ' when there is no setter, skipping any parameter named "value" in any
                        ' letter case.
                        funcX = ppX.Setter
                    Catch oEx As Exception
                        funcX = Nothing
                    End Try

                    If (funcX Is Nothing) Then
                        Try
                            funcX = ppX.Getter
                        Catch oEx As Exception
                            funcX = Nothing
                        End Try
                    End If
                    If (Not funcX Is Nothing) Then
                        For Each cpX In funcX.Parameters

                            If (cpX.Name.ToLower <> "value") Then
                                sParamLine = sParsedString.Replace("{ParameterName}", cpX.Name)

                                Try
                                    sParamLine = sParamLine.Replace("{ParameterType}", cpX.Type.AsString)
                                Catch oEx As Exception
                                    sParamLine = sParamLine.Replace("{ParameterType}", "Could not determine")
                                End Try

                                ' Take out any blank lines
                                If (sParamLine.Length > 0) Then
                                    If (sParamList.Length > 0) Then
                                        sParamList = sParamList & vbCrLf & sParamLine
                                    Else
                                        sParamList = sParamList & sParamLine
                                    End If
                                End If
                            End If
                        Next
                    End If

                Case Else
                    sParamList = ""

            End Select

            ' Any placeholders left over are blanked.
            sParamList = sParamList.Replace("{ParameterName}", "")
            sParamList = sParamList.Replace("{ParameterType}", "")

            If sParamList.Length > 0 Then
                ParseParameters = Template.Substring(0, iStartParams) & sParamList _
                                        & Template.Substring(iEndParams + 8)
            Else
                ' With no parameter lines, the span is dropped together with the two characters
                ' before it; in the default template those two characters are a line break.
                ParseParameters = Template.Substring(0, iStartParams - 2) & sParamList _
                                        & Template.Substring(iEndParams + 8)
            End If

        Else
            sParamList = Template.Replace("{ParameterName}", "")
            sParamList = sParamList.Replace("{ParameterType}", "")
            ParseParameters = sParamList
        End If

    End Function

    ''' <summary>
    ''' Keeps or removes the first span from "&lt;returns" through "&lt;/returns&gt;". Functions and
    ''' properties whose type prototype is not void keep it, with {MemberReturnType} set to that
    ''' prototype text. Operators, failed lookups and all other kinds drop it, along with the two
    ''' characters before it.
    ''' </summary>
    Private Shared Function ParseReturnType(ByVal celX As CodeElement, ByVal Template As String) As String

        Dim funcX As CodeFunction
        Dim iIgnoreStartPos As Integer
        Dim iIgnoreEndPos As Integer
        Dim ppX As CodeProperty
        Dim sIgnoreSection As String = ""      ' section to ignore Dim
        Dim sPrototype As String = ""           ' prototype Dim
        Dim sReturnType As String = ""           ' return type Dim
        Dim sReturnLine As String = ""   ' return line Dim
        Dim sParsedString As String = ""           ' parsed string Dim

        sParsedString = ""
        sReturnLine = ""

        ' Replace the <returns> and </returns> entries
        iIgnoreStartPos = (Template.IndexOf("<returns"))

        If (iIgnoreStartPos > 0) Then
            ' 10 is the length of "</returns>".
            iIgnoreEndPos = Template.IndexOf("</returns>", iIgnoreStartPos + 8)
            sIgnoreSection = Template.Substring(iIgnoreStartPos, iIgnoreEndPos - iIgnoreStartPos + 10)

            sReturnLine = ""
            sReturnType = ""

            Select Case celX.Kind

                Case vsCMElement.vsCMElementFunction
                    funcX = CType(celX, CodeFunction)
                    If Not (funcX.FunctionKind = vsCMFunction.vsCMFunctionOperator) Then
                        Try
                            sReturnType = funcX.Prototype(vsCMPrototype.vsCMPrototypeType)

                        Catch oEx As Exception
                            ' A single space counts as no return type, because the test below
                            ' trims it to nothing.
                            sReturnType = " "
                        End Try
                    Else
                        sReturnType = " "
                    End If

                Case vsCMElement.vsCMElementProperty
                    ppX = CType(celX, CodeProperty)

                    Try
                        sReturnType = ppX.Prototype(vsCMPrototype.vsCMPrototypeType)

                    Catch oEx As Exception
                        sReturnType = " "
                    End Try

                Case Else

            End Select

            ' Types that begin with "system.void" or "void", in any letter case, count as having
            ' no return value.
            If ((sReturnType.Trim.Length > 0) AndAlso _
                    ((Not sReturnType.ToLower.StartsWith("system.void")) And _
                    (Not sReturnType.ToLower.StartsWith("void")))) Then
                sReturnLine = sIgnoreSection.Replace("{MemberReturnType}", sReturnType)

            End If
            If (sReturnLine.Length > 0) Then
                ParseReturnType = Template.Substring(0, iIgnoreStartPos) & sReturnLine & Template.Substring(iIgnoreEndPos + 10)
            Else
                Return Template.Substring(0, iIgnoreStartPos - 2) & sReturnLine & Template.Substring(iIgnoreEndPos + 10)
            End If

        Else
            ' A returns tag at index 0 is left in place, and only {MemberReturnType} is blanked.
            sReturnLine = Template.Replace("{MemberReturnType}", "")
            ParseReturnType = sReturnLine
        End If

    End Function

    ''' <summary>
    ''' Puts Prefix, the marker and a space after every line break, then puts the marker and a space
    ''' in front of the whole text. For "&lt;summary&gt;\r\n    {C}\r\n&lt;/summary&gt;" with a
    ''' four-space Prefix and "'''", the result is "''' &lt;summary&gt;\r\n    '''     {C}\r\n
    ''' ''' &lt;/summary&gt;"; the first line gets no Prefix.
    ''' </summary>
    Private Shared Function PrependTemplate(ByVal Template As String, ByVal Prefix As String, ByVal XMLComment As String, _
        ByVal SkipFirstCommentMarkers As Boolean) As String

        Dim sPrependedString As String = ""           ' prepended string Dim

        ' Add the required prefixes to the multi-line templates
        sPrependedString = Template.Replace(vbCrLf, vbCrLf & Prefix & XMLComment & " ").TrimStart
        sPrependedString = XMLComment & " " & sPrependedString
        ' This removes the first two characters for callers whose line already holds two marker
        ' characters. "''' <summary>" goes in as "' <summary>" after the existing "''".
        If SkipFirstCommentMarkers Then
            sPrependedString = sPrependedString.Substring(2)
        End If

        PrependTemplate = sPrependedString

    End Function

    ''' <summary>
    ''' Returns the flag that was passed to the constructor.
    ''' </summary>
    Public ReadOnly Property FromCommandLine() As Boolean
        Get
            FromCommandLine = m_bFromCommandLine
        End Get
    End Property

End Class
