' Inserts the closing partner of a bracket or quote as its opener is typed in a code window, with
' each kind switched on or off in the HKCU settings. LoadOptions fills the five flags that
' HandleBracket checks first; HandleBracket then backs off while the completion list is showing,
' or when the caret is not at the end of the line or sits in a comment or string. CommentOrString
' makes that last judgement with IsInInlineComment and IsBlockComment. Each insertion runs in its
' own undo context, and a handled key is reported by zeroing the ByRef key code.
Imports EnvDTE

Imports SyvoRix.CodeSMART2008_2K3.Globals

Namespace Global.SyvoRix.CodeSMART2008_2K3.Various.SubsystemAutoText
Public Class AutoBrackets
#Region " Registry keys constants "

  ''' <summary>
  ''' Settings section under which LoadOptions reads all five switches.
  ''' </summary>
  Private Const S_REG_KEY As String = "AutoBrackets"

#End Region
#Region " Member variables "

  Private m_DTE As EnvDTE.DTE
  Private m_App_HKCU As SolvaRen.CAppSettings

  ''' <summary>
  ''' Master switch; when False, HandleBracket returns before looking at the key.
  ''' </summary>
  Private m_bEnabled As Boolean
  Private m_bRoundEnabled As Boolean
  Private m_bSquareEnabled As Boolean
  Private m_bCurlyEnabled As Boolean
  Private m_bQuoteEnabled As Boolean

#End Region
#Region " Class constructor "

  Public Sub New( _
      ByVal oDTE As EnvDTE.DTE, _
      ByVal oAPP_HKCU As SolvaRen.CAppSettings)

    MyBase.New()

    m_DTE = oDTE
    m_App_HKCU = oAPP_HKCU

  End Sub

