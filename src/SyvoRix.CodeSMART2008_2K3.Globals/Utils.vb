Imports EnvDTE
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Public Class Utils
#Region "Module properties and Constants"
    Private Const S_NO_PROJECT_OPEN As String = "No project currently open - cannot use this tool."
    Private Const S_NO_SUPPORTED_PROJECT_IN_SOLUTION As String = "There is no supported project in the current solution - cannot use this tool."
    Private Const S_NO_DESIGNER_OPEN As String = "No active designer window - cannot use this tool."
    Private Const S_NO_DOCUMENT_OPEN As String = "There is no Visual Basic or C# document open - cannot use this tool."
    Private Const S_PROJ_LANG_NOT_OK As String = "The current project language is not supported."
    Public Const S_DOC_LANG_NOT_OK As String = "The current document language is not supported."
    Public Shared bManualUpdateActivated As Boolean '''to signal to the appicationobject that a ScanAndUpdate is internally initiated with the backup and update possibly being informed...
    'VS:
    Public Enum SaveRestoreClipboardOperation
        Save = 0
        Restore = 1
    End Enum

    ''' <summary>
    ''' PureCodeLine is OriginalLine with the trailing comment removed.
    ''' </summary>
    Public Structure LineInfo
        Public OriginalLine As String
        Public PureCodeLine As String
        Public LineNumber As Integer
    End Structure

    'MAIN:
    Private Shared m_wsWorkspace As DAO.Workspace
    Private Shared m_DBTeam As DAO.Database
    Private Shared m_DBPers As DAO.Database
    Private Shared m_SuppGlobal As SolvaRen.CSuppGlobal
#End Region

#Region "Properties"
    Public Shared ReadOnly Property VLogger() As AxVisualLogger.VisualLogger
        Get
            ' Created on first use and then shared by every caller of VLogger.
            If m_SuppGlobal Is Nothing Then
                m_SuppGlobal = New SolvaRen.CSuppGlobal
            End If
            VLogger = m_SuppGlobal.VLogger
        End Get
    End Property
#End Region

#Region "Windows API"
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)
    Private Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)
    Private Declare Function GetAsyncKeyState Lib "user32.dll" (ByVal nVirtKey As Int32) As Short
    Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, ByVal lpsz1 As String, ByVal lpsz2 As String) As Integer
    Private Declare Function IsWindowVisible Lib "user32" (ByVal hwnd As Integer) As Integer
#End Region

