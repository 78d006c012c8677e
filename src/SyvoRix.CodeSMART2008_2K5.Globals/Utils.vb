' Shared helpers for code that drives Visual Studio through EnvDTE. They check that the open
' solution, the active project and the active document use one of the two code-model languages the
' code recognises. They read source text through edit points to step over VB line continuations,
' strip labels and comments, detect string literals, and build XML or plain comment blocks. Errors
' and debug text go to CSuppGlobal helpers, a text log under My Documents, or the Win32 debug
' stream. Other helpers copy a template into a new database file, save and restore clipboard text
' around an operation, find element start points that include attributes, and poll keys and
' windows through Win32 calls.
Imports Microsoft.VisualStudio.CommandBars
Public Class Utils
  '------------------------------------------------
  Private Const S_NO_PROJECT_OPEN As String = "No project currently open - cannot use this tool."
  Private Const S_NO_SUPPORTED_PROJECT_IN_SOLUTION As String = "There is no supported project in the current solution - cannot use this tool."
  Private Const S_NO_DESIGNER_OPEN As String = "No active designer window - cannot use this tool."
  Private Const S_NO_DOCUMENT_OPEN As String = "There is no Visual Basic or C# document open - cannot use this tool."
#Region "Error message defintions"
  Private Const S_PROJ_LANG_NOT_OK As String = "The current project language is not supported."
  Public Const S_DOC_LANG_NOT_OK As String = "The current document language is not supported."
  ''' <summary>
  ''' The OutputDebugStringA alias takes an ANSI string, so each string passed through ODS is
  ''' converted to the system code page before an attached debugger sees it.
  ''' </summary>
  Private Declare Sub ApiOutputDebugString Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)
  Private Declare Sub Sleep Lib "kernel32" Alias "Sleep" (ByVal dwMilliseconds As Long)
  Private Declare Function GetAsyncKeyState Lib "user32.dll" (ByVal nVirtKey As Integer) As Short
  ' Mono can't hand over Nothing for a ByVal String of a Declare; as LPStr it goes as a null pointer.
  Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, ByVal lpsz1 As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpsz2 As String) As Integer
  Private Declare Function IsWindowVisible Lib "user32" (ByVal hwnd As Int32) As Int32
#End Region
  Public Shared bManualUpdateActivated As Boolean
  Private Shared m_wsWorkspace As DAO.Workspace
  Private Shared m_DBTeam As DAO.Database
  Private Shared m_DBPers As DAO.Database
#Region "Misc public definitions"
  ''' <summary>
  ''' GetLineWithoutComment fills OriginalLine and PureCodeLine. It does not set LineNumber, so that
  ''' field stays 0 unless the caller fills it.
  ''' </summary>
  Public Structure LineInfo
    Public OriginalLine As String
    Public PureCodeLine As String
    Public LineNumber As Integer
  End Structure
  ''' <summary>
  ''' Selects the mode of SaveRestoreClipboard. A Save call must come before the matching Restore
  ''' call, because Restore only replays the text the last Save captured.
  ''' </summary>
  Public Enum SaveRestoreClipboardOperation
    Save
    Restore
  End Enum
  '------------------------------------------------
#End Region
#Region "Misc global functions"
  ''' <summary>
  ''' Builds a multi-line text listing of the current call stack, one indented frame per line,
  ''' starting with a newline. Frames whose method is named GetCallStack are left out.
  ''' </summary>
  Public Shared Function GetCallStack() As String

    Dim sReturn As String
    Dim intRelativeLevel As Integer
    Dim sCallStack As String
    Dim intFrame As Integer
    Dim oFrame As System.Diagnostics.StackFrame
    Dim PositionInOFrame As Integer

    sReturn = System.Environment.NewLine
    intRelativeLevel = 0

    ' Passing True asks StackTrace to collect file and line information, which appears in each
    ' frame's text when symbols are available.
    With New System.Diagnostics.StackTrace(True)
      For intFrame = intRelativeLevel To .FrameCount - 1
        oFrame = .GetFrame(intFrame)
        ' The comparison is by method name only, so this frame is left out and so is any other
        ' method called GetCallStack.
        If oFrame.GetMethod.Name <> "GetCallStack" Then

          ' If formatting a frame throws, the frame gets an empty string and the length check
          ' below drops it instead of aborting the whole trace.
          Try
            sCallStack = oFrame.ToString
          Catch
            sCallStack = ""
          End Try

          If sCallStack.Length > 0 Then
            ' A frame with no symbols formats like "Foo at offset 12 in file:line:column <filename
            ' unknown>:0:0" plus a newline. Cutting at the marker keeps "Foo at offset 12", which
            ' becomes "Foo at offset 12 (no source)". The newline that the cut removed is added
            ' back.
            PositionInOFrame = sCallStack.IndexOf(" in file:line:column <filename unknown>:0:0")

            If PositionInOFrame >= 0 Then
              sCallStack = sCallStack.Substring(0, PositionInOFrame) & " (no source)" & System.Environment.NewLine
            End If

            sReturn &= "    " & sCallStack
          End If

        End If
      Next
    End With

    Return sReturn

  End Function
#End Region

