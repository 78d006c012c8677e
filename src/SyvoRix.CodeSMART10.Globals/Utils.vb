' Helpers for code that drives Visual Studio through the EnvDTE automation model. They check that
' a project or document is Visual Basic or C#, scan source text for line continuations, labels,
' comments and string literals, build XML and plain comment blocks, and locate where code elements
' start. Errors and diagnostics go to the DraraRen.CSuppGlobal helpers, to the debugger output or
' to a log file. Every member is Shared except HasAttribute, so the API-declaration checks create
' a throwaway Utils instance to call it. State kept between calls is the lazily created
' m_SuppGlobal behind VLogger, the static clipboard text held from a Save until a later Restore,
' the static logger inside DebugLog, and the AtLeastOneCmbrError flag.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices
Imports EnvDTE80
Imports EnvDTE
Imports System.Windows.Forms
Imports System.Text
Imports System.IO
Imports System.Security.Cryptography
Imports System.Diagnostics
Imports System.Reflection
Imports AxTinyToolsNet10

Public Class Utils

    ''' <summary>
    ''' Message texts for the project and language checks below, shown only when the caller does not
    ''' pass NoMsgBox; S_DOC_LANG_NOT_OK is Public so callers can show the same wording themselves.
    ''' </summary>
    Private Const S_NO_PROJECT_OPEN As String = "No project currently open - cannot use this tool."
    Private Const S_NO_SUPPORTED_PROJECT_IN_SOLUTION As String = "There is no supported project in the current solution - cannot use this tool."
    Private Const S_NO_DESIGNER_OPEN As String = "No active designer window - cannot use this tool."
    Private Const S_NO_DOCUMENT_OPEN As String = "There is no Visual Basic or C# document open - cannot use this tool."
    Private Const S_PROJ_LANG_NOT_OK As String = "The current project language is not supported."
    Public Const S_DOC_LANG_NOT_OK As String = "The current document language is not supported."


    Public Shared bManualUpdateActivated As Boolean

    ''' <summary>
    ''' SilentExceptionMessage sets this on its first call in the process, so only that call writes
    ''' the session header into the log file; no code here sets it back to False.
    ''' </summary>
    Public Shared AtLeastOneCmbrError As Boolean = False

