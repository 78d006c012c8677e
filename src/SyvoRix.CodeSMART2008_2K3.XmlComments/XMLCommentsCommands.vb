' Implements the add-in's XML-comment commands as public methods that share one stored set of IDE,
' add-in, settings, database and window-handler references. Init stores those references and must
' run before any command; ShutDown clears them. Most commands first check that a project is open,
' then build a short-lived helper object from the stored references, run it and drop it. Each
' command rethrows SyvoRixException unchanged and shows any other exception in a message instead
' of passing it on.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Public Class XMLCommentsCommands

    'Data members
    Private m_dteMain As EnvDTE.DTE
    Private m_addinMain As EnvDTE.AddIn
    ''' <summary>
    ''' The HKCU and HKLM settings objects are always handed on as a pair to the helpers the
    ''' commands create; this class never reads them itself.
    ''' </summary>
    Private m_oAppSettings_HKCU As SolvaRen.CAppSettings
    Private m_oAppSettings_HKLM As SolvaRen.CAppSettings
    ''' <summary>
    ''' Only ConfigureXmlCommentTemplates reaches into this object, reading gDbCode and gDbTeam; the
    ''' other commands pass it on whole.
    ''' </summary>
    Private m_oDBServer As Globals.DbServer
    ''' <summary>
    ''' Used directly only by InsertXmlComment, to check the active editor window type, and passed
    ''' to the inserter.
    ''' </summary>
    Private m_WindowHandler As Utility.WindowHandler


    ''' <summary>
    ''' Stores the references as given, with no check for Nothing; the commands read these fields
    ''' later, so this must be called before any of them.
    ''' </summary>
    Public Sub Init(ByVal oDTE As EnvDTE.DTE, _
                    ByVal oAddIn As EnvDTE.AddIn, _
                    ByVal oAppSettings_HKCU As SolvaRen.CAppSettings, _
                    ByVal oAppSettings_HKLM As SolvaRen.CAppSettings, _
                    ByVal oDbServer As Globals.DbServer, _
                    ByVal oWindowHandler As Utility.WindowHandler)

        m_dteMain = oDTE
        m_addinMain = oAddIn
        m_oAppSettings_HKCU = oAppSettings_HKCU
        m_oAppSettings_HKLM = oAppSettings_HKLM
        m_oDBServer = oDbServer
        m_WindowHandler = oWindowHandler

    End Sub


    Public Sub InsertXmlComment()

        Dim oXmlCommentsInserter As XmlCommentsInserter

        Try
            ' When no project is open the command returns without doing anything else.
            If Globals.Utils.IsProjectOpen(m_dteMain, False) = False Then Exit Sub

            'Bail out if no code document is active
            If m_WindowHandler.ActiveEditorWindowType() <> Utility.ActiveEditorWindowTypeEnum.wtTextDocument Then
                Globals.Utils.StdNoDocActiveMessage(False)
                Exit Sub
            End If
            ' The two language values are combined with Or into one argument; an unsupported
            ' language gets the same message as a non-text window.
            If Globals.Utils.IsActiveDocumentLanguageSupported(m_dteMain, Globals.ELanguageType.eltVBasic Or Globals.ELanguageType.eltCSharp) = False Then
                Globals.Utils.StdNoDocActiveMessage(False)
                Exit Sub
            End If

            ' If the document cannot be made modifiable, the standard source-control message is
            ' shown and the command stops before any edit is attempted.
            If Utility.IdeSupport.InsureDocumentIsModifiable(m_dteMain, m_dteMain.ActiveDocument) = False Then
                VB.MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "CodeSMART")
                Exit Sub
            End If

            ' A new inserter is built for each call and released as soon as insertion finishes.
            oXmlCommentsInserter = New XmlCommentsInserter(m_dteMain, _
                                                           m_addinMain, _
                                                           m_oAppSettings_HKCU, _
                                                           m_oAppSettings_HKLM, _
                                                           m_oDBServer, _
                                                           m_WindowHandler, _
                                                           False, _
                                                           Nothing)
            oXmlCommentsInserter.InsertXMLCommentsInActiveDocument()
            oXmlCommentsInserter = Nothing

        Catch ex As Utility.SyvoRixException
            ' SyvoRixException goes to the caller unchanged. Any other exception is shown to the
            ' user and swallowed, so the command returns normally.
            Throw

        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.XmlEngine.InsertXmlComment", ex)

        End Try


    End Sub


    Public Sub GenerateXmlCommentsInProject()

        Dim oXmlComments As XmlCommentsOutputGenerator
        Dim oProject As EnvDTE.Project

        Try
            If Globals.Utils.IsProjectOpen(m_dteMain, False) = False Then Exit Sub

            '---Attempt to get the first selected project (if there are any)
            Try
                ' ActiveSolutionProjects is treated as an array and element 0 is taken; with
                ' nothing selected the array is empty and GetValue(0) throws
                ' IndexOutOfRangeException, handled just below.
                oProject = CType(CType(CType(m_dteMain, EnvDTE._DTE).ActiveSolutionProjects, Array).GetValue(0), EnvDTE.Project)

            Catch oEx As IndexOutOfRangeException
                ' An empty selection shows the same Visual Basic-only message as a non-VB project,
                ' and oProject stays Nothing so generation is skipped.
                VB.MsgBox("This command is supported only for Visual Basic projects.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "CodeSMART")
                oProject = Nothing
            End Try

            If Not (oProject Is Nothing) Then
                ' The test is on the lowercased project file name, so "App.VBPROJ" passes while
                ' "App.csproj" is refused.
                If VB.LCase(oProject.FullName).EndsWith(".vbproj") Or VB.LCase(oProject.FullName).EndsWith(".vbdproj") Then
                    oXmlComments = New XmlCommentsOutputGenerator(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer, False)
                    oXmlComments.GenerateXMLComments(oProject, True, False)
                    oXmlComments = Nothing
                Else
                    VB.MsgBox("This command is supported only for Visual Basic projects.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "CodeSMART")
                End If
            End If

        Catch ex As Utility.SyvoRixException
            Throw

        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.XmlEngine.GenerateXmlCommentsInProject", ex)

        End Try

    End Sub


    Public Sub GenerateXmlCommentsInSolution()

        Dim oXmlComments As XmlCommentsOutputGenerator
        Dim oProject As EnvDTE.Project
        Dim strProjectInfo As String

        Try
            If Globals.Utils.IsProjectOpen(m_dteMain, False) = False Then Exit Sub

            strProjectInfo = ""
            oXmlComments = New XmlCommentsOutputGenerator(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer, False)
            ' Unlike the project command, every project in the solution goes to one reused
            ' generator with no file-extension check; an exception from any project ends the loop,
            ' so later projects are not processed.
            For Each oProject In CType(m_dteMain, EnvDTE._DTE).Solution.Projects
                oXmlComments.GenerateXMLComments(oProject, True, False)
            Next
            oXmlComments = Nothing

        Catch ex As Utility.SyvoRixException
            Throw

        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.XmlEngine.GenerateXmlCommentsInSolution", ex)

        End Try

    End Sub


    Public Sub CreateWebComments()

        Dim fMain As BuildWebComments

        Try
            If Globals.Utils.IsProjectOpen(m_dteMain, False) = False Then Exit Sub

            fMain = New BuildWebComments
            ' The form receives the IDE, add-in and both settings objects but neither the database
            ' server nor the window handler.
            fMain = New BuildWebComments(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM)
            fMain.LoadFormHelper()
            fMain = Nothing

        Catch ex As Utility.SyvoRixException
            Throw

        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.XmlEngine.CreateWebComments", ex)

        End Try

    End Sub


    Public Sub ConfigureXmlCommentTemplates()

        Dim oCXMLComments As AxCsXMLCommentsNet2K3.CXMLComments

        ' This is the only command without an open-project check, so it runs even when no solution
        ' is loaded.
        Try

            '---Open the XMLComments Templates Manager
            CType(m_dteMain, EnvDTE._DTE).StatusBar.Text = "Loading the XML Comment Templates Manager..."
            oCXMLComments = New AxCsXMLCommentsNet2K3.CXMLComments
            ' This passes the database server's gDbCode and gDbTeam members rather than the server
            ' object, and CustomizeTemplates then opens the manager.
            oCXMLComments.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer.gDbCode, m_oDBServer.gDbTeam, Nothing)
            oCXMLComments.CustomizeTemplates()
            oCXMLComments = Nothing

        Catch ex As Utility.SyvoRixException
            Throw

        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K3.XmlEngine.ConfigureXmlCommentTemplates", ex)

        End Try

    End Sub


    ''' <summary>
    ''' Clears every stored reference; since the commands read these fields, Init has to run again
    ''' before any command is used after this.
    ''' </summary>
    Public Sub ShutDown()

        m_dteMain = Nothing
        m_addinMain = Nothing
        m_oAppSettings_HKCU = Nothing
        m_oAppSettings_HKLM = Nothing
        m_oDBServer = Nothing
        m_WindowHandler = Nothing

    End Sub


End Class
