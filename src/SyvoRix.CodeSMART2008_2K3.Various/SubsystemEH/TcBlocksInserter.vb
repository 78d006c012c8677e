' Wraps method and property accessor bodies of the active document in try/catch blocks, at the
' scope of the current member, the current class or the whole file. InsertTryCatchBlocks picks the
' scope; the file walk sends namespaces to InsertInNamespace and classes or modules to
' InsertInClass, which recurses into nested classes and passes functions and properties to
' InsertInMember, where the text is edited. Each scope method creates the shared oEnvSB status
' bar, sized by that scope's member count, which InsertInMember advances, and clears it in a
' Finally block. Edits of one run are grouped in a single undo context.
Namespace SubsystemEH
Public Class TcBlocksInserter

#Region "Module Level Variables"
    Private oEnvSB As SolvaRen.CEnvStatusBar

    Private dteMain As EnvDTE.DTE

    Private oAppSettings_HKCU As SolvaRen.CAppSettings
#End Region

    Public Sub New(ByVal DteObject As EnvDTE.DTE, _
                   ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings)
        '------------------------------------------------------------------------
        Me.dteMain = DteObject
        Me.oAppSettings_HKCU = AppSettingsObject_HKCU
    End Sub

    ''' <summary>
    ''' Scope values other than the three handled cases do nothing.
    ''' </summary>
    Public Sub InsertTryCatchBlocks(ByVal Scope As Integer)

        Select Case Scope

            Case SolvaRen.ECodeLocationScope.clsCodeLocationScope_CurrentMember
                Call InsertInCurrentMember()

            Case SolvaRen.ECodeLocationScope.clsCodeLocationScope_CurrentClass
                Call InsertInCurrentClass()

            Case SolvaRen.ECodeLocationScope.clsCodeLocationScope_CurrentComponent
                Call InsertInCurrentComponent()

        End Select

    End Sub

#Region "Insert Current Member"
    ''' <summary>
    ''' Works on the member CDTESupport reports as current and edits nothing when it is not valid.
    ''' The Finally closes the undo context if an exception left it open and clears the status bar.
    ''' </summary>
    Private Sub InsertInCurrentMember()
        '------------------------------------------------------------------------
        Dim oMIF As SolvaRen.MemberInfo
        Dim oDTEX As New SolvaRen.CDTESupport

        oEnvSB = New SolvaRen.CEnvStatusBar
        oEnvSB.Init(dteMain, oDTEX.MemberCount(SolvaRen.ECodeLocationScope.clsCodeLocationScope_CurrentMember, dteMain), "")

        oMIF = oDTEX.GetCurrentMemberInfo(dteMain)

        Try
        If (oMIF.IsValid) Then
            '----
            dteMain.UndoContext.Open("Insert try..catch block in member '" & oMIF.CodeElementObject.FullName & "'")
            '----
            Call InsertInMember(oMIF.CodeElementObject)
            '----
            dteMain.UndoContext.Close()
            '----
        End If

        Finally
        If dteMain.UndoContext.IsOpen Then dteMain.UndoContext.Close()
        '----
        Call oEnvSB.Clear()
        oEnvSB = Nothing
        '----
        End Try
    End Sub
#End Region

#Region "Insert Current Class"
    ''' <summary>
    ''' Same pattern as the member case, applied to the class CDTESupport reports as current.
    ''' </summary>
    Private Sub InsertInCurrentClass()
        '------------------------------------------------------------------------
        Dim oCIF As SolvaRen.ClassInfo
        Dim oDTEX As New SolvaRen.CDTESupport

        oEnvSB = New SolvaRen.CEnvStatusBar
        oEnvSB.Init(dteMain, oDTEX.MemberCount(SolvaRen.ECodeLocationScope.clsCodeLocationScope_CurrentClass, dteMain), "")

        oCIF = oDTEX.GetCurrentClassInfo(dteMain)

        Try
        If (oCIF.IsValid) Then
            '----
            dteMain.UndoContext.Open("Insert try..catch blocks in class '" & oCIF.CodeElementObject.FullName & "'")
            '----
            Call InsertInClass(oCIF.CodeElementObject)
            '----
            dteMain.UndoContext.Close()
            '----
        End If

        Finally
        If dteMain.UndoContext.IsOpen Then dteMain.UndoContext.Close()
        '----
        Call oEnvSB.Clear()
        oEnvSB = Nothing
        '----
        End Try
    End Sub
#End Region