#End Region
#Region " Public interface "

  ''' <summary>
  ''' Must run before HandleBracket, or every flag stays False and nothing is inserted; StartEngine
  ''' calls it right after construction. A missing value defaults to 0, so each kind is off until it
  ''' is saved as nonzero.
  ''' </summary>
  Public Sub LoadOptions()

    With m_App_HKCU
      m_bEnabled = CInt(.GetSetting(S_REG_KEY, "EnableAutoBrackets", 0)) <> 0
      m_bRoundEnabled = CInt(.GetSetting(S_REG_KEY, "EnableRound", 0)) <> 0
      m_bSquareEnabled = CInt(.GetSetting(S_REG_KEY, "EnableSquare", 0)) <> 0
      m_bCurlyEnabled = CInt(.GetSetting(S_REG_KEY, "EnableCurly", 0)) <> 0
      m_bQuoteEnabled = CInt(.GetSetting(S_REG_KEY, "EnableQuote", 0)) <> 0

    End With

  End Sub

  Public Sub HandleBracket( _
      ByVal tdX As TextDocument, _
      ByVal sLanguage As String, _
      ByRef KeyCode As Short, _
      ByVal IsShift As Boolean)

    Dim sBracket As String = ""
    Dim sTempSpaces As String = ""
    Dim sTempLineCopy As String = ""

    Dim bBracesInLineBlock As Boolean
    Dim bNewLine As Boolean
    Dim EP As EditPoint
    Dim TP As EditPoint

    Dim TS As TextSelection
    Dim ctxUndo As SolvaRen.CUndoContext = Nothing

    If Not m_bEnabled Then Exit Sub
    If tdX Is Nothing Then Exit Sub

    ' Only four keys reach the insertion: open bracket with Shift for "{" and without it for "[",
    ' Shift+9 for "(", and Shift+quote for a double quote; each needs its own flag.
    Select Case KeyCode
      Case KeyCodes.KEY_OPEN_BRACKET
        If IsShift Then
          If Not m_bCurlyEnabled Then Exit Sub
        Else
          If Not m_bSquareEnabled Then Exit Sub
        End If

        If IsIntelliTypeVisible() Then Exit Sub

      Case KeyCodes.KEY_NINE
        If Not (IsShift And m_bRoundEnabled) Then Exit Sub
        If IsIntelliTypeVisible() Then Exit Sub

      Case KeyCodes.KEY_QUOTE
        If Not (IsShift And m_bQuoteEnabled) Then Exit Sub
        If IsIntelliTypeVisible() Then Exit Sub

      Case Else
        Exit Sub

    End Select

    Try
      TP = tdX.Selection.ActivePoint.CreateEditPoint
    Catch
      TP = Nothing
    End Try

    ' Pairs are added only at the end of a line, so text already to the right of the caret is
    ' never split, and never inside a comment or string literal.
    If TP Is Nothing OrElse Not TP.AtEndOfLine OrElse CommentOrString(tdX, sLanguage) Then
      Exit Sub
    End If

    bBracesInLineBlock = False
    bNewLine = False
    Try

      If KeyCode = KeyCodes.KEY_NINE And IsShift Then
        ctxUndo = New SolvaRen.CUndoContext
        ctxUndo.Init(m_DTE)
        ctxUndo.OpenContext("Insert auto-brace entry: (", True)
        sBracket = "()"

      ElseIf KeyCode = KeyCodes.KEY_QUOTE And IsShift Then
        ctxUndo = New SolvaRen.CUndoContext
        ctxUndo.Init(m_DTE)
        ctxUndo.OpenContext("Insert auto-brace entry: """, True)
        sBracket = """"""

      ElseIf KeyCode = KeyCodes.KEY_OPEN_BRACKET And IsShift Then
        bBracesInLineBlock = True
        ctxUndo = New SolvaRen.CUndoContext
        ctxUndo.Init(m_DTE)
        ctxUndo.OpenContext("Insert auto-brace entry: {", True)
        ' These are the language GUIDs that CommentOrString treats as C#; any other language gets
        ' a plain "{}".
        If sLanguage = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}" Or sLanguage = "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}" Then
          ' GetLines from Line to Line+1 yields just the current line, whose tabs become spaces
          ' before trimming.
          sTempLineCopy = TP.GetLines(TP.Line, TP.Line + 1)
          sTempLineCopy = sTempLineCopy.Replace(vbTab, " ")
          sTempLineCopy = sTempLineCopy.Trim

          ' For an empty line the pair opens on that line; after "int[] a =" it stays inline as
          ' "{}"; after "if (x)" a line break comes first, so the brace starts on its own line.
          If sTempLineCopy.Length = 0 Then
            sBracket = "{" & Environment.NewLine & _
                Environment.NewLine & "}"
            bNewLine = True
          ElseIf sTempLineCopy.LastIndexOf("=") = sTempLineCopy.Length - 1 Then
            sBracket = "{}"
          Else
            sBracket = Environment.NewLine & _
                "{" & Environment.NewLine & _
                Environment.NewLine & "}"
            bNewLine = True
          End If
        Else
          sBracket = "{}"
        End If

      ElseIf KeyCode = KeyCodes.KEY_OPEN_BRACKET And Not IsShift Then
        ctxUndo = New SolvaRen.CUndoContext
        ctxUndo.Init(m_DTE)
        ctxUndo.OpenContext("Insert auto-brace entry: [", True)
        sBracket = "[]"

      Else
        Exit Sub

      End If

      TS = tdX.Selection

      ' Every case except the multi-line brace takes this path: the pair is inserted and the caret
      ' steps back one character, so typing "(" leaves it between "(" and ")".
      If Not bBracesInLineBlock OrElse Not bNewLine Then
        Try
          TS.Insert(sBracket, vsInsertFlags.vsInsertFlagsCollapseToEnd)
          TS.CharLeft()
        Catch
          Exit Sub
        End Try
      Else
        Try
          EP = TP.CreateEditPoint
          EP.Insert(sBracket)
          ' SmartFormat reindents the inserted block; the blank middle line is then padded to EP's
          ' display column plus a tab, and the caret is moved onto it.
          TP.SmartFormat(EP)

          sTempSpaces = Space(EP.DisplayColumn)
          EP.LineUp()
          EP.Insert(sTempSpaces & vbTab)

          TS.MoveToPoint(EP, False)

        Catch
        Finally
          EP = Nothing
        End Try
      End If

      ' Reached even when the multi-line insert fails inside its own Try; every earlier exit
      ' leaves KeyCode unchanged.
      KeyCode = 0

    Catch
    Finally
      TP = Nothing
      TS = Nothing
      ' Closing here keeps the insertion a single undo step and still closes the context when a
      ' step above threw.
      If Not ctxUndo Is Nothing AndAlso _
        ctxUndo.IsOpen Then

        ctxUndo.CloseContext()
      End If
    End Try

  End Sub

#End Region
#Region " Helper functions "

  ''' <summary>
  ''' Looks only at the text left of the caret on the current line. An odd number of double quotes
  ''' means the caret is inside a string; for example, "x = "ab" holds one quote and returns True.
  ''' </summary>
  Private Function CommentOrString(ByVal tdX As TextDocument, _
                                   ByVal sLanguage As String) As Boolean
    Dim iSelectedLine As Integer
    Dim sSelectedLine As String = ""
    Dim epX As EditPoint

    CommentOrString = False
    If tdX Is Nothing Then Exit Function
    Try
      epX = tdX.Selection.ActivePoint.CreateEditPoint
    Catch
      Exit Function
    End Try
    If epX Is Nothing Then Exit Function

    iSelectedLine = epX.Line
    sSelectedLine = epX.GetLines(iSelectedLine,
                                 iSelectedLine + 1)
    sSelectedLine = sSelectedLine.Substring(0,
                                            epX.LineCharOffset - 1)
    sSelectedLine = sSelectedLine.Replace(vbTab, " ").Trim

    ' This quote count is applied to every language, before the language-specific comment checks.
    If StrCount(sSelectedLine, """") Mod 2 <> 0 Then
      CommentOrString = True

    Else
      If sLanguage.Equals("{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}") Or sLanguage.Equals("{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}") Then
        'C#
        If sSelectedLine.StartsWith("//") OrElse
            sSelectedLine.StartsWith("/*") OrElse
            IsInInlineComment(sSelectedLine, "//") OrElse
            IsBlockComment(tdX, sSelectedLine, "/*") Then

          CommentOrString = True
          Exit Function
        End If

      ElseIf sLanguage.Equals("{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}") Then
        'VB
        If sSelectedLine.StartsWith("'") OrElse
            sSelectedLine.StartsWith("REM ") OrElse
            IsInInlineComment(sSelectedLine, "'") Then

          CommentOrString = True
          Exit Function
        End If

      End If

      epX = Nothing

    End If

  End Function

  Private Function IsBlockComment( _
      ByVal tdX As TextDocument, _
      ByVal Line As String, _
      ByVal CommentPrefix As String) As Boolean

    Dim LineLen As Integer

    Try
      Dim iPrefixPos As Integer
      Dim CommentSwitch As String
      Dim ClosingPos As Integer

      Dim EpX As EditPoint
      CommentSwitch = "*/"

      IsBlockComment = False

      If tdX Is Nothing Then Exit Function

      Try
        EpX = tdX.Selection.ActivePoint.CreateEditPoint
      Catch
        Exit Function
      End Try

      Dim offset As Integer = EpX.LineCharOffset
      Dim line_nr As Integer = EpX.Line

      'from beginning of the line to offset

      iPrefixPos = Line.IndexOf(CommentPrefix)

      If iPrefixPos > 0 Then

        ClosingPos = Line.IndexOf(CommentSwitch)
        If ClosingPos <= 0 Then
          IsBlockComment = True
          Exit Function
        End If

        If StrCount(Line, "/*") - StrCount(Line, "*/") > 0 Then
          IsBlockComment = True
          Exit Function
        Else
          IsBlockComment = False
          Exit Function

        End If

      End If

      iPrefixPos = 0

      'from line to offset
      If EpX.Line > 1 Then
        ClosingPos = 0

        Dim count As Integer = 0
        Dim currentline As Integer

        While (count < 20 AndAlso iPrefixPos <= 0) And ClosingPos <= 0 And EpX.Line > 1

          count += 1
          EpX.LineUp()

          currentline = EpX.Line
          Dim l As String
          l = EpX.GetLines(currentline, currentline + 1)
          LineLen = l.Length
          Line = l & Line

          ClosingPos = Line.IndexOf(CommentSwitch)
          iPrefixPos = Line.IndexOf(CommentPrefix)

        End While

        If EpX.AtStartOfDocument And iPrefixPos <= 0 And ClosingPos <= 0 Then
          IsBlockComment = False
          Exit Function
        End If

        If iPrefixPos > 0 And ClosingPos <= 0 _
           And (Line.IndexOf("//") > 0) And Line.IndexOf("//") < LineLen Then
          IsBlockComment = False
          Exit Function

        ElseIf iPrefixPos > 0 And ClosingPos > 0 _
           And (Line.IndexOf("//") > 0) And Line.IndexOf("//") < LineLen Then
          IsBlockComment = False
          Exit Function

        ElseIf iPrefixPos > 0 And ClosingPos <= 0 Then
          IsBlockComment = True
          Exit Function
        ElseIf iPrefixPos <= 0 And ClosingPos > 0 Then
          IsBlockComment = False
          Exit Function

        ElseIf iPrefixPos > 0 And ClosingPos > 0 Then
          If StrCount(Line, "/*") - StrCount(Line, "*/") > 0 Then
            IsBlockComment = True
            Exit Function
          Else
            IsBlockComment = False
            Exit Function
          End If
        End If
      Else
        IsBlockComment = False
      End If

    Catch
      IsBlockComment = False
    End Try

  End Function

  ''' <summary>
  ''' Walks each occurrence of the prefix past index 0 and reports True at the first one preceded by
  ''' an even number of quotes. In s = "a'b" ' c the first "'" follows one quote and is skipped; the
  ''' second follows two and counts. A prefix at index 0 is left to the StartsWith checks in
  ''' CommentOrString.
  ''' </summary>
  Private Function IsInInlineComment( _
      ByVal Line As String, _
      ByVal CommentPrefix As String) As Boolean
    Dim iPrefixPos As Integer

    IsInInlineComment = False

    iPrefixPos = Line.IndexOf(CommentPrefix)
    While iPrefixPos > 0
      If StrCount(Line.Substring(0, _
                                 iPrefixPos), _
                  """") Mod 2 = 0 Then
        IsInInlineComment = True
        Exit While
      End If
      iPrefixPos = Line.IndexOf(CommentPrefix, _
                                iPrefixPos + 1)
    End While
  End Function

  ''' <summary>
  ''' Looks for a top-level window of class VsCompletorPane and returns True only when one exists
  ''' and is visible, so bracket keys are left alone while a completion list is open.
  ''' </summary>
  Private Function IsIntelliTypeVisible() As Boolean
    Dim hWnd As Integer

    IsIntelliTypeVisible = False
    hWnd = FindWindowEx(0, 0, "VsCompletorPane", vbNullString)
    If hWnd > 0 Then
      IsIntelliTypeVisible = CBool(IsWindowVisible(hWnd))
    End If
  End Function

  ' Mono can't hand over Nothing for a ByVal String of a Declare; as LPStr it goes as a null pointer.
  Private Declare Function FindWindowEx Lib "user32" _
    Alias "FindWindowExA" (ByVal hWnd1 As Integer, _
                           ByVal hWnd2 As Integer, _
                           ByVal lpsz1 As String, _
                           <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpsz2 As String) As Integer

  ''' <summary>
  ''' A nonzero result means visible; IsIntelliTypeVisible turns it into a Boolean.
  ''' </summary>
  Private Declare Function IsWindowVisible Lib "user32" _
    (ByVal hwnd As Integer) As Integer

#End Region
End Class
End Namespace
