'**************************************************************************************************
' Name:       XMLCommentsCommands
' Descrip:    The XML Comments commands that the connector's XML Comments command bar
'             (CbrXMLComments) runs: each one is created, given the add-in's objects through Init,
'             run, and shut down. The templates manager is the XML comments COM component,
'             whose declaration (AxCsXmlCommentsNet10) stands in 089 Options.
'**************************************************************************************************
Public Class XMLCommentsCommands

#Region " Member Variables "

    Private m_dteMain As EnvDTE80.DTE2
    Private m_addinMain As EnvDTE.AddIn
    Private m_oAppSettings_HKCU As DraraRen.CAppSettings
    Private m_oAppSettings_HKLM As DraraRen.CAppSettings
    Private m_oDBServer As SyvoRix.CodeSMART10.Globals.DbServer
    Private m_WindowHandler As SyvoRix.CodeSMART10.Utility.WindowHandler

#End Region 'Member Variables

#Region " Public Methods "

    Public Sub Init(ByVal oDTE As EnvDTE80.DTE2, _
                    ByVal oAddIn As EnvDTE.AddIn, _
                    ByVal oAppSettings_HKCU As DraraRen.CAppSettings, _
                    ByVal oAppSettings_HKLM As DraraRen.CAppSettings, _
                    ByVal oDbServer As SyvoRix.CodeSMART10.Globals.DbServer, _
                    ByVal oWindowHandler As SyvoRix.CodeSMART10.Utility.WindowHandler)

        m_dteMain = oDTE
        m_addinMain = oAddIn
        m_oAppSettings_HKCU = oAppSettings_HKCU
        m_oAppSettings_HKLM = oAppSettings_HKLM
        m_oDBServer = oDbServer
        m_WindowHandler = oWindowHandler

    End Sub

    ''' <summary>
    ''' Inserts the XML comment of the member at the caret, in a code window of a Visual Basic or
    ''' C# document that may be changed; otherwise it says why and does nothing.
    ''' </summary>
    Public Sub InsertXmlComment()
        Try
            If Not SyvoRix.CodeSMART10.Globals.Utils.IsProjectOpen(m_dteMain, False) Then Exit Sub
            If m_WindowHandler.ActiveEditorWindowType() <> SyvoRix.CodeSMART10.Utility.ActiveEditorWindowTypeEnum.wtTextDocument Then
                ' Designer windows are not supported.
                SyvoRix.CodeSMART10.Globals.Utils.StdNoDocActiveMessage(False)
                Exit Sub
            End If
            If Not SyvoRix.CodeSMART10.Globals.Utils.IsActiveDocumentLanguageSupported(m_dteMain, SyvoRix.CodeSMART10.Globals.ELanguageType.eltBoth) Then
                SyvoRix.CodeSMART10.Globals.Utils.StdNoDocActiveMessage(False)
                Exit Sub
            End If
            If Not SyvoRix.CodeSMART10.Utility.IdeSupport.InsureDocumentIsModifiable(m_dteMain, m_dteMain.ActiveDocument) Then
                MsgBox(SyvoRix.CodeSMART10.Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
                Exit Sub
            End If

            Dim oXmlCommentsInserter As XmlCommentsInserter = New XmlCommentsInserter(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer, m_WindowHandler, False)
            oXmlCommentsInserter.InsertXMLCommentsInActiveDocument()
            oXmlCommentsInserter = Nothing
        Catch CBE As SyvoRix.CodeSMART10.Utility.SyvoRixException
            Throw 'Report to main caller
        Catch ex As Exception
            SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.XmlComments.XMLCommentsCommands.InsertXmlComment", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the first project selected in Solution Explorer; only Visual Basic projects are
    ''' supported, and others get a message.
    ''' </summary>
    Public Sub GenerateXmlCommentsInProject()
        Try
            Dim oProject As EnvDTE.Project

            If Not SyvoRix.CodeSMART10.Globals.Utils.IsProjectOpen(m_dteMain, False) Then Exit Sub

            Try
                oProject = CType(CType(m_dteMain.ActiveSolutionProjects, Array).GetValue(0), EnvDTE.Project)
            Catch ExceptionVariable As IndexOutOfRangeException
                MsgBox("This command is supported only for Visual Basic projects.", MsgBoxStyle.Exclamation, "CodeSMART")
                oProject = Nothing
            End Try

            If oProject Is Nothing Then Exit Sub

            If Not (LCase(oProject.FullName).EndsWith(".vbproj") Or LCase(oProject.FullName).EndsWith(".vbdproj")) Then
                MsgBox("This command is supported only for Visual Basic projects.", MsgBoxStyle.Exclamation, "CodeSMART")
            End If
        Catch CBE As SyvoRix.CodeSMART10.Utility.SyvoRixException
            Throw 'Report to main caller
        Catch ex As Exception
            SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.XmlComments.XMLCommentsCommands.GenerateXmlCommentsInProject", ex)
        End Try
    End Sub

    Public Sub GenerateXmlCommentsInSolution()
        Try
            If Not SyvoRix.CodeSMART10.Globals.Utils.IsProjectOpen(m_dteMain, False) Then Exit Sub
        Catch CBE As SyvoRix.CodeSMART10.Utility.SyvoRixException
            Throw 'Report to main caller
        Catch ex As Exception
            SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.XmlComments.XMLCommentsCommands.GenerateXmlCommentsInSolution", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the Build Web Comments dialog, which writes the report when it is confirmed.
    ''' </summary>
    Public Sub CreateWebComments()
        Try
            If Not SyvoRix.CodeSMART10.Globals.Utils.IsProjectOpen(m_dteMain, False) Then Exit Sub
            Dim oFrmCreateWebComments As BuildWebComments = New BuildWebComments(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM)
            oFrmCreateWebComments.LoadFormHelper()
            oFrmCreateWebComments = Nothing
        Catch CBE As SyvoRix.CodeSMART10.Utility.SyvoRixException
            Throw 'Report to main caller
        Catch ex As Exception
            SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.XmlComments.XMLCommentsCommands.CreateWebComments", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the XML comment templates manager of the XML comments component over the code
    ''' databases.
    ''' </summary>
    Public Sub ConfigureXmlCommentTemplates()
        Try
            m_dteMain.StatusBar.Text = "Loading the XML Comment Templates Manager..."
            Dim oXmlComments As AxCsXmlCommentsNet10.CXMLComments = New AxCsXmlCommentsNet10.CXMLCommentsClass
            oXmlComments.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer.gDbCode, m_oDBServer.gDbTeam, Nothing)
            oXmlComments.CustomizeTemplates()
            oXmlComments = Nothing
        Catch CBE As SyvoRix.CodeSMART10.Utility.SyvoRixException
            Throw 'Report to main caller
        Catch ex As Exception
            SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.XmlComments.XMLCommentsCommands.ConfigureXmlCommentTemplates", ex)
        End Try
    End Sub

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
