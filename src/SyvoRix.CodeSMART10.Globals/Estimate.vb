''' <summary>
''' Estimates how many methods a project holds by walking its items recursively. Web application
''' projects, and one other project kind, are always walked; other projects are walked only when
''' their code model language matches one of the two listed languages. An item with a subproject
''' recurses into that project. Otherwise its nested items are walked and its file code model
''' elements are counted, skipping items whose Collection is not the list being walked. Functions
''' count one each, and a property adds its getter and setter through the same counting path.
''' Structs, namespaces, classes and modules sum their members, variables count zero, and so do
''' elements in other languages or COM calls that fail.
''' </summary>
Public Class Estimate

    Private Const S_ETP_KIND_GUID As String = "{7D353B21-6E36-11D2-B35A-0000F81F0C06}"
    Private Const PROJECT_TYPE_ASP_WEBAPP As String = "{E24C65DC-7377-472b-9ABA-BC803B73C61A}"

    Public Function EstimateMembers(ByVal pX As EnvDTE.Project) As Integer

        If pX Is Nothing Then
            Return 0
        ElseIf pX.Kind.Equals(PROJECT_TYPE_ASP_WEBAPP) Then
            Return EstimateMembers_InProjectItems(pX.ProjectItems)
        ElseIf pX.Kind.Equals("{66A26720-8FB5-11D2-AA7E-00C04F688DDE}") Then
            Return EstimateMembers_InProjectItems(pX.ProjectItems)
        Else
            Dim sProjLanguage As String = String.Empty
            Try
                sProjLanguage = pX.CodeModel.Language  ' vsCMLanguage
            Catch
            End Try

            If sProjLanguage.Equals("{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}") _
            Or sProjLanguage.Equals("{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}") Then '  vsCMLanguageVB  ' vsCMLanguageVC()
                Return EstimateMembers_InProjectItems(pX.ProjectItems)
            Else
                Return 0
            End If
        End If

    End Function

    Private Function EstimateMembers_InProjectItems(ByVal piXs As EnvDTE.ProjectItems) As Integer

        If piXs Is Nothing Then Return 0

        Dim lCountMembers As Integer = 0

        Dim j As Integer

        For j = 1 To piXs.Count
            Dim piX As EnvDTE.ProjectItem = Nothing
            Try
                piX = piXs.Item(j)
            Catch
            End Try

            If piX IsNot Nothing Then
                Dim pX As EnvDTE.Project = Nothing
                Try
                    pX = piX.SubProject
                Catch
                End Try

                If pX IsNot Nothing Then
                    lCountMembers = lCountMembers + EstimateMembers(pX)
                Else

                    If piX.Collection Is piXs Then

                        Dim piXXs As EnvDTE.ProjectItems = Nothing
                        Try
                            piXXs = piX.ProjectItems
                        Catch
                        End Try
                        If piXXs Is Nothing Then
                            ' no-op
                        Else
                            If piXXs.Count > 0 Then
                                lCountMembers = lCountMembers + EstimateMembers_InProjectItems(piXXs)
                            End If
                        End If

                        lCountMembers = lCountMembers + EstimateMembers(piX)
                    Else
                    End If
                End If
            End If
        Next

        Return lCountMembers

    End Function

    Public Function EstimateMembers(ByVal piX As EnvDTE.ProjectItem) As Integer

        Dim lCountMembers As Integer = 0

        Dim CodeElementsX As EnvDTE.CodeElements = Nothing
        Try
            CodeElementsX = piX.FileCodeModel.CodeElements

        Catch
        End Try

        If CodeElementsX Is Nothing Then
            Return 0
        End If


        Dim i As Integer

        For i = 1 To CodeElementsX.Count
            lCountMembers = lCountMembers + EstimateMembers(CodeElementsX.Item(i))
        Next

        Return lCountMembers

    End Function

    Public Function EstimateMembers(ByVal ceX As EnvDTE.CodeElement) As Integer

        If ceX Is Nothing Then Return 0
        If Not (ceX.Language = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}" Or ceX.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}") Then   '  vsCMLanguageVB or vsCMLanguageVC()
            Return 0
        End If

        Dim iMembersInTypesFirstLevel As Integer = 0

        ' ********************************************************************************
        ' Fields and methods
        ' ********************************************************************************

        Select Case ceX.Kind   '  http://msdn.microsoft.com/library/default.asp?url=/library/en-us/automat/html/vsmthvscodemodelmemberelements.asp and
            '  http://msdn.microsoft.com/library/default.asp?url=/library/en-us/automat/html/vsmthvscodemodeltypeelements.asp and
            '  http://msdn.microsoft.com/library/default.asp?url=/library/en-us/automat/html/vsmthvscodemodelnamespaceelements.asp

        Case EnvDTE.vsCMElement.vsCMElementStruct

            Dim eX As EnvDTE.CodeElements = DirectCast(ceX, EnvDTE.CodeStruct).Members
            Dim i As Integer

            For i = 1 To eX.Count
                iMembersInTypesFirstLevel = iMembersInTypesFirstLevel + EstimateMembers(eX.Item(i))
            Next

        Case EnvDTE.vsCMElement.vsCMElementNamespace

            ' pure aggregation of types. no process here. just count their internal members
            Dim eX As EnvDTE.CodeElements = DirectCast(ceX, EnvDTE.CodeNamespace).Members
            Dim i As Integer

            For i = 1 To eX.Count
                iMembersInTypesFirstLevel = iMembersInTypesFirstLevel + EstimateMembers(eX.Item(i))
            Next

        Case EnvDTE.vsCMElement.vsCMElementFunction
            iMembersInTypesFirstLevel = 1

        Case EnvDTE.vsCMElement.vsCMElementProperty
            Dim pX As EnvDTE.CodeProperty = DirectCast(ceX, EnvDTE.CodeProperty)
            Dim fX As EnvDTE.CodeFunction = Nothing
            Try
                fX = pX.Setter
            Catch
            End Try
            If fX IsNot Nothing Then
                iMembersInTypesFirstLevel = iMembersInTypesFirstLevel + EstimateMembers(CType(fX, EnvDTE.CodeElement))
            End If
            fX = Nothing
            Try
                fX = pX.Getter
            Catch
            End Try
            If fX IsNot Nothing Then
                iMembersInTypesFirstLevel = iMembersInTypesFirstLevel + EstimateMembers(CType(fX, EnvDTE.CodeElement))
            End If

        Case EnvDTE.vsCMElement.vsCMElementVariable
            ' no-op

        Case EnvDTE.vsCMElement.vsCMElementClass, EnvDTE.vsCMElement.vsCMElementModule
            ' can't jump to it but count its internal members  ... go through all types - external, internal..
            Dim eX As EnvDTE.CodeElements = DirectCast(ceX, EnvDTE.CodeClass).Members
            Dim i As Integer

            For i = 1 To eX.Count
                iMembersInTypesFirstLevel = iMembersInTypesFirstLevel + EstimateMembers(eX.Item(i))
            Next
        End Select

        Return iMembersInTypesFirstLevel

    End Function

End Class
