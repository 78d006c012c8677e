' Provides helpers and a command front end for error-handling features of a Visual Studio add-in,
' built on the EnvDTE automation model. LocalUtils classifies source lines (comment lines, "#line"
' directives) and code functions, counts project items recursively, and finds the first real code
' line in a function body. CsFunctionPoints returns body start and end edit points for a function,
' first splitting a body that sits on a single line. ErrorHandling keeps the DTE, add-in,
' settings, database server and window handler objects passed to its constructor. Each command
' creates a fresh CEH engine, calls Init with those objects, runs its operation and then calls
' Shutdown. MySettings lazily creates one shared settings instance under a lock.
Option Strict On
Option Explicit On 

Imports System.Resources
Imports System.Runtime.InteropServices
Imports EnvDTE
Imports EnvDTE80
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Globals.Utils
Imports SyvoRix.CodeSMART2008_2K5.Utility

''' <summary>
''' Groups a success flag with four edit points that bound a header range and a footer range.
''' </summary>
Friend Structure TryCatchBlock
    Dim bIsOK As Boolean
    Dim epHeaderStart As EditPoint
    Dim epHeaderEnd As EditPoint
    Dim epFooterStart As EditPoint
    Dim epFooterEnd As EditPoint
End Structure


Friend Class LocalUtils

    ''' <summary>
    ''' For VB, a line counts as a comment if its trimmed text starts with an apostrophe or its
    ''' upper-cased trimmed text starts with "REM " including the space, so "  rem note" matches but
    ''' a bare "REM" does not. For C#, the trimmed text must start with "//". Unknown languages
    ''' always give False.
    ''' </summary>
    Public Shared Function IsCommentLine(ByVal sLine As String, ByVal LanguageType As _
        SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType) As Boolean

        Dim bIsCommentLine As Boolean = False

        Select Case LanguageType
            Case Globals.ELanguageType.eltVBasic
                If Strings.Left(sLine.Trim(), 1).Equals("'") Or Strings.Left(sLine.Trim.ToUpper, 4).Equals("REM ") Then
                    bIsCommentLine = True
                End If
            Case Globals.ELanguageType.eltCSharp
                If Strings.Left(sLine.Trim(), 2).Equals("//") Then
                    bIsCommentLine = True
                End If
            Case Globals.ELanguageType.eltUnknown
        End Select

        Return bIsCommentLine

    End Function

    Public Shared Function IsDiezLine(ByVal sLine As String) As Boolean

        Dim bIsDiezLine As Boolean = False
        Dim strKeyword As String = ""

        strKeyword = sLine.Trim
        If strKeyword.Length >= 5 AndAlso strKeyword.Substring(0, 5).Equals("#line") Then
            bIsDiezLine = True
        End If

        Return bIsDiezLine

    End Function

    ''' <summary>
    ''' Counts each item as 1 plus the recursive count of its nested items, so a folder holding two
    ''' files counts as 3. Nothing returns the Integer default of 0, and On Error Resume Next keeps
    ''' errors on single items from ending the count.
    ''' </summary>
    Public Shared Function EstimateProjectItems(ByVal piXs As EnvDTE.ProjectItems) As Integer

        On Error Resume Next

        Dim lTotalFiles As Integer
        Dim piX As EnvDTE.ProjectItem
        Dim piSubItemsX As EnvDTE.ProjectItems

        If piXs Is Nothing Then Exit Function

        For Each piX In piXs
            ' Only items whose parent collection is the one being walked are counted.
            If piX.Collection Is piXs Then
                piSubItemsX = Nothing
                piSubItemsX = piX.ProjectItems
                If Not piSubItemsX Is Nothing Then
                    If piSubItemsX.Count > 0 Then
                        lTotalFiles = lTotalFiles + EstimateProjectItems(piSubItemsX)
                    End If
                End If
                lTotalFiles = lTotalFiles + 1
            End If
        Next
        Return lTotalFiles
    End Function ' EstimateProjectItems

    ''' <summary>
    ''' Moves the caller's edit point, which is passed ByRef, to column 1 of the body's first line
    ''' and steps down until GetLineWithoutComment leaves non-blank code or the body's end line is
    ''' reached. The point is left on the returned line. If the body starts on or after its end
    ''' line, the loop never runs and the result has empty text and the start line number.
    ''' </summary>
    Public Shared Function GetFirstVbCodeLine(ByVal cfX As EnvDTE.CodeFunction, ByRef epX As EnvDTE.EditPoint) As Globals.Utils.LineInfo

        Dim strLine As String = ""
        Dim strFirstLine As String = ""

        epX.MoveToLineAndOffset(cfX.GetStartPoint(vsCMPart.vsCMPartBody).Line, 1)

        Do While epX.Line < cfX.GetEndPoint(vsCMPart.vsCMPartBody).Line
            strLine = epX.GetText(epX.LineLength)
            strFirstLine = GetLineWithoutComment(strLine).PureCodeLine.Trim
            If strFirstLine.Length > 0 Then
                Exit Do
            End If
            epX.LineDown()
        Loop

        Dim OLI As New Globals.Utils.LineInfo

        OLI.OriginalLine = strLine
        OLI.PureCodeLine = strFirstLine
        OLI.LineNumber = epX.Line

        Return OLI

    End Function

    ''' <summary>
    ''' Returns True, meaning skip, for Nothing, for members that must be implemented (or when
    ''' reading MustImplement throws), for VB or C# API declarations, and for any language other
    ''' than VB and C#. Only ordinary VB and C# functions give False. The constants are compared
    ''' against CodeFunction.Language.
    ''' </summary>
    Public Shared Function SkipThisFunction(ByVal cfX As EnvDTE.CodeFunction) As Boolean

        Dim bOK As Boolean = True

        If cfX Is Nothing Then
            Return bOK
        End If

        'Add-In Model constants
        Const vsCMLanguageVB As String = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
        Const vsCMLanguageCSharp As String = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"

        Try
            If cfX.MustImplement Then
                Return bOK
            End If
        Catch
            Return bOK
        End Try

        Select Case cfX.Language
            Case vsCMLanguageVB
                If IsVBAPIDeclaration(cfX) Then
                    Return bOK
                End If
            Case vsCMLanguageCSharp
                If IsCSAPIDeclaration(cfX) Then
                    Return bOK
                End If
            Case Else
                Return bOK
        End Select

        bOK = False
        Return bOK

    End Function

End Class ' LocalUtils

''' <summary>
''' Finds function body bounds as edit points and makes sure the start and end lie on different
''' lines.
''' </summary>
Friend Class CsFunctionPoints

    ''' <summary>
    ''' Copies of the final points are handed back to the caller. Any exception, including the one
    ''' raised when the element is not a function and GetStartPoint returns Nothing, is shown in a
    ''' message box, and the ByRef outputs keep their old values.
    ''' </summary>
    Public Shared Sub GetStartAndEndPoints(ByVal cfX As EnvDTE.CodeFunction, _
        ByRef StartPoint As EnvDTE.EditPoint, ByRef EndPoint As EnvDTE.EditPoint)
        Try

            Dim StartPt As EnvDTE.EditPoint = GetStartPoint(cfX).CreateEditPoint
            Dim EndPt As EnvDTE.EditPoint = GetEndPoint(cfX).CreateEditPoint

            ' A start line equal to or past the end line means the body is on one line, so line
            ' breaks are inserted to split it before the points are returned.
            If StartPt.Line >= EndPt.Line Then
                ReformatCSSingleLineFunction(cfX, StartPt, EndPt)
            End If

            StartPoint = StartPt.CreateEditPoint
            EndPoint = EndPt.CreateEditPoint

        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Returns Nothing unless the element kind is a function, so callers must expect a null point.
    ''' </summary>
    Public Shared Function GetStartPoint(ByVal cfX As EnvDTE.CodeFunction) As EnvDTE.EditPoint
        Dim strTemp As String = ""
        Dim StartPoint As EnvDTE.EditPoint = Nothing
        If cfX.Kind = vsCMElement.vsCMElementFunction Then
            StartPoint = cfX.GetStartPoint(vsCMPart.vsCMPartBody).CreateEditPoint()
        End If

        Return StartPoint

    End Function

    ''' <summary>
    ''' Returns Nothing unless the element kind is a function, matching GetStartPoint.
    ''' </summary>
    Public Shared Function GetEndPoint(ByVal cfX As EnvDTE.CodeFunction) As EnvDTE.EditPoint

        Dim strTemp As String = ""
        Dim EndPoint As EnvDTE.EditPoint = Nothing

        If cfX.Kind = vsCMElement.vsCMElementFunction Then
            EndPoint = cfX.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint()
        End If

        Return EndPoint

    End Function

    ''' <summary>
    ''' Inserts breaks from the rightmost position leftward: first at the body end, then at the body
    ''' start, then, for non-property functions, one character before the body start. Text added to
    ''' the right of a position does not shift that position, so later insertions stay where they
    ''' were computed.
    ''' </summary>
    Private Shared Sub ReformatCSSingleLineFunction(ByVal cfX As EnvDTE.CodeFunction, _
        ByRef StartPoint As EnvDTE.EditPoint, ByRef EndPoint As EnvDTE.EditPoint)
        Dim StartPt As EnvDTE.EditPoint
        Select Case cfX.FunctionKind
            ' Property get and set accessors get only the two breaks at the body start and end.
            ' The point moved one character left is created here but nothing is inserted at it.
            Case vsCMFunction.vsCMFunctionPropertyGet, vsCMFunction.vsCMFunctionPropertySet
                StartPt = StartPoint.CreateEditPoint()
                StartPt.CharLeft()
                EndPoint.Insert(vbCrLf)
                StartPoint.Insert(vbCrLf)
            Case Else
                StartPt = StartPoint.CreateEditPoint()
                StartPt.CharLeft()
                EndPoint.Insert(vbCrLf)
                StartPoint.Insert(vbCrLf)
                StartPt.Insert(vbCrLf)
        End Select

    End Sub

End Class

''' <summary>
''' Command front end that checks preconditions and hands each feature to a short-lived CEH engine.
''' </summary>
Public Class ErrorHandling

    Dim dteMain As EnvDTE.DTE
    Dim addinMain As EnvDTE.AddIn
    ''' <summary>
    ''' Both settings objects are forwarded to every CEH Init call. HKLM's LastApiError also gates
    ''' the two enclose commands.
    ''' </summary>
    Private oAppSettings_HKCU As CyvaTor.CAppSettings
    Private oAppSettings_HKLM As CyvaTor.CAppSettings

    '// Local server objects
    Private oDbServer As SyvoRix.CodeSMART2008_2K5.Globals.DbServer
    Private oWindowHandler As WindowHandler

    ''' <summary>
    ''' Stores the references only. Nothing is validated here, so a null argument first fails when a
    ''' command uses it.
    ''' </summary>
    Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, _
                   ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, _
                   ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings, _
                   ByVal DbServerObject As SyvoRix.CodeSMART2008_2K5.Globals.DbServer, _
                   ByVal WindowHandler As WindowHandler)

        dteMain = DteObject
        addinMain = AddinObject
        oWindowHandler = WindowHandler
        oAppSettings_HKCU = AppSettingsObject_HKCU
        oAppSettings_HKLM = AppSettingsObject_HKLM
        '// Local server objects
        oDbServer = DbServerObject

    End Sub

    ''' <summary>
    ''' Checks run in order: a LastApiError of 0 shows a warning and stops, then an open project is
    ''' required, then the active editor window must be a text document.
    ''' </summary>
    Public Sub EncloseEachLineInTryCatch(Optional ByVal ShowDialog As Boolean = False)

        If oAppSettings_HKLM.LastApiError = 0 Then
            Dim oSuppGlobal As CyvaTor.CSuppGlobal
            oSuppGlobal = New CyvaTor.CSuppGlobal
            oSuppGlobal.ShowWarning()
            Exit Sub
        End If

        If Not IsProjectOpen(dteMain) Then Exit Sub

        'Check for active IDE window
        If oWindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
            StdNoDocActiveMessage()
            Exit Sub
        End If

        Dim cStatTxt As CyvaTor.CEnvStatusBar
        cStatTxt = New CyvaTor.CEnvStatusBar
        cStatTxt.Init(dteMain)
        ' The status text is set before the engine loads, so it stays visible while CEH
        ' initializes.
        cStatTxt.SetText("Loading the Enclose Each Line in Specific 'Try...Catch' subsystem...")

        Dim oEH As AxCsEHNet2K5.CEH
        oEH = New AxCsEHNet2K5.CEH
        ' The engine's Init takes the code and team databases from the shared DbServer.
        oEH.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam)
        oEH.EncloseEachLineInTryCatch(ShowDialog)
        oEH.Shutdown()
        oEH = Nothing
        cStatTxt = Nothing

    End Sub

    ''' <summary>
    ''' Uses the same three checks as EncloseEachLineInTryCatch, then calls the engine's Ex variant
    ''' for the current selection.
    ''' </summary>
    Public Sub EncloseSelectionInTryCatch(Optional ByVal ShowDialog As Boolean = False)

        If oAppSettings_HKLM.LastApiError = 0 Then
            Dim oSuppGlobal As CyvaTor.CSuppGlobal
            oSuppGlobal = New CyvaTor.CSuppGlobal
            oSuppGlobal.ShowWarning()
            Exit Sub
        End If

        If Not IsProjectOpen(dteMain) Then Exit Sub

        'Check for active IDE window
        If oWindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
            StdNoDocActiveMessage()
            Exit Sub
        End If

        Dim cStatTxt As CyvaTor.CEnvStatusBar
        cStatTxt = New CyvaTor.CEnvStatusBar
        cStatTxt.Init(dteMain)
        cStatTxt.SetText("Loading the Enclose Selection in Specific 'Try...Catch' subsystem...")

        Dim oEH As AxCsEHNet2K5.CEH
        oEH = New AxCsEHNet2K5.CEH
        oEH.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam)
        oEH.EncloseSelectionInTryCatchEx(ShowDialog)
        oEH.Shutdown()
        oEH = Nothing
        cStatTxt = Nothing

    End Sub

    Public Sub InsertLineNumbers()

        Dim oEH As AxCsEHNet2K5.CEH

        oEH = New AxCsEHNet2K5.CEH

        oEH.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam)
        oEH.Shutdown()
        oEH = Nothing

    End Sub

    ''' <summary>
    ''' Runs with no LastApiError, project or window checks and passes a fixed argument of 1 to the
    ''' engine.
    ''' </summary>
    Public Sub InsertLineNumbersUnattended()

        Dim oEH As AxCsEHNet2K5.CEH

        oEH = New AxCsEHNet2K5.CEH

        oEH.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam)
        oEH.InsertLNUnattended(1)
        oEH.Shutdown()
        oEH = Nothing

    End Sub

    Public Sub RemoveLineNumbers()

        Dim oEH As AxCsEHNet2K5.CEH

        oEH = New AxCsEHNet2K5.CEH

        oEH.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam)
        oEH.Shutdown()
        oEH = Nothing

    End Sub

    ''' <summary>
    ''' Mirrors InsertLineNumbersUnattended and passes the same fixed argument of 1 to the removal
    ''' routine.
    ''' </summary>
    Public Sub RemoveLineNumbersUnattended()

        Dim oEH As AxCsEHNet2K5.CEH

        oEH = New AxCsEHNet2K5.CEH

        oEH.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam)
        oEH.RemoveLNUnattended(1)
        oEH.Shutdown()
        oEH = Nothing

    End Sub

    ''' <summary>
    ''' NodeKey defaults to an empty string and is forwarded unchanged with a first argument of 0.
    ''' </summary>
    Public Sub InsertCustomCode(Optional ByVal NodeKey As String = "")

        Dim oEH As AxCsEHNet2K5.CEH = New AxCsEHNet2K5.CEH
        Dim StatusBarText As CyvaTor.CEnvStatusBar = New CyvaTor.CEnvStatusBar

        StatusBarText.Init(dteMain)
        StatusBarText.SetText("Loading the Iterative Code Inserter subsystem...")

        oEH.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam)
        oEH.InsertCC(0, NodeKey)
        oEH.Shutdown()
        oEH = Nothing
        StatusBarText = Nothing

    End Sub

    Public Sub RemoveCustomCode()

        Dim oEH As AxCsEHNet2K5.CEH = New AxCsEHNet2K5.CEH

        oEH.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam)
        oEH.RemoveCC()
        oEH.Shutdown()
        oEH = Nothing

    End Sub

    ''' <summary>
    ''' A SyvoRixException is rethrown with its original stack so callers can handle it. Any other
    ''' exception is reported through ExceptionMessage with this method's full name and then
    ''' swallowed.
    ''' </summary>
    Public Sub InsertTracing()
        Try
            Dim oEH As AxCsEHNet2K5.CEH = New AxCsEHNet2K5.CEH
            oEH.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam)
            oEH.InsertTracing()
            oEH.Shutdown()
            oEH = Nothing

        Catch ex As Utility.SyvoRixException
            Throw

        Catch ex As Exception
            ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                             "SyvoRix.CodeSMART2008_2K5.ErrorHandling.ErrorHandling.InsertTracing", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles exceptions the same way as InsertTracing: SyvoRixException is rethrown and anything
    ''' else is reported and swallowed.
    ''' </summary>
    Public Sub RemoveTracing()
        Try
            Dim oEH As AxCsEHNet2K5.CEH = New AxCsEHNet2K5.CEH
            oEH.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam)
            oEH.RemoveTracing()
            oEH.Shutdown()
            oEH = Nothing

        Catch ex As SyvoRix.CodeSMART2008_2K5.Utility.SyvoRixException
            Throw

        Catch ex As Exception
            ExceptionMessage("Exception caught by the generic procedure handler in: " & _
                             "SyvoRix.CodeSMART2008_2K5.ErrorHandling.ErrorHandling.RemoveTracing", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows status text first, then opens the engine's Try...Catch template manager for the
    ''' duration of the call.
    ''' </summary>
    Public Sub OpenTryCatchTemplatesManager()

        Dim oStatTxt As CyvaTor.CEnvStatusBar = New CyvaTor.CEnvStatusBar
        oStatTxt.Init(dteMain)
        oStatTxt.SetText("Loading the 'Try...Catch' Templates Manager...")

        Dim oEH As AxCsEHNet2K5.CEH = New AxCsEHNet2K5.CEH
        oEH.Init(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer.gDbCode, oDbServer.gDbTeam)
        oEH.ShowTryCatchManager()
        oEH.Shutdown()
        oEH = Nothing
        oStatTxt = Nothing

    End Sub


End Class ' ErrorHandling

''' <summary>
''' Lazily created, process-wide settings instance.
''' </summary>
Friend NotInheritable Class MySettings
    Inherits System.Configuration.ApplicationSettingsBase
    Private Shared m_Value As MySettings
    Private Shared m_SyncObject As New Object
    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Public Shared ReadOnly Property Value() As MySettings
        Get
            ' The outer check avoids taking the lock once the instance exists. The inner check
            ' stops a second thread that also passed the outer check from creating another
            ' instance.
            If m_Value Is Nothing Then
                System.Threading.Monitor.Enter(m_SyncObject)
                Try
                    If m_Value Is Nothing Then
                        m_Value = New MySettings
                    End If
                Finally
                    ' Releasing the lock in Finally frees it even if the constructor throws.
                    System.Threading.Monitor.Exit(m_SyncObject)
                End Try
            End If
            Return m_Value
        End Get
    End Property
End Class
''' <summary>
''' NotSpecifiedHandler is 0, which is also the value of any HandlerType variable that has not been
''' assigned.
''' </summary>
Public Enum HandlerType As Integer
    NotSpecifiedHandler = 0
    SKIPHandler = 1
    AHandler = 2
End Enum
