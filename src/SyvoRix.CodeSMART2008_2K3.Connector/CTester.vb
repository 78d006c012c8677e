' Run selects a code context in the Visual Studio automation model according to a scope value. It
' can find the procedure at the caret, the active document's code-model language, or the project
' that owns the active document. When no document is open, it falls back to the first selected
' solution project. For the module scope it compares the active project's language with each
' solution project, ignoring case. Private helpers build a project's output file path from its
' active configuration and log project and configuration property name/value pairs.
#Region " Imports "

Imports AxCsEHNet2K3
Imports VSLangProj
Imports EnvDTE
Imports SyvoRix.CodeSMART2008_2K3.Utils

Imports SyvoRix.CodeSMART2008_2K3.ErrorHandling.Classes
Imports SyvoRix.CodeSMART2008_2K3.Connector.CodeBuilders
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports System.Drawing
Imports SyvoRix.CodeSMART2008_2K3.ExtFind

#End Region

Friend Class CTester

#Region " Run "

    ''' <summary>
    ''' Each handled scope either exits directly or jumps to ExitX, which falls through to the end;
    ''' CurrentFile matches but does nothing, and any exception inside the method ends in the
    ''' message box at the bottom.
    ''' </summary>
    Sub Run(ByVal Scope As SolvaRen.ScopeCombo)
        Try

            Select Case Scope

                Case SolvaRen.ScopeCombo.CurrentProcedure
                    Dim LanguageF As String = ""
                    LanguageF = g_dteMain.ActiveDocument.ProjectItem.FileCodeModel.Language

                    Dim oCSuppX As SolvaRen.CSuppGlobal
                    oCSuppX = New SolvaRen.CSuppGlobal
                    ' A Nothing result means no enclosing element was found, and that case jumps
                    ' to ExitX.
                    Dim ceX As CodeElement = oCSuppX.CEFP(g_dteMain.ActiveDocument, Nothing, SolvaRen.CEFP_MaxDepth.ceMD_SameLevel_VBNet_FC_Procedures)
                    oCSuppX = Nothing
                    If ceX Is Nothing Then
                        GoTo ExitX
                    End If
                    ' Or is not short-circuiting, so both Kind comparisons are always evaluated.
                    If ceX.Kind = vsCMElement.vsCMElementFunction Or ceX.Kind = vsCMElement.vsCMElementProperty Then

                    End If
                    Exit Sub
                Case SolvaRen.ScopeCombo.CurrentClass
                    Dim LanguageF As String = ""
                    LanguageF = g_dteMain.ActiveDocument.ProjectItem.FileCodeModel.Language

                    Exit Sub
                Case SolvaRen.ScopeCombo.CurrentFile

                Case SolvaRen.ScopeCombo.CurrentProject
                    Dim prjX As Project = Nothing
                    Try
                        ' With no open document, the project is element 0 of
                        ' ActiveSolutionProjects; an empty array makes GetValue throw, the inner
                        ' Catch swallows it, and prjX stays Nothing.
                        If g_dteMain.ActiveDocument Is Nothing Then
                            Dim arrprj As Array
                            arrprj = g_dteMain.ActiveSolutionProjects
                            prjX = arrprj.GetValue(0)
                            GoTo _1
                        End If
                        Dim TextDocument As TextDocument

                        ' The TextDocument's Parent is the Document whose ProjectItem leads to the
                        ' containing project; a failure anywhere in that chain, such as a document
                        ' outside any project, is swallowed and leaves prjX Nothing.
                        TextDocument = g_dteMain.ActiveDocument.Object("TextDocument")


                        prjX = TextDocument.Parent.ProjectItem.ContainingProject
                    Catch ex As Exception

                    End Try
_1:
                    ' Without a project there is no CodeModel whose language could be read.
                    If prjX Is Nothing Then GoTo ExitX
                    Dim LanguageF As String = ""
                    LanguageF = prjX.CodeModel.Language
                    Exit Sub
                Case SolvaRen.ScopeCombo.CurrentModule

                    Dim LanguageF As String = ""
                    Dim prjX As Project = Nothing

                    Try
                        If g_dteMain.ActiveDocument Is Nothing Then
                            Dim arrprj As Array
                            arrprj = g_dteMain.ActiveSolutionProjects
                            prjX = arrprj.GetValue(0)
                            GoTo _1a
                        End If
                        Dim TextDocument As TextDocument

                        TextDocument = g_dteMain.ActiveDocument.Object("TextDocument")


                        prjX = TextDocument.Parent.ProjectItem.ContainingProject
                    Catch ex As Exception

                    End Try
_1a:
                    ' When no project was found, LanguageF stays empty, and the trimmed-length
                    ' check below ends the branch.
                    If Not prjX Is Nothing Then

                        LanguageF = prjX.CodeModel.Language
                    End If


                    If LanguageF.Trim.Length = 0 Then

                        GoTo ExitX
                    End If

                    ' The loop reuses prjX as its variable, so the active project found above is
                    ' overwritten by each solution project in turn.
                    For Each prjX In g_dteMain.Solution.Projects
                        Dim LanguageP As String = ""
                        Try
                            ' If a project's CodeModel fails, LanguageP is left empty for that
                            ' project.
                            LanguageP = prjX.CodeModel.Language.ToLower
                        Catch ex As Exception

                        End Try
                        ' LanguageF is lowercased here and LanguageP already was, so the
                        ' comparison ignores case; an empty LanguageP never matches because
                        ' LanguageF is known to be non-blank.
                        If LanguageF.ToLower.Equals(LanguageP) Then

                        End If
                    Next
                    GoTo ExitX

            End Select


            Exit Sub
ExitX:


        Catch ex As Exception
            MsgBox("Exception in CTester: " & ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub


#End Region
    ''' <summary>
    ''' Finds the active configuration's output group whose CanonicalName is "Built" and joins
    ''' FullPath, OutputPath and that group's first file name by plain concatenation, adding no
    ''' separators. For example, "C:\P\" &amp; "bin\" &amp; "App.dll" gives "C:\P\bin\App.dll". The
    ''' result is empty if no Built group exists or any lookup fails, including an empty FileNames
    ''' array.
    ''' </summary>
    Private Function GetBuildFileName(ByVal prjX As Project) As String


        Dim sXt As String = ""
        Dim aOutput As Array
        Dim cnfgX As Configuration = prjX.ConfigurationManager.ActiveConfiguration
        For Each OutGrpX As EnvDTE.OutputGroup In cnfgX.OutputGroups
            If OutGrpX.CanonicalName.Equals("Built") Then
                Dim OutPath As String = ""
                Dim ProjPath As String = ""
                Try
                    aOutput = OutGrpX.FileNames
                    OutPath = cnfgX.Properties.Item("OutputPath").Value
                    ProjPath = prjX.Properties.Item("FullPath").Value
                    sXt = ProjPath & OutPath & aOutput.GetValue(0)
                    Exit For
                Catch ex As Exception
                    sXt = ""
                    Exit For
                End Try

            End If
        Next
        cnfgX = Nothing
        Return sXt
    End Function
    ''' <summary>
    ''' Writes every entry of the project's Properties collection to the logger, indexed 1 to Count
    ''' because automation collections are 1-based.
    ''' </summary>
    Private Sub ListProjectProperties(ByVal prjX As Project)
        Dim i As Integer
        Dim sPropName As String = ""
        Dim sPropValue As String = ""
        Globals.Utils.VLogger.AddEntry("Listing Project.Properties... count: " & prjX.Properties.Count)
        For i = 1 To prjX.Properties.Count

            sPropName = ""
            sPropValue = ""
            ' Name and Value are read in separate Try blocks, so a property whose Value throws is
            ' still logged with its name and an empty value.
            Try
                sPropName = prjX.Properties.Item(i).Name
            Catch ex As Exception

            End Try
            Try
                sPropValue = prjX.Properties.Item(i).Value

            Catch ex As Exception

            End Try
            Globals.Utils.VLogger.AddEntry("<" & sPropName & "> : <" & sPropValue & ">", , , 1)
        Next
        Globals.Utils.VLogger.AddEntry("Done listing Project.Properties.")
    End Sub
    ''' <summary>
    ''' Works like ListProjectProperties, but over the active configuration's Properties, which are
    ''' fetched once and reused for each index.
    ''' </summary>
    Private Sub ListProjectConfigurationProperties(ByVal prjX As Project)
        Dim i As Integer
        Dim sPropName As String = ""
        Dim sPropValue As String = ""
        Dim cpropsX As Properties = prjX.ConfigurationManager.ActiveConfiguration.Properties
        Globals.Utils.VLogger.AddEntry("Listing Project.ConfigurationManager.ActiveConfiguration.Properties... count: " & cpropsX.Count)
        For i = 1 To cpropsX.Count

            sPropName = ""
            sPropValue = ""
            ' A failed read leaves that part empty, because both strings are reset at the top of
            ' each iteration.
            Try
                sPropName = cpropsX.Item(i).Name
            Catch ex As Exception

            End Try
            Try
                sPropValue = cpropsX.Item(i).Value

            Catch ex As Exception

            End Try
            Globals.Utils.VLogger.AddEntry("<" & sPropName & "> : <" & sPropValue & ">", , , 1)
        Next
        Globals.Utils.VLogger.AddEntry("Done listing Project.ConfigurationManager.ActiveConfiguration.Properties.")
        cpropsX = Nothing

    End Sub


End Class