#Region "Global variables"
  Private Shared m_SuppGlobal As CyvaTor.CSuppGlobal

  ''' <summary>
  ''' Creates the shared CSuppGlobal helper on first use and reuses it for every later call, so all
  ''' callers get the logger from the same instance.
  ''' </summary>
  Public Shared ReadOnly Property VLogger() As AxVisualLogger.VisualLogger
    Get
      If m_SuppGlobal Is Nothing Then m_SuppGlobal = New CyvaTor.CSuppGlobal
      Return m_SuppGlobal.VLogger()
    End Get
  End Property

  ''' <summary>
  ''' Keeps only plain text across a Save/Restore pair. Clipboard content in any other format is
  ''' lost when Restore runs.
  ''' </summary>
  Public Shared Sub SaveRestoreClipboard(ByVal Operation As SaveRestoreClipboardOperation)
    ' Static local, so the captured text survives from the Save call until the later Restore call
    ' and is shared by all callers.
    Static sTextInClipboard As String = ""
    Dim idata As System.Windows.Forms.IDataObject
    Select Case Operation
      Case SaveRestoreClipboardOperation.Save
        ' Reset first, so that a failed read or a non-text clipboard leaves nothing for Restore to
        ' put back.
        sTextInClipboard = ""
        Try
          idata = System.Windows.Forms.Clipboard.GetDataObject
          If Not idata Is Nothing Then
            ' Only the Text format is captured. Images or file lists are not kept.
            If idata.GetDataPresent(System.Windows.Forms.DataFormats.Text) Then
              sTextInClipboard = CStr(idata.GetData(System.Windows.Forms.DataFormats.Text))
            End If
          End If
        Catch ex As System.Runtime.InteropServices.ExternalException
        Catch ex2 As System.NullReferenceException
        End Try
      Case SaveRestoreClipboardOperation.Restore
        'Clear current clipboard contents
        Try
          ' Restore always empties the clipboard, even when nothing was saved. Passing False means
          ' the data is not kept after the process exits.
          System.Windows.Forms.Clipboard.SetDataObject("", False)
        Catch
        End Try

        'Restore previous contents if any
        If Not sTextInClipboard Is Nothing Then
          ' An empty snapshot leaves the clipboard empty rather than setting an empty string
          ' again.
          If sTextInClipboard.Length > 0 Then
            Try
              System.Windows.Forms.Clipboard.SetDataObject(sTextInClipboard, False)
            Catch ex As System.Runtime.InteropServices.ExternalException
            Catch ex2 As System.NullReferenceException
            End Try
          End If
        End If
    End Select
  End Sub

  ''' <summary>
  ''' Walks the InnerException chain recursively and adds one "INNER EXCEPTION" line per level. For
  ''' outer→A→B the result has a line for A followed by a line for B. With no inner exception the
  ''' result is empty.
  ''' </summary>
  Private Shared Function GetInnerExceptionMessage(ByVal oE As System.Exception) As String
    If oE Is Nothing Then Return ""
    Dim oInner As System.Exception = oE.InnerException
    If Not oInner Is Nothing Then
      Return System.Environment.NewLine & "INNER EXCEPTION: <" & oInner.GetType.ToString & ">, " & oInner.Message & GetInnerExceptionMessage(oInner)
    End If
    Return ""
  End Function

  ''' <summary>
  ''' The static helper is created on the first call and reused, so every DebugLog call in the
  ''' process goes through one CSuppGlobal instance.
  ''' </summary>
  Public Shared Sub DebugLog(ByVal EventDescription As String)
    Static oSuppGlobal As CyvaTor.CSuppGlobal
    If oSuppGlobal Is Nothing Then oSuppGlobal = New CyvaTor.CSuppGlobal
    If Not oSuppGlobal Is Nothing Then oSuppGlobal.DebugLog(EventDescription)
  End Sub

  Public Shared Function InsureFileIsModifiable(ByVal DteObject As EnvDTE.DTE, ByVal FileName As String) As Boolean
    Dim oCSuppGlobal As CyvaTor.CSuppGlobal = New CyvaTor.CSuppGlobal
    ' Creates a fresh CSuppGlobal and returns its answer unchanged.
    InsureFileIsModifiable = oCSuppGlobal.InsureFileIsModifiable(DteObject, FileName)
  End Function

  ''' <summary>
  ''' Removes a leading "label:" when the colon is followed by a space. For "lbl: x = 1;" the colon
  ''' is at 4, the next char is a space, Right keeps the last 11-4-1=6 chars, and the result is "x =
  ''' 1;".
  ''' </summary>
  Public Shared Function GetLineWithoutLabel(ByVal sLine As String) As String 'it is used for CS code
    Dim iPosition As Integer = -1
    'if there is a label on the first position
    On Error Resume Next
    iPosition = InStr(sLine, ":")
    On Error Resume Next
    If iPosition > 0 Then
      ' Only the first colon is examined. "a ? b:c" has a non-space after it, so the line comes
      ' back unchanged.
      If Mid(sLine, iPosition + 1, 1).Equals(" ") Then  'check for a char immediately successive, it must be an empty char
        Return Right(sLine, sLine.Length - iPosition - 1).TrimStart
      Else
        'else it is the ternary operator AKA IIF
        Return sLine
      End If
    Else
      Return sLine
    End If
  End Function


  ''' <summary>
  ''' Cuts the line at its first apostrophe and trims trailing blanks. For "x = 1 ' note" the
  ''' apostrophe is at 7, Left keeps 6 chars, and PureCodeLine becomes "x = 1". A line with no
  ''' apostrophe is copied as is.
  ''' </summary>
  Public Shared Function GetLineWithoutComment(ByVal sLine As String) As LineInfo  ' it is used for VB
    Dim oLineStructure As New LineInfo
    Dim iPosition As Integer

    oLineStructure.OriginalLine = sLine
    iPosition = InStr(sLine, "'")
    If iPosition > 0 Then
      ' A line that is only an apostrophe gives an empty code part.
      If sLine.Length = 1 Then
        oLineStructure.PureCodeLine = ""
      Else
        oLineStructure.PureCodeLine = Left(sLine, iPosition - 1).TrimEnd
      End If
    Else
      oLineStructure.PureCodeLine = sLine
    End If
    Return oLineStructure
  End Function
  ''' <summary>
  ''' Moves the caller's edit point down in place until it sits on the last physical line of a VB
  ''' statement, that is, a line that does not end with " _".
  ''' </summary>
  Public Shared Sub InsureItIsValidLine(ByRef epX As EnvDTE.EditPoint)
    Dim sLine As String = ""
    On Error Resume Next
    sLine = epX.GetText(epX.LineLength)
    On Error GoTo 0
    ' Stops at the document's last line, so a trailing continuation cannot push the point past the
    ' end. Only the first read has its errors suppressed.
    While Right(sLine, 2).Equals(" _") And epX.Line < epX.Parent.EndPoint.Line
      epX.LineDown()
      sLine = epX.GetText(epX.LineLength)
    End While
  End Sub

  ''' <summary>
  ''' Decides whether the Column position on Line lies inside a string literal. It counts double
  ''' quotes from the start of the logical statement (found by walking up over " _" continuations)
  ''' to that column. An odd count means inside.
  ''' </summary>
  Public Shared Function IsInString(ByVal epX As EnvDTE.EditPoint, ByVal Line As Integer, ByVal Column As Integer) As Boolean
    Dim sPartOfLine As String = ""
    Dim sCharFromLine As String = ""
    Dim boolReturn As Boolean = False
    Dim iValidLine As Integer

    ' Upward search returns the first physical line of the statement that contains Line. If Line
    ' starts its own statement, it returns Line itself.
    iValidLine = GetValidLine(epX, Line, True)

    On Error Resume Next
    If iValidLine = Line Then
      ' For `x = "a b"` and Column 6, Left gives `x = "a`, which holds one quote, so the result is
      ' True.
      sPartOfLine = Left(epX.GetLines(Line, Line + 1), Column).Trim()
    ElseIf iValidLine < Line Then
      sPartOfLine = epX.GetLines(iValidLine, Line).Trim()
      sCharFromLine = epX.GetLines(Line, Line + 1)
      If (Column > 0 And Column <= sCharFromLine.Length) Then
        sPartOfLine += Left(sCharFromLine, Column).Trim()
      End If
    End If
    On Error GoTo 0
    If sPartOfLine.Length > 0 Then
      ' A doubled quote inside a literal adds two and keeps the parity, so escaped quotes do not
      ' flip the result.
      boolReturn = (StrCount(sPartOfLine, ControlChars.Quote) Mod 2) <> 0
    End If
    Return boolReturn
  End Function

  ''' <summary>
  ''' Counts non-overlapping occurrences. Each search restarts just past the previous match, so
  ''' StrCount("aaaa", "aa") finds 1 and 3 and returns 2.
  ''' </summary>
  Public Shared Function StrCount(ByVal strX As String, ByVal chrX As String) As Long
    Dim ICounter As Long = 0
    Dim iFind As Integer = InStr(strX, chrX)
    While iFind > 0
      ICounter += 1
      iFind = (InStr(iFind + chrX.Length, strX, chrX))
    End While
    Return ICounter
  End Function

  ''' <summary>
  ''' Returns the first line (Upward) or the last line (downward) of the VB statement that Line
  ''' belongs to, judged by trailing " _" continuations.
  ''' </summary>
  Private Shared Function GetValidLine(ByVal epX As EnvDTE.EditPoint, ByVal iStartLine As Integer, Optional ByVal Upward As Boolean = False) As Integer
    Dim iEndLine As Integer
    Dim iStartSearch As Integer
    Dim sLine As String = ""
    If Upward Then
      If iStartLine <= 1 Then
        Return 1
      End If
      iStartSearch = iStartLine - 1
      sLine = epX.GetLines(iStartSearch, iStartSearch + 1)
      While Right(sLine, 2).Equals(" _") And iStartSearch > 0
        iStartSearch -= 1
        If iStartSearch > 0 Then
          sLine = epX.GetLines(iStartSearch, iStartSearch + 1)
        End If
      End While
      ' The loop ends on the first line that is not a continuation, or on 0, so +1 moves to the
      ' first line of the statement.
      iStartSearch += 1
    Else
      ' Downward search stops at the document's end line, so an unterminated continuation returns
      ' the last line.
      iEndLine = epX.Parent.EndPoint.Line
      iStartSearch = iStartLine
      sLine = epX.GetLines(iStartSearch, iStartSearch + 1)
      While Right(sLine, 2).Equals(" _") And iStartSearch < iEndLine
        iStartSearch += 1
        sLine = epX.GetLines(iStartSearch, iStartSearch + 1)
      End While
    End If
    Return iStartSearch
  End Function


  ''' <summary>
  ''' Returns True for a function that has a DllImport-like attribute, or whose header text before
  ''' its name contains "DECLARE". Any failure while reading the text is also reported as True.
  ''' </summary>
  Public Shared Function IsVBAPIDeclaration(ByVal cfX As EnvDTE.CodeFunction) As Boolean
    Dim sLines As String = ""
    Dim sOneLine As String = ""
    Dim epWork, ePoint, epCtrlPoint As EnvDTE.EditPoint
    Dim iPosition As Integer
    Dim iPrevSearch As Integer
    Dim boolReturn As Boolean = False

    ' Anything that is not a function element returns the default False.
    If cfX.Kind <> EnvDTE.vsCMElement.vsCMElementFunction Then Exit Function
    'check if has DllImport attribute
    Dim oUtils As New Utils
    ' HasAttribute is an instance method, hence the throwaway Utils instance.
    If oUtils.HasAttribute(cfX, "DllImport") Then
      boolReturn = True
      Return boolReturn
    End If

    Try
      epWork = cfX.StartPoint.CreateEditPoint()
      ePoint = cfX.EndPoint.CreateEditPoint()    'create a lot of edit points, because an edit point only has a special purpose
      epCtrlPoint = cfX.GetStartPoint(EnvDTE.vsCMPart.vsCMPartBody).CreateEditPoint()  ' this is necessary to avoid an eventual bug that generates a glitch in the VS.NET environment
      ' Whichever of the body start and the element end comes first ends the text read, so only
      ' the declaration header is collected.
      If epCtrlPoint.Line < ePoint.Line Then
        ePoint = epCtrlPoint
      End If
      While epWork.Line <= ePoint.Line
        sLines &= epWork.GetLines(epWork.Line, epWork.Line + 1)
        epWork.LineDown()
      End While
      iPrevSearch = 0
      ' InStr is 1-based. If the name followed by a space is not found, iPosition is 0, Substring
      ' yields "", and the result is False.
      iPosition = InStr(sLines, cfX.Name & " ")
      sOneLine = sLines.Substring(iPrevSearch, iPosition - iPrevSearch)

      boolReturn = InStr(sOneLine.ToUpper, "DECLARE", CompareMethod.Text) > 0
    Catch
      ' An exception from the code model or from Substring lands here.
      boolReturn = True  'always assume the unknown results as an API declaration 
    End Try

    Return boolReturn
  End Function
  Public Shared Function IsCSAPIDeclaration(ByVal cfX As EnvDTE.CodeFunction) As Boolean
    Dim oUtils As New Utils
    Return oUtils.HasAttribute(cfX, "DllImport")
  End Function

  ''' <summary>
  ''' Matches by substring of each attribute's name, so "DllImport", "DllImportAttribute" and a
  ''' namespace-qualified form all count. It stops at the first hit.
  ''' </summary>
  Private Function HasAttribute(ByVal cfX As EnvDTE.CodeFunction, ByVal sAttribute As String) As Boolean
    Dim boolReturn As Boolean = False
    For Each ceX As EnvDTE.CodeElement In cfX.Attributes
      If InStr(ceX.Name, sAttribute) > 0 Then
        boolReturn = True
        Exit For
      End If
    Next
    Return boolReturn
  End Function


  ''' <summary>
  ''' Maps a VB ("Basic") or C# ("CSharp") keyword type to its System name, ignoring case and
  ''' surrounding blanks. For example, ("Integer ", "Basic") returns "System.Int32". Names that are
  ''' not listed come back trimmed but otherwise unchanged.
  ''' </summary>
  Public Shared Function GetSystemTypeName(ByVal PrimitiveTypeName As String, ByVal LanguageString As String) As String
    Select Case LanguageString
      Case "Basic"
        Select Case PrimitiveTypeName.ToLower.Trim
          Case "boolean" : Return "System.Boolean"
          Case "byte" : Return "System.Byte"
          Case "char" : Return "System.Char"
          Case "decimal" : Return "System.Decimal"
          Case "double" : Return "System.Double"
          Case "integer" : Return "System.Int32"
          Case "long" : Return "System.Int64"
          Case "object" : Return "System.Object"
          Case "single" : Return "System.Single"
          Case "short" : Return "System.Int16"
          Case "string" : Return "System.String"
          Case Else : Return PrimitiveTypeName.Trim
        End Select
      Case "CSharp"
        Select Case PrimitiveTypeName.ToLower.Trim
          Case "bool" : Return "System.Boolean"
          Case "byte" : Return "System.Byte"
          Case "char" : Return "System.Char"
          Case "decimal" : Return "System.Decimal"
          Case "double" : Return "System.Double"
          Case "float" : Return "System.Single"
          Case "int" : Return "System.Int32"
          Case "long" : Return "System.Int64"
          Case "object" : Return "System.Object"
          Case "sbyte" : Return "System.SByte"
          Case "short" : Return "System.Int16"
          Case "string" : Return "System.String"
          Case "uint" : Return "System.UInt32"
          Case "ulong" : Return "System.UInt64"
          Case "ushort" : Return "System.UInt16"
          Case Else : Return PrimitiveTypeName.Trim
        End Select
      ' Any other language string gives an empty result, even for a known type name.
      Case Else
        Return ""
    End Select
  End Function

  ''' <summary>
  ''' Returns the folder of the executing assembly with its trailing backslash. For "...\bin\a.dll"
  ''' the last backslash is kept and "...\bin\" is returned. A location with no backslash gives ""
  ''' because Pos+1 is 0.
  ''' </summary>
  Public Shared Function GetExecutingAssemblyPath() As String
    GetExecutingAssemblyPath = ""
    GetExecutingAssemblyPath = System.Reflection.Assembly.GetExecutingAssembly.Location
    Dim Pos As Int32 = GetExecutingAssemblyPath.LastIndexOf("\")
    GetExecutingAssemblyPath = GetExecutingAssemblyPath.Substring(0, Pos + 1)
  End Function

  Public Shared Sub ODS(ByVal Text As String)
    ApiOutputDebugString(Text)
  End Sub

  ''' <summary>
  ''' Builds a new CSuppGlobal on each read and passes its text through.
  ''' </summary>
  Public Shared ReadOnly Property STANDARD_SCC_MESSAGE() As String
    Get
      Dim oSupp As CyvaTor.CSuppGlobal = New CyvaTor.CSuppGlobal
      Return oSupp.STANDARD_SCC_MESSAGE
    End Get
  End Property

  ''' <summary>
  ''' Forwards only the text, with a newline added, to CSuppGlobal.ProcessError with False as the
  ''' last argument. Any failure in reporting is swallowed so error handling cannot throw.
  ''' </summary>
  Public Shared Sub ExceptionMessage(ByVal Text As String)
    Dim sText As String = ""
    sText = Text & System.Environment.NewLine
    Try
      Dim oCSuppGlobal As New CyvaTor.CSuppGlobal
      oCSuppGlobal.ProcessError(sText, "", 0, False)
    Catch
    End Try
  End Sub


  ''' <summary>
  ''' Adds the exception type, message, stack trace and the full inner-exception chain to the text,
  ''' then reports it like the one-argument overload. A Nothing ExceptionObject throws before the
  ''' Try is reached.
  ''' </summary>
  Public Shared Sub ExceptionMessage(ByVal Text As String, ByVal ExceptionObject As System.Exception)
    Dim sText As String = ""
    sText = Text & System.Environment.NewLine & _
            "DETAILS:" & System.Environment.NewLine & _
            "   Exception type: [" & ExceptionObject.GetType.ToString & "] " & System.Environment.NewLine & _
            "   " & ExceptionObject.Message & System.Environment.NewLine & _
            "STACK TRACE: " & System.Environment.NewLine & _
            ExceptionObject.StackTrace & GetInnerExceptionMessage(ExceptionObject)
    '-------------------------------------
    Dim oCSuppGlobal As CyvaTor.CSuppGlobal
    Try
      oCSuppGlobal = New CyvaTor.CSuppGlobal
      oCSuppGlobal.ProcessError(sText, "", 0, False)
    Catch
    End Try
  End Sub
  ''' <summary>
  ''' Same text as the two-argument overload, but the caller's NoMessageBox value goes to
  ''' ProcessError in place of the fixed False.
  ''' </summary>
  Public Shared Sub ExceptionMessage(ByVal Text As String, ByVal ExceptionObject As System.Exception, ByVal NoMessageBox As Boolean)
    Dim sText As String = ""
    '-------------------------------------
    sText = Text & System.Environment.NewLine & _
            "DETAILS:" & System.Environment.NewLine & _
            "   Exception type: [" & ExceptionObject.GetType.ToString & "] " & System.Environment.NewLine & _
            "   " & ExceptionObject.Message & System.Environment.NewLine & _
            "STACK TRACE: " & System.Environment.NewLine & _
            ExceptionObject.StackTrace & GetInnerExceptionMessage(ExceptionObject)
    '-------------------------------------
    Dim oCSuppGlobal As CyvaTor.CSuppGlobal
    Try
      oCSuppGlobal = New CyvaTor.CSuppGlobal
      oCSuppGlobal.ProcessError(sText, "", 0, NoMessageBox)
    Catch
    End Try
  End Sub
    ''' <summary>
    ''' Shared across the process. Only the first MyExceptionMessage call writes the session header.
    ''' </summary>
    Public Shared AtLeastOneCmbrError As Boolean = False
    ''' <summary>
    ''' Appends a formatted exception report to a text log under My Documents. Because of On Error
    ''' Resume Next, any failure (bad path, locked file, Nothing exception) skips that step silently
    ''' and nothing reaches the caller.
    ''' </summary>
    Public Shared Sub MyExceptionMessage(ByVal Text As String, ByVal ExceptionObject As System.Exception)
        On Error Resume Next
        '------------------------------
        Dim SWMyExceptionLog As System.IO.StreamWriter
        Dim slogFilePath As String
        Dim sText As String = ""
        '-------------------------------------
        If Not AtLeastOneCmbrError Then
            AtLeastOneCmbrError = True
            sText &= System.Environment.NewLine & _
            "*** STARTED NEW SESSION: " & System.Convert.ToString(Date.Now) & "***" & _
            System.Environment.NewLine & System.Environment.NewLine
        End If
        sText &= Text & System.Environment.NewLine & _
                "DETAILS:" & System.Environment.NewLine & _
                "   Exception type: [" & ExceptionObject.GetType.ToString & "] " & System.Environment.NewLine & _
                "   " & ExceptionObject.Message & System.Environment.NewLine & _
                "STACK TRACE: " & System.Environment.NewLine & _
                ExceptionObject.StackTrace & GetInnerExceptionMessage(ExceptionObject)
        ' '-------------------------------------
        If ExceptionObject.GetType.FullName = GetType(System.Runtime.InteropServices.COMException).FullName Then
            sText &= System.Environment.NewLine & _
                    "COM Exception: " & System.Environment.NewLine & _
                    "   " & ExceptionObject.ToString
        End If

        sText &= (System.Environment.NewLine & "-------------")

        ' The path is built from the user's Documents folder plus a fixed subfolder, with a
        ' backslash ensured between them.
        slogFilePath = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        If Not slogFilePath.EndsWith("\") Then
            slogFilePath &= "\"
        End If
        slogFilePath &= "My CodeSMART Files\VS.NET Edition\"
        ' True opens in append mode, so reports accumulate across sessions. The folder is not
        ' created here.
        SWMyExceptionLog = New System.IO.StreamWriter(slogFilePath & "CmbErrorLog.txt", True)
        SWMyExceptionLog.WriteLine(sText)
        SWMyExceptionLog.Close()
        SWMyExceptionLog = Nothing

    End Sub
    ''' <summary>
    ''' Reports with True as the last argument, the same slot through which the three-argument
    ''' ExceptionMessage passes NoMessageBox. The text is also sent to the debug stream.
    ''' </summary>
    Public Shared Sub LogOnly(ByVal Text As String)
        Dim oCSuppGlobal As CyvaTor.CSuppGlobal
        oCSuppGlobal = New CyvaTor.CSuppGlobal
        oCSuppGlobal.ProcessError(Text, "", 0, True)
        ODS(Text)
    End Sub

  ''' <summary>
  ''' OnlyCS picks the C#-only wording. Either way the user sees a modal warning and the method
  ''' returns nothing.
  ''' </summary>
  Public Shared Sub StdNoDocActiveMessage(Optional ByVal OnlyCS As Boolean = False)
    If Not OnlyCS Then
      MsgBox("The requested operation can only be performed on a Visual Basic or C# document." & System.Environment.NewLine & System.Environment.NewLine & "Please make sure that a Visual Basic or C# document window is active and then try again.", MsgBoxStyle.Exclamation, "CodeSMART")
    Else
      MsgBox("The requested operation can only be performed on a C# document." & System.Environment.NewLine & System.Environment.NewLine & "Please make sure that a C# document window is active and then try again.", MsgBoxStyle.Exclamation, "CodeSMART")
    End If
  End Sub

  Public Shared Sub StdNoDesActiveMessage()
    MsgBox("The requested operation can only be performed on a designer." & System.Environment.NewLine & System.Environment.NewLine & "Please make sure that a designer window is active and then try again.", MsgBoxStyle.Exclamation, "CodeSMART")
  End Sub
  Public Shared Sub NotImplementedYet()
    MsgBox("Not implemented yet.", MsgBoxStyle.Information, "CodeSMART")
  End Sub

  ''' <summary>
  ''' Returns True only when the project's code model reports one of the two language identifiers
  ''' that GetActiveDocumentLanguageType maps to VB and C#. A Nothing project returns False with no
  ''' message.
  ''' </summary>
  Public Shared Function IsProjLangOK(ByVal oProject As EnvDTE.Project, Optional ByVal NoMsgBox As Boolean = False) As Boolean
    Dim boolReturn As Boolean = False
    If oProject Is Nothing Then
      Return False
    End If
    Try
      ' A project without a usable code model throws here. The catch leaves boolReturn False.
      boolReturn = ((oProject.CodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}") Or (oProject.CodeModel.Language = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"))
    Catch
    End Try
    If Not boolReturn AndAlso Not NoMsgBox Then
      MsgBox(S_PROJ_LANG_NOT_OK, MsgBoxStyle.Exclamation, "CodeSMART")
    End If
    Return boolReturn
  End Function

  ''' <summary>
  ''' The same check as IsProjLangOK, applied to the document's file code model. A missing
  ''' ProjectItem or FileCodeModel counts as unsupported.
  ''' </summary>
  Public Shared Function IsDocLangOK(ByVal oDocument As EnvDTE.Document, Optional ByVal NoMsgBox As Boolean = False) As Boolean
    Dim boolReturn As Boolean = False
    If oDocument Is Nothing Then Return False
    Try
      boolReturn = ((oDocument.ProjectItem.FileCodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}") Or (oDocument.ProjectItem.FileCodeModel.Language = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"))
    Catch
    End Try
    If Not boolReturn AndAlso Not NoMsgBox Then
      MsgBox(S_DOC_LANG_NOT_OK, MsgBoxStyle.Exclamation, "CodeSMART")
    End If
    Return boolReturn
  End Function

  ''' <summary>
  ''' Checks only the first entry of ActiveSolutionProjects and shows its own message on failure. It
  ''' calls IsProjLangOK with the message turned off, so the user sees a single dialog.
  ''' </summary>
  Public Shared Function IsActiveProjectOK(ByVal dteMain As EnvDTE.DTE) As Boolean
    Dim boolReturn As Boolean
    Dim ProjX As EnvDTE.Project
    Dim aProjects As Array
    boolReturn = False
    Try
      aProjects = dteMain.ActiveSolutionProjects
      ' An empty selection is routed into the same catch as a failure to read the property, so
      ' both show the same message and return False.
      If aProjects.Length = 0 Then Throw (New System.Exception())
    Catch
      MsgBox("The requested operation can only be performed on Visual Basic or C# projects." & vbNewLine & vbNewLine & "Please make sure that a Visual Basic or C# project is active and then try again.", MsgBoxStyle.Exclamation, "CodeSMART")
      Exit Function
    End Try

    ' Array.GetValue is 0-based here, unlike the 1-based DTE collections used elsewhere.
    ProjX = aProjects.GetValue(0)
    If Not IsProjLangOK(ProjX, True) Then
      MsgBox("The requested operation can only be performed on Visual Basic or C# projects." & vbNewLine & vbNewLine & "Please make sure that a Visual Basic or C# project is active and then try again.", MsgBoxStyle.Exclamation, "CodeSMART")
    Else
      boolReturn = True
    End If
    Return boolReturn
  End Function


  ''' <summary>
  ''' Returns True as soon as one project in the solution passes IsProjectSupported. A Nothing
  ''' solution returns False without any message.
  ''' </summary>
  Public Shared Function IsSupportedProjectInSolution(ByVal DteObject As EnvDTE.DTE, Optional ByVal NoMsgBox As Boolean = False) As Boolean
    Dim boolReturn As Boolean = False

    If DteObject.Solution Is Nothing Then
      Exit Function
    Else
      Dim prjX As EnvDTE.Project
      Try
        Dim sLanguage As String = ""

        ' Reads each project's language and discards it, swallowing per-project errors. Only a
        ' failure to enumerate Projects itself reaches the outer catch and returns False silently.
        For Each prjX In DteObject.Solution.Projects
          Try
            sLanguage = prjX.CodeModel.Language
          Catch
          End Try
        Next
      Catch
        Exit Function
      End Try
      ' Stops at the first supported project, so later projects are not inspected.
      For Each prjX In DteObject.Solution.Projects
        boolReturn = IsProjectSupported(prjX)
        If boolReturn Then Exit For
      Next

      If Not boolReturn AndAlso Not NoMsgBox Then
        MsgBox(S_NO_SUPPORTED_PROJECT_IN_SOLUTION, MsgBoxStyle.Exclamation, "CodeSMART")
      End If
      Return boolReturn
    End If
  End Function

  ''' <summary>
  ''' Checks the SubProject of each item and returns True for the first supported one. Items without
  ''' a subproject are skipped.
  ''' </summary>
  Private Shared Function AtLeastOneProjectSupported(ByVal piXs As EnvDTE.ProjectItems) As Boolean
    Dim boolReturn As Boolean = False
    Dim prjX As EnvDTE.ProjectItem
    Dim iX As Integer
    On Error Resume Next
    If piXs Is Nothing Then Return False
    ' DTE ProjectItems are indexed from 1 to Count. On Error Resume Next lets an item that fails
    ' to load be skipped.
    For iX = 1 To piXs.Count
      prjX = Nothing
      prjX = piXs.Item(iX)
      If Not prjX Is Nothing Then
        If Not prjX.SubProject Is Nothing Then
          boolReturn = IsProjectSupported(prjX.SubProject)
          If boolReturn Then Exit For
        End If
      End If
    Next
    Return boolReturn
  End Function

  ''' <summary>
  ''' Decides support by project kind first and then by code-model language. Any exception means
  ''' unsupported.
  ''' </summary>
  Private Shared Function IsProjectSupported(ByVal prjX As EnvDTE.Project) As Boolean
    Dim boolReturn As Boolean = False
    Dim sLang As String = ""
    Try
      'Check if project is Web folder
      If prjX.Kind = "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}" Then
        ' This kind is judged by its contained subprojects, which can recurse back through
        ' AtLeastOneProjectSupported for nested folders.
        boolReturn = AtLeastOneProjectSupported(prjX.ProjectItems)
        Exit Try
      ElseIf prjX.Kind = "{E24C65DC-7377-472b-9ABA-BC803B73C61A}" Then
        ' Projects of this kind are accepted without checking their code model.
        boolReturn = True
        Exit Try
      End If
      sLang = ""
      sLang = prjX.CodeModel.Language
      ' Both recognised language identifiers are accepted. Any other language, or a project whose
      ' CodeModel throws, is not.
      boolReturn = (sLang = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}" OrElse sLang = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}")
    Catch
      Return False
    End Try
    Return boolReturn
  End Function

  ''' <summary>
  ''' A solution with no projects counts as "no project open". The message can be suppressed with
  ''' NoMsgBox.
  ''' </summary>
  Public Shared Function IsProjectOpen(ByVal DteObject As EnvDTE.DTE, Optional ByVal NoMsgBox As Boolean = False) As Boolean
    If DteObject.Solution.Projects.Count = 0 Then
      If Not NoMsgBox Then
        MsgBox(S_NO_PROJECT_OPEN, MsgBoxStyle.Exclamation, "CodeSMART")
      End If
      Return False
    End If
    Return True
  End Function


  ''' <summary>
  ''' Asks CDTESupport for the active document's language identifier, filtered by the requested
  ''' languages, and maps it to ELanguageType. Any failure, no active document included, gives
  ''' eltOther.
  ''' </summary>
  Public Shared Function GetActiveDocumentLanguageType(ByVal DteObject As EnvDTE.DTE, Optional ByVal SupportedLanguages As ELanguageType = ELanguageType.eltVbNetCBoth) As ELanguageType
    Dim sID As String = ""
    Dim oCDTESupport As CyvaTor.CDTESupport
    Dim LangSupp As CyvaTor.EDocLanguage
    Try
      oCDTESupport = New CyvaTor.CDTESupport
      ' ELanguageType values are translated to CDTESupport's own EDocLanguage enum before the
      ' call.
      LangSupp = GetLangSupp(SupportedLanguages)

      sID = oCDTESupport.DocumentLanguage(DteObject.ActiveDocument, LangSupp, False)
    Catch
      ' Clearing the ID forces the eltOther branch below.
      sID = ""
    Finally
      oCDTESupport = Nothing
    End Try
    Select Case sID
      Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" : Return ELanguageType.eltVBasic 'eltVBasic
      Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}" : Return ELanguageType.eltCSharp 'eltCSharp
      Case Else : Return ELanguageType.eltOther
    End Select
  End Function

  ''' <summary>
  ''' Unlisted ELanguageType values map to eLanOther.
  ''' </summary>
  Private Shared Function GetLangSupp(ByVal SupportedLanguages As ELanguageType) As CyvaTor.EDocLanguage
    Select Case SupportedLanguages
      Case ELanguageType.eltVBasic : Return CyvaTor.EDocLanguage.dlVb
      Case ELanguageType.eltCSharp : Return CyvaTor.EDocLanguage.dlCsharp
      Case ELanguageType.eltVbNetCBoth : Return CyvaTor.EDocLanguage.dlVbOrCsharp
      Case Else : Return CyvaTor.EDocLanguage.eLanOther
    End Select
  End Function

  'PURPOSE: Tests to see if current language is supported
  Public Shared Function IsActiveDocumentLanguageSupported(ByVal DteObject As EnvDTE.DTE, ByVal SupportedLanguages As ELanguageType) As Boolean
    'Function returns True in case that the code is supported:
    Dim Language As ELanguageType = GetActiveDocumentLanguageType(DteObject)
    ' Treats ELanguageType as bit flags. The result is True when every bit of the detected
    ' language is also set in SupportedLanguages. For example, eltCSharp against eltVbNetCBoth is
    ' True only if the latter includes the C# bit.
    Return ((Language And SupportedLanguages) = Language)
  End Function
#End Region
#Region "Misc C# specific functions; please do not add VB-specific functions in this region"
  ''' <summary>
  ''' True only for a C# variable element whose parent is an enum. Elements in any other language
  ''' return False without being inspected further.
  ''' </summary>
  Public Shared Function CSEnumMember_IsIt(ByVal ceX As EnvDTE.CodeElement) As Boolean
    Dim ocEnu As EnvDTE.CodeElement
    Dim boolReturn As Boolean = False

    If ceX.Language <> "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}" Then
      'VBNet statement will Return False
    Else
      If ceX.Kind = EnvDTE.vsCMElement.vsCMElementVariable Then
        ocEnu = DirectCast(ceX, EnvDTE.CodeVariable).Parent

        If ocEnu.Kind = EnvDTE.vsCMElement.vsCMElementEnum Then
          boolReturn = True
        End If
      End If
    End If

    Return boolReturn
  End Function

  ''' <summary>
  ''' Returns, through epEnd, a new edit point just after the member's name. It starts at the
  ''' navigate point and moves right by the name's length, so for a member "Red" it moves three
  ''' characters.
  ''' </summary>
  Public Shared Sub CSEnumMember_GetEndPoint(ByVal ceX As EnvDTE.CodeElement, ByRef epEnd As EnvDTE.EditPoint)
    Dim epWork As EnvDTE.EditPoint
    epWork = ceX.GetStartPoint(EnvDTE.vsCMPart.vsCMPartNavigate).CreateEditPoint()
    epWork.CharRight(ceX.Name.Length)
    epEnd = epWork.CreateEditPoint()
  End Sub

  ''' <summary>
  ''' Builds doc-comment lines for VB (''') or C# (///). Each line of text is indented by four
  ''' spaces after the marker. For VB and Summary "A"+CRLF+"B" the result is "''' &lt;summary&gt;",
  ''' "'''     A", "'''     B", "''' &lt;/summary&gt;", each ending in CRLF. An empty part adds
  ''' nothing.
  ''' </summary>
  Public Shared Function GetXmlComment(ByVal Summary As String, ByVal Remarks As String, ByVal IsVB As Boolean) As String
    Dim sSummary As String = ""
    Dim sRemarks As String = ""
    Dim sSpaces As String = "    "
    Dim sSingleLineDelimiter As String = ""
    sSingleLineDelimiter = IIf(IsVB, "''' ", "/// ")

    sSummary = Summary
    If sSummary.Length > 0 Then
      ' One trailing CRLF is dropped so the block does not get an empty comment line. If that was
      ' the whole text, the part ends up empty and the IIf yields "".
      If sSummary.EndsWith(ControlChars.NewLine, StringComparison.Ordinal) Then
        sSummary = sSummary.Substring(0, sSummary.Length - 2)
      End If
      If sSummary.IndexOf(ControlChars.NewLine) <> -1 Then  'the comment comes from the user input, with enters, 
        ' Every inner line break gets the marker and indent, so multi-line input stays inside the
        ' comment.
        sSummary = sSummary.Replace(ControlChars.NewLine, ControlChars.NewLine & sSingleLineDelimiter & sSpaces)
      End If
      sSummary = IIf(sSummary.Length > 0, sSingleLineDelimiter & "<summary>" & ControlChars.NewLine & _
                sSingleLineDelimiter & sSpaces & sSummary & ControlChars.NewLine & _
                sSingleLineDelimiter & "</summary>" & ControlChars.NewLine, "")
    End If
    sRemarks = Remarks
    If Remarks.Length > 0 Then
      If sRemarks.EndsWith(ControlChars.NewLine, StringComparison.Ordinal) Then
        sRemarks = sRemarks.Substring(0, sRemarks.Length - 2)
      End If
      If sRemarks.IndexOf(ControlChars.NewLine) <> -1 Then  'the comment comes from the user input, with enters, 
        sRemarks = sRemarks.Replace(ControlChars.NewLine, ControlChars.NewLine & sSingleLineDelimiter & sSpaces)
      End If
      sRemarks = IIf(sRemarks.Length > 0, sSingleLineDelimiter & "<remarks>" & ControlChars.NewLine & _
                sSingleLineDelimiter & sSpaces & sRemarks & ControlChars.NewLine & _
                sSingleLineDelimiter & "</remarks>" & ControlChars.NewLine, "")
    End If
    Return (sSummary & sRemarks)
  End Function

  ''' <summary>
  ''' The key and IV strings become ASCII bytes and are assigned to the DES provider, whose key and
  ''' block size are 8 bytes. Each string must encode to exactly 8 bytes or the assignment throws,
  ''' and with no Try here the exception reaches the caller.
  ''' </summary>
  Public Shared Function EncryptData(ByVal inData As String, ByVal sKey As String, ByVal sIV As String) As String
    ' Create a new DES object to use for encryption
    Dim DES As New System.Security.Cryptography.DESCryptoServiceProvider()
    Dim CS As System.Security.Cryptography.CryptoStream
    ' Always set the Cipher mode to Cypher Block Chaining
    DES.Mode = Security.Cryptography.CipherMode.CBC
    Dim byt As Byte()
    Dim bKey() As Byte
    Dim bIV() As Byte
    ' We must set the IV and key before we create the encryptor
    byt = System.Text.ASCIIEncoding.ASCII.GetBytes(inData)

    bKey = System.Text.ASCIIEncoding.ASCII.GetBytes(sKey)
    bIV = System.Text.ASCIIEncoding.ASCII.GetBytes(sIV)
    DES.Key = bKey
    DES.IV = bIV
    ' Create the encryptor
    Dim ICT As System.Security.Cryptography.ICryptoTransform = DES.CreateEncryptor(DES.Key, DES.IV)
    ' Create a memory stream to hold the data
    Dim MS As System.IO.MemoryStream = New System.IO.MemoryStream()
    ' Write the data to the memory stream
    Dim byteArr() As Byte
    MS.Write(byt, 0, byt.Length)
    CS = New System.Security.Cryptography.CryptoStream(MS, ICT, Security.Cryptography.CryptoStreamMode.Write)

    byteArr = MS.ToArray()
    ' We return the memory stream contents as a string.
    Dim sReturn As String = ""

    sReturn = System.Convert.ToBase64String(byteArr)
    CS.Close()
    Return sReturn
  End Function

  ''' <summary>
  ''' Any failure, such as inData that is not valid Base64 or key/IV strings that do not encode to 8
  ''' bytes, is swallowed, and the function returns an empty string.
  ''' </summary>
  Public Shared Function DecryptData(ByVal inData As String, ByVal sKey As String, ByVal sIV As String) As String
    ' Create a new DES object to use for decryption
    Dim DES As New System.Security.Cryptography.DESCryptoServiceProvider()
    Dim CS As System.Security.Cryptography.CryptoStream
    Dim sReturn As String = ""
    Try

      ' Always set the Cipher mode to Cypher Block Chaining
      DES.Mode = Security.Cryptography.CipherMode.CBC

      Dim byt() As Byte = Convert.FromBase64String(inData)

      Dim bIV() As Byte
      Dim bKey() As Byte

      bKey = System.Text.ASCIIEncoding.ASCII.GetBytes(sKey)
      bIV = System.Text.ASCIIEncoding.ASCII.GetBytes(sIV)

      DES.Key = bKey
      DES.IV = bIV
      ' Create the decryptor
      Dim ICT As System.Security.Cryptography.ICryptoTransform = DES.CreateDecryptor(DES.Key, DES.IV)
      ' Create a memory stream to hold the data
      Dim MS As System.IO.MemoryStream = New System.IO.MemoryStream()
      ' Write the data to the memory stream
      Dim byteArr() As Byte
      MS.Write(byt, 0, byt.Length)
      CS = New System.Security.Cryptography.CryptoStream(MS, ICT, Security.Cryptography.CryptoStreamMode.Write)

      byteArr = MS.ToArray()
      ' We return the memory stream contents as a string.

      sReturn = System.Text.ASCIIEncoding.ASCII.GetString(byteArr)
      CS.Close()

    Catch ex As Exception
    End Try
    Return sReturn
  End Function

  ''' <summary>
  ''' Prefixes every line of Text with "' " (VB) or "// " (C#) and ends with CRLF. "a"+CRLF+"b" for
  ''' VB gives "' a", CRLF, "' b", CRLF. Empty text still yields a bare marker line.
  ''' </summary>
  Public Shared Function GetStdComment(ByVal Text As String, ByVal IsVB As Boolean) As String
    Dim sComment As String = ""
    Dim sSingleLineDelimiter As String = ""
    sSingleLineDelimiter = IIf(IsVB, "' ", "// ")

    sComment = Text
    If sComment.Length > 0 Then
      If sComment.EndsWith(ControlChars.NewLine, StringComparison.Ordinal) Then
        sComment = sComment.Substring(0, sComment.Length - 2)
      End If
      If sComment.IndexOf(ControlChars.NewLine) <> -1 Then  'the comment comes from the user input, with enters, 
        sComment = sComment.Replace(ControlChars.NewLine, ControlChars.NewLine & sSingleLineDelimiter)
      End If
    End If
    Return sSingleLineDelimiter & sComment & ControlChars.NewLine
  End Function

#Region "Create database from a dtd file"
  ''' <summary>
  ''' Copies the template tdat.dtd or pdat.dtd from sSourcePath into sDestPath as Team.mdb or
  ''' Personal.mdb, creating the folder when needed. Returns True only when a new copy was made.
  ''' Keeping an existing file, or any failure, returns False.
  ''' </summary>
  Public Shared Function CreateDatabaseFromDtd(ByVal IsTeamDatabase As Boolean, ByVal sSourcePath As String, ByVal sDestPath As String) As Boolean
    Dim bFileExists As Boolean
    Dim bDONE As Boolean
    Dim sTemplate As String = ""
    Dim sString As String = ""

    bDONE = False
    ' An empty source or destination path returns False with no message.
    If sSourcePath.Length = 0 Or sDestPath.Length = 0 Then Exit Function

    Try
      sTemplate = sSourcePath
      If Not sTemplate.EndsWith("\") Then sTemplate &= "\"
      sTemplate &= IIf(IsTeamDatabase, "tdat.dtd", "pdat.dtd").ToString

      sString = sDestPath
      If Not sString.EndsWith("\") Then sString &= "\"

      If Not System.IO.Directory.Exists(sString) Then
        ' The destination folder is created before the template check, so it can exist even when
        ' the template is missing.
        System.IO.Directory.CreateDirectory(sString)
      End If

      sString &= IIf(IsTeamDatabase, "Team.mdb", "Personal.mdb").ToString
      bFileExists = System.IO.File.Exists(sTemplate)
      If Not bFileExists Then
        MsgBox("Could not create database." & vbNewLine & vbNewLine & _
               "The '" & sTemplate & "' template" & _
               " file required to create the database is missing." & ControlChars.NewLine & _
               "A complete CodeSMART reinstall is required in order to correct this problem.", MsgBoxStyle.Exclamation, "CodeSMART")
        Return bDONE
      End If

      bFileExists = System.IO.File.Exists(sString)
      ' An existing database prompts the user. "No" deletes it and continues to the copy. "Yes"
      ' keeps it and returns False, because nothing was created.
      If bFileExists Then

        Dim sDBType As String
        sDBType = IIf(IsTeamDatabase, "team", "personal")
        If MsgBox("A valid " & sDBType & " database exists at the following location: " & ControlChars.NewLine & _
                sDestPath & ControlChars.NewLine & ControlChars.NewLine & _
                "Do you want to use it as your " & sDBType & " database?" & ControlChars.NewLine & ControlChars.NewLine & _
                "Details: Choose 'yes' if you have just upgraded to a new CodeSMART version or you want to share settings with another CodeSMART edition. Choose 'no' if you want a new " & sDBType & " database to be generated at a location of your choice.", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "CodeSMART") = MsgBoxResult.No Then
          Try
            System.IO.File.Delete(sString)
          Catch
            MsgBox("Could not delete existing file. Aborting.", MsgBoxStyle.Critical, "CodeSMART")
            Return bDONE
          End Try
        Else
          Return bDONE
        End If
      End If

      Try
        System.IO.File.Copy(sTemplate, sString)
        ' Normal clears attributes such as read-only that File.Copy carries over from the
        ' template, so the new database can be written.
        System.IO.File.SetAttributes(sString, IO.FileAttributes.Normal)
      Catch ex As Exception
        MsgBox("There was an error creating the '" & sString & "' database." & ControlChars.NewLine & ControlChars.NewLine & _
               "Error description: " & ex.Message, MsgBoxStyle.Exclamation, "CodeSMART")
        Return bDONE
      End Try
    Catch ex As Exception
      ' Failures outside the inner handlers (directory creation, path building) are reported with
      ' full exception details and return False.
      ExceptionMessage("There was an error creating the '" & sString & "' database.", ex)
      Return bDONE
    End Try
    bDONE = True

    Return bDONE
  End Function
#End Region

  ''' <summary>
  ''' Dispatches on the element kind so that the start point includes attributes for classes,
  ''' functions, properties and other code types. Any other element uses its plain start point. A
  ''' Nothing element returns Nothing.
  ''' </summary>
  Public Shared Function GetStartPoint(ByVal ceX As EnvDTE.CodeElement) As EnvDTE.EditPoint
    If Not ceX Is Nothing Then
      Select Case ceX.Kind
        Case EnvDTE.vsCMElement.vsCMElementClass
          Return GetStartPoint(DirectCast(ceX, EnvDTE.CodeClass))
        Case EnvDTE.vsCMElement.vsCMElementFunction
          Return GetStartPoint(DirectCast(ceX, EnvDTE.CodeFunction))
        Case EnvDTE.vsCMElement.vsCMElementProperty
          Return GetStartPoint(DirectCast(ceX, EnvDTE.CodeProperty))
        Case Else
          If ceX.IsCodeType Then
            Return GetStartPoint(DirectCast(ceX, EnvDTE.CodeType))
          Else
            Return ceX.StartPoint.CreateEditPoint()
          End If
      End Select
    End If
  End Function

  Public Shared Function GetStartPoint(ByVal cfX As EnvDTE.CodeFunction) As EnvDTE.EditPoint
    Return cfX.GetStartPoint(EnvDTE.vsCMPart.vsCMPartWholeWithAttributes).CreateEditPoint()
  End Function

  Public Shared Function GetStartPoint(ByVal cpX As EnvDTE.CodeProperty) As EnvDTE.EditPoint
    Return cpX.GetStartPoint(EnvDTE.vsCMPart.vsCMPartWholeWithAttributes).CreateEditPoint()
  End Function

  Public Shared Function GetStartPoint(ByVal clsX As EnvDTE.CodeClass) As EnvDTE.EditPoint
    ' The class is handled as a CodeType, and a further edit point is created from the one
    ' returned.
    Return GetStartPoint(DirectCast(clsX, EnvDTE.CodeType)).CreateEditPoint()
  End Function

  ''' <summary>
  ''' Starts at the first attribute when the type has any (Attributes is 1-based), otherwise at the
  ''' type's own start.
  ''' </summary>
  Public Shared Function GetStartPoint(ByVal ctX As EnvDTE.CodeType) As EnvDTE.EditPoint
    Dim epStart As EnvDTE.EditPoint
    If ctX.Attributes.Count > 0 Then
      epStart = ctX.Attributes.Item(1).StartPoint.CreateEditPoint()
    Else
      epStart = ctX.StartPoint.CreateEditPoint()
    End If
    Return epStart
  End Function

#End Region

#Region "Cancel current operation."
  ''' <summary>
  ''' Polls the keyboard once and asks for confirmation when Ctrl and C are both held at the moment
  ''' of the call. It returns True only when the user answers Yes. In every other case it falls
  ''' through and returns the default False.
  ''' </summary>
  Public Shared Function IsOperationStopRequested() As Boolean
    ' This is not a very robust implementation
    On Error Resume Next

    Dim blnCtrl As Boolean
    Dim blnC As Boolean

    ' Asc("C") is 67, which is also the virtual-key code of the C key. The high bit &H8000 of the
    ' returned Short means "currently down", and widening the negative Short keeps that bit set
    ' for the mask.
    blnC = ((GetAsyncKeyState(Asc("C")) And &H8000) = &H8000)
    blnCtrl = ((GetAsyncKeyState(Keys.ControlKey) And &H8000) = &H8000) 'CTRL key

    If blnC And blnCtrl Then
      ' DefaultButton2 makes No the default, so pressing Enter does not stop the operation.
      If MsgBox("Do you want to stop the current operation?", MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "CodeSMART") = MsgBoxResult.Yes Then
        Return True
      End If
    End If

  End Function
#End Region

#Region "Check if IntelliType window is visible"
  ''' <summary>
  ''' True when a window of class "VsCompletorPane" is found and is visible. With no such window the
  ''' result stays False.
  ''' </summary>
  Public Shared Function IsIntelliTypeVisible() As Boolean
    Dim nRet As Boolean = False
    Dim intChildWindow As Integer

    ' MSDN Note:
    '	You can use the FindWindowEx function to find a child window with a certain window class and window name. 
    '	FindWindowEx supports multiple-search operations by using the hwndChildAfter parameter. 
    '	By calling FindWindowEx repeatedly and changing the value of hwndChildAfter, 
    '	you can find all the windows that meet the specified criteria.
    intChildWindow = FindWindowEx(0, 0, "VsCompletorPane", Nothing)

    ' With parent and child-after both 0, FindWindowEx searches the top-level windows. A Nothing
    ' title matches any window name, and a zero handle means no match.
    If intChildWindow > 0 Then
      ' we have window handle of the IntelliType window
      'Spy++ name of the Intellitype window: "CodeMAX IntelliType" and the class name "VsCompletorPane"
      nRet = (IsWindowVisible(intChildWindow) <> 0)
    End If

    Return nRet
  End Function
#End Region

End Class
