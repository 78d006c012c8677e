' Adds XML documentation comments to Visual Basic and C# code in Visual Studio through the EnvDTE
' automation model, both on request and while the user types. Keystrokes enter through
' IsXMLSpecialKey, which checks that a text editor pane has focus; IsXMLSpecialKeyEx then
' refreshes settings, filters the key through GetXMLSpecialKey and routes it to the VB or C# inner
' handler. The explicit command, InsertXMLCommentsInActiveDocument, routes by the file's code
' model language. Both handlers build a comment the same way: GetCustomXMLTemplate picks a
' database or default template, ParseTemplate fills placeholders and expands the param and returns
' blocks, PrependTemplate adds markers and indent, and InsertXMLComment writes it inside an undo
' context and places the caret. The DTE, HKCU settings, database server and enable flags are
' Shared fields that the constructor sets and the shared helpers and inner classes read, so an
' instance must be constructed before any of them runs.
Imports EnvDTE
Imports CyvaTor

Public Class XmlCommentsInserter

#Region "Private constants"

    ''' <summary>
    ''' Keys of template rows in the XMLComments table: GetCustomXMLTemplate maps each code element
    ''' kind to one of these values and seeks it on the XMLCommentID index, using 0 for kinds with
    ''' no template row.
    ''' </summary>
    Private Enum TemplateTypes
        TTNamespace = 1
        TTClass = 2
        TTInterface = 3
        TTStructure = 4
        TTEnum = 5
        TTDelegate = 6
        TTField = 7
        TTProperty = 8
        TTMethod = 9
        TTEvent = 10
    End Enum

    ''' <summary>
    ''' Markers a template may carry: InsertXMLComment removes them before inserting and uses their
    ''' positions to select the text between {SB} and {SE}, or to put the caret where {C} was.
    ''' </summary>
    Private Const RW_SELBEGIN As String = "{SB}"
    Private Const RW_SELEND As String = "{SE}"
    Private Const RW_CURSOR As String = "{C}"

    ' Registry related
    Private Const S_REG_XML As String = "XML Comments"

#End Region

#Region "Private static variables"

    ' Module global settings
    Private Shared m_bEnableXMLVB As Boolean
    ''' <summary>
    ''' Both flags are shared with the inner classes; ReadSettings refreshes them from HKCU before
    ''' each keystroke check and command, and the inner InsertXMLCommentsInActiveDocument methods
    ''' set one to True once the user agrees to enable it.
    ''' </summary>
    Private Shared m_bEnableXMLCSharp As Boolean

#End Region