#Region "Insert Current Component"
    ''' <summary>
    ''' The undo context opens before the Try so the Finally can close it without checking. Only
    ''' top-level namespaces, classes and modules are visited; other top-level elements are ignored.
    ''' </summary>
    Private Sub InsertInCurrentComponent()
        '------------------------------------------------------------------------
        Dim ceCI As EnvDTE.CodeElement
        Dim oDTEX As New SolvaRen.CDTESupport

        oEnvSB = New SolvaRen.CEnvStatusBar
        oEnvSB.Init(dteMain, oDTEX.MemberCount(SolvaRen.ECodeLocationScope.clsCodeLocationScope_CurrentComponent, dteMain), "")

        dteMain.UndoContext.Open("Insert try..catch blocks in entire document")
        Try

        For Each ceCI In dteMain.ActiveDocument.ProjectItem.FileCodeModel.CodeElements

            Select Case ceCI.Kind

                Case EnvDTE.vsCMElement.vsCMElementNamespace
                    Call InsertInNamespace(ceCI)

                Case EnvDTE.vsCMElement.vsCMElementClass, _
                     EnvDTE.vsCMElement.vsCMElementModule
                    Call InsertInClass(ceCI)

            End Select

        Next ceCI

        Finally
        dteMain.UndoContext.Close()

        '----
        Call oEnvSB.Clear()
        oEnvSB = Nothing
        '----
        End Try
    End Sub
#End Region