#Region "Clipboard"
    '''<summary>
    ''' Saves/Restores the clipboard content.
    '''</summary>
    Public Shared Sub SaveRestoreClipboard(ByVal Operation As SaveRestoreClipboardOperation)
        ' One shared slot for every caller: a second Save overwrites the first, and a Restore
        ' with no earlier Save only empties the clipboard. Only plain text is kept; images and
        ' other formats are not saved and are gone after Restore.
        Static sClipboardText As String = ""
        Dim iData As IDataObject

        Select Case Operation
            Case SaveRestoreClipboardOperation.Save
                ' Reset before reading so that a failed or non-text read leaves nothing behind
                ' for the next Restore.
                sClipboardText = ""
                Try
                    iData = Clipboard.GetDataObject()
                    If Not iData Is Nothing AndAlso iData.GetDataPresent(DataFormats.Text) Then
                        sClipboardText = CStr(iData.GetData(DataFormats.Text))
                    End If
                Catch ee As ExternalException
                    'unable to save clipboard content
                Catch ee2 As NullReferenceException
                    'this bug only appears in VS2003. there is not clipboard.net fix for it!
                End Try

            Case SaveRestoreClipboardOperation.Restore
                Try
                    ' The clipboard is emptied first, so after Restore it holds either the
                    ' saved text or nothing, never what the tool put there in between.
                    Clipboard.SetDataObject("", False)
                Catch e As Exception
                End Try
                ' Empty saved text is not written back; the clipboard stays empty.
                If sClipboardText IsNot Nothing AndAlso sClipboardText.Length > 0 Then
                    Try
                        ' False means the text is not kept on the clipboard after this process
                        ' exits.
                        Clipboard.SetDataObject(sClipboardText, False)
                    Catch ee As ExternalException
                        'unable to restore clipboard content
                    Catch ee2 As NullReferenceException
                        'this bug only appears in VS2003. there is not clipboard.net fix for it!
                    End Try
                End If
        End Select
    End Sub
#End Region

#Region "Exceptions"
    ''' <summary>
    ''' Enters recursively in the exception and fetches the inner exception's description.
    ''' </summary>
    Private Shared Function GetInnerExceptionMessage(ByVal oE As Exception) As String
        Dim sDetail As String
        Dim oIE As Exception
        ' Returns "" for Nothing or when there is no inner exception. Each part it adds starts
        ' on a new line so it can be appended after the stack trace.
        If oE Is Nothing Then
            Return ""
        End If
        oIE = oE.InnerException
        If Not oIE Is Nothing Then
            sDetail = Environment.NewLine + "INNER EXCEPTION: <" + oIE.GetType().ToString + ">, " + oIE.Message
            sDetail += GetInnerExceptionMessage(oIE)
            Return sDetail
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Centralized application DEBUG alert dialog. Only works in _DEBUG version.
    ''' </summary>
    Public Shared Sub DebugLog(ByVal EventDescription As String)
        ' Static: one instance per process, created on the first call.
        Static oSuppGlobal As SolvaRen.CSuppGlobal
        If oSuppGlobal Is Nothing Then
            oSuppGlobal = New SolvaRen.CSuppGlobal
        End If
        If Not oSuppGlobal Is Nothing Then
            oSuppGlobal.DebugLog(EventDescription)
        End If
    End Sub
#End Region

#Region "VS Utils"
    ''' <summary>
    ''' Make a read only file writable.
    ''' </summary>
    ''' <returns>true if it's writable at the end of the function</returns>
    Public Shared Function InsureFileIsModifiable(ByVal DteObject As EnvDTE.DTE, ByVal FileName As String) As Boolean
        Dim oSuppGlobal As SolvaRen.CSuppGlobal
        oSuppGlobal = New SolvaRen.CSuppGlobal
        Return oSuppGlobal.InsureFileIsModifiable(DteObject, FileName)
    End Function

    ''' <summary>
    ''' Yields a language statement without the label - cosmetics
    ''' </summary>
    Public Shared Function GetLineWithoutLabel(ByVal sLine As String) As String
        Dim iPos As Integer = -1

        ' A line with no colon is returned unchanged.
        On Error Resume Next
        iPos = InStr(sLine, ":")

        On Error Resume Next
        If (iPos > 0) Then
            ' The label is removed only when the first colon is followed by a space. Example:
            ' "Retry: x = 1" has iPos 6, Right keeps length - 7 chars and gives "x = 1".
            ' "a:=b" and a colon at the end of the line leave the line unchanged.
            If Mid(sLine, iPos + 1, 1).Equals(" ") Then
                GetLineWithoutLabel = Right(sLine, sLine.Length - iPos - 1).TrimStart

            Else
                GetLineWithoutLabel = sLine
            End If
            Exit Function
        End If
        GetLineWithoutLabel = sLine
    End Function

    ''' <summary>
    ''' Yields a language statement without the comment tail.
    ''' </summary>
    Public Shared Function GetLineWithoutComment(ByVal sLine As String) As LineInfo
        Dim lineData As LineInfo
        Dim iPos As Integer

        lineData.OriginalLine = sLine
        ' The cut is at the first apostrophe. LineNumber is never filled here and stays 0.
        iPos = InStr(sLine, "'")

        If iPos > 0 Then
            ' A line that is only "'" becomes empty.
            If sLine.Length = 1 Then
                lineData.PureCodeLine = ""
            Else
                ' Example: "x = 1 ' note" has iPos 7, giving "x = 1".
                lineData.PureCodeLine = Left(sLine, iPos - 1).TrimEnd
            End If
        Else
            lineData.PureCodeLine = sLine
        End If
        Return lineData
    End Function

    ''Queries the editpoint object to see if it is on an _ line continuation sign
    ''If so, it performs the proper skipping. 
    ''NOTE: to work, the editpoint object should be at start of line
    Public Shared Sub InsureItIsValidLine(ByRef epX As EnvDTE.EditPoint)
        Dim sLine As String = ""

        On Error Resume Next
        ' Leaves epX on the last physical line of the statement. The caller's EditPoint is
        ' moved (ByRef).
        sLine = epX.GetText(epX.LineLength)

        On Error GoTo 0
        ' Only a space followed by underscore counts as continuation; "x_" at the end of a
        ' line does not.
        Do While Right(sLine, 2).Equals(" _") And epX.Line < epX.Parent.EndPoint.Line
            epX.LineDown()
            sLine = epX.GetText(epX.LineLength)
        Loop
    End Sub

    ''Queries the editpoint object to see if it is inside a string
    ''
    ''' <param name="epX">Editpoint object which identifies position. Should be at proper place.</param>
    ''' <param name="Line">Corresponds to the editpoint line. Can also
    ''' be the same as the editpoint line or the call can be faster. Should be valid.</param>
    ''' <param name="Column">Corresponds to the editpoint column. Can also
    ''' be the same as the editpoint column or the call can be faster. Should be valid.</param>
    ''' <returns>TRUE if in a string, FALSE is not or if uncertain</returns>
    Public Shared Function IsInString(ByVal epX As EnvDTE.EditPoint, ByVal Line As Integer, ByVal Column As Integer) As Boolean
        Dim iLineNo As Integer
        Dim sLine As String = ""
        Dim sLine2 As String = ""

        IsInString = False
        ' Moves back to the first line of a continued statement, so a literal opened on an
        ' earlier " _" line is still counted.
        iLineNo = GetValidLine(epX, Line, True)
        On Error Resume Next
        If iLineNo = Line Then
            ' GetLines(Line, Line + 1) returns only line Line because the end line is
            ' exclusive. Column cuts the text at the caret position.
            sLine = Left(epX.GetLines(Line, Line + 1), Column).Trim
        ElseIf iLineNo < Line Then
            ' Lines iLineNo to Line - 1 of the statement, followed by the start of line Line
            ' up to Column.
            sLine = epX.GetLines(iLineNo, Line).Trim
            sLine2 = epX.GetLines(Line, Line + 1)
            If Column > 0 And Column <= sLine2.Length Then
                sLine &= Left(sLine2, Column).Trim
            End If
        End If
        On Error GoTo 0
        If sLine.Length > 0 Then
            ' Odd number of double quotes before the column means the position is inside a
            ' literal. Example: `s = "ab` has 1 quote, so it is True. An escaped "" adds 2 and
            ' leaves the count odd or even as it was. Empty text gives False.
            IsInString = (StrCount(sLine, """") Mod 2 = 0) = False
        End If
    End Function

    '''<summary> count how many occurences in a string </summary>
    Public Shared Function StrCount(ByVal strX As String, ByVal chrX As String) As Long
        Dim iX As Integer
        Dim lRet As Long

        lRet = 0
        ' Counts non-overlapping matches: StrCount("aaaa", "aa") = 2, because the search
        ' resumes after each whole match.
        iX = InStr(strX, chrX)
        Do Until iX <= 0
            lRet += 1
            iX = InStr(iX + chrX.Length, strX, chrX)
        Loop
        Return lRet
    End Function


    ''Gets a standard line content
    ''This is required in VB.Net for lines with an _ continuation
    ''Returns the first available valid line
    ''NOTE: uses the line upwards as priority. If it does not work, it uses it downwards.
    Private Shared Function GetValidLine(ByVal epX As EnvDTE.EditPoint, ByVal iStartLine As Integer, Optional ByVal Upward As Boolean = False) As Integer
        Dim sLine As String = ""
        Dim idx As Integer
        Dim iCount As Integer

        If Upward = True Then
            If iStartLine <= 1 Then
                Return 1 'unsuccessful, returns the 1st avbl ine instead
            Else
                idx = iStartLine - 1 'first try up
                sLine = epX.GetLines(idx, idx + 1)
                Do While Right(sLine, 2).Equals(" _") And idx > 0
                    idx -= 1
                    If idx > 0 Then
                        sLine = epX.GetLines(idx, idx + 1)
                    End If
                Loop
                idx = idx + 1
            End If
        Else   'try down...
            iCount = epX.Parent.EndPoint.Line
            idx = iStartLine
            sLine = epX.GetLines(idx, idx + 1)
            ' Bounded by the document's last line so a trailing " _" cannot walk past the end.
            Do While Right(sLine, 2).Equals(" _") And idx < iCount
                idx += 1
                sLine = epX.GetLines(idx, idx + 1)
            Loop
        End If
        Return idx
    End Function


    ''' <summary>
    ''' Yields if this API declaration has been done in VB
    ''' MUST BE EXECUTED ONLY IF ITS A CODEFUNCTION ONLY VB!
    ''' </summary>
    Public Shared Function IsVBAPIDeclaration(ByVal cfX As EnvDTE.CodeFunction) As Boolean
        Dim epXStart As EnvDTE.EditPoint
        Dim epXEnd As EnvDTE.EditPoint
        Dim epHeaderEnd As EnvDTE.EditPoint
        Dim sX As String = ""
        Dim sDeclarationString As String = ""
        Dim bRet As Boolean = False
        Dim idx As Integer
        Dim idx2 As Integer

        ' Only plain function elements are examined. Any other kind returns False.
        If cfX.Kind = EnvDTE.vsCMElement.vsCMElementFunction Then
            Dim oUtils As New Utils
            ' HasAttribute is an instance method, hence the throwaway Utils.
            If oUtils.HasAttribute(cfX, "DllImport") Then
                bRet = True
            Else
                Try
                    ' First take the start point of the code element (as line-beginning)
                    epXStart = cfX.StartPoint.CreateEditPoint
                    epXEnd = cfX.EndPoint.CreateEditPoint
                    ' Then stop before the body, if the body starts before the end point
                    epHeaderEnd = cfX.GetStartPoint(vsCMPart.vsCMPartBody).CreateEditPoint
                    ' Header only: the lines from the element start up to the line where the
                    ' body begins, so text inside the body cannot produce a false "Declare".
                    If epHeaderEnd.Line < epXEnd.Line Then
                        epXEnd = epHeaderEnd
                    End If
                    Do While epXStart.Line <= epXEnd.Line
                        sDeclarationString &= epXStart.GetLines(epXStart.Line, epXStart.Line + 1)
                        epXStart.LineDown()
                    Loop

                    idx2 = 0
                    ' InStr is 1-based. If the name followed by a space is not found, idx is 0
                    ' and Substring(0, -1) throws, which ends in the catch below.
                    idx = InStr(sDeclarationString, cfX.Name + " ")

                    sX = sDeclarationString.Substring(idx2, idx - idx2)
                    ' Only the text before the name is checked, e.g. "Private Declare Function
                    ' " for "Private Declare Function Foo Lib ...".
                    bRet = InStr(sX.ToUpper, "DECLARE", CompareMethod.Text) > 0
                Catch ' erring to be on the safe side
                    ' Any failure while reading the element counts as an API declaration.
                    bRet = True
                End Try
            End If
        End If

        Return bRet
    End Function

    ''' <summary>
    ''' Yields if this API declaration has been done in CSharp
    ''' MUST BE EXECUTED ONLY IF ITS A CODEFUNCTION ONLY VB!
    ''' </summary>
    Public Shared Function IsCSAPIDeclaration(ByVal cfX As EnvDTE.CodeFunction) As Boolean
        ' C# declarations are recognised only by the attribute; no text scan.
        Dim oUtils As New Utils
        Return oUtils.HasAttribute(cfX, "DllImport")
    End Function

    Private Function HasAttribute(ByVal cfX As EnvDTE.CodeFunction, ByVal sAttribute As String) As Boolean
        Dim ceX As EnvDTE.CodeElement
        Dim bRet As Boolean = False

        For Each ceX In cfX.Attributes
            ' Substring match, so "DllImport", "DllImportAttribute" and a namespace-qualified
            ' name all match. The first hit ends the loop.
            If InStr(ceX.Name, sAttribute) > 0 Then
                bRet = True
                Exit For
            End If
        Next
        Return bRet

    End Function

    ''' <summary>
    ''' Returns the .NET language specific system type name given a system type name
    ''' Example: "string" under VB is "System.String"
    ''' </summary>
    ''' <param name="PrimitiveTypeName">Standard .NET language primitive type reference name</param>
    ''' <param name="LanguageString">The language to be used</param>
    Public Shared Function GetSystemTypeName(ByVal PrimitiveTypeName As String, ByVal LanguageString As String) As String
        Dim sRet As String

        Select Case LanguageString
            Case "Basic" 'This in order to support future languages
                ' The lookup ignores case and surrounding spaces. Unknown names come back
                ' trimmed with their own casing, e.g. "Date" stays "Date".
                Select Case PrimitiveTypeName.ToLower.Trim
                    Case "boolean"
                        sRet = "System.Boolean"
                    Case "byte"
                        sRet = "System.Byte"
                    Case "char"
                        sRet = "System.Char"
                    Case "decimal"
                        sRet = "System.Decimal"
                    Case "double"
                        sRet = "System.Double"
                    Case "integer"
                        sRet = "System.Int32"
                    Case "long"
                        sRet = "System.Int64"
                    Case "object"
                        sRet = "System.Object"
                    Case "single"
                        sRet = "System.Single"
                    Case "short"
                        sRet = "System.Int16"
                    Case "string"
                        sRet = "System.String"
                    Case Else
                        sRet = PrimitiveTypeName.Trim
                End Select
            Case "CSharp"
                Select Case PrimitiveTypeName.ToLower.Trim
                    Case "bool"
                        sRet = "System.Boolean"
                    Case "byte"
                        sRet = "System.Byte"
                    Case "char"
                        sRet = "System.Char"
                    Case "decimal"
                        sRet = "System.Decimal"
                    Case "double"
                        sRet = "System.Double"
                    Case "float"
                        sRet = "System.Single"
                    Case "int"
                        sRet = "System.Int32"
                    Case "long"
                        sRet = "System.Int64"
                    Case "object"
                        sRet = "System.Object"
                    Case "sbyte"
                        sRet = "System.SByte"
                    Case "short"
                        sRet = "System.Int16"
                    Case "string"
                        sRet = "System.String"
                    Case "uint"
                        sRet = "System.UInt32"
                    Case "ulong"
                        sRet = "System.UInt64"
                    Case "ushort"
                        sRet = "System.UInt16"
                    Case Else
                        sRet = PrimitiveTypeName.Trim
                End Select
            ' Only "Basic" and "CSharp" are recognised; any other language string gives "".
            Case Else
                sRet = ""
        End Select
        Return sRet
    End Function

    Public Shared Function GetExecutingAssemblyPath() As String
        Dim iPos As Integer
        Dim sPath As String = ""

        sPath = System.Reflection.Assembly.GetExecutingAssembly.Location
        ' Keeps the trailing backslash: "C:\Tools\Add.dll" gives "C:\Tools\". A path without a
        ' backslash gives "".
        iPos = sPath.LastIndexOf("\")
        sPath = sPath.Substring(0, iPos + 1)
        Return sPath
    End Function

    '''<summary>Get the standard CodeSMART Sourcde Code Control standard message </summary>
    Public Shared ReadOnly Property STANDARD_SCC_MESSAGE() As String
        Get
            Dim nSupp As SolvaRen.CSuppGlobal
            nSupp = New SolvaRen.CSuppGlobal
            Return nSupp.STANDARD_SCC_MESSAGE
        End Get
    End Property

#End Region

#Region "UI Utils"
    '''<summary>
    ''' raises a standard exception messagebox
    ''' </summary>
    Public Shared Sub ExceptionMessage(ByVal Text As String, ByVal ExceptionObject As Exception)
        Dim ProcessError As SolvaRen.CSuppGlobal
        Dim sMsg As String = ""

        ' ExceptionObject must not be Nothing; GetType is called on it directly.
        sMsg = Text + Environment.NewLine + _
                         "DETAILS:" + Environment.NewLine + _
                         "   Exception type: [" + ExceptionObject.GetType.ToString + "] " + Environment.NewLine + _
                         "   " & ExceptionObject.Message + Environment.NewLine & _
                         "STACK TRACE: " & Environment.NewLine & _
                         ExceptionObject.StackTrace + GetInnerExceptionMessage(ExceptionObject)

        ProcessError = New SolvaRen.CSuppGlobal
        ProcessError.ProcessError(sMsg, "", 0, False)
    End Sub

    '''<summary>
    ''' This method just logs text to validstack file
    ''' </summary>
    Public Shared Sub LogOnly(ByVal Text As String)
        Dim ProcessError As SolvaRen.CSuppGlobal

        ProcessError = New SolvaRen.CSuppGlobal
        ProcessError.ProcessError(Text, "", 0, True)
    End Sub

    '''<summary>
    '''raises a standard "no doc is active" messagebox
    '''</summary>
    Public Shared Sub StdNoDocActiveMessage(Optional ByVal OnlyCS As Boolean = False)
        If OnlyCS Then
            MsgBox("The requested operation can only be performed on a C# document." + Environment.NewLine + Environment.NewLine + _
             "Please make sure that a C# document window is active and then try again.", vbOKOnly + vbExclamation, "CodeSMART")
        Else
            MsgBox("The requested operation can only be performed on a Visual Basic or C# document." + Environment.NewLine + Environment.NewLine + _
           "Please make sure that a Visual Basic or C# document window is active and then try again.", vbOKOnly + vbExclamation, "CodeSMART")
        End If

    End Sub

    '''<summary>
    '''raises a standard "no designer is active" messagebox
    '''</summary>
    Public Shared Sub StdNoDesActiveMessage()
        MsgBox("The requested operation can only be performed on a designer." + Environment.NewLine + Environment.NewLine + _
         "Please make sure that a designer window is active and then try again.", vbOKOnly + vbExclamation, "CodeSMART")
    End Sub

    '''<summary>
    '''raises a standard "not impl yet" messagebox
    '''</summary>
    Public Shared Sub NotImplementedYet()
        MsgBox("Not implemented yet.", vbOKOnly + vbInformation, "CodeSMART")
    End Sub

    '''<summary>
    ''' Checks if the passed project belongs to the VB or C# category.
    ''' </summary>
    Public Shared Function IsProjLangOK(ByVal oProject As EnvDTE.Project, Optional ByVal NoMsgBox As Boolean = False) As Boolean
        Dim bRet As Boolean = False

        ' Nothing returns False without a message box even when NoMsgBox is False.
        If oProject Is Nothing Then Return False
        Try
            ' Or evaluates both sides, so CodeModel is read twice. Any exception, e.g. a
            ' project without a code model, counts as unsupported.
            bRet = oProject.CodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Or _
                              oProject.CodeModel.Language = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
        Catch ee As Exception
            'nop
        End Try
        If Not bRet And Not NoMsgBox Then
            MsgBox(S_PROJ_LANG_NOT_OK, vbOKOnly + MsgBoxStyle.Exclamation, "CodeSMART")
        End If
        Return bRet
    End Function

    '''<summary>
    ''' Checks if the passed document belongs to the VB or C# category.
    ''' </summary>
    Public Shared Function IsDocLangOK(ByVal oDocument As EnvDTE.Document, Optional ByVal NoMsgBox As Boolean = False) As Boolean
        Dim bRet As Boolean = False

        ' Nothing returns False silently, as in IsProjLangOK.
        If oDocument Is Nothing Then Return False
        Try
            ' These are the same two language ids that GetActiveDocumentLanguageType maps to
            ' Visual Basic and C#.
            bRet = oDocument.ProjectItem.FileCodeModel.Language = _
                               "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Or _
                               oDocument.ProjectItem.FileCodeModel.Language = _
                               "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"

        Catch ee As Exception
            'nop
        End Try
        If Not bRet And Not NoMsgBox Then
            MsgBox(S_DOC_LANG_NOT_OK, vbOKOnly + MsgBoxStyle.Exclamation, "CodeSMART")
        End If
        Return bRet

    End Function

    '''<summary>
    ''' Checks if the active project belongs to the VB or C# category
    ''' and shows a message box if its not:
    ''' </summary>
    Public Shared Function IsActiveProjectOK(ByVal dteMain As EnvDTE.DTE) As Boolean
        Dim bRet As Boolean = False
        Dim oProject As EnvDTE.Project
        Dim ary As Array

        Try
            ary = dteMain.ActiveSolutionProjects
            ' An empty selection is turned into an exception so it shows the same message as a
            ' failed read.
            If ary.Length = 0 Then
                Throw (New Exception)
            End If
        Catch ee As Exception
            MsgBox("The requested operation can only be performed on Visual Basic or C# projects." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                   "Please make sure that a Visual Basic or C# project is active and then try again.", vbOKOnly + MsgBoxStyle.Exclamation, "CodeSMART")
            Return bRet
        End Try

        ' Only the first selected project is checked.
        oProject = ary.GetValue(0)
        ' NoMsgBox is True so that only the project-specific message below is shown, never
        ' both.
        If Utils.IsProjLangOK(oProject, True) = False Then
            MsgBox("The requested operation can only be performed on Visual Basic or C# projects." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                   "Please make sure that a Visual Basic or C# project is active and then try again.", vbOKOnly + MsgBoxStyle.Exclamation, "CodeSMART")
        Else
            bRet = True
        End If


        Return bRet
    End Function


    ''' <summary>
    ''' We avoid front-end tools to be started if there is no project supported type project, but only for C++
    ''' </summary>
    Public Shared Function IsSupportedProjectInSolution(ByVal DteObject As EnvDTE.DTE, Optional ByVal NoMsgBox As Boolean = False) As Boolean
        Dim bRet As Boolean
        Dim oCurrProject As EnvDTE.Project
        Dim sProjectLanguage As String = ""
        Dim sProjectKind As String = ""

        bRet = False
        If Not DteObject.Solution Is Nothing Then
            Try
                ' This pass only probes whether Projects can be enumerated; the values it
                ' reads are discarded. If enumeration throws, the result is False with no
                ' message box.
                For Each oCurrProject In DteObject.Solution.Projects
                    Try
                        sProjectLanguage = oCurrProject.CodeModel.Language
                    Catch ee As Exception
                    End Try
                Next
            Catch ee As Exception
                Exit Function
            End Try

            For Each oCurrProject In DteObject.Solution.Projects
                Try
                    sProjectLanguage = oCurrProject.CodeModel.Language
                Catch ee As Exception
                    ' Reset so a project whose code model cannot be read does not reuse the
                    ' previous project's language.
                    sProjectLanguage = ""
                End Try
                Select Case sProjectLanguage
                    Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}", "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
                        bRet = True
                        Exit For
                End Select
                Try
                    sProjectKind = oCurrProject.Kind

                    ' A project of this kind is accepted even when its language is not one of
                    ' the two above.
                    If sProjectKind.Equals("{7D353B21-6E36-11D2-B35A-0000F81F0C06}") Then
                        bRet = True
                        Exit For
                    End If
                Catch
                End Try

            Next
        Else
            ' No solution returns False without a message box.
            Exit Function
        End If
        If Not bRet And Not NoMsgBox Then
            MsgBox(S_NO_SUPPORTED_PROJECT_IN_SOLUTION, vbOKOnly + MsgBoxStyle.Exclamation, "CodeSMART")
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Checks if a solution is open
    ''' </summary>
    Public Shared Function IsProjectOpen(ByVal DteObject As EnvDTE.DTE, Optional ByVal NoMsgBox As Boolean = False) As Boolean
        ' Counts projects, so an open solution with no projects is reported as "no project".
        ' Solution must not be Nothing.
        If DteObject.Solution.Projects.Count = 0 Then 'there is a solution open?
            If Not NoMsgBox Then
                MsgBox(S_NO_PROJECT_OPEN, vbOKOnly + MsgBoxStyle.Exclamation, "CodeSMART")
            End If
            Return False
        End If
        Return True
    End Function

    '''<summary>
    '''Gets the language from the active document and checks it.
    '''</summary>
    Public Shared Function GetActiveDocumentLanguageType(ByVal DteObject As EnvDTE.DTE) As ELanguageType
        Dim sLanguageString As String = ""

        ' No active document, no project item or no code model all end up as eltOther.
        Try
            sLanguageString = DteObject.ActiveDocument.ProjectItem.FileCodeModel.Language
        Catch ee As Exception
            sLanguageString = ""
        End Try
        Select Case sLanguageString

            Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
                Return ELanguageType.eltVBasic

            Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
                Return ELanguageType.eltCSharp

            Case Else
                Return ELanguageType.eltOther
        End Select
    End Function

    '''<summary>
    '''Gets the language from the active document and checks it against a list of language type.
    '''</summary>
    Public Shared Function IsActiveDocumentLanguageSupported(ByVal DteObject As EnvDTE.DTE, ByVal SupportedLanguages As ELanguageType) As Boolean
        Dim eltLanguage As ELanguageType

        eltLanguage = GetActiveDocumentLanguageType(DteObject)
        ' True when every bit of the detected type is set in SupportedLanguages, so callers
        ' combine the accepted types with Or.
        If (eltLanguage And SupportedLanguages) = eltLanguage Then
            Return True

        Else
            Return False

        End If


    End Function
#End Region

#Region "CS code elements specifics"
    '''<summary>
    '''yields if this is a CSharp enum member
    '''</summary>
    Public Shared Function CSEnumMember_IsIt(ByVal ceX As EnvDTE.CodeElement) As Boolean
        Dim ceP As EnvDTE.CodeElement
        Dim bRet As Boolean = False

        ' Only elements whose language id is the one mapped to C# in
        ' GetActiveDocumentLanguageType.
        If ceX.Language = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}" Then
            If ceX.Kind = EnvDTE.vsCMElement.vsCMElementVariable Then
                ceP = CType(ceX, EnvDTE.CodeVariable).Parent
                If ceP.Kind = EnvDTE.vsCMElement.vsCMElementEnum Then
                    bRet = True
                End If
            End If
        End If
        Return bRet
    End Function

    '''<summary>
    '''gets the CSharp enum member endpoint
    '''optimized
    '''</summary>
    Public Shared Sub CSEnumMember_GetEndPoint(ByVal ceX As EnvDTE.CodeElement, ByRef epEnd As EnvDTE.EditPoint)
        Dim ep As EnvDTE.EditPoint

        ' The end is the navigate point plus the name length, i.e. just after the member name.
        ' An initializer is excluded: for "Red = 2" the point ends after "Red".
        ep = ceX.GetStartPoint(vsCMPart.vsCMPartNavigate).CreateEditPoint
        ep.CharRight(ceX.Name.Length)
        ' The caller receives a new EditPoint; ep itself is not handed out.
        epEnd = ep.CreateEditPoint
    End Sub

    ''' <summary>
    ''' Accepting a summary and a remarks string (if any, otherwise an empty string) calculates an inline XML comment chunk, which
    ''' is appropriately formatted according to the codelanguage passed.
    ''' </summary>
    ''' <param name="Summary">Clearly a summary to be appended to the &lt;summary&gt; tag. Might be empty string.</param>
    ''' <param name="Remarks">Clearly a remarks to be appended to the &lt;remarks&gt; tag. Might be empty string.</param>
    ''' <param name="IsVB">True = VB, False = CS</param>
    ''' <remarks>Any trailing "standard" comment character is dropped and a comment pad is added everytime a new line is found...</remarks>
    Public Shared Function GetXmlComment(ByVal Summary As String, ByVal Remarks As String, ByVal IsVB As Boolean) As String
        Dim sCommChar As String = ""
        Dim sCommPad As String = ""
        Dim sRemarksLine As String = ""
        Dim sSummaryLine As String = ""

        sSummaryLine = ""
        sRemarksLine = ""
        sCommPad = "    "
        sCommChar = IIf(IsVB, "''' ", "/// ")

        sSummaryLine = Summary

        If sSummaryLine.Length > 0 Then
            ' One trailing CRLF is dropped so the closing tag does not follow an empty comment
            ' line.
            If sSummaryLine.Length >= 2 AndAlso sSummaryLine.Substring(sSummaryLine.Length - 2).Equals(vbCrLf) Then
                sSummaryLine = sSummaryLine.Substring(0, sSummaryLine.Length - 2)
            End If
            If sSummaryLine.IndexOf(vbCrLf) <> -1 Then
                ' Every inner line break gets the comment marker plus a 4-space pad. Example,
                ' VB, "A" & vbCrLf & "B" gives "''' <summary>", "'''     A", "'''     B", "'''
                ' </summary>", each ending in CRLF.
                sSummaryLine = sSummaryLine.Replace(vbCrLf, vbCrLf + sCommChar + sCommPad)
            End If
            ' False only when the text was just a CRLF; that block is then omitted.
            sSummaryLine = IIf(sSummaryLine.Length > 0, sCommChar + "<summary>" + vbCrLf + _
            sCommChar + sCommPad + sSummaryLine + vbCrLf + sCommChar + "</summary>" + vbCrLf, _
            "")
        End If

        sRemarksLine = Remarks
        If sRemarksLine.Length > 0 Then
            If sRemarksLine.Length >= 2 AndAlso sRemarksLine.Substring(sRemarksLine.Length - 2).Equals(vbCrLf) Then
                sRemarksLine = sRemarksLine.Substring(0, sRemarksLine.Length - 2)
            End If
            If sRemarksLine.IndexOf(vbCrLf) <> -1 Then
                sRemarksLine = sRemarksLine.Replace(vbCrLf, vbCrLf + sCommChar + sCommPad)
            End If
            sRemarksLine = IIf(sRemarksLine.Length > 0, sCommChar + "<remarks>" + vbCrLf + _
            sCommChar + sCommPad + sRemarksLine + vbCrLf + sCommChar + "</remarks>" + vbCrLf, _
            "")
        End If
        ' Both parts empty gives "". Each block present ends with CRLF.
        Return sSummaryLine + sRemarksLine

    End Function

    ''' <summary>
    ''' Implements a pretty basic data decrypter.
    ''' </summary>
    Public Shared Function DecryptData(ByVal inData As String, ByVal sKey As String, ByVal sIV As String) As String
        Dim dRet As String = ""

        Try
            Dim cs As CryptoStream
            'Clculates the decrypted  string
            Dim oDes As DES = New DESCryptoServiceProvider
            oDes.Mode = CipherMode.CBC

            'Gets data
            Dim buffer() As Byte = Convert.FromBase64String(inData)
            Dim bIV() As Byte

            'get the key and IV as ASCII values
            Dim bKey() As Byte = Encoding.ASCII.GetBytes(sKey)
            bIV = Encoding.ASCII.GetBytes(sIV)

            'Set the Key and IV
            oDes.Key = bKey
            oDes.IV = bIV

            Dim ms As MemoryStream
            Dim decryptbuffer() As Byte
            Dim desdencrypt As ICryptoTransform = oDes.CreateDecryptor(oDes.Key, oDes.IV)

            'Stash the data into a memory stream
            ms = New MemoryStream
            ms.Write(buffer, 0, buffer.Length)
            cs = New CryptoStream(ms, desdencrypt, CryptoStreamMode.Write)

            'Get the decrypted stream
            decryptbuffer = ms.ToArray
            dRet = System.Text.Encoding.ASCII.GetString(decryptbuffer)
            cs.Close()

        Catch ee As Exception

        End Try

        Return dRet
    End Function

    ''' <summary>
    '''  Implements a pretty basic data encrypter.
    ''' </summary>
    Public Shared Function EncryptData(ByVal inData As String, ByVal sKey As String, ByVal sIV As String) As String
        Dim oDes As DES
        Dim cs As CryptoStream
        Dim buffer() As Byte
        Dim bIV() As Byte
        Dim bKey() As Byte
        Dim ms As MemoryStream
        Dim dRet As String = ""

        oDes = New DESCryptoServiceProvider
        oDes.Mode = CipherMode.CBC

        buffer = Encoding.ASCII.GetBytes(inData)
        ' Same 8-character ASCII rule as DecryptData. Here a wrong length throws to the
        ' caller.
        bKey = Encoding.ASCII.GetBytes(sKey)
        bIV = Encoding.ASCII.GetBytes(sIV)

        'Need to set like this since .key is byte() and me.key is string
        oDes.Key = bKey
        oDes.IV = bIV

        Dim encryptbuffer() As Byte
        Dim encdencrypt As ICryptoTransform = oDes.CreateEncryptor(oDes.Key, oDes.IV)

        'Stash the data into a memory stream
        ms = New MemoryStream
        ms.Write(buffer, 0, buffer.Length)
        cs = New CryptoStream(ms, encdencrypt, CryptoStreamMode.Write)

        encryptbuffer = ms.ToArray

        'Convert to string from byte array & set resulting stream as the object string
        dRet = Convert.ToBase64String(encryptbuffer)

        'Close CS
        cs.Close()

        Return dRet
    End Function

#End Region

#Region "Standard comments and headers"
    ''' <summary>
    ''' Turns the passed text into a standard (non-XML) comment for the given language.
    '''</summary>
    Public Shared Function GetStdComment(ByVal Text As String, ByVal IsVB As Boolean) As String
        Dim sCommChar As String = ""
        Dim sLine As String = ""

        ' Empty text still gives a marker and CRLF: "" becomes "' " & vbCrLf in VB.
        sCommChar = IIf(IsVB, "' ", "// ")
        'header & function description
        sLine = Text
        If sLine.Length > 0 Then
            If sLine.Length >= 2 AndAlso sLine.Substring(sLine.Length - 2).Equals(vbCrLf) Then
                sLine = sLine.Substring(0, sLine.Length - 2)
            End If
            If sLine.IndexOf(vbCrLf) <> -1 Then
                ' Example: "a" & vbCrLf & "b" with IsVB False gives "// a", "// b".
                sLine = sLine.Replace(vbCrLf, vbCrLf & sCommChar)
            End If
        End If
        Return sCommChar & sLine & vbCrLf
    End Function
#End Region

#Region "Create database from DTD"
    Public Shared Function CreateDatabaseFromDtd(ByVal IsTeamDatabase As Boolean, ByVal sSourcePath As String, ByVal sDestPath As String) As Boolean
        Dim bExists As Boolean
        Dim bDtdExists As Boolean
        Dim sDtdPath As String = ""
        Dim sMdbPath As String = ""

        CreateDatabaseFromDtd = False

        ' Either path empty returns False and shows no message.
        If Not (sSourcePath.Length = 0 Or sDestPath.Length = 0) Then
            Try
                sDtdPath = sSourcePath
                If Not sDtdPath.EndsWith("\") = True Then
                    sDtdPath &= "\"
                End If
                ' IIf returns Object, hence ToString before appending.
                sDtdPath &= IIf(IsTeamDatabase = True, "tdat.dtd", "pdat.dtd").ToString
                sMdbPath = sDestPath
                If Not sMdbPath.EndsWith("\") = True Then
                    sMdbPath &= "\"
                End If
                If Not Directory.Exists(sMdbPath) Then
                    ' The destination folder is created before the template is checked, so it
                    ' stays even if creation stops below.
                    Directory.CreateDirectory(sMdbPath)
                End If
                sMdbPath &= IIf(IsTeamDatabase = True, "Team.mdb", "Personal.mdb").ToString

                bDtdExists = File.Exists(sDtdPath)
                If Not bDtdExists Then
                    MsgBox("Could not create database." + vbCrLf + vbCrLf + _
                           "The '" & sDtdPath & "'" & " template file required to create the database is missing." & vbCrLf & _
                           "A complete CodeSMART reinstall is required in order to correct this problem.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "CodeSMART")
                    Exit Function
                End If

                bExists = File.Exists(sMdbPath)

                ' An existing database is never overwritten silently. Yes keeps it and returns
                ' False because nothing new was created. No deletes it and copies the template
                ' again.
                If bExists Then
                    Dim sAsk As String = IIf(IsTeamDatabase, "team", "personal")
                    If MsgBox("A valid " & sAsk & " database exists at the following location: " & vbCrLf & sDestPath & vbCrLf & vbCrLf & _
                              "Do you want to use it as your " & sAsk & " database?" & vbCrLf & vbCrLf & _
                              "Details: Choose 'yes' if you have just upgraded to a new CodeSMART version or you want to share settings with another CodeSMART edition. " & _
                              "Choose 'no' if you want a new " & sAsk & " database to be generated at a location of your choice.", _
                              MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "CodeSMART") = MsgBoxResult.No _
                        Then
                        Try
                            File.Delete(sMdbPath)

                        Catch ee As Exception
                            MsgBox("Could not delete existing file. Aborting.", MsgBoxStyle.Critical, "CodeSMART")
                            Exit Function

                        End Try
                    Else
                        Exit Function

                    End If
                End If

                Try
                    File.Copy(sDtdPath, sMdbPath)
                    ' Clears attributes such as read-only that the copy takes over from the
                    ' template file.
                    File.SetAttributes(sMdbPath, FileAttributes.Normal)

                Catch ee As Exception
                    MsgBox("There was an error creating the '" & sMdbPath & "' database." & vbCrLf & vbCrLf & _
                                  "Error description: " & ee.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "CodeSMART")
                    Exit Function
                End Try

            Catch ee2 As Exception
                Call ExceptionMessage("There was an error creating the '" & sMdbPath & "' database.", ee2)
                Exit Function

            End Try
            CreateDatabaseFromDtd = True
        End If

    End Function
#End Region

    Public Shared Function IsOperationStopRequested() As Boolean
        On Error Resume Next
        Dim bKeyCDown As Boolean
        Dim bKeyCntrlDown As Boolean

        IsOperationStopRequested = False
        ' High bit of GetAsyncKeyState means the key is down right now. The C and Ctrl keys
        ' must be held together.
        bKeyCDown = (GetAsyncKeyState(Keys.C) And &H8000) = &H8000
        bKeyCntrlDown = (GetAsyncKeyState(Keys.ControlKey) And &H8000) = &H8000

        If bKeyCDown And bKeyCntrlDown Then
            ' DefaultButton2 makes No the default, so an accidental Enter does not stop the
            ' operation.
            If MsgBox("Do you want to stop the current operation?", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, "CodeSMART") = MsgBoxResult.Yes Then
                IsOperationStopRequested = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Verify if IntelliType is visible:
    ''' Only works for C#. Not supported by VB IDE.
    ''' </summary>
    Public Shared Function IsIntelliTypeVisible() As Boolean
        Dim iRet As Integer
        Dim classname As String
        Dim winName As String
        Dim bRet As Boolean = False

        classname = "VsCompletorPane"
        winName = Nothing

        ' Searches top-level windows by class name only; no window or a hidden one gives
        ' False.
        iRet = FindWindowEx(0, 0, classname, winName)
        If (iRet > 0) Then
            bRet = (IsWindowVisible(iRet) <> 0)
        End If

        Return bRet
    End Function

End Class
