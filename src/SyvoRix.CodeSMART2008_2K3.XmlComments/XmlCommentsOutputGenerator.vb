' Builds an XML documentation file for a Visual Basic project by reading the ''' comment blocks
' above each code element through the EnvDTE code model. GenerateXMLComments checks the project
' kind and settings, resolves the output path, and opens the shared m_XMLWriter. It then walks the
' code model with AnalyzeCodeElement, which uses GetXMLComment, the name builders and IsXMLValid
' to write one member entry per documented element. The written file is parsed again to confirm it
' is well formed, and then copied into the active build output folder. Progress and errors go
' through OutputWindowPaneWrapper, either to an Output window pane or, in command-line mode, to
' the console.
Option Strict Off
Option Explicit On

Imports System
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Xml
Imports EnvDTE
Imports System.Windows.Forms

''' <summary>
''' Holds a single XmlTextWriter in m_XMLWriter, so AnalyzeCodeElement must only run while
''' GenerateXMLComments has that writer open.
''' </summary>
Friend Class XmlCommentsOutputGenerator

    Private dteMain As DTE
    Private addinMain As AddIn
    ''' <summary>
    ''' Per-user settings object, read once in the constructor for the DocumentEventHandlers flag.
    ''' </summary>
    Private oAppSettings_HKCU As SolvaRen.CAppSettings
    ''' <summary>
    ''' Machine-wide settings object; GenerateXMLComments reads only its LastApiError value.
    ''' </summary>
    Private oAppSettings_HKLM As SolvaRen.CAppSettings
    Private oDbServer As SyvoRix.CodeSMART2008_2K3.Globals.DbServer

    ''' <summary>
    ''' Passed to OutputWindowPaneWrapper, which uses it to choose between console output and the
    ''' Output window pane.
    ''' </summary>
    Private m_bFromCommandLine As Boolean
    ''' <summary>
    ''' When True, every documented event also gets a synthetic "T:" entry named after the event
    ''' plus "EventHandler", and the event's own name comes from its matching function signature
    ''' instead of its full name.
    ''' </summary>
    Private m_bDocumentEventHandlers As Boolean

    ''' <summary>
    ''' Settings section under which the DocumentEventHandlers value is stored.
    ''' </summary>
    Private Const S_REG_KEY As String = "XML Comments"

    Private oOutputWindowPane As OutputWindowPaneWrapper

    '-- Constants
    Private Const S_XMLCommentStart As String = "'''"
    ''' <summary>
    ''' Text of the XML comment written into the output in place of a member whose block fails
    ''' IsXMLValid.
    ''' </summary>
    Private Const S_XMLBad As String = "Badly formed XML comment ignored for member"
    ''' <summary>
    ''' Fixed summary written as the body of the synthetic EventHandler type entry produced in
    ''' AnalyzeCodeElement.
    ''' </summary>
    Private Const S_XML_EVENTDELEGATE As String = _
            "            <summary>" & vbCrLf & _
            "                Represents the method that will handle the event." & vbCrLf & _
            "            </summary>"

    '-- Tags
    Private PRIMARY_TAGS As String() = New String() {"<remarks", "</remarks>", "<summary", "</summary>", "<example", "<example>", "<exception", "</exception>", "<param", "</param>", "<permission", "</permission>", "<returns", "</returns>", "<seealso", "</seealso>", "<include", "</include>"}
    ''' <summary>
    ''' Read in pairs in the same way as PRIMARY_TAGS by VerifySupportTags, so it must also keep an
    ''' even length.
    ''' </summary>
    Private SUPPORT_TAGS As String() = New String() {"<c", "</c>", "<code", "</code>", "<list", "<list>", "<listheader", "</listheader>", "<item", "</item>", "<term", "</term>", "<description", "</description>", "<para", "</para>", "<paramref", "</paramref>", "<see", "</see>", "<value", "</value>"}

    ''' <summary>
    ''' Created, filled and closed inside one call to the public GenerateXMLComments, and used by
    ''' AnalyzeCodeElement during that call.
    ''' </summary>
    Private m_XMLWriter As System.Xml.XmlTextWriter = Nothing

    Public Sub New( _
        ByVal DteObject As DTE, _
        ByVal AddinObject As AddIn, _
        ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, _
        ByVal AppSettingsObject_HKLM As SolvaRen.CAppSettings, _
        ByVal DbServerObject As SyvoRix.CodeSMART2008_2K3.Globals.DbServer, _
        ByVal bFromCommandLine As Boolean)

        Me.dteMain = DteObject
        Me.addinMain = AddinObject
        Me.oAppSettings_HKCU = AppSettingsObject_HKCU
        Me.oAppSettings_HKLM = AppSettingsObject_HKLM
        Me.oDbServer = DbServerObject

        Me.m_bFromCommandLine = bFromCommandLine

        ' A missing setting falls back to 0, so event-handler entries are off unless the value has
        ' been saved as non-zero.
        Me.m_bDocumentEventHandlers = CBool(CType(Me.oAppSettings_HKCU, SolvaRen._CAppSettings).GetSetting(S_REG_KEY, "DocumentEventHandlers", 0))

        Me.oOutputWindowPane = New OutputWindowPaneWrapper(dteMain, bFromCommandLine)

    End Sub

    ''' <summary>
    ''' Entry point for one project. Force lets the file be built even when the project's
    ''' XMLCommentsActionBuild flag is False. FromBuild suppresses bringing the Output window
    ''' forward. Every failure is reported to the output pane and ends the call, except errors
    ''' raised while walking the code model, which are rethrown after the writer is closed.
    ''' </summary>
    Public Sub GenerateXMLComments( _
        ByVal prjX As Project, _
        Optional ByVal Force As Boolean = False, _
        Optional ByVal FromBuild As Boolean = False)

        If prjX Is Nothing Then Return

        Dim prjXName As String

        ' Projects of this kind are left without any output message.
        If prjX.Kind = "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}" Then Return
        '-- Solution folders: process the projects they contain
        If prjX.Kind.Equals("{7D353B21-6E36-11D2-B35A-0000F81F0C06}") Then
            ' Solution folders hold no code; the ProjectItems overload finds the projects nested
            ' inside them and sends each one back through this method.
            GenerateXMLComments(prjX.ProjectItems, Force, FromBuild)
            Return
        End If

        Dim prjXFullName As String = ""
        Try
            prjXFullName = prjX.FullName
        Catch ex As System.Exception
            prjXFullName = ""
        End Try
        ' An empty or unreadable FullName lets processing go on, while a known file that is not
        ' .vbproj or .vbdproj ends it; the test is case-insensitive through LCase.
        If Not prjXFullName Is Nothing AndAlso _
               prjXFullName.Length > 0 AndAlso _
               Not (LCase(prjX.FullName).EndsWith(".vbproj") Or _
                    LCase(prjX.FullName).EndsWith(".vbdproj")) Then Return

        '-- Refresh the Output window in case the pane has been closed
        If Not FromBuild Then
            ' Making the window visible and activating the pane again means the messages that
            ' follow are shown even if the user closed the window earlier.
            oOutputWindowPane.wndOutput_Visible = True
            oOutputWindowPane.wndOutput_Activate()
            oOutputWindowPane.Activate()
        End If

        '-- Verify whether XMLCommentsOutputFile is set or not
        Dim XMLCommentsOutputFile As String = ""

        prjXName = ""
        Try
            prjXName = prjX.Name
        Catch ex As System.Exception
        End Try
        oOutputWindowPane.OutputString("Building XML comments file for VB project " & prjXName & " (by CodeSMART)... ")

        ' A zero LastApiError ends the run after the expiry message, before any settings are read
        ' or any file is written.
        If CType(oAppSettings_HKLM, SolvaRen._CAppSettings).LastApiError = 0 Then
            oOutputWindowPane.OutputString(Environment.NewLine & "This evaluation copy of CodeSMART has expired.")
            Return
        End If

        Dim prjGlobals As EnvDTE.Globals
        ' For this project kind the settings are stored as project Globals variables; every other
        ' kind reads them from the "XMLComments" project extender.
        If prjX.Kind.ToUpper.Equals("{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}") Then
            Try
                prjGlobals = prjX.Globals
                With prjGlobals
                    ' A missing XMLCommentsActionBuild variable is reported as incomplete
                    ' installation, which is different from the variable being present but False.
                    If .VariableExists("XMLCommentsActionBuild") Then
                        If (CBool(.VariableValue("XMLCommentsActionBuild")) Or Force) Then
                            XMLCommentsOutputFile = ""
                            Try
                                XMLCommentsOutputFile = CStr(.VariableValue("XMLCommentsOutputFile")).Trim
                            Catch ex As System.Exception
                                XMLCommentsOutputFile = ""
                            End Try
                        Else
                            oOutputWindowPane.OutputString("skipped. XMLCommentsActionBuild is set to False." & Environment.NewLine)
                            Return
                        End If
                    Else
                        oOutputWindowPane.OutputString("failed. CodeSMART XML comments support not properly installed." & Environment.NewLine)
                        Return
                    End If
                End With
            Catch ex As System.Exception
                '-- Intentionally do nothing
            End Try
        Else
            Dim dispXMLComments As Object
            Dim iXMLComments As SyvoRix.CodeSMART2008_2K3.XmlExtender.IVBProjXMLExtender
            Try
                dispXMLComments = prjX.Extender("XMLComments")
                iXMLComments = CType(dispXMLComments, SyvoRix.CodeSMART2008_2K3.XmlExtender.IVBProjXMLExtender)
            Catch ex As System.Exception
                iXMLComments = Nothing
            End Try
            ' A missing extender or a failed cast both leave iXMLComments as Nothing and end the
            ' run here.
            If iXMLComments Is Nothing Then
                oOutputWindowPane.OutputString("failed. CodeSMART XML comments support not properly installed." & Environment.NewLine)
                Return
            End If
            If (iXMLComments.XMLCommentsActionBuild Or Force) = False Then
                oOutputWindowPane.OutputString("skipped. XMLCommentsActionBuild is set to False." & Environment.NewLine)
                Return
            End If
            XMLCommentsOutputFile = ""
            Try
                XMLCommentsOutputFile = iXMLComments.XMLCommentsOutputFile.Trim
            Catch ex As System.Exception
                XMLCommentsOutputFile = ""
            End Try
        End If
        ' From this point on, XMLCommentsOutputFile holds only the trimmed setting and has not yet
        ' been resolved to a path.
        If XMLCommentsOutputFile.Length = 0 Then
            oOutputWindowPane.OutputString("failed. XMLCommentsOutputFile is not set." & Environment.NewLine)
            Return
        End If
        Dim lPos As Integer = 1
        Dim XMLCommentsOutputPath As String = ""
        Dim XMLCommentsOutputPathRel As String = ""
        Dim XMLCommentsOutputFileName As String = ""
        ' A setting that contains a backslash is split at its last backslash into a folder part,
        ' which keeps the trailing backslash, and a file name. For example, "docs\App" gives the
        ' folder "docs\" and the file "App.xml".
        If XMLCommentsOutputFile.IndexOf("\") > -1 Then
            lPos = InStrRev(XMLCommentsOutputFile, "\")
            XMLCommentsOutputPathRel = Mid(XMLCommentsOutputFile, 1, lPos)
            ' A single leading backslash is removed so "\docs\" is treated as relative to the
            ' project folder, while a UNC prefix "\\" is kept.
            If (Not Left(XMLCommentsOutputPathRel, 2).Equals("\\")) And Left(XMLCommentsOutputPathRel, 1).Equals("\") Then XMLCommentsOutputPathRel = Mid(XMLCommentsOutputPathRel, 2)
            If Not Right(XMLCommentsOutputPathRel, 1).Equals("\") And XMLCommentsOutputPathRel.Length > 0 Then XMLCommentsOutputPathRel = XMLCommentsOutputPathRel & "\"
            XMLCommentsOutputFile = Mid(XMLCommentsOutputFile, lPos + 1)
            ' A setting that ends in a backslash leaves no file name and is rejected.
            If XMLCommentsOutputFile.Length = 0 Then
                oOutputWindowPane.OutputString("failed. XMLCommentsOutputFile must be set to a valid file name." & Environment.NewLine)
                Return
            End If
            ' The check is case-sensitive, so any name that does not end in lowercase ".xml" gets
            ' ".xml" added.
            If Not XMLCommentsOutputFile.EndsWith(".xml") Then XMLCommentsOutputFile = XMLCommentsOutputFile & ".xml"
            If Not PathHasValidChars(XMLCommentsOutputPathRel) Then
                oOutputWindowPane.OutputString("failed. XMLCommentsOutputFile must be set to a valid file name." & Environment.NewLine)
                Return
            End If
            ' A relative folder is joined to the project file's folder. With project
            ' "C:\Src\App\App.vbproj" and folder "docs\", the result is "C:\Src\App\docs\". A
            ' rooted folder such as "D:\Out\" is used as it is.
            If (Not System.IO.Path.IsPathRooted(XMLCommentsOutputPathRel) Or XMLCommentsOutputPathRel.Length = 0) Then
                XMLCommentsOutputPath = prjX.FileName
                lPos = InStrRev(XMLCommentsOutputPath, "\")
                XMLCommentsOutputPath = Mid(XMLCommentsOutputPath, 1, lPos)
                If Not XMLCommentsOutputPath.Equals(Right(XMLCommentsOutputPath, 1), "\") Then XMLCommentsOutputPath = XMLCommentsOutputPath & "\"
                XMLCommentsOutputPath = XMLCommentsOutputPath & XMLCommentsOutputPathRel
            Else
                XMLCommentsOutputPath = XMLCommentsOutputPathRel
            End If
        Else
            ' With no backslash in the setting, the file goes next to the project file. For
            ' "C:\Src\App\App.vbproj" and "App", the result is "C:\Src\App\App.xml".
            If Not XMLCommentsOutputFile.EndsWith(".xml") Then XMLCommentsOutputFile = XMLCommentsOutputFile & ".xml"
            XMLCommentsOutputPath = prjX.FileName
            lPos = InStrRev(XMLCommentsOutputPath, "\")
            ' Taking lPos - 1 drops the trailing backslash, and the next line adds it back, so the
            ' folder always ends in "\".
            XMLCommentsOutputPath = Mid(XMLCommentsOutputPath, 1, lPos - 1)
            If Not XMLCommentsOutputPath.Equals(Right(XMLCommentsOutputPath, 1), "\") Then XMLCommentsOutputPath = XMLCommentsOutputPath & "\"
        End If
        ' The bare file name is kept so CopyGeneratedFileToBuildFolder can place a copy with the
        ' same name in the output folder.
        XMLCommentsOutputFileName = XMLCommentsOutputFile
        XMLCommentsOutputFile = XMLCommentsOutputPath & XMLCommentsOutputFile

        ' Each exception type that CreateDirectory can throw is turned into its own failure
        ' message, and the method returns before any writer is created.
        If Not System.IO.Directory.Exists(XMLCommentsOutputPath) Then
            Try
                System.IO.Directory.CreateDirectory(XMLCommentsOutputPath)
            Catch ex As System.IO.IOException
                oOutputWindowPane.OutputString("failed. An I/O error occurred  (" & ex.Message & ")." & Environment.NewLine)
                Return
            Catch ex As System.Security.SecurityException
                oOutputWindowPane.OutputString("failed. Unable to create the directory '" & XMLCommentsOutputPath & "' (" & ex.Message & ")." & Environment.NewLine)
                Return
            Catch ex As ArgumentException
                oOutputWindowPane.OutputString("failed. XMLCommentsOutputFile is incorrectly set  (" & ex.Message & ")." & Environment.NewLine)
                Return
            Catch ex As ArgumentNullException
                oOutputWindowPane.OutputString("failed. XMLCommentsOutputFile is not set." & Environment.NewLine)
                Return
            Catch ex As PathTooLongException
                oOutputWindowPane.OutputString("failed. Too long XML comments output file path '" & XMLCommentsOutputPath & "' (" & ex.Message & ")." & Environment.NewLine)
                Return
            Catch ex As DirectoryNotFoundException
                oOutputWindowPane.OutputString("failed. Unable to create the file '" & XMLCommentsOutputPath & "'." & Environment.NewLine)
                Return
            Catch ex As NotSupportedException
                oOutputWindowPane.OutputString("failed. Unable to create the directory '" & XMLCommentsOutputPath & "'" & Environment.NewLine)
                Return
            End Try
        End If
        ' A Nothing encoding makes XmlTextWriter write UTF-8; an existing file at this path is
        ' overwritten.
        m_XMLWriter = New System.Xml.XmlTextWriter(XMLCommentsOutputFile, Nothing)
        m_XMLWriter.Formatting = Formatting.Indented
        m_XMLWriter.WriteStartDocument()

        ' The timestamp is written into the file, so the output changes on every run even when the
        ' source does not.
        m_XMLWriter.WriteComment("Generated by SyvoRix CodeSMART 2009 for VS.NET on " & CStr(Now()))

        m_XMLWriter.WriteStartElement("doc")
        m_XMLWriter.WriteStartElement("assembly")
        ' The assembly name is taken from the project's AssemblyName property, which is the name
        ' documentation tools use to match this file to its assembly.
        m_XMLWriter.WriteElementString("name", CType(prjX.Properties.Item("AssemblyName").Value, String))
        m_XMLWriter.WriteEndElement()

        m_XMLWriter.WriteStartElement("members")
        m_XMLWriter.WriteComment("The members collection")

        Dim cmX As CodeModel, celX As CodeElement
        ' Top-level code elements are walked in code-model order, and each documented element is
        ' written as soon as it is reached. If the walk fails, the writer is closed so the file is
        ' released, and the exception is passed on to the caller, leaving a partly written file.
        Try
            cmX = prjX.CodeModel
            For Each celX In cmX.CodeElements
                AnalyzeCodeElement(celX)
            Next
        Catch
            m_XMLWriter.Close()
            Throw
        End Try

        ' Closes "members"; WriteEndDocument then closes "doc" and any other element still open.
        m_XMLWriter.WriteEndElement()
        m_XMLWriter.WriteEndDocument()

        m_XMLWriter.Flush()
        m_XMLWriter.Close()

        ' Member bodies go in through WriteRaw, which the writer does not check, so the finished
        ' file is parsed again here to confirm that it is well-formed XML before success is
        ' reported.
        Dim xdoc As System.Xml.XmlDocument = New System.Xml.XmlDocument
        xdoc.PreserveWhitespace = True
        Try
            xdoc.Load(XMLCommentsOutputFile)

            oOutputWindowPane.OutputString("succeeded." & Environment.NewLine & _
                                           "The '" & XMLCommentsOutputFile & "' file was generated." & Environment.NewLine)

            ' The copy runs only after the reparse succeeds, so a file that fails to parse is
            ' never copied into the build folder.
            If CopyGeneratedFileToBuildFolder(prjX, XMLCommentsOutputFile, XMLCommentsOutputFileName) Then
            End If

        Catch ex As System.Xml.XmlException
            oOutputWindowPane.OutputString("failed. Unable to generate the XML comments file." & Environment.NewLine)
        Finally
            xdoc = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Walks a ProjectItems tree, such as a solution folder's contents, and runs the public
    ''' overload on each subproject it finds. Force and FromBuild are not carried down, so nested
    ''' projects always follow their own XMLCommentsActionBuild flag. An exception from one
    ''' subproject is swallowed so the rest are still processed.
    ''' </summary>
    Private Sub GenerateXMLComments( _
        ByVal piXs As EnvDTE.ProjectItems, _
        Optional ByVal Force As Boolean = False, _
        Optional ByVal FromBuild As Boolean = False)

        If piXs Is Nothing Then Return
        ' ProjectItems is indexed from 1; an item that cannot be fetched is skipped.
        For lX As Integer = 1 To piXs.Count
            Dim piX As EnvDTE.ProjectItem
            Try
                piX = piXs.Item(lX)
            Catch ex As System.Exception
                piX = Nothing
            End Try
            If Not piX Is Nothing Then
                If piX.Kind = "{EA6618E8-6E24-4528-94BE-6889FE16485C}" Then
                    Try
                        GenerateXMLComments( _
                            piX.SubProject, _
                            False, _
                            False)
                    Catch ex As System.Exception
                    End Try
                Else
                    ' The walk goes into an item's children only when the item reports this same
                    ' collection as its owner.
                    If piX.Collection Is piXs Then
                        Dim piNX As EnvDTE.ProjectItems
                        piNX = Nothing
                        piNX = piX.ProjectItems
                        If Not piNX Is Nothing Then
                            If piNX.Count > 0 Then
                                GenerateXMLComments( _
                                    piNX, _
                                    False, _
                                    False)
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies the generated file into the project's active configuration OutputPath, taken relative
    ''' to the project folder. For example, with "bin" the copy goes to "C:\Src\App\bin\App.xml".
    ''' Any error during the copy is swallowed.
    ''' </summary>
    Private Function CopyGeneratedFileToBuildFolder( _
        ByVal prjX As Project, _
        ByVal SourceFile As String, _
        ByVal DestinationFileName As String) As Boolean

        Dim bRet As Boolean

        Dim OutputPath As String = ""
        Try
            OutputPath = CType(prjX.ConfigurationManager.ActiveConfiguration.Properties.Item("OutputPath").Value, String)
            ' Adds the trailing backslash that the file name needs to be joined on.
            If Not OutputPath.EndsWith("\") Then OutputPath = OutputPath & "\"
            OutputPath = prjX.FullName.Substring(0, prjX.FullName.LastIndexOf("\") + 1) & OutputPath & DestinationFileName

            ' The case-insensitive comparison skips the copy when the output path already is the
            ' generated file, since copying a file onto itself would fail. An existing copy is
            ' overwritten.
            If Not OutputPath.ToUpper.Equals(SourceFile.ToUpper) Then System.IO.File.Copy(SourceFile, OutputPath, True)

        Catch ex As System.Exception
        Finally

            CopyGeneratedFileToBuildFolder = Not bRet

        End Try
    End Function

    ''' <summary>
    ''' Recursive, depth-first walk of the code model. Each documented element is written before its
    ''' members, so entries appear in source-model order. Namespaces only pass the walk down and
    ''' never get an entry of their own.
    ''' </summary>
    Private Sub AnalyzeCodeElement(ByVal celX As CodeElement)
        Dim sXMLComment As String = ""
        Dim cnsX As CodeNamespace
        Dim celChildX As CodeElement

        '-- to handle the strange occurence of NULL CodeElements (how can that happen?)...
        If celX Is Nothing Then
        Else
            Select Case celX.Kind
                Case vsCMElement.vsCMElementNamespace
                    cnsX = CType(celX, CodeNamespace)
                    For Each celChildX In cnsX.Members
                        AnalyzeCodeElement(celChildX)
                    Next

                ' Each of these kinds may receive a member entry; which of them then walk into
                ' their members is decided by the Select after the entry is written.
                Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementVariable, _
                vsCMElement.vsCMElementProperty, vsCMElement.vsCMElementInterface, vsCMElement.vsCMElementDelegate, _
                vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementStruct, vsCMElement.vsCMElementEventsDeclaration, _
                vsCMElement.vsCMElementEvent, vsCMElement.vsCMElementModule

                    Dim sType As String, sName As String, sEvent As String

                    sType = ""
                    sName = ""
                    sEvent = ""

                    Select Case celX.Kind
                        Case vsCMElement.vsCMElementFunction
                            Dim cmX As CodeFunction
                            cmX = CType(celX, CodeFunction)
                            ' Constructors are renamed to the "#ctor" form used in documentation
                            ' IDs. For example, "NS.C.New" becomes "NS.C.#ctor", and
                            ' "NS.C.New(System.Int32)" becomes "NS.C.#ctor(System.Int32)".
                            sName = GetFunctionName(cmX)
                            If cmX.FunctionKind = vsCMFunction.vsCMFunctionConstructor Then
                                If sName.EndsWith(".New") Then
                                    ' Removing the last three characters ("New") keeps the dot,
                                    ' which leaves "NS.C." before "#ctor" is added.
                                    sName = sName.Substring(0, sName.Length - 3) & "#ctor"
                                ElseIf sName.IndexOf(".New(") > -1 Then
                                    sName = sName.Replace(".New(", ".#ctor(")
                                Else
                                    sName = sName.Replace(".New", ".#ctor")
                                End If
                            End If
                        Case vsCMElement.vsCMElementEvent, vsCMElement.vsCMElementEventsDeclaration
                            Dim cfX As CodeFunction
                            Try
                                ' Looks for a function at the event's start point whose name
                                ' matches the event's name, ignoring case. When one is found, its
                                ' parameter signature becomes the event's name.
                                cfX = CType(celX.StartPoint.CodeElement(vsCMElement.vsCMElementFunction), CodeFunction)
                            Catch ex As System.Exception
                                cfX = Nothing
                            End Try
                            If Not cfX Is Nothing AndAlso cfX.Name.ToLower.Equals(celX.Name.ToLower) Then
                                sName = GetFunctionName(cfX)
                            End If
                            sEvent = celX.FullName
                            ' With event-handler documentation off, the event is named by its full
                            ' name only, whatever function lookup was done above.
                            If m_bDocumentEventHandlers = False Then sName = sEvent
                        Case vsCMElement.vsCMElementProperty
                            Dim cmX As CodeProperty
                            cmX = CType(celX, CodeProperty)
                            sName = GetPropertyName(cmX)
                        Case Else
                            sName = celX.FullName
                    End Select
                    sXMLComment = GetXMLComment(celX)

                    If sXMLComment.Length > 0 Then
                        sType = GetTypePrefix(celX)
                        ' Replaces each "'''" with three spaces, so the block becomes raw XML that
                        ' keeps its original indentation.
                        sXMLComment = Replace(sXMLComment, S_XMLCommentStart, Replace(S_XMLCommentStart, "'", " "))
                        ' A block that fails the check becomes an XML comment naming the member,
                        ' instead of being written raw and breaking the file.
                        If IsXMLValid(sXMLComment) Then
                            m_XMLWriter.WriteStartElement("member")
                            ' The name attribute follows the documentation ID form prefix:name,
                            ' for example "M:NS.C.Run(System.String)".
                            m_XMLWriter.WriteAttributeString("name", sType & ":" & sName)
                            m_XMLWriter.WriteRaw(vbCrLf & sXMLComment & vbCrLf)
                            m_XMLWriter.WriteEndElement()
                            ' The extra entry is written only when the event's own comment was
                            ' valid. It gets the fixed summary and a "T:" name built from the
                            ' event's full name, such as "T:NS.C.ChangedEventHandler".
                            If (sType.Equals("E") And m_bDocumentEventHandlers) Then
                                sXMLComment = S_XML_EVENTDELEGATE
                                sType = "T"
                                m_XMLWriter.WriteStartElement("member")
                                m_XMLWriter.WriteAttributeString("name", sType & ":" & sEvent & "EventHandler")
                                m_XMLWriter.WriteRaw(vbCrLf & sXMLComment & vbCrLf)
                                m_XMLWriter.WriteEndElement()
                            End If
                        Else
                            m_XMLWriter.WriteComment(S_XMLBad & " """ & sType & ":" & sName & """")
                        End If
                    End If

                    ' Only these container kinds are walked further; functions, properties,
                    ' variables and events end the recursion.
                    Select Case celX.Kind
                        Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule
                            Dim cc As CodeClass = CType(celX, CodeClass)
                            For Each celChildX In cc.Members
                                AnalyzeCodeElement(celChildX)
                            Next
                        Case vsCMElement.vsCMElementEnum
                            Dim cce As CodeEnum = CType(celX, CodeEnum)
                            For Each celChildX In cce.Members
                                AnalyzeCodeElement(celChildX)
                            Next
                        Case vsCMElement.vsCMElementStruct
                            Dim cst As CodeStruct = CType(celX, CodeStruct)
                            For Each celChildX In cst.Members
                                AnalyzeCodeElement(celChildX)
                            Next
                        Case vsCMElement.vsCMElementDelegate
                            Dim cd As CodeDelegate = CType(celX, CodeDelegate)
                            For Each celChildX In cd.Members
                                AnalyzeCodeElement(celChildX)
                            Next
                        Case vsCMElement.vsCMElementInterface
                            Dim ci As CodeInterface = CType(celX, CodeInterface)
                            For Each celChildX In ci.Members
                                AnalyzeCodeElement(celChildX)
                            Next

                    End Select
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Returns the block of consecutive ''' lines directly above an element, with the line breaks
    ''' as GetLines returns them and the markers still in place. Returns "" when there is no such
    ''' block or the element's position cannot be read.
    ''' </summary>
    Public Function GetXMLComment(ByVal celX As CodeElement) As String
        Dim sXMLComment As String
        Dim epX As EditPoint

        Dim sLine As String
        Dim lFromLine As Integer, lToLine As Integer, lPrevToLine As Integer
        Dim bInXMLComment As Boolean
        Dim bContinueSearchingForXMLComment As Boolean

        sXMLComment = ""
        If Not celX Is Nothing Then

            Dim bFound As Boolean
            bFound = False

            ' For a variable, the edit point moves up one line from the header and is placed at
            ' the column where the variable's name appears on that line. If that move throws, the
            ' edit point becomes Nothing and "" is returned.
            If celX.Kind = vsCMElement.vsCMElementVariable Then
                epX = celX.GetStartPoint(vsCMPart.vsCMPartHeader).CreateEditPoint
                epX.LineUp(1)
                sLine = epX.GetLines(epX.Line, epX.Line + 1)
                lToLine = InStr(1, sLine, celX.Name)
                sLine = ""
                Try
                    epX.MoveToLineAndOffset(epX.Line, lToLine)
                    epX = epX.CreateEditPoint
                Catch ex As System.Exception
                    epX = Nothing
                End Try
                bFound = True
            End If

            If Not bFound Then
                Try
                    epX = celX.StartPoint.CreateEditPoint
                Catch ex As System.Exception
                    epX = Nothing
                End Try
            End If

            If Not epX Is Nothing Then
                lFromLine = 0
                lToLine = 0

                lPrevToLine = epX.Line
                bInXMLComment = False
                bContinueSearchingForXMLComment = lPrevToLine > 1

                While bContinueSearchingForXMLComment
                    If lPrevToLine = 1 Then Exit While
                    lPrevToLine = lPrevToLine - 1
                    ' GetLines takes an exclusive end line, so passing lPrevToLine + 1 reads a
                    ' single line.
                    sLine = epX.GetLines(lPrevToLine, lPrevToLine + 1).Trim
                    ' The ''' test comes first because a ''' line would also pass IsInComment.
                    If IsInXMLComment(sLine) Then
                        If bInXMLComment = False Then
                            bInXMLComment = True
                            lFromLine = lPrevToLine
                            lToLine = lPrevToLine
                        Else
                            lFromLine = lFromLine - 1
                        End If
                    ElseIf IsInComment(sLine) Or sLine.Length = 0 Then
                        If bInXMLComment Then bContinueSearchingForXMLComment = False
                    Else
                        bContinueSearchingForXMLComment = False
                    End If
                End While

                If lFromLine > 0 And lToLine > 0 And lToLine >= lFromLine Then
                    ' The end line lToLine + 1 is exclusive, so every line from lFromLine through
                    ' lToLine is included.
                    sXMLComment = epX.GetLines(lFromLine, lToLine + 1)
                Else
                    sXMLComment = ""
                End If
            End If
        End If

        GetXMLComment = sXMLComment
    End Function

    ''' <summary>
    ''' Runs the two quick tag-pair checks first and returns False on the first one that fails; only
    ''' a block that passes both is parsed.
    ''' </summary>
    Private Function IsXMLValid(ByVal XMLCommentBlock As String) As Boolean
        Dim xmlM As XmlDocument

        IsXMLValid = True

        If VerifyPrimaryTags(XMLCommentBlock) = False Then
            IsXMLValid = False
            Exit Function
        End If

        If VerifySupportTags(XMLCommentBlock) = False Then
            IsXMLValid = False
            Exit Function
        End If

        xmlM = New XmlDocument
        xmlM.CreateDocumentFragment()

        Try
            ' The block usually holds several top-level elements, such as <summary> followed by
            ' <remarks>. Wrapping it in one root element lets LoadXml parse it as a single
            ' document; any parse error marks the block invalid.
            xmlM.LoadXml("<textXMLValidCodeSMART>" & XMLCommentBlock & "</textXMLValidCodeSMART>")
        Catch ex As System.Xml.XmlException
            IsXMLValid = False
        Finally
            xmlM.RemoveAll()
            xmlM = Nothing
        End Try
    End Function

    Private Function VerifyPrimaryTags(ByVal XMLCommentBlock As String) As Boolean
        Dim xmlBadlyFormed As Boolean
        Dim iX As Integer

        xmlBadlyFormed = False

        ' Entries are read in pairs, an opening prefix at iX and its partner at iX + 1, so the
        ' array must keep an even length. A pair is flagged only when both "<tag>" and "<tag "
        ' disagree with whether the partner is present. For example, "</summary>" with no opening
        ' form fails here, while "<summary>" with no closing tag passes and is left to the LoadXml
        ' check.
        For iX = 0 To PRIMARY_TAGS.Length - 1 Step 2
            xmlBadlyFormed = _
                (((XMLCommentBlock.IndexOf(PRIMARY_TAGS(iX) & ">") > -1) Xor _
                  (XMLCommentBlock.IndexOf(PRIMARY_TAGS(iX + 1)) > -1)) And _
                ((XMLCommentBlock.IndexOf(PRIMARY_TAGS(iX) & " ") > -1) Xor _
                  (XMLCommentBlock.IndexOf(PRIMARY_TAGS(iX + 1)) > -1)))
            If xmlBadlyFormed Then Exit For
        Next

        VerifyPrimaryTags = Not xmlBadlyFormed
    End Function

    ''' <summary>
    ''' Applies the same pair test described in VerifyPrimaryTags to SUPPORT_TAGS and stops at the
    ''' first pair that fails.
    ''' </summary>
    Private Function VerifySupportTags(ByVal XMLCommentBlock As String) As Boolean
        Dim xmlBadlyFormed As Boolean
        Dim iX As Integer

        xmlBadlyFormed = False

        For iX = 0 To SUPPORT_TAGS.Length - 1 Step 2
            xmlBadlyFormed = _
                (((XMLCommentBlock.IndexOf(SUPPORT_TAGS(iX) & ">") > -1) Xor _
                  (XMLCommentBlock.IndexOf(SUPPORT_TAGS(iX + 1)) > -1)) And _
                ((XMLCommentBlock.IndexOf(SUPPORT_TAGS(iX) & " ") > -1) Xor _
                  (XMLCommentBlock.IndexOf(SUPPORT_TAGS(iX + 1)) > -1)))
            If xmlBadlyFormed Then Exit For
        Next

        VerifySupportTags = Not xmlBadlyFormed
    End Function

    ''' <summary>
    ''' Builds the full name, with a parenthesised parameter list only when the function has
    ''' parameters. Without parameters it returns "NS.C.Run"; with them, for example,
    ''' "NS.C.Run(System.String)". An exception leaves "".
    ''' </summary>
    Private Function GetFunctionName(ByVal cfX As CodeFunction) As String
        GetFunctionName = ""
        If Not cfX Is Nothing Then
            Dim sParamPrototypes As String
            sParamPrototypes = ""
            Try
                If cfX.Parameters.Count = 0 Then
                    GetFunctionName = cfX.FullName.Trim
                Else
                    GetFunctionName = cfX.FullName.Trim & "(" & GetFunctionParameterPrototypes(cfX) & ")"
                End If
            Catch ex As System.Exception
                '-- Just ignore this case
            End Try
        End If
    End Function

    ''' <summary>
    ''' Joins parameters with commas and no spaces. Each entry is the type's full name, then any
    ''' array suffix, then "@" for ByRef. For example, (ByVal a As Integer, ByRef b() As String)
    ''' gives "System.Int32,System.String[]@". A parameter that throws is left out.
    ''' </summary>
    Private Function GetFunctionParameterPrototypes(ByVal cfX As CodeFunction) As String
        Dim celX As CodeParameter
        Dim lX As Integer
        Dim totalParams As Integer
        Dim sRet As String
        sRet = ""
        If Not cfX Is Nothing Then
            totalParams = cfX.Parameters.Count
            If totalParams > 0 Then
                For lX = 1 To totalParams
                    Try
                        celX = CType(cfX.Parameters.Item(lX), CodeParameter)
                        sRet = sRet & CStr(IIf(sRet.Length > 0, ",", "")) & celX.Type.AsFullName & GetParameterPrototype(celX.Type) & CStr(IIf(IsParameterByRef(celX), "@", "")) ' parameter
                    Catch ex As System.Exception
                        ' just ignore
                    End Try
                Next
            End If
        End If
        GetFunctionParameterPrototypes = sRet
    End Function

    ''' <summary>
    ''' Reads the parameter list from the getter and falls back to the setter when the getter cannot
    ''' be read. When neither can be read, the result is "".
    ''' </summary>
    Private Function GetPropertyName(ByVal cpX As CodeProperty) As String
        GetPropertyName = ""
        If Not cpX Is Nothing Then
            Dim cepX As CodeElements
            Try
                cepX = cpX.Getter.Parameters
            Catch ex As System.Exception
                cepX = Nothing
            End Try
            If cepX Is Nothing Then
                Try
                    cepX = cpX.Setter.Parameters
                Catch ex As System.Exception
                    cepX = Nothing
                End Try
            End If
            If Not cepX Is Nothing Then
                Dim sParamPrototypes As String
                sParamPrototypes = ""
                Try
                    If cepX.Count = 0 Then
                        GetPropertyName = cpX.FullName.Trim
                    Else
                        GetPropertyName = cpX.FullName.Trim & "(" & GetPropertyParameterPrototypes(cpX, cepX) & ")"
                    End If
                Catch ex As System.Exception
                    '-- Just ignore this case
                End Try
            End If
        End If
    End Function

    Private Function GetPropertyParameterPrototypes(ByVal cpX As CodeProperty, ByVal paramXs As CodeElements) As String
        Dim celX As CodeParameter
        Dim lX As Integer
        Dim totalParams As Integer
        Dim sRet As String
        sRet = ""
        If Not cpX Is Nothing Then
            totalParams = paramXs.Count
            If totalParams > 0 Then
                For lX = 1 To totalParams
                    Try
                        celX = CType(paramXs.Item(lX), CodeParameter)
                        ' A parameter named "value" (any case) is left out, so a setter's value
                        ' parameter does not appear in the property's ID.
                        If Not celX.Name.ToLower = "value" Then sRet = sRet & CStr(IIf(sRet.Length > 0, ",", "")) & celX.Type.AsFullName & GetParameterPrototype(celX.Type) & CStr(IIf(IsParameterByRef(celX), "@", "")) ' parameter
                    Catch ex As System.Exception
                        ' just ignore
                    End Try
                Next
            End If
        End If
        GetPropertyParameterPrototypes = sRet
    End Function

    ''' <summary>
    ''' Recurses through ElementType and adds one bracket group per array level, inner type first.
    ''' Rank 1 gives "[]". Rank 2 gives "[0:,0:]", because StrDup(1, "|") becomes "0:," and then
    ''' "0:" is added. The only end to the recursion is an exception from the type reference, which
    ''' leaves the suffix at that level empty.
    ''' </summary>
    Private Function GetParameterPrototype(ByVal ParameterCodeTypeRef As CodeTypeRef) As String
        Dim lX As Integer
        GetParameterPrototype = ""
        Try
            lX = ParameterCodeTypeRef.Rank - 1
            '-- we need to analyze array types here (https://www.csharp-station.com/HowTo/MultiDimensionalArray.aspx)
            GetParameterPrototype = GetParameterPrototype(ParameterCodeTypeRef.ElementType) & "[" & _
                                    CStr(IIf(lX > 0, _
                                             Replace(StrDup(lX, "|"), "|", "0:,") & "0:", _
                                             "")) & "]"
        Catch ex As System.Exception
            '-- Just ignore
        End Try
    End Function

    Public Shared Function IsParameterByRef(ByVal poCodeParameter As CodeParameter) As Boolean
        Dim oEdit As EditPoint
        Dim sSigType As String
        sSigType = ""
        Try
            ' Takes the parameter's own source text, from its start point to its end point, and
            ' makes it lowercase so the ByRef keyword is found whatever its case.
            oEdit = poCodeParameter.StartPoint.CreateEditPoint()
            sSigType = oEdit.GetText((poCodeParameter.EndPoint))
            sSigType = sSigType.Trim.ToLower
            'this is not exact because it will hit local byref vals and it will hit parameters without a comma after them, but
            'returning true in those cases does not affect the outcome in a problematic way. (eg "Function fxn(byref p as string, byref q as integer)")
            If sSigType.StartsWith("byref ") Then Return True
            If sSigType.IndexOf(" byref ") <> -1 Then Return True
        Catch ex As System.Exception
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns the one-letter documentation ID prefix. Every code type, including classes, modules,
    ''' interfaces, enums, structures and delegates, gives "T". Kinds not listed here give "".
    ''' </summary>
    Private Function GetTypePrefix(ByVal celX As CodeElement) As String
        GetTypePrefix = ""
        If Not celX Is Nothing Then
            If celX.IsCodeType Then
                GetTypePrefix = "T" '-- Type
            Else
                Select Case celX.Kind
                    Case vsCMElement.vsCMElementNamespace
                        GetTypePrefix = "N" '-- Namespace
                    Case vsCMElement.vsCMElementVariable
                        GetTypePrefix = "F" '-- Field
                    Case vsCMElement.vsCMElementProperty
                        GetTypePrefix = "P" '-- Property
                    Case vsCMElement.vsCMElementFunction
                        GetTypePrefix = "M" '-- Method
                    Case vsCMElement.vsCMElementEventsDeclaration, vsCMElement.vsCMElementEvent
                        GetTypePrefix = "E" '-- Event
                End Select
            End If
        End If
    End Function

    ''' <summary>
    ''' A line counts as a comment when, after trimming, it starts with an apostrophe or with
    ''' uppercase "REM".
    ''' </summary>
    Private Function IsInComment(ByVal Line As String) As Boolean
        IsInComment = False
        Line = Line.Trim
        Try
            IsInComment = CBool(CInt( _
                            Line.StartsWith("'") Or _
                            Line.StartsWith("REM")))
        Catch ex As System.Exception
            IsInComment = False
        End Try
    End Function

    ''' <summary>
    ''' The ''' test used by GetXMLComment to find lines that belong to a block.
    ''' </summary>
    Private Function IsInXMLComment(ByVal Line As String) As Boolean
        IsInXMLComment = False
        Try
            IsInXMLComment = Line.Trim.StartsWith(S_XMLCommentStart)
        Catch ex As System.Exception
            IsInXMLComment = False
        End Try
    End Function

    ''' <summary>
    ''' An empty path is accepted. Otherwise, Path.IsPathRooted throwing ArgumentException is used
    ''' as the sign that the path contains invalid characters.
    ''' </summary>
    Private Function PathHasValidChars(ByVal APath As String) As Boolean
        Dim retVal As Boolean = True
        If APath.Length = 0 Then Return retVal
        Try
            Path.IsPathRooted(APath)
        Catch ex As ArgumentException
            retVal = False
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Wraps the Output window and one of its panes so that every call fails silently when the
    ''' window or pane was never found. In command-line mode, text goes to the console instead.
    ''' </summary>
    Private Class OutputWindowPaneWrapper

        Public Sub New(ByVal dteMain As DTE, _
                       ByVal bFromCommandLine As Boolean)
            Try
                ' If any of these lookups throws, the fields from the failed step onward stay
                ' Nothing, and each later call on them is caught by its own Try.
                m_wndOutput = dteMain.Windows.Item("{34E76E81-EE4A-11D0-AE2E-00A0C90FFFC3}")
                m_OutputWindow = CType(dteMain.Windows.Item("{34E76E81-EE4A-11D0-AE2E-00A0C90FFFC3}").Object, OutputWindow)
                m_OutputWindowPane = m_OutputWindow.OutputWindowPanes.Item("{1BD8A850-02D1-11D1-BEE7-00A0C913D1F8}")
            Catch ex As System.Exception
            End Try
            m_bFromCommandLine = bFromCommandLine
        End Sub

        Public Sub Activate()
            Try
                m_OutputWindowPane.Activate()
            Catch ex As System.Exception
            End Try
        End Sub

        Private m_bFromCommandLine As Boolean

        ''' <summary>
        ''' The pane's OutputString adds no line break, while Console.WriteLine does, so in
        ''' command-line mode each call appears on its own line.
        ''' </summary>
        Public Sub OutputString(ByVal Text As String)
            If m_bFromCommandLine = False Then
                Try
                    m_OutputWindowPane.OutputString(Text)
                Catch ex As System.Exception
                    '-- Just do nothing
                End Try
            Else
                Try
                    System.Console.WriteLine(Text)
                Catch ex As System.Exception
                    '-- Just do nothing
                End Try
            End If
        End Sub

        Public Sub wndOutput_Activate()
            Try
                m_wndOutput.Activate()
            Catch ex As System.Exception
            End Try
        End Sub

        Public Property wndOutput_Visible() As Boolean
            Get
                Try
                    wndOutput_Visible = m_wndOutput.Visible
                Catch ex As System.Exception
                    wndOutput_Visible = False
                End Try
            End Get
            Set(ByVal Value As Boolean)
                ' When setting Visible fails, the window is set to hidden instead; an exception
                ' from that second assignment is not caught here.
                Try
                    m_wndOutput.Visible = Value
                Catch ex As System.Exception
                    If Not m_wndOutput Is Nothing Then m_wndOutput.Visible = False
                End Try
            End Set
        End Property

        Private m_wndOutput As EnvDTE.Window
        Public Property wndOutput() As EnvDTE.Window
            Get
                wndOutput = m_wndOutput
            End Get
            Set(ByVal Value As EnvDTE.Window)
                m_wndOutput = Value
            End Set
        End Property

        Private m_OutputWindow As EnvDTE.OutputWindow
        Public Property OutputWindow() As EnvDTE.OutputWindow
            Get
                OutputWindow = m_OutputWindow
            End Get
            Set(ByVal Value As EnvDTE.OutputWindow)
                m_OutputWindow = Value
            End Set
        End Property

        Private m_OutputWindowPane As EnvDTE.OutputWindowPane
        Public Property OutputWindowPane() As EnvDTE.OutputWindowPane
            Get
                OutputWindowPane = m_OutputWindowPane
            End Get
            Set(ByVal Value As EnvDTE.OutputWindowPane)
                m_OutputWindowPane = Value
            End Set
        End Property

    End Class


End Class
