Imports SyvoRix.CodeSMART10.Utility

''' <summary>
''' The error handling commands of the connector (CbrErrorHandling, CbrCustomCode): each builds the
''' error handling component (AxCsEHNet10.CEH) over the add-in's settings and databases, runs one
''' action on it and shuts it down. The connector checks the loader (LastApiError) before it calls here.
''' </summary>
Public Class ErrorHandling

    Private m_dteMain As EnvDTE80.DTE2
    Private m_AddinMain As EnvDTE.AddIn
    Private m_AppSettings_HKCU As DraraRen.CAppSettings
    Private m_AppSettings_HKLM As DraraRen.CAppSettings
    Private m_DbServer As Globals.DbServer
    Private m_WindowHandler As WindowHandler

    Public Sub New(ByVal DteObject As EnvDTE80.DTE2, _
                   ByVal AddinObject As EnvDTE.AddIn, _
                   ByVal AppSettingsObject_HKCU As DraraRen.CAppSettings, _
                   ByVal AppSettingsObject_HKLM As DraraRen.CAppSettings, _
                   ByVal DbServerObject As Globals.DbServer, _
                   ByVal WindowHandlerObject As WindowHandler)
        m_dteMain = DteObject
        m_AddinMain = AddinObject
        m_AppSettings_HKCU = AppSettingsObject_HKCU
        m_AppSettings_HKLM = AppSettingsObject_HKLM
        m_DbServer = DbServerObject
        m_WindowHandler = WindowHandlerObject
    End Sub

    ''' <summary>
    ''' Encloses each selected line in its own try..catch block: the default one, or the one chosen in
    ''' the component's dialog when ShowDialog is True. Needs an open project and a code window.
    ''' </summary>
    Public Sub EncloseEachLineInTryCatch(Optional ByVal ShowDialog As Boolean = False)
        Dim oEH As AxCsEHNet10.CEH = NewComponent("Loading the Enclose Each Line in Specific 'Try...Catch' subsystem...")
        If oEH Is Nothing Then Exit Sub
        oEH.EncloseEachLineInTryCatch(ShowDialog)
        oEH.Shutdown()
    End Sub

    ''' <summary>
    ''' Encloses the selected code in one try..catch block, as EncloseEachLineInTryCatch does per line.
    ''' </summary>
    Public Sub EncloseSelectionInTryCatch(Optional ByVal ShowDialog As Boolean = False)
        Dim oEH As AxCsEHNet10.CEH = NewComponent("Loading the Enclose Selection in Specific 'Try...Catch' subsystem...")
        If oEH Is Nothing Then Exit Sub
        oEH.EncloseSelectionInTryCatchEx(ShowDialog)
        oEH.Shutdown()
    End Sub

    ''' <summary>
    ''' Opens the try..catch templates manager; it works on the templates, so no document is needed.
    ''' </summary>
    Public Sub OpenTryCatchTemplatesManager()
        Dim oEH As AxCsEHNet10.CEH = NewComponent("Loading the 'Try...Catch' Templates Manager...", False)
        oEH.ShowTryCatchManager()
        oEH.Shutdown()
    End Sub

    ''' <summary>
    ''' Inserts the custom code of the code library's node NodeKey (the one chosen in the component's
    ''' dialog when NodeKey is empty).
    ''' </summary>
    Public Sub InsertCustomCode(Optional ByVal NodeKey As String = "")
        Dim oEH As AxCsEHNet10.CEH = NewComponent("Loading the Iterative Code Inserter subsystem...", False)
        oEH.InsertCC(False, NodeKey)
        oEH.Shutdown()
    End Sub

    Public Sub RemoveCustomCode()
        Dim oEH As AxCsEHNet10.CEH = NewComponent("", False)
        oEH.RemoveCC()
        oEH.Shutdown()
    End Sub

    ''' <summary>
    ''' The component, initialised, with the status text shown while it loads; Nothing when the
    ''' command needs a code window and there is no open project or no code window active.
    ''' </summary>
    Private Function NewComponent(ByVal StatusText As String, Optional ByVal NeedsCodeWindow As Boolean = True) As AxCsEHNet10.CEH
        If NeedsCodeWindow Then
            If Not Globals.Utils.IsProjectOpen(m_dteMain, False) Then Return Nothing
            If m_WindowHandler.ActiveEditorWindowType <> ActiveEditorWindowTypeEnum.wtTextDocument Then
                Globals.Utils.StdNoDocActiveMessage(False)
                Return Nothing
            End If
        End If

        Dim oStatus As DraraRen.CEnvStatusBar = New DraraRen.CEnvStatusBar
        oStatus.Init(m_dteMain)
        oStatus.SetText(StatusText)

        Dim oEH As AxCsEHNet10.CEH = New AxCsEHNet10.CEH
        oEH.Init(m_dteMain, m_AddinMain, m_AppSettings_HKCU, m_AppSettings_HKLM, m_DbServer.gDbCode, m_DbServer.gDbTeam)
        Return oEH
    End Function

End Class
