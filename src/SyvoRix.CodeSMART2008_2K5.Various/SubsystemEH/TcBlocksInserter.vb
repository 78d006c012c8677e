' Wraps function bodies and property accessors of the active document in try/catch blocks, for the
' current member, the current class, or every class and module in the file. Each entry point sets
' a status-bar progress total, opens one undo context, and walks namespaces, classes and
' properties down to InsertInMember. InsertInMember edits the text through an EditPoint and
' InsertLineAndIndent. The status-bar object is shared by the entry point and InsertInMember and
' is released in a Finally. VB documents get Try, Catch and End Try with the body shifted one
' level; other accepted documents get C# try and catch with braces.
Imports EnvDTE
Imports EnvDTE80
Imports VsWebSite
Imports CyvaTor

Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Utility

Namespace SubsystemEH
Public Class TcBlocksInserter
    ''' <summary>
    ''' Created by each entry point before the walk, incremented by InsertInMember once per function
    ''' reached, then cleared and released in the entry point's Finally; InsertInMember relies on it
    ''' being set.
    ''' </summary>
    Private oEnvSB As CyvaTor.CEnvStatusBar

    'CodeSMART objects
    Private dteMain As EnvDTE.DTE
    Private oAppSettings_HKCU As CyvaTor.CAppSettings

    Public Sub New(ByVal DteObject As EnvDTE.DTE, _
                   ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings)
        dteMain = DteObject
        oAppSettings_HKCU = AppSettingsObject_HKCU
    End Sub

    ''' <summary>
    ''' Scope is compared with eScopeX values; any other value does nothing.
    ''' </summary>
    Public Sub InsertTryCatchBlocks(ByVal Scope As Integer)
        Select Case Scope
            Case eScopeX.SXMember
                InsertInCurrentMember()
            Case eScopeX.SXClass
                InsertInCurrentClass()
            Case eScopeX.SXComponent
                InsertInCurrentComponent()
        End Select
    End Sub

    Private Sub InsertInCurrentMember()
        Dim ceX As EnvDTE.CodeFunction
        Dim oDTESupport As CyvaTor.CDTESupport
        Dim oMInfo As CyvaTor.MemberInfo

        oDTESupport = New CyvaTor.CDTESupportClass
        oEnvSB = New CyvaTor.CEnvStatusBarClass
        ' The member count for the scope is the progress total that InsertInMember's Increment
        ' calls advance.
        oEnvSB.Init(dteMain, oDTESupport.MemberCount(SupportCode.eScopeX.SXMember, dteMain))
        oMInfo = oDTESupport.GetCurrentMemberInfo(dteMain)
        Try
        If oMInfo.IsValid Then
            ' The whole insertion goes into one undo context, so a single undo reverses it.
            dteMain.UndoContext.Open("Insert try..catch block in member '" & oMInfo.CodeElementObject.FullName & "'", False)
            InsertInMember(oMInfo.CodeElementObject)
            dteMain.UndoContext.Close()
        End If
        Finally
        ' The context is still open here only when the insertion threw.
        If dteMain.UndoContext.IsOpen Then dteMain.UndoContext.Close()
        oEnvSB.Clear()
        oEnvSB = Nothing
        End Try
    End Sub

    Private Sub InsertInCurrentClass()
        Dim ceX As EnvDTE.CodeClass
        Dim oDTESupport As CyvaTor.CDTESupport
        Dim oCInfo As CyvaTor.ClassInfo

        oDTESupport = New CyvaTor.CDTESupportClass
        oEnvSB = New CyvaTor.CEnvStatusBarClass
        oEnvSB.Init(dteMain, oDTESupport.MemberCount(SupportCode.eScopeX.SXClass, dteMain))
        oCInfo = oDTESupport.GetCurrentClassInfo(dteMain)
        Try
        If oCInfo.IsValid Then
            dteMain.UndoContext.Open("Insert try..catch blocks in class '" & oCInfo.CodeElementObject.FullName & "'", False)
            ' The class info's code element is cast to CodeClass before its members are walked.
            InsertInClass(CType(oCInfo.CodeElementObject, EnvDTE.CodeClass))
            dteMain.UndoContext.Close()
        End If
        Finally
        If dteMain.UndoContext.IsOpen Then dteMain.UndoContext.Close()
        oEnvSB.Clear()
        oEnvSB = Nothing
        End Try
    End Sub

    Private Sub InsertInCurrentComponent()
        Dim ceX As EnvDTE.CodeElement
        Dim oDTESupport As CyvaTor.CDTESupport

        oDTESupport = New CyvaTor.CDTESupportClass
        oEnvSB = New CyvaTor.CEnvStatusBarClass
        oEnvSB.Init(dteMain, oDTESupport.MemberCount(SupportCode.eScopeX.SXComponent, dteMain))
        ' Opened before the Try, so the Finally closes it unconditionally.
        dteMain.UndoContext.Open("Insert try..catch blocks in entire document", False)
        Try
        ' Only top-level namespaces, classes and modules are visited; other kinds are passed over.
        For Each ceX In dteMain.ActiveDocument.ProjectItem.FileCodeModel.CodeElements
            Select Case ceX.Kind
                Case EnvDTE.vsCMElement.vsCMElementNamespace
                    InsertInNamespace(CType(ceX, EnvDTE.CodeNamespace))
                Case EnvDTE.vsCMElement.vsCMElementClass, EnvDTE.vsCMElement.vsCMElementModule
                    InsertInClass(CType(ceX, EnvDTE.CodeClass))
            End Select
        Next

        Finally
        dteMain.UndoContext.Close()
        oEnvSB.Clear()
        oEnvSB = Nothing
        End Try
    End Sub

    Private Sub InsertInNamespace(ByVal ceNsp As EnvDTE.CodeNamespace)
        Dim ceX As EnvDTE.CodeElement

        ' Nested namespaces recurse, so classes at any depth are reached.
        For Each ceX In ceNsp.Members
            Select Case ceX.Kind
                Case EnvDTE.vsCMElement.vsCMElementNamespace
                    InsertInNamespace(CType(ceX, EnvDTE.CodeNamespace))
                Case EnvDTE.vsCMElement.vsCMElementClass, EnvDTE.vsCMElement.vsCMElementModule
                    InsertInClass(CType(ceX, EnvDTE.CodeClass))
            End Select
        Next
    End Sub

    Private Sub InsertInClass(ByVal ceClass As EnvDTE.CodeClass)
        Dim ceX As EnvDTE.CodeElement

        ' Nested classes recurse and functions and properties are wrapped; other member kinds,
        ' such as fields, are left alone.
        For Each ceX In ceClass.Members
            Select Case ceX.Kind
                Case EnvDTE.vsCMElement.vsCMElementClass
                    InsertInClass(CType(ceX, EnvDTE.CodeClass))
                Case EnvDTE.vsCMElement.vsCMElementFunction
                    InsertInMember(ceX)
                Case EnvDTE.vsCMElement.vsCMElementProperty
                    InsertInMember(ceX)
            End Select
        Next
    End Sub

    Private Sub InsertInMember(ByVal ceX As EnvDTE.CodeElement)
        Dim epX As EnvDTE.EditPoint
        Dim tpStart As EnvDTE.TextPoint
        Dim tpEnd As EnvDTE.TextPoint
        Dim tdText As EnvDTE.TextDocument
        Dim oDTESupport As New CyvaTor.CDTESupportClass

        If ceX Is Nothing Then
            Exit Sub
        End If

        ' A property is handled through its accessors, Setter first. A Nothing accessor returns at
        ' the check above, and an exception from either call silently ends work on that property.
        If ceX.Kind = EnvDTE.vsCMElement.vsCMElementProperty Then
            Try
                InsertInMember(CType(ceX, EnvDTE.CodeProperty).Setter)
                InsertInMember(CType(ceX, EnvDTE.CodeProperty).Getter)
            Catch
            End Try
        Else
            ' Counts every function reached, even when the document checks below stop the edit.
            oEnvSB.Increment(1, "Processing " & ceX.FullName & "...")
            tdText = Nothing
            Try
                tdText = CType(dteMain.ActiveDocument.Object(), EnvDTE.TextDocument)
            Catch
            End Try
            If tdText Is Nothing Then
                Exit Sub
            End If

            ' Only documents that pass IsDocLangOK with these arguments are edited; the Language
            ' check below then picks VB or C# text.
            If oDTESupport.IsDocLangOK(dteMain.ActiveDocument, CyvaTor.EDocLanguage.dlCsharp, False) Then

                tpStart = ceX.GetStartPoint(EnvDTE.vsCMPart.vsCMPartBody)
                tpEnd = ceX.GetEndPoint(EnvDTE.vsCMPart.vsCMPartBody)

                epX = tdText.CreateEditPoint(tpEnd)
                Dim sLine As String = ""
                sLine = ""
                ' GetLines takes an exclusive end line, so this is only the line just above the
                ' body. Tabs become spaces and the leading width is divided by TabSize; the Double
                ' result rounds to even, so with TabSize 4, both 8 and 6 leading spaces give level
                ' 2.
                sLine = epX.GetLines(tpStart.Line - 1, tpStart.Line)
                sLine = Replace(sLine, vbTab, Space(tdText.TabSize))
                Dim iIndentLevel As Integer = (sLine.Length - sLine.TrimStart().Length) / tdText.TabSize
                Dim i As Integer = 1

                ' When dealing with VB.NET source
                If dteMain.ActiveDocument.Language.Equals("Basic") Then
                    Dim bIndent As Boolean
                    bIndent = oAppSettings_HKCU.GetSetting("Settings\AutoText\Basic", "TryCatchIndent", 1)

                    With epX
                        InsertLineAndIndent(epX, "Catch", iIndentLevel + 1, bIndent)
                        InsertLineAndIndent(epX, "End Try", iIndentLevel + 1, bIndent)
                        .LineUp(3)

                        ' A difference of 1 means a single line to shift, so it is indented
                        ' without moving.
                        If tpEnd.Line - tpStart.Line = 1 Then
                            .Indent(, 1)
                        Else
                            Do While i <= tpEnd.Line - tpStart.Line - 1
                                .Indent(, 1)
                                .LineUp()
                                i = i + 1
                            Loop
                            .Indent(, 1)
                        End If

                        InsertLineAndIndent(epX, "Try", iIndentLevel + 1, bIndent)
                    End With
                Else
                    ' When dealing with C# code
                    Dim bIndent As Boolean
                    bIndent = oAppSettings_HKCU.GetSetting("Settings\AutoText\CSharp", "TryCatchIndent", 1)

                    ' iLines lines are indented going down from the body's first line; the closing
                    ' lines are then inserted above the line where the loop stops.
                    Dim iLines As Integer = tpEnd.Line - tpStart.Line
                    epX = tdText.CreateEditPoint(tpStart)
                    With epX
                        InsertLineAndIndent(epX, "try", iIndentLevel, bIndent)
                        InsertLineAndIndent(epX, "{", iIndentLevel, bIndent)

                        Do While i <= iLines
                            .Indent(, 1)
                            .LineDown()
                            i = i + 1
                        Loop

                        InsertLineAndIndent(epX, "}", iIndentLevel, bIndent)
                        ' The catch variable is always named e.
                        InsertLineAndIndent(epX, "catch (System.Exception e)", iIndentLevel, bIndent)
                        InsertLineAndIndent(epX, "{", iIndentLevel, bIndent)
                        InsertLineAndIndent(epX, "}", iIndentLevel, bIndent)
                    End With
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Inserts sLine as a new line above the edit point's current line. The text goes at the start
    ''' of that line and is indented when bIndent is set; only then is the newline added, so the
    ''' indent falls on the new line and the point ends at the start of the pushed-down line. With
    ''' bIndent off, nothing is indented here.
    ''' </summary>
    Private Sub InsertLineAndIndent(ByVal epX As EnvDTE.EditPoint, _
                                    ByVal sLine As String, _
                                    ByVal iIndentSize As Integer, _
                                    ByVal bIndent As Boolean)

        With epX
            .StartOfLine()
            .Insert(sLine)
            If bIndent Then
                .Indent(, iIndentSize)
            End If
            .Insert(vbNewLine)
        End With
    End Sub
End Class
End Namespace
