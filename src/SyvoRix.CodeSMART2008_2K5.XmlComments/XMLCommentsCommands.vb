'**************************************************************************************************
' Name:       XMLCommentsCommands
' Descrip:    This class handles some of the menu click events for right click or main menu
'             items that related to the XML Comments AddIn.
' Log: 08/02/2005 Copied from CodeDocCommands class.
'**************************************************************************************************
Public Class XMLCommentsCommands

#Region " Member Variables "

    ''' <summary>
    ''' These six references are set only by Init and cleared only by ShutDown. No command below
    ''' checks them for Nothing, so Init must run first.
    ''' </summary>
    Private m_dteMain As EnvDTE.DTE
    Private m_addinMain As EnvDTE.AddIn
    Private m_oAppSettings_HKCU As CyvaTor.CAppSettings
    Private m_oAppSettings_HKLM As CyvaTor.CAppSettings
    Private m_oDBServer As SyvoRix.CodeSMART2008_2K5.Globals.DbServer
    Private m_WindowHandler As SyvoRix.CodeSMART2008_2K5.Utility.WindowHandler

#End Region 'Member Variables

#Region " Public Methods "

    ''' <summary>
    ''' Stores the references exactly as given. A second call replaces all six.
    ''' </summary>
    Public Sub Init(ByVal oDTE As EnvDTE.DTE, _
                    ByVal oAddIn As EnvDTE.AddIn, _
                    ByVal oAppSettings_HKCU As CyvaTor.CAppSettings, _
                    ByVal oAppSettings_HKLM As CyvaTor.CAppSettings, _
                    ByVal oDbServer As SyvoRix.CodeSMART2008_2K5.Globals.DbServer, _
                    ByVal oWindowHandler As SyvoRix.CodeSMART2008_2K5.Utility.WindowHandler)

        m_dteMain = oDTE
        m_addinMain = oAddIn
        m_oAppSettings_HKCU = oAppSettings_HKCU
        m_oAppSettings_HKLM = oAppSettings_HKLM
        m_oDBServer = oDbServer
        m_WindowHandler = oWindowHandler

    End Sub

    '// Start of code inserted as a result of code audit
    '// Following modifications were done:
    '// 6. Changed error handling to include SyvorixException.
    '//    Comment: In VB.NET code you have exception throwing with re-throwing and with verbose
    '//    error messages (this ensures that developers are aware of the exceptions raised).
    '// End of code inserted as a result of code audit

    Public Sub InsertXmlComment()
        ' Each check below either exits quietly or shows a message and exits. The inserter is
        ' built only for an open project whose active window is a code window in a supported
        ' language and can be modified.
        Try
            If Not SyvoRix.CodeSMART2008_2K5.Globals.Utils.IsProjectOpen(m_dteMain, False) Then Exit Sub '// + 04/08/2010 ALM# 2790
            If m_WindowHandler.ActiveEditorWindowType() <> SyvoRix.CodeSMART2008_2K5.Utility.ActiveEditorWindowTypeEnum.wtTextDocument Then
                '// +09/28/2009 ALM# 2540
                '// The inserting of comments is applicable to code windows only; the DESIGNER windows are not supported
                SyvoRix.CodeSMART2008_2K5.Globals.Utils.StdNoDocActiveMessage(False)
                '// -09/28/2009 ALM# 2540
                Exit Sub
            End If
            If Not SyvoRix.CodeSMART2008_2K5.Globals.Utils.IsActiveDocumentLanguageSupported(m_dteMain, SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType.eltVbNetCBoth) Then '// +2031 01/19/2010
                SyvoRix.CodeSMART2008_2K5.Globals.Utils.StdNoDocActiveMessage(False)
                Exit Sub
            End If
            ' This uses m_dteMain.ActiveDocument, so it follows the window and language
            ' checks. When it returns False, nothing is inserted and STANDARD_SCC_MESSAGE is
            ' shown.
            If Not SyvoRix.CodeSMART2008_2K5.Utility.IdeSupport.InsureDocumentIsModifiable(m_dteMain, m_dteMain.ActiveDocument) Then '// +06/05/2009

                '03-08-2011 ALM#1990
                MsgBox(SyvoRix.CodeSMART2008_2K5.Globals.Utils.STANDARD_SCC_MESSAGE, _
                                    MsgBoxStyle.Exclamation, "CodeSMART")
                '03-08-2011 ALM#1990

                Exit Sub
            End If

            ' A new inserter is built on every call from the stored references, so references
            ' replaced through Init take effect on the next call.
            Dim oXmlCommentsInserter As XmlCommentsInserter = New XmlCommentsInserter(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer, m_WindowHandler, False)
            oXmlCommentsInserter.InsertXMLCommentsInActiveDocument()
            oXmlCommentsInserter = Nothing
        Catch CBE As SyvoRix.CodeSMART2008_2K5.Utility.SyvoRixException 'CBE CUSTOMER BUSINESS EXCEPTION
            ' SyvoRixException is rethrown with its stack intact for the caller to report.
            ' Any other exception is shown by ExceptionMessage and swallowed, so the command
            ' just ends.
            Throw 'Report to main caller
        Catch ex As Exception
            CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.XmlEngine.InsertXmlComment", ex)
        End Try
    End Sub

    Public Sub GenerateXmlCommentsInProject()
        Try
            Dim oProject As EnvDTE.Project

            If Not SyvoRix.CodeSMART2008_2K5.Globals.Utils.IsProjectOpen(m_dteMain, False) Then Exit Sub '// + 04/08/2010 ALM# 2790

            Try
                ' ActiveSolutionProjects holds the projects selected in Solution Explorer, and
                ' only the first is used. With nothing selected, GetValue(0) throws
                ' IndexOutOfRangeException, which gets the same message as a non-VB project.
                oProject = CType(CType(m_dteMain.ActiveSolutionProjects, Array).GetValue(0), EnvDTE.Project)
            Catch ExceptionVariable As IndexOutOfRangeException
                MsgBox("This command is supported only for Visual Basic projects.", MsgBoxStyle.Exclamation, "CodeSMART") ' // +01/20/2010 ALM# 2031
                oProject = Nothing
            End Try

            If oProject Is Nothing Then Exit Sub

            ' The test uses the lowercased full path, so C:\Src\App.VBPROJ passes as well. A
            ' .csproj or any other extension gets the message.
            If Not (LCase(oProject.FullName).EndsWith(".vbproj") Or LCase(oProject.FullName).EndsWith(".vbdproj")) Then
                ' Only VB project (type) is handled for now;
                '   Specifically these project types are:
                '   VB:
                '   *.vbproj    - Visual Basic project file
                '   *.vbdproj   - Visual Basic device project file
                '   C#:
                '   *.csproj    - C# project file (NO SUPPORT for XML DOCMENTATION)
                MsgBox("This command is supported only for Visual Basic projects.", MsgBoxStyle.Exclamation, "CodeSMART") ' // +01/20/2010 ALM# 2031
            End If


        Catch CBE As SyvoRix.CodeSMART2008_2K5.Utility.SyvoRixException 'CBE CUSTOMER BUSINESS EXCEPTION
            ' Same split as in InsertXmlComment: SyvoRixException goes up, anything else is
            ' shown here.
            Throw 'Report to main caller
        Catch ex As Exception
            CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.XmlEngine.GenerateXmlCommentsInProject", ex)
        End Try
    End Sub

    Public Sub GenerateXmlCommentsInSolution() '// +01/20/2010 ALM# 2031
        Try
            Dim oProject As EnvDTE.Project
            Dim sProjectName As String

            If Not SyvoRix.CodeSMART2008_2K5.Globals.Utils.IsProjectOpen(m_dteMain, False) Then Exit Sub '// + 04/08/2010 ALM# 2790

            sProjectName = ""
            For Each oProject In m_dteMain.Solution.Projects
            Next oProject
            Exit Sub
        Catch CBE As SyvoRix.CodeSMART2008_2K5.Utility.SyvoRixException 'CBE CUSTOMER BUSINESS EXCEPTION
            Throw 'Report to main caller
        Catch ex As Exception
            CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.XmlEngine.GenerateXmlCommentsInSolution", ex)
        End Try
    End Sub

    Public Sub CreateWebComments()
        Try
            If Not SyvoRix.CodeSMART2008_2K5.Globals.Utils.IsProjectOpen(m_dteMain, False) Then Exit Sub '// + 04/08/2010 ALM# 2790
            Dim oFrmCreateWebComments As BuildWebComments = New BuildWebComments
            oFrmCreateWebComments = New BuildWebComments(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM)
            oFrmCreateWebComments.LoadFormHelper()
            oFrmCreateWebComments = Nothing
        Catch CBE As SyvoRix.CodeSMART2008_2K5.Utility.SyvoRixException 'CBE CUSTOMER BUSINESS EXCEPTION
            Throw 'Report to main caller
        Catch ex As Exception
            CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.XmlEngine.CreateWebComments", ex)
        End Try
    End Sub

    Public Sub ConfigureXmlCommentTemplates()
        Try
            ' The status text is set before the template manager is created so that it shows
            ' while the manager loads.
            m_dteMain.StatusBar.Text = "Loading the XML Comment Templates Manager..."
            Dim oXmlComments As AxCsXmlCommentsNet2K5.CXMLComments
            oXmlComments = New AxCsXmlCommentsNet2K5.CXMLCommentsClass
            ' The database handles come from m_oDBServer, so a Nothing DbServer ends in the
            ' generic handler below. The last argument is always passed as Nothing.
            oXmlComments.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer.gDbCode, m_oDBServer.gDbTeam, Nothing)
            oXmlComments.CustomizeTemplates()
            oXmlComments = Nothing
        Catch CBE As SyvoRix.CodeSMART2008_2K5.Utility.SyvoRixException 'CBE CUSTOMER BUSINESS EXCEPTION
            Throw 'Report to main caller
        Catch ex As Exception
            CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART2008_2K5.XmlEngine.ConfigureXmlCommentTemplates", ex)
        End Try
    End Sub

    ''' <summary>
    ''' This only drops the references; nothing is closed or disposed here. Init must be called
    ''' again before any command is used afterwards.
    ''' </summary>
    Public Sub ShutDown()
        m_dteMain = Nothing
        m_addinMain = Nothing
        m_oAppSettings_HKCU = Nothing
        m_oAppSettings_HKLM = Nothing
        m_oDBServer = Nothing
        m_WindowHandler = Nothing
    End Sub

#End Region 'Public Methods

End Class
