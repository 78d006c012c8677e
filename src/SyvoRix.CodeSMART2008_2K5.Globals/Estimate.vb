' Counts methods in a Visual Studio project through the EnvDTE code model. The Project and
' ProjectItems overloads call each other to walk items, folders and sub-projects. Each item passes
' its file's top-level elements to the CodeElement overload, which descends through classes,
' modules, structs and namespaces. That overload counts one per function and one per property
' accessor. Errors that reach the two project-level methods are resumed past, so the walk goes on
' to the next item.
Option Explicit On 
Option Strict On

Imports EnvDTE

Public Class Estimate

#Region " Contants "
    Private Const S_ETP_KIND_GUID As String = "{7D353B21-6E36-11D2-B35A-0000F81F0C06}"
    Private Const PROJECT_TYPE_ASP_WEBAPP As String = "{E24C65DC-7377-472b-9ABA-BC803B73C61A}"
#End Region

    ''' <summary>
    ''' Returns 0 for Nothing, and for a project that is neither of the two listed kinds nor written
    ''' in an accepted language.
    ''' </summary>
    Public Function EstimateMembers(ByVal pX As Project) As Integer
        On Error Resume Next
        If pX Is Nothing Then
            Exit Function
        End If
        If pX.Kind.Equals(Me.PROJECT_TYPE_ASP_WEBAPP) Then
            Return Me.EstimateMembers_InProjectItems(pX.ProjectItems)
        End If
        If pX.Kind.Equals("{66A26720-8FB5-11D2-AA7E-00C04F688DDE}") Then
            Return Me.EstimateMembers_InProjectItems(pX.ProjectItems)
        End If
        Dim sLanguage As String = ""
        ' If reading CodeModel fails, Resume Next skips this assignment. sLanguage then stays
        ' empty, matches neither identifier, and the method returns 0.
        sLanguage = pX.CodeModel.Language
        ' These are the same two language identifiers that the CodeElement overload accepts.
        If sLanguage.Equals("{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}") Or sLanguage.Equals("{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}") Then
            Return Me.EstimateMembers_InProjectItems(pX.ProjectItems)
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Walks the collection from index 1 through Count and sums the counts. Nothing yields 0.
    ''' </summary>
    Private Function EstimateMembers_InProjectItems(ByVal piXs As ProjectItems) As Integer
        On Error Resume Next
        If piXs Is Nothing Then
            Exit Function
        End If
        Dim iRet As Integer
        Dim i As Integer
        Dim piX As ProjectItem
        Dim pSub As Project
        Dim piFolder As ProjectItems
        For i = 1 To piXs.Count
            piX = Nothing
            ' Clearing the variable first means a failed Item call leaves Nothing rather than the
            ' previous item. The failed entry is skipped instead of counted twice; pSub and
            ' piFolder are cleared the same way.
            piX = piXs.Item(i)
            If piX Is Nothing Then
                ' This should never happen. 
                ' However it happens ...
            Else
                pSub = Nothing
                pSub = piX.SubProject
                ' A sub-project is counted through the Project overload, which applies that
                ' project's own kind and language checks.
                If Not pSub Is Nothing Then
                    iRet += Me.EstimateMembers(pSub)
                ElseIf piX.Collection Is piXs Then
                    piFolder = Nothing
                    piFolder = piX.ProjectItems
                    If Not piFolder Is Nothing Then
                        ' An item's child items are summed first, then its own file code is added
                        ' through the ProjectItem overload.
                        If piFolder.Count > 0 Then
                            iRet += Me.EstimateMembers_InProjectItems(piFolder)
                        End If
                    End If
                    iRet += Me.EstimateMembers(piX)
                Else
                    ' This should never happen
                End If
            End If
        Next
        Return iRet
    End Function
    ''' <summary>
    ''' Returns 0 when FileCodeModel is missing or its access throws. Otherwise sums the counts of
    ''' the file's top-level elements.
    ''' </summary>
    Public Function EstimateMembers(ByVal piX As ProjectItem) As Integer
        Dim iRet As Integer = 0
        Dim i As Integer
        Dim ceXs As CodeElements = Nothing
        Try
            ceXs = piX.FileCodeModel.CodeElements
        Catch
        End Try
        If ceXs Is Nothing Then
            Exit Function
        Else
            For i = 1 To ceXs.Count
                iRet += Me.EstimateMembers(ceXs.Item(i))
            Next
        End If
        Return iRet
    End Function
    Public Function EstimateMembers(ByVal ceX As CodeElement) As Integer
        Dim iRet As Integer = 0
        Dim i As Integer
        Dim cpX As CodeProperty
        Dim ceXs As CodeElements
        Dim cfX As CodeFunction
        If ceX Is Nothing Then
            Exit Function
        End If
        Select Case ceX.Language
            Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}", "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
                ' Kinds not listed here, such as fields, events, enums and interfaces, add 0.
                Select Case ceX.Kind
                    ' Containers add the sum of their members, so nesting is followed to any
                    ' depth. For example, a namespace holding a class with two methods gives 2.
                    Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule
                        ceXs = CType(ceX, CodeClass).Members
                        For i = 1 To ceXs.Count
                            iRet += Me.EstimateMembers(ceXs.Item(i))
                        Next
                    Case vsCMElement.vsCMElementStruct
                        ceXs = CType(ceX, CodeStruct).Members
                        For i = 1 To ceXs.Count
                            iRet += Me.EstimateMembers(ceXs.Item(i))
                        Next
                    Case vsCMElement.vsCMElementNamespace
                        ceXs = CType(ceX, CodeNamespace).Members
                        For i = 1 To ceXs.Count
                            iRet += EstimateMembers(ceXs.Item(i))
                        Next
                    Case vsCMElement.vsCMElementFunction
                        iRet = 1
                    ' The setter and getter each go through the function case. A read-write
                    ' property gives 2, a property with one accessor gives 1, and an accessor that
                    ' throws when read counts as absent.
                    Case vsCMElement.vsCMElementProperty
                        cpX = CType(ceX, CodeProperty)
                        cfX = Nothing
                        Try
                            cfX = cpX.Setter
                        Catch
                        End Try
                        If Not cfX Is Nothing Then
                            iRet += Me.EstimateMembers(CType(cfX, CodeElement))
                        End If
                        cfX = Nothing
                        Try
                            cfX = cpX.Getter
                        Catch
                        End Try
                        If Not cfX Is Nothing Then
                            iRet += Me.EstimateMembers(CType(cfX, CodeElement))
                        End If
                End Select
        End Select
        Return iRet
    End Function
End Class