#Region "Private safe variables"

    ''' <summary>
    ''' One handler per language, created in the constructor and released in Shutdown; keystrokes
    ''' and the command reach one or the other by the file's code model language identifier.
    ''' </summary>
    Private m_oXMLCommentsVB As XmlCommentsVB
    Private m_oXMLCommentsCSharp As XMLCommentsCSharp

    ' Parameter passed in the constructor
    Private m_bFromCommandLine As Boolean

    ' Variables set by the constructor
    Private Shared m_dteMain As EnvDTE.DTE
    Private m_addinMain As EnvDTE.AddIn
    ''' <summary>
    ''' Shared so that the shared helpers (ParseTemplate reading user, computer, date and time
    ''' settings) and the inner classes can read and write settings without an instance; each new
    ''' instance overwrites the value, as it does the shared DTE and database server.
    ''' </summary>
    Private Shared m_oAppSettings_HKCU As CAppSettings
    Private m_oAppSettings_HKLM As CAppSettings

    ' DB functions
    Private Shared m_oDBServer As SyvoRix.CodeSMART2008_2K5.Globals.DbServer

    ' OS functions
    Private m_WindowHandler As SyvoRix.CodeSMART2008_2K5.Utility.WindowHandler

#End Region

#Region "API functions"

    ''' <summary>
    ''' GetFocus and GetClassName let IsXMLSpecialKey find the window class that has keyboard focus
    ''' before any key is handled.
    ''' </summary>
    Private Declare Function GetFocus Lib "user32" () As Integer
    Private Declare Function GetClassName Lib "user32" _
                            Alias "GetClassNameA" _
                            (ByVal hwnd As Integer, _
                             ByVal lpClassName As String, _
                             ByVal nMaxCount As Integer) As Integer
    Private Declare Function VkKeyScan Lib "user32" Alias "VkKeyScanA" (ByVal AChar As Byte) As Short
    Private Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

#End Region

    ''' <summary>
    ''' Stores the collaborators, several of them into Shared fields, creates both language handlers
    ''' and loads the enable flags, so keystroke and command handling can start as soon as this
    ''' returns.
    ''' </summary>
    Public Sub New(ByVal oDTE As EnvDTE.DTE, _
                   ByVal oAddIn As EnvDTE.AddIn, _
                   ByVal oAppSettings_HKCU As CyvaTor.CAppSettings, _
                   ByVal oAppSettings_HKLM As CyvaTor.CAppSettings, _
                   ByVal oDbServer As SyvoRix.CodeSMART2008_2K5.Globals.DbServer, _
                   ByVal oWindowHandler As SyvoRix.CodeSMART2008_2K5.Utility.WindowHandler, _
                   ByVal bFromCommandLine As Boolean)

        m_dteMain = oDTE
        m_addinMain = oAddIn
        m_oAppSettings_HKCU = oAppSettings_HKCU
        m_oAppSettings_HKLM = oAppSettings_HKLM

        m_oDBServer = oDbServer
        m_WindowHandler = oWindowHandler

        m_bFromCommandLine = bFromCommandLine

        m_oXMLCommentsVB = New XmlCommentsVB
        m_oXMLCommentsCSharp = New XMLCommentsCSharp

        ' Read settings
        ReadSettings()

    End Sub

    ''' <summary>
    ''' Drops the references to both language handlers; the Shared fields set by the constructor
    ''' keep their values.
    ''' </summary>
    Public Sub Shutdown()

        Try
        Catch
        Finally
        End Try

        Try
            m_oXMLCommentsVB = Nothing
        Catch
        End Try
        Try
            m_oXMLCommentsCSharp = Nothing
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Keystroke entry point: returns True when a language handler has already acted on the key, so
    ''' the caller should not let the editor process it, and False otherwise, including when no
    ''' document is given or the focused window is not a text editor pane.
    ''' </summary>
    Public Function IsXMLSpecialKey(ByRef KeyCode As Short, _
                                    ByRef Shift As Short, _
                                    ByVal sChar As String, _
                                    ByVal tdX As TextDocument, _
                                    ByVal sLanguage As String) As Boolean

        Dim bReturn As Boolean = False
        Dim hwnd As Integer = 0
        ' GetClassName writes into this 64-character buffer and the rest of it is not trimmed, so
        ' the test below uses StartsWith rather than equality.
        Dim sClsName As String = Space(64)

        If tdX Is Nothing Then Exit Function

        Try
            hwnd = GetFocus()
            GetClassName(hwnd, sClsName, 64)
        Catch
            ' If the API calls fail, the empty class name fails the StartsWith test below and the
            ' key is left to the editor.
            sClsName = ""
        End Try

        ' Only go on if the focus is on a textedit pane
        If Not sClsName.StartsWith("VsTextEditPane") Then Exit Function

        If IsXMLSpecialKeyEx(KeyCode, Shift, sChar, tdX, sLanguage) = True Then
            bReturn = True
        End If

        Return bReturn

    End Function 'IsXMLSpecialKey

    ''' <summary>
    ''' Command entry point. Settings are reread first so the current enable flags apply; an active
    ''' window without a text document or code model ends the command silently, and a language other
    ''' than the two handled does nothing.
    ''' </summary>
    Public Sub InsertXMLCommentsInActiveDocument()

        Dim sLanguage As String = ""
        Dim tdX As TextDocument

        ReadSettings()

        ' Check that the active windows is a code document
        Try
            tdX = CType(m_dteMain.ActiveDocument.Object("TextDocument"), TextDocument)
            ' The language comes from the project item's file code model, which is not there for
            ' every document; the Catch turns that failure into the silent exit below.
            sLanguage = tdX.Parent.ProjectItem.FileCodeModel.Language
        Catch
            tdX = Nothing
        End Try
        If tdX Is Nothing Then Exit Sub


        Select Case sLanguage

            ' The identifier routed to the ''' handler, the same one GetDefaultXMLTemplate and
            ' ParseTemplate treat with Visual Basic keywords such as Friend and structure.
            Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
                m_oXMLCommentsVB.InsertXMLCommentsInActiveDocument()

            Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
                m_oXMLCommentsCSharp.InsertXMLCommentsInActiveDocument()

        End Select

    End Sub

    ''' <summary>
    ''' Routes a key by language. For VB, carriage return, / and ' go to the matching XmlCommentsVB
    ''' handler; for C#, only / reaches HandleSlashKey. A disabled language, an unrecognised key or
    ''' a failing filter returns False, so the editor processes the key normally.
    ''' </summary>
    Private Function IsXMLSpecialKeyEx(ByVal KeyCode As Short, _
                                    ByVal Shift As Short, _
                                    ByVal sChar As String, _
                                    ByVal tdX As TextDocument, _
                                    ByVal sLanguage As String) As Boolean

        Dim sKey As String = ""

        ' Rereading here makes a settings change take effect on the next keystroke without
        ' creating a new instance.
        ReadSettings()

        Select Case sLanguage

            Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"

                If m_bEnableXMLVB = False Then Exit Function

                Try
                    sKey = GetXMLSpecialKey(KeyCode, Shift, sChar, sLanguage)
                Catch
                    sKey = ""
                End Try

                Select Case sKey

                    ' vbCr is what GetXMLSpecialKey returns for Enter; HandleEnterKey decides
                    ' whether the comment continues on the new line.
                    Case vbCr
                        Return m_oXMLCommentsVB.HandleEnterKey(tdX)

                    Case ">"

                    Case "/"
                        Return m_oXMLCommentsVB.HandleSlashKey(tdX)

                    Case "'"
                        Return m_oXMLCommentsVB.HandleQuoteKey(tdX)

                End Select

            ' C# branch: the enable flag is checked first, then / is the only key passed on to the
            ' handler.
            Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"

                If m_bEnableXMLCSharp = False Then Exit Function

                Try
                    sKey = GetXMLSpecialKey(KeyCode, Shift, sChar, sLanguage)
                Catch
                    sKey = ""
                End Try

                Select Case sKey

                    Case "/"
                        Return m_oXMLCommentsCSharp.HandleSlashKey(tdX)

                End Select

        End Select

    End Function 'IsXMLSpecialKeyEx

    ''' <summary>
    ''' Missing values default to 1, so XML comment support is on until a setting turns it off.
    ''' </summary>
    Private Sub ReadSettings()

        With m_oAppSettings_HKCU
            m_bEnableXMLVB = .GetSetting(S_REG_XML, "EnableTemplatesSupportVB", 1)
            m_bEnableXMLCSharp = .GetSetting(S_REG_XML, "EnableTemplatesSupportCSharp", 1)
        End With

    End Sub

    ''' <summary>
    ''' Returns sChar unchanged when the language uses it (VB: ', carriage return, &gt; and /; C#:
    ''' /) and an empty string otherwise. KeyCode and Shift are not consulted; a Nothing sChar
    ''' throws inside the Try and also yields an empty string.
    ''' </summary>
    Private Function GetXMLSpecialKey(ByVal KeyCode As Short, _
                                      ByVal Shift As Short, _
                                      ByVal sChar As String, _
                                      ByVal CurrentLanguage As String) As String

        Try

            Select Case CurrentLanguage

                Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"

                    If sChar.Equals("'") OrElse _
                       sChar.Equals(vbCr) OrElse _
                       sChar.Equals(">") OrElse _
                       sChar.Equals("/") _
                       Then

                        Return sChar

                    End If

                Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"

                    If sChar.Equals("/") Then Return sChar

            End Select

        Catch
        End Try

        Return ""

    End Function 'GetXMLSpecialKey

    ''' <summary>
    ''' Returns the leading whitespace of a line so that inserted comments line up with the element.
    ''' Example: "    Public Sub X()" has length 18 and trims to 14, so Substring(0, 4) gives four
    ''' spaces.
    ''' </summary>
    Private Shared Function GetLineIndentString(ByVal Line As String) As String

        Return Line.Substring(0, Line.Length - Line.TrimStart.Length)

    End Function 'GetLineIndentString

    ''' <summary>
    ''' Looks up a user template for the element kind in the XMLComments table and falls back to
    ''' GetDefaultXMLTemplate when the kind has no TemplateTypes value, the database or table cannot
    ''' be opened, no row matches, or the Comment field is null or empty.
    ''' </summary>
    Private Shared Function GetCustomXMLTemplate(ByVal celX As CodeElement) As String

        Dim iTT As TemplateTypes
        Dim rsX As DAO.Recordset
        Dim sXMLTemplateBody As String = ""
        Dim sTemplate As String = ""

        Select Case celX.Kind
            Case vsCMElement.vsCMElementNamespace
                iTT = TemplateTypes.TTNamespace
            Case vsCMElement.vsCMElementClass
                iTT = TemplateTypes.TTClass
            Case vsCMElement.vsCMElementInterface
                iTT = TemplateTypes.TTInterface
            Case vsCMElement.vsCMElementStruct
                iTT = TemplateTypes.TTStructure
            Case vsCMElement.vsCMElementEnum
                iTT = TemplateTypes.TTEnum
            Case vsCMElement.vsCMElementDelegate
                iTT = TemplateTypes.TTDelegate
            Case vsCMElement.vsCMElementVariable
                iTT = TemplateTypes.TTField
            Case vsCMElement.vsCMElementProperty
                iTT = TemplateTypes.TTProperty
            ' Declare statements share the method row, and both event element kinds share the
            ' event row.
            Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementDeclareDecl
                iTT = TemplateTypes.TTMethod
            Case vsCMElement.vsCMElementEventsDeclaration, vsCMElement.vsCMElementEvent
                iTT = TemplateTypes.TTEvent
            Case Else
                ' Any other kind gets 0, which skips the database entirely; GetDefaultXMLTemplate
                ' also returns an empty string for such kinds, so callers stop before editing.
                iTT = 0
        End Select

        ' Try to get a custom template from the database.
        sTemplate = ""
        If iTT > 0 Then
            If m_oDBServer.InsureDbOpened(False) Then

                Try
                    rsX = m_oDBServer.gDbTeam.OpenRecordset("XMLComments", DAO.RecordsetTypeEnum.dbOpenTable)
                Catch
                    rsX = Nothing
                End Try

                If rsX IsNot Nothing Then

                    With rsX
                        ' DAO Seek works only on a table-type recordset with an active index,
                        ' which is why the table is opened with dbOpenTable and Index is set
                        ' before seeking the TemplateTypes value.
                        .Index = "XMLCommentID"
                        .Seek("=", iTT)

                        ' Read the data from the DB
                        If .NoMatch = False Then
                            If IsDBNull(.Fields("Comment").Value) = False Then
                                sTemplate = CType(.Fields("Comment").Value, String)
                            End If
                        End If
                    End With

                    ' The recordset is closed once the Comment value has been read or found
                    ' missing.
                    rsX.Close()
                    rsX = Nothing
                End If

            End If
        End If

        ' No user defined template is available, return the default one
        If sTemplate.Length = 0 Then sTemplate = GetDefaultXMLTemplate(celX)

        ' Return the template
        Return sTemplate

    End Function 'GetCustomXMLTemplate

    ''' <summary>
    ''' Builds the built-in template: a summary block whose middle line holds the {C} caret marker,
    ''' plus for methods one param pattern line when there are parameters and a returns line when
    ''' the prototype shows a return type. Kinds outside the list, such as Declare statements, get
    ''' an empty string.
    ''' </summary>
    Private Shared Function GetDefaultXMLTemplate(ByVal celX As CodeElement) As String

        Dim fcX As CodeFunction
        Dim cpX As CodeParameter
        Dim celYtype As String = ""
        Dim sPrototype As String = ""
        Dim sReturn As String = ""
        Dim sTemplate As String = ""

        sTemplate = ""

        Select Case celX.Kind
            Case vsCMElement.vsCMElementClass, _
                 vsCMElement.vsCMElementEnum, _
                 vsCMElement.vsCMElementNamespace, _
                 vsCMElement.vsCMElementStruct, _
                 vsCMElement.vsCMElementVariable, _
                 vsCMElement.vsCMElementFunction, _
                 vsCMElement.vsCMElementDelegate, _
                 vsCMElement.vsCMElementInterface, _
                 vsCMElement.vsCMElementProperty, _
                 vsCMElement.vsCMElementEvent, _
                 vsCMElement.vsCMElementEventsDeclaration

                ' the following template applies to a class, enum, namespace, struct, member variable,
                ' delegate, interface, property and event
                sReturn = "<summary>" & vbCrLf
                ' InsertXMLComment removes {C} and leaves the caret where it stood, inside the
                ' summary.
                sReturn = sReturn & "    {C}" & vbCrLf
                sReturn = sReturn & "</summary>"

                If celX.Kind = vsCMElement.vsCMElementFunction Then

                    ' the following template applies to a method
                    fcX = CType(celX, CodeFunction)

                    ' The param pattern line; ParseParameters repeats it once per parameter, with its name.
                    If fcX.Parameters.Count > 0 Then
                        sReturn = sReturn & vbCrLf & "<param name=" & Chr(34) & "{ParameterName}" & Chr(34) & "></param>"
                    End If

                    ' The type-only prototype is lowercased so the language tests below match
                    ' regardless of how the code model capitalises it.
                    sPrototype = fcX.Prototype(CType(vsCMPrototype.vsCMPrototypeType, Integer)).ToLower

                    Select Case fcX.Language

                        Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
                            ' For C#, a prototype starting with system.void and a space means no
                            ' return value; every other prototype gets a returns line.
                            If Not sPrototype.StartsWith("system.void ") Then sReturn = sReturn & vbCrLf & "<returns></returns>"

                        Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
                            ' For VB, " as " after the first character of the prototype is taken
                            ' as a declared return type; IndexOf > 0 treats a match at position 0
                            ' like no match.
                            If sPrototype.IndexOf(" as ") > 0 Then sReturn = sReturn & vbCrLf & "<returns></returns>"

                    End Select

                End If

                sTemplate = sReturn

        End Select

        ' Return the template
        Return sTemplate

    End Function 'GetDefaultXMLTemplate

    ''' <summary>
    ''' Inserts a processed template at epX between OpenContext and CloseContext of one undo
    ''' context, smart-formats the inserted range, then places the caret or selection from the
    ''' markers. The body is split into up to three parts so edit points can be captured at their
    ''' boundaries while inserting. A blank body does nothing; an error closes the context if it is
    ''' still open and is then swallowed.
    ''' </summary>
    Private Shared Sub InsertXMLComment(ByVal epX As EditPoint, ByVal XMLBody As String, Optional ByVal bAddVbCrLf As Boolean = False)

        Dim iKeepPart2StartLine, iKeepPart3StartLine As Integer
        Dim sKeepPart1, sKeepPart2, sKeepPart3 As String
        Dim epStart, epKeepPart2Start As EditPoint
        Dim epKeepPart2End As EditPoint
        Dim suX As CyvaTor.CSuppGlobal
        Dim uctX As CyvaTor.CUndoContext
        Dim epEnd As EditPoint

        sKeepPart1 = ""
        sKeepPart2 = ""
        sKeepPart3 = ""
        epKeepPart2Start = Nothing
        epKeepPart2End = Nothing
        suX = New CyvaTor.CSuppGlobal

        ' Checked before the undo context is created, so a blank template causes no edit at all.
        If XMLBody.Trim.Length = 0 Then Exit Sub
        Try

            ' Check and remove the selection anchors, if any
            iKeepPart2StartLine = XMLBody.IndexOf(RW_SELBEGIN)
            ' {SB} present: the text between it and the last {SE} becomes the selection, and {C}
            ' is dropped in this mode.
            If iKeepPart2StartLine >= 0 Then

                XMLBody = XMLBody.Replace(RW_SELBEGIN, "")
                XMLBody = XMLBody.Replace(RW_CURSOR, "")
                iKeepPart3StartLine = XMLBody.LastIndexOf(RW_SELEND)
                If iKeepPart3StartLine >= 0 Then

                    ' Removes every {SE} but the last, whose index then becomes the selection end.
                    ' Example: "a{SB}b{SE}c{SE}d" becomes "ab{SE}c{SE}d", then "abc{SE}d", giving
                    ' end 3 and body "abcd"; with start 1 the parts are "a", "bc" and "d".
                    XMLBody = XMLBody.Substring(0, iKeepPart3StartLine).Replace(RW_SELEND, "") & XMLBody.Substring(iKeepPart3StartLine)

                    iKeepPart3StartLine = XMLBody.LastIndexOf(RW_SELEND)
                    XMLBody = XMLBody.Replace(RW_SELEND, "")

                Else

                    ' Without {SE}, the selection runs from {SB} to the end of the body.
                    iKeepPart3StartLine = XMLBody.Length

                End If

                sKeepPart1 = XMLBody.Substring(0, iKeepPart2StartLine)
                sKeepPart2 = XMLBody.Substring(iKeepPart2StartLine, iKeepPart3StartLine - iKeepPart2StartLine)
                sKeepPart3 = XMLBody.Substring(iKeepPart3StartLine)

            Else

                ' No {SB}: stray {SE} markers are removed, and a {C} gives a caret position with
                ' an empty selection, part 2 holding everything after it; with neither marker the
                ' body is inserted whole.
                XMLBody = XMLBody.Replace(RW_SELEND, "")
                iKeepPart2StartLine = XMLBody.IndexOf(RW_CURSOR)
                If iKeepPart2StartLine >= 0 Then

                    iKeepPart3StartLine = iKeepPart2StartLine
                    XMLBody = XMLBody.Replace(RW_CURSOR, "")
                    sKeepPart1 = XMLBody.Substring(0, iKeepPart2StartLine)
                    sKeepPart2 = XMLBody.Substring(iKeepPart2StartLine)
                    sKeepPart3 = ""

                End If

            End If

            uctX = New CyvaTor.CUndoContext
            uctX.Init(m_dteMain)
            uctX.OpenContext("Insert XML comment", False)

            ' epStart stays at the insertion start while epX advances past each inserted part;
            ' together they bound the range handed to SmartFormat.
            epStart = epX.CreateEditPoint
            If iKeepPart2StartLine >= 0 Then
                epX.Insert(sKeepPart1)
                ' These two edit points mark where the selection starts and ends once insertion
                ' and formatting are done.
                epKeepPart2Start = epX.CreateEditPoint
                epX.Insert(sKeepPart2)
                epKeepPart2End = epX.CreateEditPoint
                epX.Insert(sKeepPart3)
            Else
                epX.Insert(XMLBody)
            End If
            ' The command paths pass True so the element line that stood at the insertion point
            ' moves below the comment; the keystroke paths pass False because the comment goes
            ' into a line the user is already typing.
            If bAddVbCrLf = True Then
                epX.Insert(vbCrLf)
            End If
            epEnd = epX.CreateEditPoint
            epStart.SmartFormat(epEnd)
            uctX.CloseContext()

            ' Set the selection if needed
            If epKeepPart2Start IsNot Nothing Then
                epX.Parent.Selection.MoveToPoint(epKeepPart2Start)
                If iKeepPart2StartLine < iKeepPart3StartLine And epKeepPart2End IsNot Nothing Then
                    epX.Parent.Selection.MoveToPoint(epKeepPart2End, True)
                End If
            End If

        Catch
            ' Keeps the undo context from being left open after a failed insertion.
            If Not uctX Is Nothing AndAlso uctX.IsOpen Then uctX.CloseContext()
        End Try

    End Sub

    ''' <summary>
    ''' Expands the placeholders in a template for the given element. Each placeholder is resolved
    ''' only if the template contains it, and a failed lookup puts an empty string in its place.
    ''' Afterwards ignore sections are cut out and the first param and returns blocks are expanded
    ''' by ParseParameters and ParseReturnType.
    ''' </summary>
    Private Shared Function ParseTemplate(ByVal Template As String, _
                                                 ByVal celX As CodeElement) As String

        Dim sSolutionName, sProjectName, sDocumentName As String
        Dim sClassName, sMemberName As String
        Dim sMemberType, sComputerName As String
        Dim sUserName, sCurrentDate, sCurrentTime As String
        Dim iIgnoreStart, iIgnoreEnd As Integer
        Dim sMemberScope, sReturnType, sPrompt As String
        Dim sTempl As String
        Dim reX As CyvaTor.CParamParser
        Dim suGen As CyvaTor.CSuppGlobal
        Dim mfcX As CodeFunction
        Dim sTypeTLower As String
        Dim utX As New SyvoRix.CodeSMART2008_2K5.Utility.Utils

        sSolutionName = ""
        sProjectName = ""
        sDocumentName = ""
        sClassName = ""
        sMemberName = ""
        sMemberType = ""
        sComputerName = ""
        sMemberScope = ""
        sReturnType = ""
        sUserName = ""
        sCurrentDate = ""
        sCurrentTime = ""
        sPrompt = ""

        suGen = New CyvaTor.CSuppGlobal

        reX = New CyvaTor.CParamParser
        ' CParamParser, initialised with the DTE, supplies the solution, project, document, class
        ' and member names and the formatted date and time used below.
        reX.Init(m_dteMain)

        sTempl = Template

        ' Each block tests for its placeholder first, so a template that does not use one never
        ' triggers the matching lookup.
        If sTempl.IndexOf("{SolutionName}") >= 0 Then
            Try
                sSolutionName = reX.GetSolutionName()
            Catch
                sSolutionName = ""
            End Try
            sTempl = sTempl.Replace("{SolutionName}", sSolutionName)
        End If

        If sTempl.IndexOf("{ProjectName}") >= 0 Then
            Try
                sProjectName = reX.GetProjectName()
            Catch
                sProjectName = ""
            End Try
            sTempl = sTempl.Replace("{ProjectName}", sProjectName)
        End If

        If sTempl.IndexOf("{DocumentName}") >= 0 Then
            Try
                sDocumentName = reX.GetDocumentName()
            Catch
                sDocumentName = ""
            End Try
            sTempl = sTempl.Replace("{DocumentName}", sDocumentName)
        End If

        If sTempl.IndexOf("{ClassName}") >= 0 Then
            Try
                sClassName = reX.GetClassName()
            Catch
                sClassName = ""
            End Try
            sTempl = sTempl.Replace("{ClassName}", sClassName)
        End If

        If sTempl.IndexOf("{MemberName}") >= 0 Then
            Try
                sMemberName = reX.GetMemberName(celX)
                ' A blank member name from GetMemberName falls back to the element's own Name.
                If sMemberName.Trim.Length = 0 Then sMemberName = celX.Name
            Catch
                sMemberName = ""
            End Try
            sTempl = sTempl.Replace("{MemberName}", sMemberName)
        End If

        ' The keyword follows the file's language: VB gets structure, sub or function, C# gets
        ' struct or function; unlisted kinds and other languages give an empty string.
        If sTempl.IndexOf("{MemberType}") >= 0 Then

            Try

                Select Case celX.Kind

                    Case vsCMElement.vsCMElementNamespace
                        sMemberType = "namespace"

                    Case vsCMElement.vsCMElementClass
                        sMemberType = "class"

                    Case vsCMElement.vsCMElementInterface
                        sMemberType = "interface"

                    Case vsCMElement.vsCMElementStruct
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
                                mfcX = CType(celX, CodeFunction)
                                sTypeTLower = mfcX.Type.AsString.Trim.ToLower
                                ' A VB method whose type string starts with system.void is a sub,
                                ' any other a function; a C# method is reported as function
                                ' whatever its type.
                                If sTypeTLower.StartsWith("system.void") Then
                                    sMemberType = "sub"
                                Else
                                    sMemberType = "function"
                                End If
                            Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
                                sMemberType = "function"
                            Case Else
                                sMemberType = ""
                        End Select

                    ' Declare statements get sub or function in VB only; a failure reading their
                    ' type, or another language, gives an empty string.
                    Case vsCMElement.vsCMElementDeclareDecl
                        Select Case celX.ProjectItem.FileCodeModel.Language
                            Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
                                Try
                                    mfcX = CType(celX, CodeFunction)
                                    sTypeTLower = mfcX.Type.AsString.Trim.ToLower
                                    If sTypeTLower.StartsWith("system.void") Then
                                        sMemberType = "sub"
                                    Else
                                        sMemberType = "function"
                                    End If
                                Catch
                                    sMemberType = ""
                                End Try
                            Case Else
                                sMemberType = ""
                        End Select

                    Case Else
                        sMemberType = ""

                End Select

            Catch
                sMemberType = ""
            End Try

            sTempl = sTempl.Replace("{MemberType}", sMemberType)

        End If

        ' Access is read for classes, methods, Declare statements and properties only; other kinds
        ' use vsCMAccessDefault, which no case below lists, so their scope is empty. Casing
        ' follows the language, for example Friend for VB and internal otherwise.
        If sTempl.IndexOf("{MemberScope}") >= 0 Then
            Dim eAccess As EnvDTE.vsCMAccess
            Dim eKind As EnvDTE.vsCMElement

            Try
                eKind = celX.Kind
                Select Case eKind
                    Case vsCMElement.vsCMElementClass
                        eAccess = CType(celX, CodeClass).Access
                    Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementDeclareDecl
                        eAccess = CType(celX, CodeFunction).Access
                    Case vsCMElement.vsCMElementProperty
                        eAccess = CType(celX, CodeProperty).Access
                    Case Else
                        eAccess = vsCMAccess.vsCMAccessDefault
                End Select

                Select Case eAccess
                    Case EnvDTE.vsCMAccess.vsCMAccessPrivate
                        If celX.ProjectItem.FileCodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Then
                            sMemberScope = "Private"
                        Else
                            sMemberScope = "private"
                        End If
                    Case EnvDTE.vsCMAccess.vsCMAccessProject
                        If celX.ProjectItem.FileCodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Then
                            sMemberScope = "Friend"
                        Else
                            sMemberScope = "internal"
                        End If
                    Case EnvDTE.vsCMAccess.vsCMAccessProtected
                        If celX.ProjectItem.FileCodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Then
                            sMemberScope = "Protected"
                        Else
                            sMemberScope = "protected"
                        End If
                    Case EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected
                        If celX.ProjectItem.FileCodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Then
                            sMemberScope = "Protected Friend"
                        Else
                            sMemberScope = "protected internal"
                        End If
                    Case EnvDTE.vsCMAccess.vsCMAccessPublic
                        If celX.ProjectItem.FileCodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Then
                            sMemberScope = "Public"
                        Else
                            sMemberScope = "public"
                        End If
                    Case Else
                        sMemberScope = ""

                End Select

            Catch
                sMemberScope = ""
            End Try

            sTempl = sTempl.Replace("{MemberScope}", sMemberScope)

        End If

        ' Only methods, properties and Declare statements have a type to insert; other kinds get
        ' an empty string.
        If sTempl.IndexOf("{MemberReturnType}") >= 0 Then

            Try

                Select Case celX.Kind

                    Case vsCMElement.vsCMElementFunction
                        Try
                            sReturnType = CType(celX, CodeFunction).Type.AsString
                        Catch
                            sReturnType = ""
                        End Try

                    Case vsCMElement.vsCMElementProperty
                        Try
                            sReturnType = CType(celX, CodeProperty).Type.AsString
                        Catch
                            sReturnType = ""
                        End Try

                    Case vsCMElement.vsCMElementDeclareDecl
                        Try
                            sReturnType = CType(celX, CodeFunction).Type.AsString
                        Catch
                            sReturnType = ""
                        End Try

                    Case Else
                        sReturnType = ""
                End Select

            Catch
                sReturnType = ""
            End Try

            sTempl = sTempl.Replace("{MemberReturnType}", sReturnType)

        End If

        If sTempl.IndexOf("{ComputerName}") >= 0 Then
            Try
                ' A stored computer name is used when CustomComputerName is set and the name is
                ' not empty; otherwise Utils.GetComputerName supplies it.
                If CBool(m_oAppSettings_HKCU.GetSetting("General", "CustomComputerName", 0)) Then
                    sComputerName = m_oAppSettings_HKCU.GetSetting("General", "ComputerName", "")
                End If
                If sComputerName.Length = 0 Then
                    sComputerName = utX.GetComputerName()
                End If
            Catch
                sComputerName = ""
            End Try
            sTempl = sTempl.Replace("{ComputerName}", sComputerName)
        End If

        If sTempl.IndexOf("{UserName}") >= 0 Then
            Try
                ' Same rule as the computer name: a non-empty stored UserName wins only when
                ' CustomUserName is set, else Utils.GetUserName is used.
                If CBool(m_oAppSettings_HKCU.GetSetting("General", "CustomUserName", 0)) Then
                    sUserName = m_oAppSettings_HKCU.GetSetting("General", "UserName", "")
                End If
                If sUserName.Length = 0 Then
                    sUserName = utX.GetUserName()
                End If
            Catch
                sUserName = ""
            End Try
            sTempl = sTempl.Replace("{UserName}", sUserName)
        End If

        If sTempl.IndexOf("{Date}") >= 0 Then

            sCurrentDate = ""
            Try
                ' The DateFormat setting is only tested for being non-empty; when it is,
                ' CParamParser.GetCurrentDate supplies the date, and when it is empty or anything
                ' fails, the Finally falls back to Today converted to a string.
                sCurrentDate = m_oAppSettings_HKCU.GetSetting("StandardParameters", "DateFormat", "")
                If sCurrentDate.Length > 0 Then
                    sCurrentDate = reX.GetCurrentDate()
                End If
            Catch
                sCurrentDate = ""
            Finally
                If sCurrentDate.Length = 0 Then
                    sCurrentDate = CType(Today(), String)
                End If
            End Try
            sTempl = sTempl.Replace("{Date}", sCurrentDate)

        End If 'If sTempl.IndexOf("{Date}") >= 0 Then

        If sTempl.IndexOf("{Time}") >= 0 Then

            Try
                ' Same pattern as the date: a non-empty TimeFormat hands the work to
                ' GetCurrentTime, and an empty result or failure falls back to TimeOfDay converted
                ' to a string.
                sCurrentTime = m_oAppSettings_HKCU.GetSetting("StandardParameters", "TimeFormat", "")
                If sCurrentTime.Length > 0 Then
                    sCurrentTime = reX.GetCurrentTime()
                End If
            Catch
                sCurrentTime = ""
            End Try
            If sCurrentTime.Length = 0 Then
                sCurrentTime = CType(TimeOfDay(), String)
            End If
            sTempl = sTempl.Replace("{Time}", sCurrentTime)

        End If 'If sTempl.IndexOf("{Time}") >= 0 Then

        ' {Prompt} is removed with nothing put in its place.
        If sTempl.IndexOf("{Prompt}") >= 0 Then

            sTempl = sTempl.Replace("{Prompt}", "")

        End If 'If sTempl.IndexOf("{Prompt}") >= 0 Then

        ' Ignore sections are found case-insensitively in a lowercased copy. Example: "Text
        ' <IGNORE>note</Ignore> end" has the opening tag at 5 and the closing tag at 17, so the
        ' result is "Text " joined with the text from 26, " end".
        iIgnoreStart = sTempl.ToLower.IndexOf("<ignore>")
        While iIgnoreStart >= 0

            iIgnoreEnd = sTempl.ToLower.IndexOf("</ignore>", iIgnoreStart + "<ignore>".Length)
            If iIgnoreEnd >= 0 And iIgnoreEnd > iIgnoreStart Then
                sTempl = sTempl.Substring(0, iIgnoreStart) & _
                         sTempl.Substring(iIgnoreEnd + "</ignore>".Length)
            Else
                ' No matching close tag; the remaining tags are stripped below
                Exit While
            End If
            iIgnoreStart = sTempl.ToLower.IndexOf("<ignore")

        End While
        ' Removes lowercase tags that are left over, such as an unmatched opening tag, whose
        ' following text is then kept.
        sTempl = sTempl.Replace("<ignore>", "")
        sTempl = sTempl.Replace("</ignore>", "")

        ' {ParameterName} and {ParameterType} are not touched above, so they are still in place
        ' for ParseParameters to fill once per parameter.
        If sTempl.IndexOf("<param") >= 0 Then
            sTempl = ParseParameters(celX, sTempl)
        End If

        If sTempl.IndexOf("<returns") >= 0 Then
            sTempl = ParseReturnType(celX, sTempl)
        End If

        reX = Nothing

        Return sTempl

    End Function 'ParseTemplate

    ''' <summary>
    ''' Replaces the first param block with one copy per parameter, each filled with the name and
    ''' type and joined by line breaks. Parameters come from the method or Declare, the function at
    ''' an event's start point, the delegate, or the property setter or else getter. When nothing is
    ''' produced, the block and the two characters before it are cut; a template with no param tag
    ''' after its first character only loses the two placeholders.
    ''' </summary>
    Private Shared Function ParseParameters(ByVal celX As CodeElement, ByVal Template As String) As String

        Dim iStartPos, iEndPos As Integer
        Dim sTemplPart As String = ""
        Dim sParamPart As String = ""
        Dim sTempl As String = ""
        Dim sReturn As String = ""
        Dim cpX As CodeParameter
        Dim fcX As CodeFunction
        Dim cdX As CodeDelegate
        Dim cpsX As CodeProperty

        sReturn = ""
        iStartPos = Template.IndexOf("<param")
        If iStartPos > 0 Then
            iEndPos = Template.IndexOf("</param>", iStartPos + "<param".Length)

            ' The block runs from the opening tag through the end of the first closing tag after
            ' it; in the default template that is the whole param line.
            sTemplPart = Template.Substring(iStartPos, iEndPos - iStartPos + "</param>".Length)
            sTempl = ""

            Select Case celX.Kind
                Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementDeclareDecl
                    fcX = CType(celX, CodeFunction)
                    ' Example: for Sub F(a As Integer, b As String) the default pattern gives a
                    ' param line named a and one named b, on separate lines.
                    For Each cpX In fcX.Parameters
                        sParamPart = sTemplPart.Replace("{ParameterName}", cpX.Name)
                        Try
                            sParamPart = sParamPart.Replace("{ParameterType}", cpX.Type.AsString)
                        Catch
                            ' A parameter whose type cannot be read gets the literal text Could
                            ' not determine.
                            sParamPart = sParamPart.Replace("{ParameterType}", "Could not determine")
                        End Try
                        If sParamPart.Length > 0 Then
                            If sTempl.Length > 0 Then
                                sTempl = sTempl & vbCrLf & sParamPart
                            Else
                                sTempl = sTempl & sParamPart
                            End If
                        End If
                    Next cpX
                Case vsCMElement.vsCMElementEventsDeclaration, vsCMElement.vsCMElementEvent
                    Try
                        ' For an event, the function element at the event's start point is used
                        ' only when its name equals the event name ignoring case; otherwise no
                        ' param lines are produced.
                        fcX = CType(celX.StartPoint.CodeElement(vsCMElement.vsCMElementFunction), CodeFunction)
                    Catch
                        fcX = Nothing
                    End Try
                    If fcX IsNot Nothing Then
                        If fcX.Name.ToLower.Equals(celX.Name.ToLower) Then
                            For Each cpX In fcX.Parameters
                                sParamPart = sTemplPart.Replace("{ParameterName}", cpX.Name)
                                Try
                                    sParamPart = sParamPart.Replace("{ParameterType}", cpX.Type.AsString)
                                Catch
                                    sParamPart = sParamPart.Replace("{ParameterType}", "Could not determine")
                                End Try
                                If sParamPart.Length > 0 Then
                                    If sTempl.Length > 0 Then
                                        sTempl = sTempl & vbCrLf & sParamPart
                                    Else
                                        sTempl = sTempl & sParamPart
                                    End If
                                End If
                            Next cpX
                        End If
                    End If
                Case vsCMElement.vsCMElementDelegate
                    cdX = CType(celX, CodeDelegate)
                    For Each cpX In cdX.Parameters
                        sParamPart = sTemplPart.Replace("{ParameterName}", cpX.Name)
                        Try
                            sParamPart = sParamPart.Replace("{ParameterType}", cpX.Type.AsString)
                        Catch
                            sParamPart = sParamPart.Replace("{ParameterType}", "Could not determine")
                        End Try
                        If sParamPart.Length > 0 Then
                            If sTempl.Length > 0 Then
                                sTempl = sTempl & vbCrLf & sParamPart
                            Else
                                sTempl = sTempl & sParamPart
                            End If
                        End If
                    Next cpX
                Case vsCMElement.vsCMElementProperty
                    cpsX = CType(celX, CodeProperty)
                    Try
                        fcX = cpsX.Setter
                    Catch
                        fcX = Nothing
                    End Try
                    If fcX Is Nothing Then
                        Try
                            fcX = cpsX.Getter
                        Catch
                            fcX = Nothing
                        End Try
                    End If
                    If fcX IsNot Nothing Then
                        For Each cpX In fcX.Parameters
                            ' A parameter named value, in any case, is skipped, so only other
                            ' property parameters, such as those of an indexed property, get
                            ' lines.
                            If cpX.Name.ToLower <> "value" Then
                                sParamPart = sTemplPart.Replace("{ParameterName}", cpX.Name)
                                Try
                                    sParamPart = sParamPart.Replace("{ParameterType}", cpX.Type.AsString)
                                Catch
                                    sParamPart = sParamPart.Replace("{ParameterType}", "Could not determine")
                                End Try
                                If sParamPart.Length > 0 Then
                                    If sTempl.Length > 0 Then
                                        sTempl = sTempl & vbCrLf & sParamPart
                                    Else
                                        sTempl = sTempl & sParamPart
                                    End If
                                End If
                            End If
                        Next cpX
                    End If

                Case Else
                    sTempl = ""

            End Select

            sTempl = sTempl.Replace("{ParameterName}", "")
            sTempl = sTempl.Replace("{ParameterType}", "")
            If sTempl.Length > 0 Then
                sReturn = Template.Substring(0, iStartPos) & sTempl & _
                          Template.Substring(iEndPos + "</param>".Length)
            Else
                sReturn = Template
                ' Nothing produced: the block goes along with the two characters before it. With
                ' the default template these are the line break after the summary, so the result
                ' ends at the closing summary tag.
                sReturn = sReturn.Substring(0, iStartPos - 2) & sTempl & _
                          sReturn.Substring(iEndPos + "</param>".Length)
            End If

        Else

            sTempl = Template.Replace("{ParameterName}", "")
            sTempl = sTempl.Replace("{ParameterType}", "")
            sReturn = sTempl

        End If

        Return sReturn

    End Function

    ''' <summary>
    ''' Replaces the first returns block with a copy whose {MemberReturnType} is the element's type,
    ''' or cuts the block and the two characters before it when the element is an operator, a kind
    ''' other than method, Declare or property, a type that cannot be read, or a type whose text
    ''' contains void in any case.
    ''' </summary>
    Private Shared Function ParseReturnType(ByVal celX As CodeElement, ByVal Template As String) As String

        Dim iStartPos, iEndPos As Integer
        Dim sTemplPart As String = ""
        Dim sTempl As String = ""
        Dim sReturn As String = ""
        Dim fcX As CodeFunction
        Dim cpsX As CodeProperty

        sTemplPart = ""
        sTempl = ""
        sReturn = ""
        iStartPos = Template.IndexOf("<returns")
        If iStartPos > 0 Then

            iEndPos = Template.IndexOf("</returns>", iStartPos + "<returns".Length)
            ' The block spans from the opening tag through the end of the first closing tag after
            ' it.
            sTemplPart = Template.Substring(iStartPos, iEndPos - iStartPos + "</returns>".Length)
            sTempl = ""
            sReturn = ""

            Select Case celX.Kind

                Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementDeclareDecl
                    fcX = CType(celX, CodeFunction)
                    ' Operators get a single blank, which the Trim test below treats as no type,
                    ' so their returns block is cut.
                    If fcX.FunctionKind = vsCMFunction.vsCMFunctionOperator Then
                        sReturn = " "
                    Else
                        Try
                            sReturn = fcX.Type.AsString
                        Catch exn As Exception
                            sReturn = " "
                        End Try
                    End If

                Case vsCMElement.vsCMElementProperty
                    cpsX = CType(celX, CodeProperty)
                    Try
                        sReturn = cpsX.Type.AsString
                    Catch exn As Exception
                        sReturn = " "
                    End Try

            End Select

            If sReturn.Trim.Length > 0 Then
                ' Any type text containing void, whatever its case, counts as no return value and
                ' leads to the block being cut.
                If Not sReturn.ToLower.StartsWith("system.void") And Not sReturn.ToLower.Contains("void") Then
                    sTempl = sTemplPart.Replace("{MemberReturnType}", sReturn)
                End If
            End If
            If sTempl.Length > 0 Then
                sReturn = Template.Substring(0, iStartPos) & sTempl & _
                          Template.Substring(iEndPos + "</returns>".Length)
            Else
                sReturn = Template
                sReturn = sReturn.Substring(0, iStartPos - 2) & sTempl & _
                          sReturn.Substring(iEndPos + "</returns>".Length)
            End If

        Else

            sTempl = Template.Replace("{MemberReturnType}", "")
            sReturn = sTempl

        End If

        Return sReturn

    End Function

    ''' <summary>
    ''' Turns a multi-line template into comment lines: each line break is followed by Prefix, the
    ''' marker and a space, and the first line gets the marker and a space but no prefix. Example
    ''' with a four-space prefix and ''': "&lt;summary&gt;", line break, "x" becomes "'''
    ''' &lt;summary&gt;", line break, "    ''' x".
    ''' </summary>
    Private Shared Function PrependTemplate(ByVal Template As String, _
                                            ByVal Prefix As String, _
                                            ByVal XMLComment As String, _
                                            ByVal SkipFirstCommentMarkers As Boolean) As String

        Dim sReturn As String = ""

        ' TrimStart also removes whitespace at the very start of the template, so the first line
        ' begins directly with the marker.
        sReturn = Template.Replace(vbCrLf, vbCrLf & Prefix & XMLComment & " ").TrimStart
        sReturn = XMLComment & " " & sReturn
        ' Used when the user has already typed the first marker characters. "''' <summary>"
        ' becomes "' <summary>", and the typed characters plus this one form the full marker.
        If SkipFirstCommentMarkers = True Then
            sReturn = sReturn.Substring(2)
        End If

        Return sReturn

    End Function

#Region "Properties"

    Public ReadOnly Property FromCommandLine() As Boolean
        Get
            Return m_bFromCommandLine
        End Get
    End Property

#End Region

#Region "Inner classes"

    ''' <summary>
    ''' VB handler: inserts ''' blocks for the element at or below the caret, continues them on
    ''' Enter, expands a typed third quote into the full template, and completes closing tags after
    ''' &lt;/. The closing-tag list in the fields is instance state that each CompleteEndTag call
    ''' resets.
    ''' </summary>
    Private Class XmlCommentsVB

#Region "Private constants"

        Private Const S_XMLCommentStart As String = "'''"

#End Region

#Region "Private safe variables"

        ''' <summary>
        ''' Closing tags met during CompleteEndTag's backward scan, counted and stored from index 1;
        ''' TagHasCloseTag marks one Passed when it pairs it with an opening tag, so each closing
        ''' tag matches at most one opener.
        ''' </summary>
        Private iEndTagsCount As Integer
        Private AEndTags(10) As TagElement

#End Region

        ''' <summary>
        ''' One closing tag as GetTagFromString returned it, plus whether an opening tag has already
        ''' claimed it.
        ''' </summary>
        Private Structure TagElement
            Dim TagName As String
            Dim Passed As Boolean
        End Structure

        ''' <summary>
        ''' Command path: offers to enable VB support when it is off, then picks the element that
        ''' starts on the caret line, or else the first element below. If that element already has a
        ''' ''' block above it, the caret moves to the end of that block; otherwise the template is
        ''' built, given the element line's indent and inserted at the start of that line followed
        ''' by a line break.
        ''' </summary>
        Public Sub InsertXMLCommentsInActiveDocument()

            Dim celX As CodeElement
            Dim epX As EditPoint
            Dim iStartLine, iLine, iLVbForLen As Integer
            Dim suGen As CyvaTor.CSuppGlobal
            Dim utcX As CyvaTor.CUndoContext
            Dim tsX As TextSelection
            Dim sLineIndent As String = ""
            Dim sXMLComment As String = ""
            Dim sResult As String = ""
            Dim bInVbFor As Boolean

            suGen = New CyvaTor.CSuppGlobal
            utcX = New CyvaTor.CUndoContext

            If m_bEnableXMLVB = False Then
                ' Declining leaves support disabled and ends the command without editing.
                If MsgBox("Currently the CodeSMART support for VB.NET XML comments is disabled. Do you want to enable it now?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "CodeSMART") <> MsgBoxResult.Yes Then
                    Exit Sub
                End If
                ' Saving to HKCU and setting the shared flag also turns on keystroke handling,
                ' since IsXMLSpecialKeyEx rereads the same setting.
                m_oAppSettings_HKCU.SaveSetting(S_REG_XML, "EnableTemplatesSupportVB", 1)
                m_bEnableXMLVB = True
            End If

            Dim tdX As TextDocument

            ' Check that the active windows is a code document
            Try
                tdX = CType(m_dteMain.ActiveDocument.Object("TextDocument"), TextDocument)
            Catch
                tdX = Nothing
            End Try
            If tdX Is Nothing Then Exit Sub


            ' Check if we can modify the current document
            If suGen.CanModifySingleDocument(tdX.Parent, -1) = False Then _
                Exit Sub                            ' Document is read only, can't modify

            tsX = tdX.Selection
            epX = tsX.ActivePoint.CreateEditPoint
            iLine = epX.Line

            ' Get the code element that starts on the current line
            celX = suGen.CEFP(tdX.Parent, tsX.ActivePoint, CEFP_MaxDepth.depthFields)
            ' The element CEFP returns is kept only if it starts on the caret line; otherwise the
            ' first element below the caret is used.
            If celX IsNot Nothing AndAlso tsX.ActivePoint.Line <> SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStartPoint(celX).Line Then
                celX = Nothing
            End If

            ' Otherwise get the first code element below
            If celX Is Nothing Then
                celX = suGen.CEFP_FirstBelow(tdX.Parent, bInVbFor, tsX.ActivePoint, CEFP_MaxDepth.depthFields)
            End If

            ' With no element at all, a caret already on a ''' line ends silently; anywhere else
            ' the user gets a message.
            If celX Is Nothing Then

                ' No code element to document
                If IsInXMLComment(epX.GetLines(iLine, iLine + 1)) = False Then
                    MsgBox("You cannot insert XML comments here.", MsgBoxStyle.Exclamation, "CodeSMART")
                    Exit Sub
                End If

            Else

                ' If the element already has an XML comment, move to its end
                iStartLine = GetXMLCommentEndLine(celX)
                ' A positive line number means an existing block was found; 0 means none.
                If iStartLine > 0 Then

                    ' Find out the length of the last line
                    iLVbForLen = epX.GetLines(iStartLine, iStartLine + 1).Length
                    ' Column offsets are 1-based, so length + 1 puts the caret after the last
                    ' character of that line.
                    tsX.MoveToLineAndOffset(iStartLine, iLVbForLen + 1, False)
                    tsX.ActivePoint.TryToShow(vsPaneShowHow.vsPaneShowCentered)

                Else

                    ' Get start point of the code block
                    iStartLine = SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStartPoint(celX).Line

                    ' Get the indentation of the line where the comment will be inserted
                    sLineIndent = GetLineIndentString(epX.GetLines(iStartLine, iStartLine + 1))

                    ' Get the comment template
                    sXMLComment = GetCustomXMLTemplate(celX)
                    ' An empty template, as for kinds with no default, stops here before any edit.
                    If sXMLComment.Trim.Length = 0 Then Exit Sub

                    sXMLComment = ParseTemplate(sXMLComment, celX)

                    sXMLComment = PrependTemplate(sXMLComment, sLineIndent, S_XMLCommentStart, False)

                    ' The comment goes in at column 1 of the element's line; the True passed below
                    ' adds the line break that pushes the element under it.
                    epX.MoveToLineAndOffset(iStartLine, 1)
                    epX.StartOfLine()

                    ' Insert the XML comment
                    InsertXMLComment(epX, sXMLComment, True)

                End If

            End If

        End Sub

        ''' <summary>
        ''' On Enter inside a ''' comment, inserts a line break plus the same indent, marker and the
        ''' whitespace that followed the marker, then returns True so the editor adds no break of
        ''' its own. Returns False, leaving Enter to the editor, when the text left of the caret is
        ''' not a ''' comment, when it is a bare ''' not followed by a ''' line, or when the caret
        ''' is inside a property or method.
        ''' </summary>
        Public Function HandleEnterKey(ByVal tdX As TextDocument) As Boolean

            Dim celX As CodeElement
            Dim epX As EditPoint
            Dim bReturn As Boolean
            Dim iStartLine As Integer
            Dim sLine, sNext, sIndent, sXMLPrefix As String
            Dim suGen As CyvaTor.CSuppGlobal

            sLine = ""
            sNext = ""
            sXMLPrefix = ""
            sIndent = ""
            suGen = New CyvaTor.CSuppGlobal

            bReturn = False

            If tdX Is Nothing Then Exit Function


            ' Retrieve the current line
            epX = tdX.Selection.ActivePoint.CreateEditPoint
            If epX Is Nothing Then Exit Function
            iStartLine = epX.Line
            sLine = epX.GetLines(iStartLine, iStartLine + 1)
            ' Only the text left of the caret counts; LineCharOffset is 1-based, so an offset of 5
            ' keeps four characters.
            sLine = sLine.Substring(0, epX.LineCharOffset - 1)
            If IsInXMLComment(sLine) = False Then Exit Function
            ' A bare marker continues only when the next line, trimmed, also starts with ''';
            ' otherwise Enter on a lone marker is left to the editor.
            If sLine.Trim.Equals(S_XMLCommentStart) Then

                ' Retrieve the next line
                Try
                    sNext = epX.GetLines(iStartLine + 1, iStartLine + 2).Trim
                Catch
                    sNext = ""
                End Try
                If sNext.StartsWith(S_XMLCommentStart) = False Then Exit Function

            End If

            ' Get the enclosing code element
            celX = suGen.CEFP(tdX.Parent, tdX.Selection.ActivePoint, CEFP_MaxDepth.depthMethods)

            ' Enter inside a property or method body goes to the editor even on a ''' line.
            If celX IsNot Nothing Then
                Select Case celX.Kind
                    Case vsCMElement.vsCMElementProperty, vsCMElement.vsCMElementFunction
                        ' Inside a property or method body
                        Exit Function
                End Select
            End If

            sIndent = ""
            ' iStartLine is reused here as the marker's position within the line; 0 means the
            ' marker starts the line and there is no indent.
            iStartLine = sLine.IndexOf(S_XMLCommentStart)
            If iStartLine > 0 Then
                sIndent = sLine.Substring(0, iStartLine)
            End If
            sXMLPrefix = sLine.Substring(iStartLine + S_XMLCommentStart.Length)
            ' Keeps just the whitespace after the marker. Example: for "    '''   text" the rest
            ' after ''' is "   text", length 7, trimmed 4, so the prefix is three spaces and the
            ' new line starts with four spaces, ''' and three spaces.
            If sXMLPrefix.Length > 0 Then sXMLPrefix = sXMLPrefix.Substring(0, sXMLPrefix.Length - sXMLPrefix.TrimStart.Length)
            ' Inserted at the caret, so any text right of the caret moves onto the new comment
            ' line.
            epX.Insert(vbCrLf & sIndent & S_XMLCommentStart & sXMLPrefix)

            bReturn = True

            Return bReturn

        End Function

        ''' <summary>
        ''' Runs when a quote is typed on a line holding only two quotes. It gives up if the line
        ''' above or the first non-blank line below is already ''' , if the caret is inside a
        ''' property or method, or if no new element lies below. Otherwise it inserts the element's
        ''' template starting with a single quote, so the typed quotes plus that one form the
        ''' marker, and returns True so the key itself is not inserted.
        ''' </summary>
        Public Function HandleQuoteKey(ByVal tdX As TextDocument) As Boolean

            Dim celX, celY As CodeElement
            Dim epStart, epX As EditPoint
            Dim bReturn As Boolean
            Dim iLine, iLoop, iStringCommentPos As Integer
            Dim sLine, sLineTemp, sIndent, sXMLPrefix, sXMLComment As String
            Dim sLineIndent, sIndentAndPrefix As String
            Dim suGen As CyvaTor.CSuppGlobal
            Dim tsX As TextSelection
            Dim bInVbFor As Boolean

            sLine = ""
            sLineTemp = ""
            sXMLPrefix = ""
            sIndent = ""
            sXMLComment = ""
            sLineIndent = ""
            sIndentAndPrefix = ""
            suGen = New CyvaTor.CSuppGlobal

            bReturn = False

            Try

                If tdX Is Nothing Then Exit Try

                tsX = tdX.Selection
                epStart = tsX.ActivePoint.CreateEditPoint
                epX = epStart.CreateEditPoint
                iLine = epStart.Line

                ' Retrieve the current line
                sLine = epStart.GetLines(iLine, iLine + 1)
                ' The first two characters of the marker, i.e. the two quotes already typed; the
                ' trimmed line must be exactly that.
                If sLine.Trim.Equals(S_XMLCommentStart.Substring(0, 2)) = False Then Exit Try

                ' If the previous line is an XML comment then exit
                If iLine > 1 Then
                    sLine = epStart.GetLines(iLine - 1, iLine)
                    If IsInXMLComment(sLine) = True Then Exit Try
                End If

                ' Retrieve the next line
                iLoop = iLine + 1
                sLineTemp = sLine
                ' Scans down from the line below, skipping blank lines; the first non-blank line
                ' decides, and running past the document's last line returns False.
                Do

                    Try
                        sLine = epStart.GetLines(iLoop, iLoop + 1).Trim
                    Catch
                    End Try

                    If sLine.Length > 0 Then

                        ' If the next line is an XML comment then exit
                        If IsInXMLComment(sLine) = True Then Exit Try

                        ' Get the enclosing code element
                        celX = suGen.CEFP(tdX.Parent, tdX.Selection.ActivePoint, CEFP_MaxDepth.depthMethods)

                        If celX IsNot Nothing Then
                            Select Case celX.Kind
                                Case vsCMElement.vsCMElementProperty, vsCMElement.vsCMElementFunction
                                    ' Inside a property or method body
                                    Exit Try
                            End Select
                        End If
                        celY = Nothing

                        ' Get the first code element below
                        celY = suGen.CEFP_FirstBelow(tdX.Parent, bInVbFor, tdX.Selection.ActivePoint, CEFP_MaxDepth.depthFields)
                        If celY Is Nothing Then Exit Try
                        If celY Is celX Then Exit Try
                        ' An element below the caret that is a method is also refused when
                        ' CEFP_FirstBelow set bInVbFor.
                        If celY.Kind = vsCMElement.vsCMElementFunction And bInVbFor = True Then Exit Try

                        sIndentAndPrefix = ""
                        iStringCommentPos = sLineTemp.IndexOf(S_XMLCommentStart)
                        If iStringCommentPos > 0 Then sIndentAndPrefix = sLineTemp.Substring(0, iStringCommentPos)

                        ' Get the comment template
                        sXMLComment = GetCustomXMLTemplate(celY)
                        If sXMLComment.Trim.Length = 0 Then Exit Try

                        sXMLComment = ParseTemplate(sXMLComment, celY)

                        sXMLComment = PrependTemplate(sXMLComment, sIndentAndPrefix, S_XMLCommentStart, True)

                        ' epStart returns to epX, the caret copy taken on entry, and the comment
                        ' is inserted there without an extra line break.
                        epStart.MoveToPoint(epX)
                        InsertXMLComment(epStart, sXMLComment, False)

                        bReturn = True

                        Exit Try
                    End If

                    iLoop += 1
                    If iLoop > tdX.EndPoint.Line Then Exit Try

                Loop

            Catch
            End Try

            Return bReturn

        End Function

        ''' <summary>
        ''' In a ''' line, types the / itself and returns True. If that formed "&lt;/" and the first
        ''' non-comment line below holds a new element outside any method or property, it passes the
        ''' comment block above plus the current line up to the caret to CompleteEndTag and inserts
        ''' the returned tag name and &gt; after the caret. Outside ''' lines it returns False and
        ''' the editor types the key.
        ''' </summary>
        Public Function HandleSlashKey(ByVal tdX As TextDocument) As Boolean

            Dim celX, celY As CodeElement
            Dim epX As EditPoint
            Dim bReturn As Boolean
            Dim iStartLine, iCharOffset As Integer
            Dim iLoop As Integer
            Dim sLine, sTag, sSearch, sFirst As String
            Dim suGen As CyvaTor.CSuppGlobal
            Dim tsX As TextSelection

            sLine = ""
            sTag = ""
            sSearch = ""
            sFirst = ""
            suGen = New CyvaTor.CSuppGlobal

            bReturn = False

            If tdX Is Nothing Then Exit Function

            tsX = tdX.Selection
            iStartLine = tsX.ActivePoint.Line
            iCharOffset = tsX.ActivePoint.AbsoluteCharOffset
            epX = tsX.ActivePoint.CreateEditPoint
            If epX Is Nothing Then Exit Function

            ' Retrieve the current line
            sLine = epX.GetLines(iStartLine, iStartLine + 1)
            If IsInXMLComment(sLine) Then
                ' Because the handler types the / itself, True is returned for every ''' line,
                ' whether or not a tag gets completed.
                tsX.Text = "/"
                bReturn = True
                epX.MoveToPoint(tsX.ActivePoint)

                ' GetText(-2) reads the two characters before the caret: the character in front
                ' and the / just typed.
                sTag = epX.GetText(-2)
                If sTag.Equals("</") Then

                    iLoop = iStartLine + 1
                    epX.StartOfLine()
                    ' sFirst is the current line from its start to the caret, so the block built
                    ' below ends exactly at the typed "</".
                    sFirst = epX.GetText(tsX.TopPoint)

                    Do
                        Try
                            sLine = epX.GetLines(iLoop, iLoop + 1)
                            sLine = Trim(Replace(sLine, vbTab, ""))
                        Catch
                            sLine = ""
                        End Try
                        ' Blank lines are skipped; the first non-blank line that is not a ''' line
                        ' decides whether a tag is completed.
                        If sLine.Length > 0 Then

                            ' If the next line is not XML comment then build the end comment and exit
                            If IsInXMLComment(sLine) = False Then

                                ' Get the enclosing code element
                                celX = suGen.CEFP(tdX.Parent, tdX.Selection.ActivePoint, CEFP_MaxDepth.depthMethods)

                                If celX IsNot Nothing Then
                                    Select Case celX.Kind
                                        Case vsCMElement.vsCMElementProperty, vsCMElement.vsCMElementFunction
                                            ' Inside a property or method body
                                            Return bReturn
                                    End Select
                                End If

                                ' Get the first code element below
                                celY = suGen.CEFP_FirstBelow(tdX.Parent, False, tdX.Selection.ActivePoint, CEFP_MaxDepth.depthFields)
                                ' No element below, or the same element that encloses the caret,
                                ' means the block documents nothing, so no tag is completed.
                                If celY Is Nothing Then Exit Do
                                If celY Is celX Then Exit Do

                                ' Get the whole XML block above, around the position of the cursor
                                Dim sBlockAbove As String = ""
                                Dim sTagToBeClosed As String = ""
                                sBlockAbove = GetPartialXMLBlockAbove(epX, iStartLine) & sFirst

                                ' Complete the begin tag or close embedded tags
                                sTagToBeClosed = CompleteEndTag(Mid(sBlockAbove, 1, sBlockAbove.Length - 2))
                                If sTagToBeClosed.Length > 0 Then

                                    Dim epForSelection As EditPoint = tsX.TopPoint.CreateEditPoint()
                                    Dim ep2 As EditPoint = tsX.TopPoint.CreateEditPoint()
                                    ep2.Insert(sTagToBeClosed & ">")
                                    ' The selection is moved back to the point captured before the
                                    ' insertion.
                                    tsX.MoveToPoint(epForSelection, False)

                                End If

                                Exit Do
                            End If
                        End If

                        iLoop += 1
                    Loop While iLoop <= tdX.EndPoint.Line

                End If
            End If

            Return bReturn

        End Function

        ''' <summary>
        ''' Companion for &gt;: in a ''' line it types the &gt; and returns True; if the first
        ''' non-comment line below holds a new element outside any method or property,
        ''' GenerateEndTag reads the tag just opened from the block above and its closing tag is
        ''' inserted after the caret, with the selection moved back to the point captured before
        ''' inserting.
        ''' </summary>
        Public Function HandleTagCloseKey(ByVal tdX As TextDocument) As Boolean

            Dim celX, celY As CodeElement
            Dim epX As EditPoint
            Dim bReturn As Boolean
            Dim iStartLine, iCharOffset As Integer
            Dim iLoop As Integer
            Dim sLine, sTag, sSearch, sFirst As String
            Dim suGen As CyvaTor.CSuppGlobal
            Dim tsX As TextSelection

            sLine = ""
            sTag = ""
            sSearch = ""
            sFirst = ""
            suGen = New CyvaTor.CSuppGlobal

            bReturn = False

            If tdX Is Nothing Then Exit Function

            tsX = tdX.Selection
            iStartLine = tsX.ActivePoint.Line
            iCharOffset = tsX.ActivePoint.AbsoluteCharOffset
            epX = tsX.ActivePoint.CreateEditPoint
            If epX Is Nothing Then Exit Function

            ' Retrieve the current line
            sLine = epX.GetLines(iStartLine, iStartLine + 1)
            If IsInXMLComment(sLine) Then
                tsX.Text = ">"
                bReturn = True
                iLoop = iStartLine + 1
                epX.StartOfLine()
                ' Captured after the > is typed, so the block passed to GenerateEndTag ends with
                ' that >.
                sFirst = epX.GetText(tsX.TopPoint)

                ' Look at next lines to find out the end of the multiline comment
                Do

                    Try
                        sLine = epX.GetLines(iLoop, iLoop + 1)
                        sLine = Trim(Replace(sLine, vbTab, ""))
                    Catch
                        sLine = ""
                    End Try
                    If sLine.Length > 0 Then

                        ' If the next line is not XML comment then build the end comment and exit
                        If IsInXMLComment(sLine) = False Then

                            ' Get the enclosing code element
                            celX = suGen.CEFP(tdX.Parent, tdX.Selection.ActivePoint, CEFP_MaxDepth.depthMethods)

                            If celX IsNot Nothing Then
                                Select Case celX.Kind
                                    Case vsCMElement.vsCMElementProperty, vsCMElement.vsCMElementFunction
                                        ' Inside a property or method body
                                        Return bReturn
                                End Select
                            End If

                            ' Get the first code element below
                            celY = suGen.CEFP_FirstBelow(tdX.Parent, False, tdX.Selection.ActivePoint, CEFP_MaxDepth.depthFields)
                            If celY Is Nothing Then Exit Do
                            If celY Is celX Then Exit Do

                            ' Get the whole XML block above, around the position of the cursor
                            Dim sBlockAbove As String = ""
                            Dim sTagToBeClosed As String = ""
                            sBlockAbove = GetPartialXMLBlockAbove(epX, iStartLine) & sFirst

                            ' Complete the begin tag or close embedded tags
                            sTagToBeClosed = GenerateEndTag(sBlockAbove)
                            If sTagToBeClosed.Length > 0 Then
                                Dim epForSelection As EditPoint = tsX.TopPoint.CreateEditPoint()
                                Dim ep2 As EditPoint = tsX.TopPoint.CreateEditPoint()
                                ep2.Insert("</" & sTagToBeClosed & ">")
                                tsX.MoveToPoint(epForSelection, False)
                                Exit Do
                            End If

                        End If
                    End If

                    iLoop += 1
                Loop While iLoop <= tdX.EndPoint.Line

            End If

            Return bReturn

        End Function

        ''' <summary>
        ''' Scans tags backwards from the end of the text to find the innermost opening tag that is
        ''' still open. Closing tags are recorded as met; an opening tag that pairs with an unused
        ''' recorded closing tag is skipped, and the first one that does not pair is returned as a
        ''' bare name. Example: "&lt;para&gt;&lt;c&gt;x&lt;/c&gt;" records "&lt;/c&gt;", pairs
        ''' "&lt;c&gt;" with it and returns "para"; with no open tag the result is empty.
        ''' </summary>
        Private Function CompleteEndTag(ByVal XMLText As String) As String

            Dim sTagFound As String = ""
            Dim iStartPos, iEndPosPrev As Integer

            ' Reset the list of tags
            AEndTags = Nothing
            iEndTagsCount = 0

            ' InStrRev is 1-based and returns 0 when no < remains, which ends the loop.
            iStartPos = InStrRev(XMLText, "<")

            ' Starting from the end of the comment block, parse XML tags...
            While iStartPos > 0

                ' Check if we found an XML tag
                sTagFound = GetTagFromString(Mid(XMLText, iStartPos + 1))
                If IsEndTag(sTagFound) = False Then

                    ' It is a begin tag, check if it has been closed
                    If TagHasCloseTag(sTagFound) = True Then

                        ' Yes, it has a close tag, move to the previous tag
                        sTagFound = ""
                        iEndPosPrev = iStartPos - 1
                        ' Stops once the next search would have to start before the first
                        ' character.
                        If iEndPosPrev <= 0 Then
                            iStartPos = 0
                        Else
                            iStartPos = InStrRev(XMLText, "<", iEndPosPrev)
                        End If

                    Else

                        ' Found an open tag with no close tag. Consider it as the
                        ' tag at the near of which we should complete the comment block
                        iStartPos = 0
                        ' "<summary>" becomes "summary"; a tag of two characters or fewer gives
                        ' "".
                        If sTagFound.Length > 2 Then
                            ' Return the tag name, without the "<" and ">"
                            sTagFound = Mid(sTagFound, 2, sTagFound.Length - 2)
                        Else
                            sTagFound = ""
                        End If

                    End If

                Else

                    ' Found a close tag
                    iEndTagsCount += 1
                    ' ReDim Preserve grows the array by one slot per closing tag; slot 0 is not
                    ' used.
                    ReDim Preserve AEndTags(iEndTagsCount)
                    AEndTags(iEndTagsCount).TagName = sTagFound
                    AEndTags(iEndTagsCount).Passed = False

                    ' Move to the previous tag
                    iEndPosPrev = iStartPos - 1
                    iStartPos = InStrRev(XMLText, "<", iEndPosPrev)

                End If

            End While

            Return sTagFound

        End Function

        ''' <summary>
        ''' Takes the last pair of &lt; and &gt; in the text and returns the name of the tag between
        ''' them when it is a plain opening tag ending at that &gt;. Example: "''' &lt;example&gt;"
        ''' gives "example". A closing tag, a &gt; before the last &lt;, or an extra &gt; inside the
        ''' pair gives an empty string.
        ''' </summary>
        Private Function GenerateEndTag(ByVal XMLText As String) As String

            Dim sTagFound As String = ""
            Dim iEndPos, iStartPos, iLinesCount As Integer
            Dim sChar, sClosedTagText As String
            Dim bInTag As Boolean
            Dim bStartChar As Boolean

            sChar = ""
            sClosedTagText = ""
            iEndPos = InStrRev(XMLText, ">")
            iStartPos = InStrRev(XMLText, "<")
            If iStartPos < iEndPos Then

                sClosedTagText = Mid(XMLText, iStartPos + 1, iEndPos - iStartPos)
                ' iLinesCount is the length of the text after <, including the final >; the loop
                ' stops before reading that last character.
                iLinesCount = sClosedTagText.Length
                sTagFound = ""
                iEndPos = 1
                bStartChar = True

                Do While bStartChar = True
                    sChar = Mid(sClosedTagText, iEndPos, 1)

                    ' The first character can be a alpha character only
                    If bInTag = False Then

                        ' Standard close tag (/>)
                        If sChar.Equals("/") Then
                            bStartChar = False
                            sTagFound = ""
                            GoTo GET_READY_NEXT

                            ' Not in a tag; if a > is found then there is no open tag. Just exit.
                        ElseIf sChar.Equals(">") Then
                            bStartChar = False
                            ' A > before the final character means the last < did not open a
                            ' simple tag, so nothing is closed.
                            If iEndPos < iLinesCount Then sTagFound = ""
                            GoTo GET_READY_NEXT

                            ' Skip leading blanks
                        ElseIf sChar.Equals(" ") Then
                            GoTo GET_READY_NEXT
                        End If

                        ' First true character: it has to be a real begin tag.
                        ' Append all the other characters verbatim, until a non-char character is found
                        bInTag = True
                        sTagFound &= sChar

                    Else

                        ' Look for the close char >
                        If sChar.Equals(">") Then

                            ' End of the tag; we are here because a begin tag has been found in the
                            ' matched comment block. Since a >, and no />, has been found, then
                            ' a completing close tag is needed.
                            bStartChar = False
                            If iEndPos < iLinesCount Then sTagFound = ""
                            GoTo GET_READY_NEXT

                            ' If we have the the closure of the tag (blank or return char) then
                            ' some attributes or properties follow the tag name; this is admitted.
                        ElseIf sChar.Equals(" ") Or sChar.Equals(vbCr) Then
                            bStartChar = False
                            GoTo GET_READY_NEXT
                        End If

                        ' Found a true character; just append it to the tag.
                        sTagFound &= sChar

                    End If

GET_READY_NEXT:
                    iEndPos += 1
                    ' The loop continues only while bStartChar is set and the next index is still
                    ' before the final >.
                    If bStartChar = True Then bStartChar = iEndPos < iLinesCount
                Loop

            End If

            GenerateEndTag = sTagFound

        End Function

        Private Function GetPartialXMLBlockAbove(ByVal epX As EditPoint, ByVal iEndLine As Integer) As String

            Dim sLine As String = ""
            Dim iStartline As Integer
            Dim bFound As Boolean

            If iEndLine = 1 Then Return ""
            iStartline = iEndLine - 1
            bFound = True

            Do While iStartline > 1

                Try
                    sLine = epX.GetLines(iStartline, iStartline + 1)
                Catch
                    sLine = ""
                End Try
                If IsInXMLComment(sLine) = False Then
                    Exit Do
                End If

                iStartline -= 1

            Loop

            If iStartline = iEndLine - 1 Then
                Return ""
            Else
                Return epX.GetLines(iStartline, iEndLine) & vbCrLf
            End If

        End Function

        ''' <summary>
        ''' Given the text right after a &lt;, rebuilds the tag as "&lt;name&gt;": leading blanks
        ''' are kept, the name runs up to the first &gt; or blank, and a &gt; is added when the name
        ''' ends at a blank or carriage return. Examples: "/c&gt;x" gives "&lt;/c&gt;", and a param
        ''' tag with a name attribute gives "&lt;param&gt;".
        ''' </summary>
        Private Function GetTagFromString(ByVal sLine As String) As String

            Dim sReturn As String = ""
            Dim sChar As String = ""
            Dim bInTag As Boolean
            Dim iEndPos As Integer
            Dim bStartChar As Boolean

            ' Initialize
            sReturn = "<"
            iEndPos = 1
            bStartChar = True
            Do While bStartChar = True
                sChar = Mid(sLine, iEndPos, 1)

                If bInTag = False Then

                    ' Not in a tag; if a > is found then there is no open tag. Just exit.
                    If sChar.Equals(">") Then
                        bStartChar = False

                        ' The first character that is not a blank starts the tag name
                    ElseIf Not sChar.Equals(" ") Then
                        bInTag = True
                    End If

                    sReturn &= sChar

                Else

                    ' Look for the close char >
                    If sChar.Equals(">") Or sChar.Equals(" ") Then

                        ' End of the tag
                        bStartChar = False
                        sReturn &= Trim(sChar)

                    ElseIf sChar.Equals(vbCr) Then

                        ' If we have a return char then the tag is either invalid or it has attributes; skip this.
                        bStartChar = False

                    Else

                        ' Found a true character; just append it to the tag.
                        sReturn &= Trim(sChar)

                    End If

                End If

                iEndPos += 1
            Loop


            ' Add the missing ">", if requested
            If Left(sReturn, 1).Equals("<") And Right(sReturn, 1).Equals(">") = False Then sReturn &= ">"

            Return sReturn

        End Function

        Private Function GetXMLCommentEndLine(ByVal celX As CodeElement) As Integer

            Dim epTmp As EditPoint
            Dim iStartLine, iEndLine As Integer
            Dim iResultEndLine As Integer
            Dim sLine As String
            Dim bInEndOfCommentSearch As Boolean
            Dim bLoop As Boolean

            sLine = ""

            ' Nothing returned from an Integer function becomes 0, the same no-block result.
            If celX Is Nothing Then Return Nothing

            Try
                epTmp = SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStartPoint(celX).CreateEditPoint
            Catch
                epTmp = Nothing
            End Try

            If epTmp Is Nothing Then Exit Function

            iResultEndLine = 0
            iEndLine = 0
            iStartLine = epTmp.Line
            bInEndOfCommentSearch = False
            bLoop = iStartLine > 1
            While bLoop

                If iStartLine = 1 Then Exit While

                iStartLine -= 1
                sLine = epTmp.GetLines(iStartLine, iStartLine + 1).Trim
                If IsInXMLComment(sLine) = True Then
                    If bInEndOfCommentSearch = False Then
                        bInEndOfCommentSearch = True
                        iResultEndLine = iStartLine
                        iEndLine = iStartLine
                    Else
                        iResultEndLine -= 1
                    End If
                ElseIf IsInComment(sLine) = True Or sLine.Length = 0 Then
                    If bInEndOfCommentSearch = True Then bLoop = False
                Else
                    bLoop = False
                End If

            End While

            If iResultEndLine > 0 And iEndLine > 0 And iEndLine >= iResultEndLine Then
                Return iEndLine
            Else
                Return 0
            End If

        End Function

        ''' <summary>
        ''' Spaces are removed first, so "&lt; /para&gt;" also counts as a closing tag.
        ''' </summary>
        Private Function IsEndTag(ByVal Tag As String) As Boolean

            Dim sSpaceStrippedTag As String = ""
            sSpaceStrippedTag = Replace(Tag, " ", "")
            Return Left(sSpaceStrippedTag, 2).Equals("</")

        End Function

        ''' <summary>
        ''' A line starting with a quote after whitespace, ''' lines included, or with REM and a
        ''' space in uppercase.
        ''' </summary>
        Private Function IsInComment(ByVal Line As String) As Boolean

            Return Line.TrimStart.StartsWith("'") Or Line.TrimStart.StartsWith("REM ")

        End Function

        ''' <summary>
        ''' Leading whitespace is ignored; a Nothing line makes TrimStart throw, which is caught and
        ''' reported as False.
        ''' </summary>
        Private Function IsInXMLComment(ByVal Line As String) As Boolean

            Dim bReturn As Boolean = False

            Try
                bReturn = Line.TrimStart.StartsWith(S_XMLCommentStart)
            Catch
            End Try

            Return bReturn

        End Function

        ''' <summary>
        ''' Compares the opening tag without its &lt; and with spaces removed, lowercased, against
        ''' each unused recorded closing tag: "&lt;Para&gt;" becomes "para&gt;" and matches
        ''' "&lt;/para&gt;" or "&lt;/ Para&gt;". The first match is marked Passed, so a second
        ''' opener of the same name needs another closing tag.
        ''' </summary>
        Private Function TagHasCloseTag(ByVal Tag As String) As Boolean

            Dim sSpaceStrippedTag, sSpaceStrippedBeginTag As String
            Dim iCount As Integer

            sSpaceStrippedTag = ""
            sSpaceStrippedBeginTag = ""

            ' Assume failure
            TagHasCloseTag = False

            ' Loop...
            For iCount = 1 To iEndTagsCount
                If AEndTags(iCount).Passed = False Then
                    sSpaceStrippedTag = LCase(Replace(Mid(Tag, 2), " ", ""))
                    sSpaceStrippedBeginTag = LCase(Replace(AEndTags(iCount).TagName, " ", ""))
                    If ("</" & sSpaceStrippedTag) = sSpaceStrippedBeginTag Then
                        AEndTags(iCount).Passed = True
                        Return True
                    End If
                End If
            Next

            Return False

        End Function

    End Class

    ''' <summary>
    ''' C# handler with the same insertion flow as the VB one but /// markers; its keystroke support
    ''' covers a typed third /, which expands // into the element's template.
    ''' </summary>
    Private Class XMLCommentsCSharp

#Region "Private constants"

        Private Const S_XMLCommentStart As String = "///"

#End Region

        ''' <summary>
        ''' Command path for C#: the element documented is the one CEFP_FirstBelow returns for the
        ''' caret. An existing /// block above it only moves the caret to its end; otherwise the
        ''' template is built, indented like the element's line and inserted at the start of that
        ''' line followed by a line break.
        ''' </summary>
        Public Sub InsertXMLCommentsInActiveDocument()

            Dim celX, celY As CodeElement
            Dim epX As EditPoint
            Dim iStartLine, iLine, iLVbForLen As Integer
            Dim suGen As CyvaTor.CSuppGlobal
            Dim utcX As CyvaTor.CUndoContext
            Dim tsX As TextSelection
            Dim sLineIndent As String = ""
            Dim sXMLComment As String = ""
            Dim sResult As String = ""
            Dim bInVbFor As Boolean

            suGen = New CyvaTor.CSuppGlobal
            utcX = New CyvaTor.CUndoContext

            If m_bEnableXMLCSharp = False Then
                If MsgBox("Currently the CodeSMART support for C# .NET XML comments is disabled. Do you want to enable it now?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "CodeSMART") <> MsgBoxResult.Yes Then
                    Exit Sub
                End If
                ' Saving to HKCU and setting the shared flag also turns on the / keystroke
                ' handling, since IsXMLSpecialKeyEx rereads the same setting.
                m_oAppSettings_HKCU.SaveSetting(S_REG_XML, "EnableTemplatesSupportCSharp", 1)
                m_bEnableXMLCSharp = True
            End If

            Dim tdX As TextDocument

            ' Check that the active windows is a code document
            Try
                tdX = CType(m_dteMain.ActiveDocument.Object("TextDocument"), TextDocument)
            Catch
                tdX = Nothing
            End Try
            If tdX Is Nothing Then Exit Sub


            ' Check if we can modify the current document
            If suGen.CanModifySingleDocument(tdX.Parent, -1) = False Then _
                Exit Sub                            ' Document is read only, can't modify

            tsX = tdX.Selection
            epX = tsX.ActivePoint.CreateEditPoint
            iLine = epX.Line

            ' Get the enclosing code element
            celX = suGen.CEFP(tdX.Parent, tsX.ActivePoint, CEFP_MaxDepth.depthFields)
            ' _GetStartPoint is used here so that elements CSEnumMember_IsIt accepts are located
            ' by their navigate point.
            If celX IsNot Nothing AndAlso tsX.ActivePoint.Line <> _GetStartPoint(celX).Line Then
                celX = Nothing
            End If

            ' Get the first code element below
            celY = suGen.CEFP_FirstBelow(tdX.Parent, bInVbFor, tsX.ActivePoint, CEFP_MaxDepth.depthFields)
            ' With no element below, a caret already on a /// line ends silently; anywhere else
            ' the user gets a message.
            If celY Is Nothing Then

                ' No code element to document
                If IsInXMLComment(epX.GetLines(iLine, iLine + 1)) = False Then
                    MsgBox("You cannot insert XML comments here.", MsgBoxStyle.Exclamation, "CodeSMART")
                    Exit Sub
                End If

            Else

                ' If the element already has an XML comment, move to its end
                iStartLine = GetXMLCommentEndLine(celY)
                If iStartLine > 0 Then

                    ' Find out the length of the last line
                    iLVbForLen = epX.GetLines(iStartLine, iStartLine + 1).Length
                    ' Column offsets are 1-based, so length + 1 puts the caret after the last
                    ' character; the command then ends without inserting.
                    tsX.MoveToLineAndOffset(iStartLine, iLVbForLen + 1, False)
                    tsX.ActivePoint.TryToShow(vsPaneShowHow.vsPaneShowCentered)
                    Exit Sub
                End If

                ' Get start point of the code block
                iStartLine = _GetStartPoint(celY).Line

                ' Get the indentation of the line where the comment will be inserted
                sLineIndent = GetLineIndentString(epX.GetLines(iStartLine, iStartLine + 1))

                ' Get the comment template
                sXMLComment = GetCustomXMLTemplate(celY)
                If sXMLComment.Trim.Length = 0 Then Exit Sub

                sXMLComment = ParseTemplate(sXMLComment, celY)

                sXMLComment = PrependTemplate(sXMLComment, sLineIndent, S_XMLCommentStart, False)

                epX.MoveToLineAndOffset(iStartLine, 1)
                epX.StartOfLine()

                ' Insert the XML comment
                InsertXMLComment(epX, sXMLComment, True)

                Exit Sub
            End If

        End Sub

        ''' <summary>
        ''' Runs when / is typed on a line holding only //. It gives up if the line above or the
        ''' first non-blank line below is already ///, if the caret is inside a property or method,
        ''' or if no new element lies below. Otherwise it inserts the element's template starting
        ''' with a single /, which completes the marker after the typed //, and returns True so the
        ''' key itself is not inserted.
        ''' </summary>
        Public Function HandleSlashKey(ByVal tdX As TextDocument) As Boolean

            Dim celX, celY As CodeElement
            Dim epStart, epX As EditPoint
            Dim bReturn As Boolean
            Dim iLine, iLoop, iStringCommentPos As Integer
            Dim sLine, sLineTemp, sIndentAndPrefix, sXMLComment As String
            Dim suGen As CyvaTor.CSuppGlobal
            Dim tsX As TextSelection
            Dim bInVbFor As Boolean

            sLine = ""
            sLineTemp = ""
            sIndentAndPrefix = ""
            sXMLComment = ""
            suGen = New CyvaTor.CSuppGlobal

            bReturn = False

            If tdX Is Nothing Then Exit Function

            tsX = tdX.Selection
            epStart = tsX.ActivePoint.CreateEditPoint
            epX = epStart.CreateEditPoint
            iLine = epStart.Line

            ' Retrieve the current line
            sLine = epStart.GetLines(iLine, iLine + 1)
            ' The first two characters of the marker, the // already typed; the trimmed line must
            ' be exactly that.
            If sLine.Trim.Equals(S_XMLCommentStart.Substring(0, 2)) = False Then Exit Function

            ' If the previous line is an XML comment then exit
            If iLine > 1 Then
                sLine = epStart.GetLines(iLine - 1, iLine)
                If IsInXMLComment(sLine) = True Then Exit Function
            End If

            ' Retrieve the next line
            iLoop = iLine + 1
            sLineTemp = sLine
            Do

                Try
                    sLine = epStart.GetLines(iLoop, iLoop + 1).Trim
                Catch
                    sLine = ""
                End Try
                ' Blank lines are skipped; the first non-blank line decides, and another /// line
                ' leaves the key to the editor.
                If sLine.Length > 0 Then

                    ' If the next line is an XML comment then exit
                    If IsInXMLComment(sLine) = True Then Exit Do

                    ' Get the enclosing code element
                    celX = suGen.CEFP(tdX.Parent, tdX.Selection.ActivePoint, CEFP_MaxDepth.depthMethods)

                    If celX IsNot Nothing Then
                        Select Case celX.Kind
                            Case vsCMElement.vsCMElementProperty, vsCMElement.vsCMElementFunction
                                ' Inside a property or method body
                                Exit Function
                        End Select
                    End If

                    ' Get the first code element below
                    celY = suGen.CEFP_FirstBelow(tdX.Parent, bInVbFor, tdX.Selection.ActivePoint, CEFP_MaxDepth.depthFields)
                    If celY Is Nothing Then Exit Do
                    If celY Is celX Then Exit Do
                    ' An element below that is a method is also refused when CEFP_FirstBelow set
                    ' bInVbFor.
                    If celY.Kind = vsCMElement.vsCMElementFunction And bInVbFor = True Then Exit Do

                    sIndentAndPrefix = ""
                    iStringCommentPos = sLineTemp.IndexOf(S_XMLCommentStart)
                    If iStringCommentPos > 0 Then sIndentAndPrefix = sLineTemp.Substring(0, iStringCommentPos)

                    ' Get the comment template
                    sXMLComment = GetCustomXMLTemplate(celY)
                    If sXMLComment.Trim.Length = 0 Then Exit Do

                    sXMLComment = ParseTemplate(sXMLComment, celY)

                    sXMLComment = PrependTemplate(sXMLComment, sIndentAndPrefix, S_XMLCommentStart, True)

                    ' epStart returns to epX, the caret copy taken on entry, and the comment is
                    ' inserted there without an extra line break.
                    epStart.MoveToPoint(epX)
                    InsertXMLComment(epStart, sXMLComment, False)

                    bReturn = True

                    Exit Do
                End If

                iLoop += 1
            Loop While iLoop <= tdX.EndPoint.Line

            Return bReturn

        End Function

        Private Function GetXMLCommentEndLine(ByVal celX As CodeElement) As Integer

            Dim epTmp As EditPoint
            Dim iStartLine, iEndLine As Integer
            Dim iResultEndLine As Integer
            Dim sLine As String
            Dim bInEndOfCommentSearch As Boolean
            Dim bLoop As Boolean

            sLine = ""

            If celX Is Nothing Then Return Nothing

            Try
                epTmp = SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStartPoint(celX).CreateEditPoint
            Catch
                epTmp = Nothing
            End Try
            If epTmp Is Nothing Then Exit Function

            iResultEndLine = 0
            iEndLine = 0
            iStartLine = epTmp.Line
            bInEndOfCommentSearch = False
            bLoop = iStartLine > 1
            While bLoop

                If iStartLine = 1 Then Exit While

                iStartLine -= 1
                sLine = epTmp.GetLines(iStartLine, iStartLine + 1).Trim
                If IsInXMLComment(sLine) = True Then
                    If bInEndOfCommentSearch = False Then
                        bInEndOfCommentSearch = True
                        iResultEndLine = iStartLine
                        iEndLine = iStartLine
                    Else
                        iResultEndLine -= 1
                    End If
                ElseIf IsInComment(sLine) = True Or sLine.Length = 0 Then
                    If bInEndOfCommentSearch = True Then bLoop = False
                Else
                    bLoop = False
                End If

            End While

            If iResultEndLine > 0 And iEndLine > 0 And iEndLine >= iResultEndLine Then
                Return iEndLine
            Else
                Return 0
            End If

        End Function

        Private Function IsInComment(ByVal Line As String) As Boolean

            Return Line.TrimStart.StartsWith("//") Or Line.TrimStart.StartsWith("/* ")

        End Function

        Private Function IsInXMLComment(ByVal Line As String) As Boolean

            Dim bReturn As Boolean = False

            Try
                bReturn = Line.TrimStart.StartsWith(S_XMLCommentStart)
            Catch
                bReturn = False
            End Try

            Return bReturn

        End Function

        ''' <summary>
        ''' For elements CSEnumMember_IsIt accepts, the start comes from the element's own navigate
        ''' part; all others go through Utils.GetStartPoint. Either way a new edit point is
        ''' returned.
        ''' </summary>
        Private Function _GetStartPoint(ByVal ceX As CodeElement) As EditPoint

            Dim epReturn As EditPoint = Nothing

            If SyvoRix.CodeSMART2008_2K5.Globals.Utils.CSEnumMember_IsIt(ceX) Then
                epReturn = ceX.GetStartPoint(vsCMPart.vsCMPartNavigate).CreateEditPoint()
            Else
                epReturn = SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStartPoint(ceX).CreateEditPoint()
            End If

            Return epReturn

        End Function

    End Class

#End Region

End Class