#Region "Insert In Namespace"
    ''' <summary>
    ''' Nested namespaces are handled recursively, so classes at any namespace depth are reached.
    ''' </summary>
    Private Sub InsertInNamespace(ByVal ceNsp As EnvDTE.CodeNamespace)
        '------------------------------------------------------------------------
        Dim ceCI As EnvDTE.CodeElement

        For Each ceCI In ceNsp.Members

            Select Case ceCI.Kind

                Case EnvDTE.vsCMElement.vsCMElementNamespace
                    Call InsertInNamespace(ceCI)

                Case EnvDTE.vsCMElement.vsCMElementClass, _
                     EnvDTE.vsCMElement.vsCMElementModule
                    Call InsertInClass(ceCI)

            End Select

        Next ceCI

    End Sub
#End Region

#Region "Insert In Class"
    ''' <summary>
    ''' Nested classes are recursed into; functions and properties are wrapped, and other members
    ''' such as fields or events are skipped.
    ''' </summary>
    Private Sub InsertInClass(ByVal ceClass As EnvDTE.CodeClass)
        '------------------------------------------------------------------------
        Dim ceCI As EnvDTE.CodeElement

        For Each ceCI In ceClass.Members

            Select Case ceCI.Kind

                Case EnvDTE.vsCMElement.vsCMElementClass
                    Call InsertInClass(CType(ceCI, EnvDTE.CodeClass))

                Case EnvDTE.vsCMElement.vsCMElementFunction
                    Call InsertInMember(ceCI)

                Case EnvDTE.vsCMElement.vsCMElementProperty
                    Call InsertInMember(ceCI)

            End Select

        Next ceCI

    End Sub
#End Region

#Region "Insert In Member"
    ''' <summary>
    ''' Wraps one function body, or each accessor of a property, in try/catch text. Text is edited
    ''' only when a text document is available and IsDocLangOK accepts the document. Documents whose
    ''' language is Basic get Try/Catch/End Try built upward from the body end; others get the C#
    ''' form built downward from the body start.
    ''' </summary>
    Private Sub InsertInMember(ByVal ceX As EnvDTE.CodeElement)
        '----
        Dim epX As EnvDTE.EditPoint
        Dim tpX As EnvDTE.TextPoint
        Dim tpY As EnvDTE.TextPoint
        '----
        Dim oDTEX As New SolvaRen.CDTESupport
        '---------------------------------------------------------------------------

        If (ceX Is Nothing) Then Exit Sub

        If (ceX.Kind = EnvDTE.vsCMElement.vsCMElementProperty) Then

            Dim cePX As EnvDTE.CodeProperty
            Dim oEX As Exception


            cePX = CType(ceX, EnvDTE.CodeProperty)

            Try
                ' The setter is processed before the getter; an exception from either is swallowed
                ' and ends work on this property.
                Call InsertInMember(cePX.Setter)
                Call InsertInMember(cePX.Getter)
            Catch oEX
                '----
            End Try

        Else    '// Ordinary member...

            '----
            Call oEnvSB.Increment(1, "Processing " & ceX.FullName & "...")
            '----
            Dim tdX As EnvDTE.TextDocument = Nothing
            Dim oEX As Exception
            '----
            Try
                ' Without a text document the member is skipped, though the status bar has already
                ' advanced for it.
                tdX = CType(dteMain.ActiveDocument.Object(""), EnvDTE.TextDocument)
            Catch oEX
                '----
            End Try
            '----
            If (tdX Is Nothing) Then Exit Sub
            '----
            If (oDTEX.IsDocLangOK(dteMain.ActiveDocument, SolvaRen.EDocLanguage.dlCsharp, False)) Then
                '----
                tpY = ceX.GetStartPoint(EnvDTE.vsCMPart.vsCMPartBody)
                tpX = ceX.GetEndPoint(EnvDTE.vsCMPart.vsCMPartBody)
                epX = tdX.CreateEditPoint(tpX)
                '----
                Dim sBodyLine As String
                Dim iIndent As Integer
                Dim iCurrLine As Integer
                Dim bX As Boolean

                sBodyLine = ""
                ' GetLines returns the single line just above the body start, whose leading
                ' whitespace sets the indent level. Tabs become TabSize spaces before counting;
                ' with TabSize 4, eight spaces give level 2, and since VB rounds the quotient to
                ' even, ten spaces (2.5) also give 2.
                sBodyLine = epX.GetLines(tpY.Line - 1, tpY.Line)
                sBodyLine = Replace(sBodyLine, vbTab, Space(tdX.TabSize))
                iIndent = (sBodyLine.Length - (sBodyLine.TrimStart).Length) / tdX.TabSize
                '----
                iCurrLine = 1
                '----
                If (dteMain.ActiveDocument.Language.Equals("Basic")) Then

                    ' TryCatchIndent defaults to 1, so inserted lines are indented unless the
                    ' setting is turned off.
                    bX = CBool(oAppSettings_HKCU.GetSetting("Settings\AutoText\Basic", "TryCatchIndent", 1))
                    '----
                    Dim epRet As EnvDTE.EditPoint = epX
                    '----
                    Call InsertLineAndIndent(epX, "Catch oE as System.Exception", iIndent + 1, bX)
                    Call InsertLineAndIndent(epX, "End Try", iIndent + 1, bX)
                    '----
                    epRet.LineUp(3)
                    If (tpX.Line - tpY.Line = 1) Then
                        epRet.Indent(Nothing, 1)
                    Else
                        Do While (iCurrLine <= tpX.Line - tpY.Line - 1)
                            epRet.Indent(Nothing, 1)
                            epRet.LineUp(1)
                            iCurrLine = iCurrLine + 1
                        Loop
                        epRet.Indent(Nothing, 1)
                    End If
                    '----
                    Call InsertLineAndIndent(epX, "Try", iIndent + 1, bX)
                    '----
                    epRet = Nothing
                    '----
                Else
                    bX = CBool(oAppSettings_HKCU.GetSetting("Settings\AutoText\CSharp", "TryCatchIndent", 1))
                    '----
                    Dim iLines As Integer = tpX.Line - tpY.Line
                    epX = tdX.CreateEditPoint(tpY)
                    Dim epFwd As EnvDTE.EditPoint = epX
                    '----
                    Call InsertLineAndIndent(epX, "try", iIndent, bX)
                    Call InsertLineAndIndent(epX, "{", iIndent, bX)
                    '----
                    Do While (iCurrLine <= iLines)
                        epFwd.Indent(Nothing, 1)
                        epFwd.LineDown(1)
                        iCurrLine = iCurrLine + 1
                    Loop
                    '----
                    Call InsertLineAndIndent(epX, "}", iIndent, bX)
                    Call InsertLineAndIndent(epX, "catch (System.Exception e)", iIndent, bX)
                    Call InsertLineAndIndent(epX, "{", iIndent, bX)
                    Call InsertLineAndIndent(epX, "}", iIndent, bX)
                    '----
                    epFwd = Nothing
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Inserts sLine at the start of the point's line and ends it with a newline, so the text
    ''' becomes its own line above the existing content and the point rests at that content's start,
    ''' ready for the next insert. With bIndent set, the new line is indented by iIndentSize levels.
    ''' </summary>
    Private Sub InsertLineAndIndent(ByVal epX As EnvDTE.EditPoint, _
                                    ByVal sLine As String, _
                                    ByVal iIndentSize As Integer, _
                                    ByVal bIndent As Boolean)
        '----
        epX.StartOfLine()
        epX.Insert(sLine)
        '----
        If (bIndent) Then
            epX.Indent(Nothing, iIndentSize)
        End If
        '----
        epX.Insert(vbNewLine)
        '----
    End Sub
#End Region

End Class
End Namespace