#Region "Windows API calls"

    ''' <summary>
    ''' The ANSI entry point, so ODS text is converted to the system code page before it reaches the
    ''' debugger output.
    ''' </summary>
    Private Declare Sub ApiOutputDebugString Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)
    ''' <summary>
    ''' The high bit (&amp;H8000) of the result is set while the key is down at the moment of the
    ''' call; IsOperationStopRequested tests that bit.
    ''' </summary>
    Private Declare Function GetAsyncKeyState Lib "user32.dll" (ByVal nVirtKey As Integer) As Short
    ' Mono can't hand over Nothing for a ByVal String of a Declare; as LPStr it goes as a null pointer.
    Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, ByVal lpsz1 As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpsz2 As String) As Integer
    Private Declare Function IsWindowVisible Lib "user32" (ByVal hwnd As Integer) As Integer

    Private Shared m_wsWorkspace As DAO.Workspace
    Private Shared m_DBTeam As DAO.Database
    Private Shared m_DBPers As DAO.Database
    ''' <summary>
    ''' Created on first use by VLogger and then reused for the rest of the process.
    ''' </summary>
    Private Shared m_SuppGlobal As DraraRen.CSuppGlobal

    ''' <summary>
    ''' Builds a multi-line trace of the current call chain for log messages; the result starts with
    ''' a newline, and each frame is indented by four spaces and ends with its own newline.
    ''' </summary>
    Public Shared Function GetCallStack() As String
        Dim sRV As String = Environment.NewLine
        Dim stX As New System.Diagnostics.StackTrace(True)

        For i As Integer = 0 To stX.FrameCount - 1
            Dim sFrame As String
            Dim sfX As System.Diagnostics.StackFrame = stX.GetFrame(i)
            ' Drops this method's own frame, so the trace starts at the caller.
            If sfX.GetMethod.Name <> "GetCallStack" Then
                ' A frame whose ToString fails is left empty and then skipped by the length check
                ' below, so one bad frame does not lose the whole trace.
                Try
                    sFrame = sfX.ToString
                Catch
                    sFrame = ""
                End Try
                If sFrame.Length > 0 Then
                    ' Frames without symbol information carry this location suffix; it is cut off
                    ' and replaced by a short "(no source)" marker followed by a newline.
                    Dim idx As Integer = sFrame.IndexOf(" in file:line:column <filename unknown>:0:0")
                    If idx >= 0 Then
                        sFrame = sFrame.Substring(0, idx) & " (no source)" & Environment.NewLine
                    End If
                    sRV = sRV & "    " & sFrame
                End If
            End If
        Next

        Return sRV
    End Function

    ''' <summary>
    ''' Lazily creates the shared m_SuppGlobal on first access, so every caller gets the logger of
    ''' the same instance.
    ''' </summary>
    Public Shared ReadOnly Property VLogger() As AxVisualLogger.VisualLogger
        Get
            If m_SuppGlobal Is Nothing Then
                m_SuppGlobal = New DraraRen.CSuppGlobal
            End If
            Return m_SuppGlobal.VLogger
        End Get
    End Property


    Public Enum SaveRestoreClipboardOperation
        Save
        Restore
    End Enum
    Public Structure LineInfo
        Dim OriginalLine As String
        Dim PureCodeLine As String
        Dim LineNumber As Integer
    End Structure

    ''' <summary>
    ''' Save must run before Restore; only plain text is kept, so images, files and other formats on
    ''' the clipboard are not brought back.
    ''' </summary>
    Public Shared Sub SaveRestoreClipboard(ByVal Operation As SaveRestoreClipboardOperation)
        ' Static, so the saved text survives from the Save call to the later Restore call; a
        ' second Save replaces it.
        Static sClipboardContents As String = ""

        Dim dataCopy As IDataObject

        Select Case Operation
            Case SaveRestoreClipboardOperation.Save
                'Save the current clipboard contents
                sClipboardContents = ""
                Try
                    dataCopy = Clipboard.GetDataObject
                    If (Not dataCopy Is Nothing) Then
                        If dataCopy.GetDataPresent(DataFormats.Text) Then
                            sClipboardContents = CType(dataCopy.GetData(DataFormats.Text), String)
                        End If
                    End If
                Catch ExternalEx As ExternalException
                    'Ignore
                Catch NullEx As NullReferenceException
                    'Ignore
                End Try

            Case SaveRestoreClipboardOperation.Restore
                'Restore the previous clipboard contents
                'It is important that the clipboard is set to "nothing" before
                '   reassigning the clipboard contents, or we will get an
                '   "external class" exception
                Try
                    Clipboard.SetDataObject("", False)
                Catch
                End Try
                ' With no saved text the clipboard is left holding the empty string set just
                ' above.
                If Not sClipboardContents Is Nothing Then
                    If sClipboardContents.Length > 0 Then
                        Try
                            ' The False argument means the data is not kept on the clipboard after
                            ' this process exits.
                            Clipboard.SetDataObject(sClipboardContents, False)
                        Catch ExternalEx As ExternalException
                            'Ignore
                        Catch NullEx As NullReferenceException
                            'Ignore
                        End Try
                    End If
                End If
        End Select

    End Sub

#End Region

    ''' <summary>
    ''' Recurses down the InnerException chain, adding one "INNER EXCEPTION" line per level,
    ''' outermost first; it returns an empty string when there is no inner exception.
    ''' </summary>
    Private Shared Function GetInnerExceptionMessage(ByVal e As Exception) As String
        Dim InnerException As Exception

        If e Is Nothing Then Return ""

        InnerException = e.InnerException
        If Not InnerException Is Nothing Then
            Return Environment.NewLine + "INNER EXCEPTION: <" + InnerException.GetType().ToString() + ">, " + InnerException.Message + GetInnerExceptionMessage(InnerException)
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Uses its own static CSuppGlobal, created on the first call and kept apart from the one
    ''' behind VLogger.
    ''' </summary>
    Public Shared Sub DebugLog(ByVal EventDescription As String)
        Static m_debuglog As DraraRen.CSuppGlobal

        If m_debuglog Is Nothing Then
            m_debuglog = New DraraRen.CSuppGlobal
        End If

        If Not m_debuglog Is Nothing Then
            m_debuglog.DebugLog(EventDescription)
        End If
    End Sub

    ''' <summary>
    ''' Passes the request to a new CSuppGlobal created for each call and returns its answer.
    ''' </summary>
    Public Shared Function InsureFileIsModifiable(ByVal DteObject As DTE2, ByVal FileName As String) As Boolean
        Return (New DraraRen.CSuppGlobal).InsureFileIsModifiable(DteObject, FileName)
    End Function

    ''' <summary>
    ''' Treats the text before the first colon as a label only when that colon is followed by a
    ''' space; for "Label: x = 1" the colon is at position 6, so Right$ keeps 12 - 6 - 1 = 5
    ''' characters and the result is "x = 1".
    ''' </summary>
    Public Shared Function GetLineWithoutLabel(ByVal sLine As String) As String
        Dim idx As Integer

        idx = InStr(sLine, ":")
        If idx > 0 Then
            Try
                If Mid$(sLine, idx + 1, 1).Equals(" ") Then
                    Return Right$(sLine, sLine.Length - idx - 1).TrimStart
                End If
            Catch
            End Try
        End If
        ' A line with no colon, or with no space after its first colon, comes back unchanged.
        Return sLine

    End Function

    ''' <summary>
    ''' Cuts the line at its first apostrophe and trims the trailing spaces; "x = 1 ' note" gives
    ''' PureCodeLine "x = 1", while OriginalLine always keeps the full input.
    ''' </summary>
    Public Shared Function GetLineWithoutComment(ByVal sLine As String) As LineInfo
        Dim idx As Integer
        Dim li As LineInfo

        li.OriginalLine = sLine

        idx = InStr(sLine, "'")
        If idx > 0 Then
            ' A line that is only an apostrophe gives an empty code part.
            If sLine.Length = 1 Then
                li.PureCodeLine = ""
            Else
                li.PureCodeLine = Left$(sLine, idx - 1).TrimEnd
            End If
        Else
            li.PureCodeLine = sLine
        End If

        Return li

    End Function

    ''' <summary>
    ''' Moves the caller's edit point down to the last physical line of a statement continued with "
    ''' _", so later work sees the whole logical line; the point is moved in place through ByRef.
    ''' </summary>
    Public Shared Sub InsureItIsValidLine(ByRef epX As EditPoint)
        Dim sLine As String = ""

        ' If the text cannot be read, sLine stays empty and the loop below does not run, leaving
        ' the point where it was.
        Try
            With epX
                sLine = .GetText(.LineLength)
            End With
        Catch
        End Try

        ' Also stops at the last line of the document, so a trailing continuation cannot move past
        ' the end.
        Do While Right$(sLine, 2).Equals(" _") And epX.Line < epX.Parent.EndPoint.Line

            epX.LineDown()
            With epX
                sLine = .GetText(.LineLength)
            End With

        Loop

    End Sub

    ''' <summary>
    ''' Tells whether a position lies inside a string literal by counting double quotes from the
    ''' start of the logical statement up to Column; an odd count means a string is still open
    ''' there.
    ''' </summary>
    Public Shared Function IsInString(ByVal epX As EditPoint, ByVal Line As Integer, ByVal Column As Integer) As Boolean

        Dim sPartialLine As String = ""
        Dim sCompleteLine As String = ""
        Dim lNextLine As Integer

        ' Finds the first physical line of the statement that contains Line, so quotes opened on
        ' earlier continued lines are counted too.
        lNextLine = GetValidLine(epX, Line, True)
        If lNextLine = Line Then
            Try
                ' When Line starts its own statement, only its first Column characters are
                ' examined.
                sPartialLine = Left(epX.GetLines(Line, Line + 1), Column).Trim
            Catch
            End Try
        ElseIf lNextLine < Line Then
            Try
                sPartialLine = epX.GetLines(lNextLine, Line).Trim
            Catch
            End Try
            Try
                sCompleteLine = epX.GetLines(Line, Line + 1)
            Catch
            End Try
            ' Column must fall inside the current line; otherwise only the earlier lines of the
            ' statement are counted.
            If Column > 0 And Column <= sCompleteLine.Length Then
                sPartialLine = sPartialLine & Left$(sCompleteLine, Column).Trim
            End If
        End If

        If sPartialLine.Length > 0 Then
            ' For the text x = "ab the count is 1, which is odd, so the position is inside a
            ' string.
            Return (StrCount(sPartialLine, """") Mod 2) <> 0
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Counts occurrences without overlap, because each search restarts just past the previous
    ''' match: StrCount("abab", "ab") finds positions 1 and 3 and returns 2.
    ''' </summary>
    Public Shared Function StrCount(ByVal strX As String, ByVal chrX As String) As Long
        Dim idx As Integer
        Dim lCount As Long = 0

        idx = InStr(strX, chrX)
        Do While idx > 0
            lCount += 1
            idx = InStr(idx + chrX.Length, strX, chrX)
        Loop

        Return lCount
    End Function

    ''' <summary>
    ''' Returns the first line of the statement that contains iStartLine when Upward is True, and
    ''' its last line when Upward is False, following " _" continuations.
    ''' </summary>
    Private Shared Function GetValidLine(ByVal epX As EditPoint, ByVal iStartLine As Integer, Optional ByVal Upward As Boolean = False) As Integer

        Dim lEndLine As Integer
        Dim sLine As String = ""
        Dim idx As Integer


        If Upward Then

            If iStartLine <= 1 Then
                Return 1
            End If

            idx = iStartLine - 1
            sLine = epX.GetLines(idx, idx + 1)
            Do While Right$(sLine, 2).Equals(" _") And idx > 0
                idx = idx - 1
                If idx > 0 Then
                    sLine = epX.GetLines(idx, idx + 1)
                End If
            Loop
            idx = idx + 1

        Else
            lEndLine = epX.Parent.EndPoint.Line
            idx = iStartLine

            sLine = epX.GetLines(idx, idx + 1)

            ' Going down, the search stops at the document's last line even if that line ends with
            ' " _".
            Do While Right$(sLine, 2).Equals(" _") And idx < lEndLine
                idx = idx + 1
                sLine = epX.GetLines(idx, idx + 1)
            Loop
        End If

        Return idx

    End Function

    ''' <summary>
    ''' Decides whether a function element is an unmanaged API declaration: a DllImport attribute is
    ''' enough, otherwise the header text before the function name must contain the Declare keyword.
    ''' </summary>
    Public Shared Function IsVBAPIDeclaration(ByVal cfX As CodeFunction) As Boolean

        Dim sCode As String = ""

        ' Only function elements can be declarations; anything else returns False at once.
        If cfX.Kind <> vsCMElement.vsCMElementFunction Then
            Return False
        End If

        With New Utils
            If .HasAttribute(cfX, "DllImport") Then
                Return True
            End If
        End With

        Try
            Dim epStart As EditPoint = cfX.StartPoint.CreateEditPoint
            Dim epEnd As EditPoint = cfX.EndPoint.CreateEditPoint

            ' The header runs from the element start to the start of its body when the body begins
            ' earlier than the element's end, so text in a body is not searched.
            Dim epPar As EditPoint = cfX.GetStartPoint(vsCMPart.vsCMPartBody).CreateEditPoint
            If epPar.Line < epEnd.Line Then
                epEnd = epPar
            End If

            Do While epStart.Line <= epEnd.Line
                sCode = sCode & epStart.GetLines(epStart.Line, epStart.Line + 1)
                epStart.LineDown()
            Loop

            Dim lFrom As Integer = 0
            Dim lTo As Integer
            Dim lIndex As Integer

            ' Searches only the text before the first occurrence of the name followed by a space;
            ' if the name is not found lTo is 0, the searched text is empty and the result is
            ' False.
            lTo = InStr(sCode, cfX.Name & " ")

            lIndex = InStr(sCode.Substring(lFrom, lTo - lFrom).ToUpper, "DECLARE", CompareMethod.Text)
            Return lIndex > 0

        Catch

            ' Any failure while reading the code is treated as a declaration.
            Return True

        End Try

    End Function

    ''' <summary>
    ''' For C#, the DllImport attribute is the only test.
    ''' </summary>
    Public Shared Function IsCSAPIDeclaration(ByVal cfX As CodeFunction) As Boolean
        With New Utils
            Return .HasAttribute(cfX, "DllImport")
        End With
    End Function

    ''' <summary>
    ''' Matches by substring, so an attribute written as DllImportAttribute or with a namespace
    ''' prefix also counts.
    ''' </summary>
    Private Function HasAttribute(ByVal cfX As CodeFunction, ByVal sAttribute As String) As Boolean
        Dim ceX As CodeElement

        Dim bRV As Boolean = False
        For Each ceX In cfX.Attributes
            If InStr(ceX.Name, sAttribute) > 0 Then
                bRV = True
                Exit For
            End If
        Next
        Return bRV
    End Function

    ''<summary>Translates a VB/C# primitive type into a fully qualified class name in the Microsoft .Net Framework.</summary>
    ''<param name="PrimitiveTypeName">The primitive name to lookup. Either a known type like "Integer" or a fully qual type name will do.</param>
    ''<param name="LanguageString">The language name "Basic" or "CSharp"</param>
    ''<returns>String with in the FQ primitive name. Either the match from the language or the input.</returns>
    Public Shared Function GetSystemTypeName(ByVal PrimitiveTypeName As String, ByVal LanguageString As String) As String
        Dim sRV As String

        Select Case LanguageString
            Case "Basic" 'VB.Net
                ' The lookup ignores case and surrounding spaces; ("Integer", "Basic") gives
                ' "System.Int32", while a name from the other language, such as ("int", "Basic"),
                ' falls to Case Else and comes back trimmed.
                Select Case PrimitiveTypeName.ToLower.Trim
                    Case "boolean" : sRV = "System.Boolean"
                    Case "byte" : sRV = "System.Byte"
                    Case "char" : sRV = "System.Char"
                    Case "decimal" : sRV = "System.Decimal"
                    Case "double" : sRV = "System.Double"
                    Case "integer" : sRV = "System.Int32"
                    Case "long" : sRV = "System.Int64"
                    Case "object" : sRV = "System.Object"
                    Case "single" : sRV = "System.Single"
                    Case "short" : sRV = "System.Int16"
                    Case "string" : sRV = "System.String"
                    Case Else : sRV = PrimitiveTypeName.Trim
                End Select
            Case "CSharp" 'CSharp (C#)
                Select Case PrimitiveTypeName.ToLower.Trim
                    Case "bool" : sRV = "System.Boolean"
                    Case "byte" : sRV = "System.Byte"
                    Case "char" : sRV = "System.Char"
                    Case "decimal" : sRV = "System.Decimal"
                    Case "double" : sRV = "System.Double"
                    Case "float" : sRV = "System.Single"
                    Case "int" : sRV = "System.Int32"
                    Case "long" : sRV = "System.Int64"
                    Case "object" : sRV = "System.Object"
                    Case "sbyte" : sRV = "System.SByte"
                    Case "short" : sRV = "System.Int16"
                    Case "string" : sRV = "System.String"
                    Case "uint" : sRV = "System.UInt32"
                    Case "ulong" : sRV = "System.UInt64"
                    Case "ushort" : sRV = "System.UInt16"
                    Case Else : sRV = PrimitiveTypeName.Trim
                End Select
            ' A language string other than "Basic" or "CSharp" yields an empty string.
            Case Else
                sRV = ""
        End Select

        Return sRV
    End Function

    ''' <summary>
    ''' Keeps the trailing backslash, so a file name can be appended directly; a location with no
    ''' backslash gives an empty string.
    ''' </summary>
    Public Shared Function GetExecutingAssemblyPath() As String
        Dim sLocation As String = Assembly.GetExecutingAssembly.Location
        Dim idx As Integer = sLocation.LastIndexOf("\")
        Return sLocation.Substring(0, idx + 1)
    End Function

    ''' <summary>
    ''' Sends the text to any attached debugger or debug-output viewer.
    ''' </summary>
    Public Shared Sub ODS(ByVal Text As String)
        ApiOutputDebugString(Text)
    End Sub

    Public Shared ReadOnly Property STANDARD_SCC_MESSAGE() As String
        Get
            ' Read from a new CSuppGlobal on every access.
            Return (New DraraRen.CSuppGlobal).STANDARD_SCC_MESSAGE
        End Get
    End Property

    ''' <summary>
    ''' Appends a newline and passes True as ProcessError's fourth argument, as the two-argument
    ''' overload does.
    ''' </summary>
    Public Shared Sub ExceptionMessage(ByVal Text As String)
        Dim sText As String = String.Concat(Text, Environment.NewLine)
        Dim oCSuppGlbl As New DraraRen.CSuppGlobal
        oCSuppGlbl.ProcessError(sText, "", 0, True)

    End Sub

    ''' <summary>
    ''' Builds the same detail block as the two-argument overload, but passes the caller's
    ''' NoMessageBox flag to ProcessError and swallows any failure in the reporting itself.
    ''' </summary>
    Public Shared Sub ExceptionMessage(ByVal Text As String, ByVal ExceptionObject As Exception, ByVal NoMessageBox As Boolean)
        Dim sText As String = ""

        ' ExceptionObject must not be Nothing, because its type and message are read directly.
        sText = Text + Environment.NewLine + "DETAILS:" + Environment.NewLine + "   Exception type: [" + ExceptionObject.GetType.ToString + "] " + Environment.NewLine + "   " + ExceptionObject.Message + Environment.NewLine + _
            "STACK TRACE: " + Environment.NewLine + ExceptionObject.StackTrace() + _
            GetInnerExceptionMessage(ExceptionObject)

        Try
            Dim oCsuppGlobal As New DraraRen.CSuppGlobal
            oCsuppGlobal.ProcessError(sText, "", 0, NoMessageBox)
        Catch
        End Try


    End Sub

    Public Shared Sub ExceptionMessage(ByVal Text As String, ByVal ExceptionObject As Exception)
        Dim sText As String = ""

        ' Unlike the overload above, a failure inside ProcessError is not caught here and reaches
        ' the caller.
        sText = Text + Environment.NewLine + "DETAILS:" + Environment.NewLine + "   Exception type: [" + ExceptionObject.GetType.ToString + "] " + Environment.NewLine + "   " + ExceptionObject.Message + Environment.NewLine + _
            "STACK TRACE: " + Environment.NewLine + ExceptionObject.StackTrace() + _
            GetInnerExceptionMessage(ExceptionObject)

        Dim oCSuppGlbl As New DraraRen.CSuppGlobal
        oCSuppGlbl.ProcessError(sText, "", 0, True)


    End Sub


    ''' <summary>
    ''' Appends an error entry to a text log file in the user's Documents folder without involving
    ''' CSuppGlobal; ExceptionObject may be Nothing, in which case only Text is written.
    ''' </summary>
    Public Shared Sub SilentExceptionMessage(ByVal Text As String, ByVal ExceptionObject As Exception)
        Dim sText As String = ""
        Dim Path As String

        ' The first entry of each process gets a header with the current time, so separate
        ' sessions can be told apart in the appended file.
        If Not AtLeastOneCmbrError Then
            AtLeastOneCmbrError = True
            sText = sText & Environment.NewLine & "*** STARTED NEW SESSION: " & Convert.ToString(DateTime.Now) & "***" & _
                Environment.NewLine & Environment.NewLine
        End If

        If ExceptionObject Is Nothing Then
            sText = sText + Text
        Else
            sText = sText + Text + Environment.NewLine + "DETAILS:" + Environment.NewLine + "   Exception type: [" + ExceptionObject.GetType.ToString + "] " + Environment.NewLine + "   " + ExceptionObject.Message + Environment.NewLine + _
                "STACK TRACE: " + Environment.NewLine + ExceptionObject.StackTrace() + _
                GetInnerExceptionMessage(ExceptionObject)

            Try
                ' Compares full type names, so only an exception whose exact type is COMException
                ' gets the extra ToString dump.
                If ExceptionObject.GetType.FullName = GetType(System.Runtime.InteropServices.COMException).FullName Then
                    sText = sText + Environment.NewLine + "COM Exception: " + Environment.NewLine + "   " + ExceptionObject.ToString
                End If
            Catch
            End Try

        End If

        ' Each entry ends with a dashed separator line.
        sText = sText + Environment.NewLine + "-------------"

        Try

            ' The folder is not created here; if it is missing, the StreamWriter constructor
            ' throws, the empty Catch swallows it and the entry is lost.
            Path = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            If Not Path.EndsWith("\") Then
                Path = Path + "\"
            End If
            Path = Path + "My CodeSMART Files\VS.NET Edition\"

            Dim MyStream As StreamWriter
            ' True opens the file in append mode, so entries build up across sessions.
            MyStream = New StreamWriter(Path & "CmbErrorLog.txt", True)
            If Not MyStream Is Nothing Then
                MyStream.WriteLine(sText)
                MyStream.Close()
            End If

        Catch
        End Try


    End Sub

    ''' <summary>
    ''' Sends the text both to ProcessError, with True as the fourth argument, and to the debugger
    ''' output.
    ''' </summary>
    Public Shared Sub LogOnly(ByVal Text As String)
        Dim oCSuppGlbl As New DraraRen.CSuppGlobal
        oCSuppGlbl.ProcessError(Text, "", 0, True)
        ODS(Text)
    End Sub

    ''' <summary>
    ''' OnlyCS switches the wording to C# only; both variants only inform the user and return
    ''' nothing.
    ''' </summary>
    Public Shared Sub StdNoDocActiveMessage(Optional ByVal OnlyCS As Boolean = False)

        If Not OnlyCS Then
            MsgBox("The requested operation can only be performed on a Visual Basic or C# document." & Environment.NewLine & _
                   Environment.NewLine & "Please make sure that a Visual Basic or C# document window is active and then try again.", _
                    MsgBoxStyle.Exclamation, "CodeSMART")
        Else
            MsgBox("The requested operation can only be performed on a C# document." & Environment.NewLine & _
                   Environment.NewLine & "Please make sure that a C# document window is active and then try again.", _
                    MsgBoxStyle.Exclamation, "CodeSMART")
        End If

    End Sub

    Public Shared Sub StdNoDesActiveMessage()
        MsgBox("The requested operation can only be performed on a designer." & Environment.NewLine & _
               Environment.NewLine & "Please make sure that a designer window is active and then try again.", _
                MsgBoxStyle.Exclamation, "CodeSMART")
    End Sub

    Public Shared Sub NotImplementedYet()
        MsgBox("Not implemented yet.", MsgBoxStyle.Information, "CodeSMART")
    End Sub

    ''' <summary>
    ''' Accepts a project only when its code model reports one of the two language identifiers that
    ''' GetActiveDocumentLanguageType maps to eltVBasic and eltCSharp; any exception while reading
    ''' the code model counts as unsupported.
    ''' </summary>
    Public Shared Function IsProjLangOK(ByVal oProject As EnvDTE.Project, Optional ByVal NoMsgBox As Boolean = False) As Boolean

        Dim bRV As Boolean = False

        ' Returns before the message box, so a missing project gives False silently even when
        ' NoMsgBox is False.
        If oProject Is Nothing Then
            Return False
        End If

        Try
            bRV = oProject.CodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" _
                     Or oProject.CodeModel.Language = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
        Catch
        End Try

        If Not bRV AndAlso Not NoMsgBox Then
            MsgBox(S_PROJ_LANG_NOT_OK, MsgBoxStyle.Exclamation, "CodeSMART")
        End If

        Return bRV

    End Function

    ''' <summary>
    ''' Same test as IsProjLangOK, applied to the file code model of the document's project item, so
    ''' a document outside any project item fails the check.
    ''' </summary>
    Public Shared Function IsDocLangOK(ByVal oDocument As EnvDTE.Document, Optional ByVal NoMsgBox As Boolean = False) As Boolean

        Dim bRV As Boolean = False

        If oDocument Is Nothing Then
            Return False
        End If

        Try
            bRV = oDocument.ProjectItem.FileCodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" _
                     Or oDocument.ProjectItem.FileCodeModel.Language = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
        Catch
        End Try

        If Not bRV AndAlso Not NoMsgBox Then
            MsgBox(S_DOC_LANG_NOT_OK, MsgBoxStyle.Exclamation, "CodeSMART")
        End If

        Return bRV

    End Function

    ''' <summary>
    ''' Looks only at the first project in the active selection; an empty selection, an unreadable
    ''' one and an unsupported language all end in the same message and a False result.
    ''' </summary>
    Public Shared Function IsActiveProjectOK(ByVal dteMain As DTE2) As Boolean

        Dim p As Array

        Try
            ' A failed cast also lands in the Catch, so every way of not getting a project shows
            ' the same message.
            p = DirectCast(dteMain.ActiveSolutionProjects, Array)
            If p.Length = 0 Then
                Throw New Exception
            End If

        Catch
            MsgBox("The requested operation can only be performed on Visual Basic or C# projects." + _
                   ControlChars.NewLine + ControlChars.NewLine + "Please make sure that a Visual Basic or C# project is active and then try again.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "CodeSMART")
            Return False
        End Try

        ' NoMsgBox is True here so the user sees this method's own message and never two boxes.
        If Not IsProjLangOK(DirectCast(p.GetValue(0), EnvDTE.Project), True) Then
            MsgBox("The requested operation can only be performed on Visual Basic or C# projects." + _
                   ControlChars.NewLine + ControlChars.NewLine + "Please make sure that a Visual Basic or C# project is active and then try again.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "CodeSMART")
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns True as soon as any project in the solution, including one nested in a solution
    ''' folder, passes IsProjectSupported; an empty solution shows the message unless NoMsgBox is
    ''' set.
    ''' </summary>
    Public Shared Function IsSupportedProjectInSolution(ByVal DteObject As DTE2, Optional ByVal NoMsgBox As Boolean = False) As Boolean

        Dim bOK As Boolean

        ' DteObject itself must not be Nothing; only a missing solution is tested.
        If DteObject.Solution Is Nothing Then Return False

        Dim prj As EnvDTE.Project

        Try
            ' A first pass that only touches each project's code model; errors from a single
            ' project are swallowed, and only a failure to enumerate the projects makes the method
            ' return False.
            For Each prj In DteObject.Solution.Projects
                Try
                    'testing if the project is valid
                    Dim sLang As String = prj.CodeModel.Language
                Catch
                End Try
            Next
        Catch
            Return False
        End Try


        ' Stops at the first supported project; bOK keeps the value from the last project checked.
        For Each prj In DteObject.Solution.Projects
            bOK = IsProjectSupported(prj)
            If bOK Then
                Exit For
            End If
        Next

        If Not bOK AndAlso Not NoMsgBox Then
            MsgBox(S_NO_SUPPORTED_PROJECT_IN_SOLUTION, MsgBoxStyle.Exclamation, "CodeSMART")
        End If

        Return bOK

    End Function

    ''' <summary>
    ''' Walks the items of a container project by 1-based index and tests each item's SubProject;
    ''' items that cannot be read or hold no project are skipped.
    ''' </summary>
    Private Shared Function AtLeastOneProjectSupported(ByVal piXs As EnvDTE.ProjectItems) As Boolean
        Dim lEndPos As Integer
        Dim lStartPos As Integer
        Dim lCrtXpos As Integer
        Dim piX As ProjectItem
        Dim prjX As Project

        If piXs Is Nothing Then Return False

        lStartPos = 1
        lEndPos = piXs.Count

        For lCrtXpos = lStartPos To lEndPos
            piX = Nothing
            Try
                piX = piXs.Item(lCrtXpos)
            Catch
            End Try
            If Not piX Is Nothing Then
                prjX = Nothing
                Try
                    prjX = piX.SubProject
                Catch
                End Try
                If Not prjX Is Nothing Then
                    ' IsProjectSupported may call back into this method, so folders nested inside
                    ' folders are searched to any depth.
                    If IsProjectSupported(prjX) Then Return True
                End If
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Sorts a project into one of three cases by its Kind string, and any exception while doing so
    ''' yields False.
    ''' </summary>
    Private Shared Function IsProjectSupported(ByVal prjX As Project) As Boolean

        Dim bRV As Boolean = False
        Dim sLanguage As String = ""

        Try
            ' Projects of this kind are not tested themselves; the result depends on the
            ' sub-projects found among their items.
            If prjX.Kind = "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}" Then
                bRV = AtLeastOneProjectSupported(prjX.ProjectItems)

            ElseIf prjX.Kind = "{E24C65DC-7377-472b-9ABA-BC803B73C61A}" Then
                Return True

            Else
                sLanguage = ""
                ' Every other project is accepted only if its code model reports one of the two
                ' supported language identifiers.
                sLanguage = prjX.CodeModel.Language
                bRV = sLanguage = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}" _
                         OrElse sLanguage = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
            End If
        Catch
            Return False
        End Try

        Return bRV

    End Function

    ''' <summary>
    ''' Only counts the projects; it does not check their language, and DteObject and its Solution
    ''' must not be Nothing.
    ''' </summary>
    Public Shared Function IsProjectOpen(ByVal DteObject As DTE2, Optional ByVal NoMsgBox As Boolean = False) As Boolean
        If DteObject.Solution.Projects.Count = 0 Then
            If Not NoMsgBox Then
                MsgBox(S_NO_PROJECT_OPEN, MsgBoxStyle.Exclamation, "CodeSMART")
            End If
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Turns the language string reported for the active document into an ELanguageType; a failure
    ''' in the lookup leaves the string empty, which maps to eltOther.
    ''' </summary>
    Public Shared Function GetActiveDocumentLanguageType(ByVal DteObject As DTE2, Optional ByVal SupportedLanguages As ELanguageType = ELanguageType.eltBoth) As ELanguageType

        Dim sLanguage As String = ""

        Try
            Dim cDTE As New DraraRen.CDTESupport
            ' SupportedLanguages is converted with GetLangSupp and passed on to
            ' DraraRen.CDTESupport.DocumentLanguage, which makes the language lookup for the
            ' active document.
            sLanguage = cDTE.DocumentLanguage(DteObject.ActiveDocument, GetLangSupp(SupportedLanguages), True)

        Catch
            sLanguage = ""

        Finally
        End Try

        Select Case sLanguage
            Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" 'basic
                Return ELanguageType.eltVBasic

            Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}" 'c-sharp
                Return ELanguageType.eltCSharp

            ' Two separate identifiers both map to eltCPP.
            Case "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}" _
                    , "{B5E9BD36-6D3E-4B5D-925E-8A43B79820B4}" 'c++
                Return ELanguageType.eltCPP

            Case Else 'all other languages not supported at present
                Return ELanguageType.eltOther
        End Select

    End Function
    ''' <summary>
    ''' Maps each single-language or combined ELanguageType to the matching DraraRen.EDocLanguage
    ''' value; any other value maps to LangNone.
    ''' </summary>
    Private Shared Function GetLangSupp(ByVal SupportedLanguages As ELanguageType) As DraraRen.EDocLanguage
        Select Case SupportedLanguages
            Case ELanguageType.eltVBasic
                Return DraraRen.EDocLanguage.dlVb
            Case ELanguageType.eltCSharp
                Return DraraRen.EDocLanguage.dlCsharp
            Case ELanguageType.eltBoth
                Return DraraRen.EDocLanguage.dlVbOrCsharp
            Case Else
                Return DraraRen.EDocLanguage.LangNone
        End Select
    End Function

    Public Shared Function IsActiveDocumentLanguageSupported(ByVal DteObject As DTE2, ByVal SupportedLanguages As ELanguageType) As Boolean

        ' The detection always runs with the default eltBoth, whatever SupportedLanguages is.
        Dim eltLangType As ELanguageType = GetActiveDocumentLanguageType(DteObject)

        ' True when every flag bit of the detected type is also set in SupportedLanguages, so a
        ' combined mask accepts each language it contains.
        If (eltLangType And SupportedLanguages) = eltLangType Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' A C# enum member appears as a variable element whose parent is an enum; the checks run in
    ''' order, so the cast to CodeVariable happens only after the Kind test has passed.
    ''' </summary>
    Public Shared Function CSEnumMember_IsIt(ByVal ceX As CodeElement) As Boolean

        If ceX.Language <> "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}" Then
            Return False
        ElseIf ceX.Kind <> vsCMElement.vsCMElementVariable Then
            Return False
        ElseIf CType(CType(ceX, CodeVariable).Parent, CodeElement).Kind <> vsCMElement.vsCMElementEnum Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Places epEnd right after the member's name, measured from its navigate point, so any
    ''' initializer after the name lies beyond it; the caller's variable is replaced through ByRef.
    ''' </summary>
    Public Shared Sub CSEnumMember_GetEndPoint(ByVal ceX As CodeElement, ByRef epEnd As EditPoint)
        Dim epStart As EditPoint

        epStart = ceX.GetStartPoint(vsCMPart.vsCMPartNavigate).CreateEditPoint
        epStart.CharRight(ceX.Name.Length)

        epEnd = epStart.CreateEditPoint

    End Sub
    ''' <summary>
    ''' Builds an XML documentation block with "''' " or "/// " prefixes; each continuation line
    ''' gets the prefix plus four spaces, and an empty Summary or Remarks adds no block for that
    ''' part.
    ''' </summary>
    Public Shared Function GetXmlComment(ByVal Summary As String, Optional ByVal Remarks As String = "", Optional ByVal IsVB As Boolean = False) As String

        Dim sMainPrefix As String = ""
        Dim sComment As String = ""
        Dim sRemarks As String = ""
        Dim SPR As String

        SPR = "    "

        sMainPrefix = CType(IIf(IsVB, "''' ", "/// "), String)

        sComment = Summary
        If sComment.Length > 0 Then
            ' One trailing newline is removed first, so it does not turn into an empty indented
            ' line before the closing tag.
            If sComment.Length > 1 AndAlso sComment.Substring(sComment.Length - 2).Equals(vbNewLine) Then
                sComment = sComment.Substring(0, sComment.Length - 2)
            End If
            ' Summary "A" + newline + "B" with IsVB True gives the lines "''' <summary>", "'''
            ' A", "'''     B" and "''' </summary>", each ending in a newline.
            If Not sComment.IndexOf(vbNewLine) = -1 Then
                sComment = sComment.Replace(vbNewLine, vbNewLine & sMainPrefix & SPR)
            End If
            ' The length test covers a Summary that was only a newline, which is empty after the
            ' strip above.
            sComment = CType(IIf(sComment.Length > 0, sMainPrefix & "<summary>" & vbNewLine & sMainPrefix & SPR & sComment & vbNewLine & sMainPrefix & "</summary>" & vbNewLine, ""), String)
        End If

        sRemarks = Remarks
        If sRemarks.Length > 0 Then
            If sRemarks.Length > 1 AndAlso sRemarks.Substring(sRemarks.Length - 2).Equals(vbNewLine) Then
                sRemarks = sRemarks.Substring(0, sRemarks.Length - 2)
            End If
            If Not sRemarks.IndexOf(vbNewLine) = -1 Then
                sRemarks = sRemarks.Replace(vbNewLine, vbNewLine & sMainPrefix & SPR)
            End If
            sRemarks = CType(IIf(sRemarks.Length > 0, sMainPrefix & "<remarks>" & vbNewLine & sMainPrefix & SPR & sRemarks & vbNewLine & sMainPrefix & "</remarks>" & vbNewLine, ""), String)
        End If

        Return sComment & sRemarks

    End Function
    ''' <summary>
    ''' Key and IV strings are turned into bytes with ASCII, one byte per character, and DES needs
    ''' exactly 8 bytes for each, so other lengths make the property setters throw.
    ''' </summary>
    Public Shared Function EncryptData(ByVal inData As String, ByVal sKey As String, ByVal sIV As String) As String

        Dim desType As DES = New DESCryptoServiceProvider
        desType.Mode = CipherMode.CBC
        Dim arInputData() As Byte = ASCIIEncoding.ASCII.GetBytes(inData) 'assume input ANSI
        Dim arKey() As Byte = ASCIIEncoding.ASCII.GetBytes(sKey)
        Dim arIV() As Byte = ASCIIEncoding.ASCII.GetBytes(sIV)
        desType.Key = arKey
        desType.IV = arIV
        Dim trans As ICryptoTransform = desType.CreateEncryptor(desType.Key, desType.IV)
        Dim memStream As New MemoryStream
        memStream.Write(arInputData, 0, arInputData.Length)
        Dim cryptStream As New CryptoStream(memStream, trans, CryptoStreamMode.Write)
        EncryptData = Convert.ToBase64String(memStream.ToArray)

        cryptStream.Close()

    End Function

    ''' <summary>
    ''' Any exception, such as input that is not valid Base64 or a key or IV of the wrong length,
    ''' makes the method return an empty string.
    ''' </summary>
    Public Shared Function DecryptData(ByVal inData As String, ByVal sKey As String, ByVal sIV As String) As String

        Dim sOutData As String = ""
        Try
            Dim decDesType As DES = New DESCryptoServiceProvider
            decDesType.Mode = CipherMode.CBC
            Dim arInputData() As Byte = Convert.FromBase64String(inData) 'assume input encrypted in 64-bit format
            Dim decKey() As Byte = ASCIIEncoding.ASCII.GetBytes(sKey)
            Dim decIV() As Byte = ASCIIEncoding.ASCII.GetBytes(sIV)
            decDesType.Key = decKey
            decDesType.IV = decIV
            Dim decTrans As ICryptoTransform = decDesType.CreateDecryptor(decDesType.Key, decDesType.IV)
            Dim memStream As New MemoryStream
            memStream.Write(arInputData, 0, arInputData.Length)
            Dim arOutData() As Byte
            Dim decCryptStream As New CryptoStream(memStream, decTrans, CryptoStreamMode.Write)
            arOutData = memStream.ToArray
            sOutData = ASCIIEncoding.ASCII.GetString(arOutData)
            decCryptStream.Close()
        Catch ex As Exception
        End Try
        Return sOutData
    End Function

    ''' <summary>
    ''' Prefixes each line of Text with "' " or "// " and ends the result with a newline; "a" +
    ''' newline + "b" with IsVB True gives "' a" and "' b" on two lines.
    ''' </summary>
    Public Shared Function GetStdComment(ByVal Text As String, ByVal IsVB As Boolean) As String

        Dim sMainPrefix As String = ""
        Dim sComment As String = ""

        sMainPrefix = CType(IIf(IsVB, "' ", "// "), String)

        sComment = Text
        If sComment.Length > 0 Then
            If sComment.Length > 1 AndAlso sComment.Substring(sComment.Length - 2).Equals(vbNewLine) Then
                sComment = sComment.Substring(0, sComment.Length - 2)
            End If
            If Not sComment.IndexOf(vbNewLine) = -1 Then
                sComment = sComment.Replace(vbNewLine, vbNewLine & sMainPrefix)
            End If
        End If

        ' An empty Text still yields a bare prefix line.
        Return sMainPrefix & sComment & vbNewLine

    End Function

    ''' <summary>
    ''' Creates the team or personal database by copying the matching template from sSourcePath into
    ''' sDestPath, creating the destination folder if needed; True means a fresh copy was made.
    ''' </summary>
    Public Shared Function CreateDatabaseFromDtd(ByVal IsTeamDatabase As Boolean, ByVal sSourcePath As String, ByVal sDestPath As String) As Boolean

        Dim sFileName As String = ""
        Dim sDtdFile As String = ""

        ' Either path being empty stops the work before any file is touched.
        If sSourcePath.Length = 0 Or sDestPath.Length = 0 Then
            Return False
        End If

        Try
            sDtdFile = sSourcePath
            If Not sDtdFile.EndsWith("\") Then
                sDtdFile += "\"
            End If
            sDtdFile += IIf(IsTeamDatabase, "tdat.dtd", "pdat.dtd").ToString
            sFileName = sDestPath
            If Not sFileName.EndsWith("\") Then
                sFileName += "\"
            End If
            If Not Directory.Exists(sFileName) Then
                Directory.CreateDirectory(sFileName)
            End If
            sFileName += IIf(IsTeamDatabase, "Team.mdb", "Personal.mdb").ToString

            If Not File.Exists(sDtdFile) Then
                MsgBox("Could not create database." & Environment.NewLine & Environment.NewLine _
                    & "The '" & sDtdFile & "' template file required to create the database is missing." & Environment.NewLine _
                    & "A complete CodeSMART reinstall is required in order to correct this problem.", MsgBoxStyle.Exclamation, "CodeSMART")
                Return False
            End If

            ' If the database already exists the user chooses: No deletes it so the template copy
            ' below replaces it, Yes keeps it and the method returns False.
            If File.Exists(sFileName) Then
                Dim sDbType As String = CType(IIf(IsTeamDatabase, "team", "personal"), String)
                If MsgBox("A valid " + sDbType & " database exists at the following location: " + Environment.NewLine + _
                    sDestPath + Environment.NewLine + Environment.NewLine + _
                    "Do you want to use it as your " + sDbType & " database?" + Environment.NewLine + Environment.NewLine + _
                    "Details: Choose 'yes' if you have just upgraded to a new CodeSMART version or you want to share " & _
                    "settings with another CodeSMART edition. Choose 'no' if you want a new " & sDbType & _
                    " database to be generated at a location of your choice.", _
                    MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, "CodeSMART") = MsgBoxResult.No Then

                    Try
                        File.Delete(sFileName)
                    Catch
                        MsgBox("Could not delete existing file. Aborting.", MsgBoxStyle.Critical, "CodeSMART")
                        Return False
                    End Try
                Else
                    Return False
                End If
            End If

            Try
                ' The copy must not find an existing target, which the branch above ensures;
                ' attributes are then reset to Normal so the copied file can be written even if
                ' the template was read-only.
                File.Copy(sDtdFile, sFileName)
                File.SetAttributes(sFileName, FileAttributes.Normal)
            Catch ex As Exception
                MsgBox("There was an error creating the '" + sFileName + "' database." + Environment.NewLine + _
                       Environment.NewLine + _
                       "Error description: " + ex.Message, _
                       MsgBoxStyle.Exclamation, "CodeSMART")
                Return False
            End Try

        Catch ex As Exception
            ' Failures outside the copy step, such as creating the folder, are reported through
            ' ExceptionMessage rather than a plain message box.
            Utils.ExceptionMessage("There was an error creating the '" + sFileName + "' database.", ex)
            Return False
        End Try

        Return True

    End Function
    ''' <summary>
    ''' Dispatches on the element kind to the typed overloads below; any other type element goes
    ''' through the CodeType overload, and anything else uses its plain start point.
    ''' </summary>
    Public Shared Function GetStartPoint(ByVal ceX As CodeElement) As EnvDTE.EditPoint

        If ceX Is Nothing Then
            Return Nothing
        End If

        Select Case ceX.Kind
            Case vsCMElement.vsCMElementClass
                Return GetStartPoint(CType(ceX, CodeClass))

            Case vsCMElement.vsCMElementFunction
                Return GetStartPoint(CType(ceX, CodeFunction))

            Case vsCMElement.vsCMElementProperty
                Return GetStartPoint(CType(ceX, CodeProperty))

            Case Else
                If ceX.IsCodeType Then
                    Return GetStartPoint(CType(ceX, CodeType))
                Else
                    Return ceX.StartPoint.CreateEditPoint
                End If

        End Select

    End Function

    ''' <summary>
    ''' The WholeWithAttributes part starts at any attributes above the function, so inserted text
    ''' goes before them.
    ''' </summary>
    Public Shared Function GetStartPoint(ByVal cfX As CodeFunction) As EnvDTE.EditPoint
        Return cfX.GetStartPoint(vsCMPart.vsCMPartWholeWithAttributes).CreateEditPoint
    End Function

    Public Shared Function GetStartPoint(ByVal cpX As CodeProperty) As EnvDTE.EditPoint
        Return cpX.GetStartPoint(vsCMPart.vsCMPartWholeWithAttributes).CreateEditPoint
    End Function

    Public Shared Function GetStartPoint(ByVal clsX As CodeClass) As EnvDTE.EditPoint
        ' Goes through the CodeType overload and returns a second edit point at the same position.
        Return GetStartPoint(DirectCast(clsX, CodeType)).CreateEditPoint
    End Function

    ''' <summary>
    ''' Starts at the first attribute when there is one, so the attributes stay attached to the
    ''' type.
    ''' </summary>
    Public Shared Function GetStartPoint(ByVal ctX As CodeType) As EnvDTE.EditPoint
        If ctX.Attributes.Count > 0 Then
            Return ctX.Attributes.Item(1).StartPoint.CreateEditPoint
        Else
            Return ctX.StartPoint.CreateEditPoint
        End If
    End Function

    ''' <summary>
    ''' Polls the keyboard rather than waiting for events, so long loops can call it between steps;
    ''' it asks for confirmation only while Ctrl and C are both held down.
    ''' </summary>
    Public Shared Function IsOperationStopRequested() As Boolean
        Dim bCKey As Boolean = (GetAsyncKeyState(Keys.C) And &H8000) = &H8000
        Dim bCtrlKey As Boolean = (GetAsyncKeyState(Keys.ControlKey) And &H8000) = &H8000

        If bCKey And bCtrlKey Then
            ' DefaultButton2 makes No the default, so only an explicit Yes stops the operation.
            Return MsgBox("Do you want to stop the current operation?", _
                MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.DefaultButton2, "CodeSMART") = MsgBoxResult.Yes
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' True only if a top-level window of the completion-pane class exists and is visible; only the
    ''' first such window found is checked.
    ''' </summary>
    Public Shared Function IsIntelliTypeVisible() As Boolean
        Dim hWnd As Integer

        hWnd = FindWindowEx(0, 0, "VsCompletorPane", Nothing)
        If hWnd > 0 Then
            Return IsWindowVisible(hWnd) <> 0
        Else
            Return False
        End If
    End Function


End Class
