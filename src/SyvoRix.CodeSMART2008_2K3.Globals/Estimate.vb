' Estimates how many code members a Visual Studio project holds by walking projects, their items
' and each file's code elements. The Project overload decides whether a project is counted at all
' and hands its items to EstimateMembers_InProjectItems. That walk recurses into sub-projects
' through the Project overload and into nested items through itself. For each file it calls the
' ProjectItem overload, which passes every top-level code element to the CodeElement overload,
' where the count is actually produced. Errors are swallowed along the way, so a failing element
' adds nothing and the total reflects only what could be read.
Option Strict On
Option Explicit On 

Imports EnvDTE

Public Class Estimate

    Private Const S_ETP_KIND_GUID As String = "{7D353B21-6E36-11D2-B35A-0000F81F0C06}"

    ''' <summary>
    ''' Returns 0 for Nothing, and for a project whose code model is missing or uses another
    ''' language. With On Error Resume Next, a failing step is skipped and the result is whatever
    ''' was summed so far.
    ''' </summary>
    Public Function EstimateMembers(ByVal pX As EnvDTE.Project) As Integer
        On Error Resume Next
        If pX Is Nothing Then Exit Function

        ' A project whose Kind equals this constant is walked item by item without looking at its
        ' CodeModel. Any other project needs a code model in one of the two accepted language
        ' GUIDs.
        If pX.Kind.Equals(S_ETP_KIND_GUID) Then
            EstimateMembers = EstimateMembers_InProjectItems(pX.ProjectItems)
            Exit Function
        End If

        Dim cmX As CodeModel = Nothing

        cmX = pX.CodeModel
        If Not cmX Is Nothing Then
            If pX.CodeModel.Language = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}" Or pX.CodeModel.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Then
                EstimateMembers = EstimateMembers_InProjectItems(pX.ProjectItems)
            End If
        End If
    End Function

    Private Function EstimateMembers_InProjectItems(ByVal piXs As ProjectItems) As Integer
        On Error Resume Next
        If piXs Is Nothing Then Exit Function

        ' ProjectItems is 1-based, hence the 1 To Count range.
        For i As Integer = 1 To piXs.Count
            Dim piX As ProjectItem = Nothing
            piX = piXs.Item(i)
            If Not piX Is Nothing Then
                Dim pX As Project = Nothing
                pX = piX.SubProject
                If Not pX Is Nothing Then
                    EstimateMembers_InProjectItems = EstimateMembers_InProjectItems + EstimateMembers(pX)
                ElseIf piX.Collection Is piXs Then
                    Dim piXsChild As ProjectItems = Nothing
                    piXsChild = piX.ProjectItems
                    If Not piXsChild Is Nothing Then
                        If piXsChild.Count > 0 Then
                            ' Nested items, for example files under a folder, are summed before
                            ' the item's own code elements. A folder item has no FileCodeModel and
                            ' so adds 0 through the ProjectItem overload.
                            EstimateMembers_InProjectItems = EstimateMembers_InProjectItems + EstimateMembers_InProjectItems(piXsChild)
                        End If
                    End If
                    EstimateMembers_InProjectItems = EstimateMembers_InProjectItems + EstimateMembers(piX)
                End If
            End If
        Next
    End Function

    Public Function EstimateMembers(ByVal piX As ProjectItem) As Integer

        Dim EstimateMembersX As Integer = 0

        Dim ceX As CodeElements = Nothing
        Try
            ' Items without a file code model, such as folders or non-code files, throw or return
            ' Nothing here. Either way ceX stays Nothing and the item counts 0.
            ceX = piX.FileCodeModel.CodeElements
        Catch ex As Exception
        End Try
        If Not (ceX Is Nothing) Then
            For i As Integer = 1 To ceX.Count
                EstimateMembersX = EstimateMembersX + EstimateMembers(ceX.Item(i))
            Next
        End If

        Return EstimateMembersX
    End Function

    Public Function EstimateMembers(ByVal ceX As CodeElement) As Integer

        Dim EstimateMembersX As Integer = 0

        ' The same two language GUIDs used for projects are checked on every element. Property
        ' accessors also pass through this test when they are counted.
        If Not (ceX Is Nothing) AndAlso (ceX.Language = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}" Or ceX.Language = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}") Then

            Select Case ceX.Kind
                ' Classes and modules are both read through CodeClass.Members. Namespaces and
                ' structs recurse the same way, so nesting depth does not matter.
                Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule
                    Dim ceXs As CodeElements = Nothing
                    ceXs = CType(ceX, CodeClass).Members
                    For i As Integer = 1 To ceXs.Count
                        EstimateMembersX = EstimateMembersX + EstimateMembers(ceXs.Item(i))
                    Next
                Case vsCMElement.vsCMElementStruct
                    Dim ceXs As CodeElements = Nothing
                    ceXs = CType(ceX, CodeStruct).Members
                    For i As Integer = 1 To ceXs.Count
                        EstimateMembersX = EstimateMembersX + EstimateMembers(ceXs.Item(i))
                    Next
                Case vsCMElement.vsCMElementNamespace
                    Dim ceXs As CodeElements = Nothing
                    ceXs = CType(ceX, CodeNamespace).Members
                    For i As Integer = 1 To ceXs.Count
                        EstimateMembersX = EstimateMembersX + EstimateMembers(ceXs.Item(i))
                    Next
                Case vsCMElement.vsCMElementFunction
                    ' Each method counts as exactly one member. Element kinds not listed in this
                    ' Select Case, such as variables or enums, add 0.
                    EstimateMembersX = 1
                Case vsCMElement.vsCMElementProperty
                    ' A property counts through its accessors. With both a getter and a setter it
                    ' adds 2, and with only a getter it adds 1. A class with two methods and one
                    ' read-write property therefore totals 4.
                    Dim pX As CodeProperty = CType(ceX, CodeProperty)
                    Dim fnX As CodeFunction

                    fnX = Nothing
                    Try
                        ' Reading Setter can throw for a property that has none. The Try leaves
                        ' fnX as Nothing, so that accessor adds nothing.
                        fnX = pX.Setter
                    Catch ex As Exception
                    End Try
                    If Not (fnX Is Nothing) Then
                        EstimateMembersX = EstimateMembersX + EstimateMembers(CType(fnX, CodeElement))
                    End If

                    fnX = Nothing
                    Try
                        fnX = pX.Getter
                    Catch ex As Exception
                    End Try
                    If Not (fnX Is Nothing) Then
                        EstimateMembersX = EstimateMembersX + EstimateMembers(CType(fnX, CodeElement))
                    End If
            End Select

        End If
        Return EstimateMembersX
    End Function

End Class
