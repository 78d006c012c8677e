' Reads the code-model language for a chosen scope in the Visual Studio automation object
' g_dteMain: the current element, the active document, the current project, or every project in
' the solution. Run finds a project in one of two ways: from the first active solution project
' when no document is open, or from the project that contains the active document.
' GetBuildFileName joins the project's full path, its output path and the first file of its
' "Built" output group. The two listing routines write each project or active-configuration
' property to VLogger as a name/value pair, between a count line and a done line.
Option Explicit On
Option Strict On


Imports System
Imports EnvDTE
Imports EnvDTE80
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports CyvaTor

Friend Class CTester

#Region " Methods "

    ''' <summary>
    ''' Any exception in any scope is caught and shown in a message box with its stack trace, so Run
    ''' never throws to its caller.
    ''' </summary>
    Public Sub Run(ByVal Scope As ScopeCombo)

        Dim sMethodName As String = ""

        Try

            Select Case Scope
                Case ScopeCombo.eCurrentElement

                    sMethodName = g_dteMain.ActiveDocument.ProjectItem.FileCodeModel.Language

                    Dim cs As New CSuppGlobal
                    Dim ce As EnvDTE.CodeElement
                    ' If CEFP returns Nothing, the rest of this case is skipped and sMethodName
                    ' keeps the document language.
                    ce = cs.CEFP(g_dteMain.ActiveDocument, Nothing, CEFP_MaxDepth.depthMethods)
                    cs = Nothing

                    If ce Is Nothing Then Exit Select

                    Dim b As Boolean
                    ' VB's Or does not short-circuit, so both Kind comparisons are evaluated.
                    b = ((ce.Kind = vsCMElement.vsCMElementFunction) Or
                          (ce.Kind = vsCMElement.vsCMElementVariable))

                Case ScopeCombo.eCurrentDoc

                    sMethodName = g_dteMain.ActiveDocument.ProjectItem.FileCodeModel.Language

                Case ScopeCombo.eCurrentProject
                    Dim prjX As EnvDTE.Project
                    Dim oProjArray As Array

                    prjX = Nothing

                    Try
                        ' When no document is open, GetValue(0) throws on an empty
                        ' ActiveSolutionProjects array; the empty Catch below then leaves prjX as
                        ' Nothing.
                        If g_dteMain.ActiveDocument Is Nothing Then
                            'handles the case where you are working with solution projects and not
                            'working inside a .cs, .h or .cpp file
                            oProjArray = DirectCast(g_dteMain.ActiveSolutionProjects, Array)
                            prjX = DirectCast(oProjArray.GetValue(0), EnvDTE.Project)
                        Else
                            'this document works for .cs, .h and .cpp files
                            Dim doc As EnvDTE.TextDocument = CType(g_dteMain.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument)
                            prjX = doc.Parent.ProjectItem.ContainingProject
                        End If

                    Catch
                    End Try

                    ' A project that could not be found ends this case quietly instead of raising
                    ' NullReferenceException.
                    If prjX Is Nothing Then Exit Select

                    sMethodName = prjX.CodeModel.Language

                Case ScopeCombo.eWholeSolution
                    Dim prjX As EnvDTE.Project
                    prjX = Nothing

                    Try
                        If g_dteMain.ActiveDocument Is Nothing Then
                            'handles the case where you are working with solution projects and not
                            'working inside a .cs, .h or .cpp file
                            Dim oProjArray As Array
                            oProjArray = DirectCast(g_dteMain.ActiveSolutionProjects, Array)
                            prjX = DirectCast(oProjArray.GetValue(0), EnvDTE.Project)
                        Else
                            'this works for .cs, .h and .cpp files
                            Dim doc As EnvDTE.TextDocument = CType(g_dteMain.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument)
                            prjX = doc.Parent.ProjectItem.ContainingProject
                        End If
                    Catch
                    End Try

                    ' The language of the active project is read first and acts as a gate for the
                    ' solution-wide loop.
                    If Not prjX Is Nothing Then
                        sMethodName = prjX.CodeModel.Language
                    End If

                    ' With no active project, or an empty language, Run returns here and the
                    ' solution's projects are never visited.
                    If sMethodName.Trim.Length = 0 Then Exit Sub
                    ' prjX is reused as the loop variable. A project whose CodeModel throws keeps
                    ' the previous project's lowercased language in sMethodName.
                    For Each prjX In g_dteMain.Solution.Projects
                        Try
                            sMethodName = prjX.CodeModel.Language.ToLower
                        Catch
                        End Try
                        If sMethodName.ToLower.Equals(sMethodName) Then
                        End If
                    Next

                Case Else
            End Select

            Exit Sub
        Catch ex As Exception
            MsgBox("Exception in CTester: " & ex.Message & vbNewLine & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Returns "" when there is no "Built" group or when any lookup inside it fails. The parts are
    ''' joined with no separator, so FullPath must end in one: "P\" &amp; "bin\" &amp; "a.dll" gives
    ''' "P\bin\a.dll".
    ''' </summary>
    Private Function GetBuildFileName(ByVal prjX As EnvDTE.Project) As String

        Dim activeCfg As EnvDTE.Configuration
        Dim outGroups As EnvDTE.OutputGroup

        Dim sOutputPath As String = ""
        Dim oPrjGroupFiles As Array
        Dim sPrjPath As String = ""
        Dim strFullFileName As String = ""

        activeCfg = prjX.ConfigurationManager.ActiveConfiguration
        For Each outGroups In activeCfg.OutputGroups
            ' Only the first group whose CanonicalName is "Built" is used; Exit For stops the
            ' search there.
            If (outGroups.CanonicalName.Equals("Built")) Then
                Try
                    oPrjGroupFiles = DirectCast(outGroups.FileNames, Array)
                    sOutputPath = CStr(activeCfg.Properties.Item("OutputPath").Value)
                    sPrjPath = CStr(prjX.Properties.Item("FullPath").Value)
                    strFullFileName = sPrjPath & sOutputPath & CStr(oPrjGroupFiles.GetValue(0))
                Catch
                    strFullFileName = ""
                End Try
                Exit For
            End If
        Next
        activeCfg = Nothing

        Return strFullFileName

    End Function

    Private Sub ListProjectProperties(ByVal prjX As EnvDTE.Project)

        Dim i As Int32
        Dim sPrjPropName As String = ""
        Dim sPrjPropValue As String = ""

        ' Every entry passes color -1. The last argument is 0 for the header and footer lines and
        ' 1 for each property line.
        Globals.Utils.VLogger.AddEntry("Listing Project.Properties... count: " & prjX.Properties.Count, CType(-1, AxVisualLogger.ItemColor), False, 0)

        ' Properties is read by 1-based index, from 1 through Count.
        For i = 1 To prjX.Properties.Count
            sPrjPropName = ""
            sPrjPropValue = ""

            ' The name and the value are read in separate Try blocks. A failure on one still logs
            ' the other, and a failed part appears as "<>".
            Try
                sPrjPropName = prjX.Properties.Item(i).Name
            Catch
            End Try

            Try
                sPrjPropValue = CStr(prjX.Properties.Item(i).Value)
            Catch
            End Try

            Globals.Utils.VLogger.AddEntry("<" & sPrjPropName & "> : <" & sPrjPropValue & ">", CType(-1, AxVisualLogger.ItemColor), False, 1)

        Next i

        Globals.Utils.VLogger.AddEntry("Done listing Project.Properties.", CType(-1, AxVisualLogger.ItemColor), False, 0)

    End Sub

    Private Sub ListProjectConfigurationProperties(ByVal prjX As EnvDTE.Project)

        Dim i As Int32
        Dim sPrjPropName As String = ""
        Dim sPrjPropValue As String = ""
        Dim oPropColl As Properties

        ' This lists the properties of the active configuration only, not the properties of the
        ' other configurations.
        oPropColl = DirectCast(prjX.ConfigurationManager.ActiveConfiguration.Properties, Properties)

        Globals.Utils.VLogger.AddEntry("Listing Project.ConfigurationManager.ActiveConfiguration.Properties... count: " & oPropColl.Count, CType(-1, AxVisualLogger.ItemColor), False, 0)

        For i = 1 To oPropColl.Count
            sPrjPropName = ""
            sPrjPropValue = ""

            Try
                sPrjPropName = oPropColl.Item(i).Name
            Catch
            End Try

            Try
                sPrjPropValue = CStr(oPropColl.Item(i).Value)
            Catch
            End Try

            Globals.Utils.VLogger.AddEntry("<" & sPrjPropName & "> : <" & sPrjPropValue & ">", CType(-1, AxVisualLogger.ItemColor), False, 1)

        Next i

        Globals.Utils.VLogger.AddEntry("Done listing Project.ConfigurationManager.ActiveConfiguration.Properties.", CType(-1, AxVisualLogger.ItemColor), False, 0)

        oPropColl = Nothing

    End Sub

#End Region

End Class
