Option Strict On
Option Explicit On

Imports SyvoRix.CodeSMART2008_2K3.Globals

Friend Class CodeManagers

    Sub InsureCodeLibraryCreated()
        Try
            ' And evaluates both sides, so InitCodeAutomation is called even when the library
            ' already exists.
            If g_oCA.InitCodeAutomation() And g_oCodeLibrary Is Nothing Then 'This needs to be running first.
                ' Construction errors are reported, and can leave g_oCodeLibrary Nothing.
                g_oCodeLibrary = New Various.CodeLibrary(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
            End If
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while creating the 'Code Library' objects.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The status text is set back to "Ready" whether or not automation starts.
    ''' </summary>
    Public Sub ShowCodeLibraryExplorer()
        Dim StatusBar As SolvaRen.CEnvStatusBar = New SolvaRen.CEnvStatusBarClass
        StatusBar.InitSimple(g_dteMain)
        StatusBar.SetText("Loading the Code Library Explorer...")

        If g_oCA.InitCodeAutomation() Then
            'Updates, if necessary, and creates the CodeLibrary object if needed.
            InsureCodeLibraryCreated()

            'Creates the Window object it it hasn't already been EXAMINED!
            If Not g_oCodeLibrary Is Nothing AndAlso g_oCodeLibrary.WindowCreated = False Then
                g_oCodeLibrary.CreateWindow()
            End If

            'Shows the window				
            If Not g_oCodeLibrary Is Nothing Then g_oCodeLibrary.ShowWindow()
        End If

        If Not StatusBar Is Nothing Then
            StatusBar.SetText("Ready")
        End If
        StatusBar = Nothing
    End Sub

    Public Sub InsertInCode(ByVal Name As String, ByVal sText As String)
        If g_oCA.InitCodeAutomation() Then
            'Updates, if necessary, and creates the CodeLibrary object if needed.
            InsureCodeLibraryCreated()

            'Insert in code area(Probably a modal Down by Snippet from the Code Lib Explorer form call...)
            If Not g_oCodeLibrary Is Nothing Then g_oCodeLibrary.InsertInCode(Name, sText)
        End If
    End Sub

    Public Sub ShowAutotextManager()
        Dim oAutoTextManager As AlveNex.CAutoTextManager
        Dim StatusBar As SolvaRen.CEnvStatusBar = New SolvaRen.CEnvStatusBarClass
        StatusBar.InitSimple(g_dteMain)
        StatusBar.SetText("Loading the AutoText Manager...")

        If g_oCA.InitCodeAutomation() Then
            ' A new manager is made on every call and released once Show returns.
            oAutoTextManager = New AlveNex.CAutoTextManagerClass
            'AutoText Init uses MsgSinkOm1.NET which works in .NET 2003 and has no issues with settings vs connector/components code library...
            oAutoTextManager.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)
            oAutoTextManager.Show()
            oAutoTextManager = Nothing
        End If
        StatusBar.SetText("Ready")
        StatusBar = Nothing
    End Sub

    Public Sub ShowTextSuggestManager()
        Dim StatusBar As SolvaRen.CEnvStatusBar = New SolvaRen.CEnvStatusBarClass

        ' The suggestion window is hidden before its object is shut down and reinitialized
        ' below.
        If g_oTextSuggest.Visible = True Then
            g_oTextSuggest.Hide()
        End If

        StatusBar.InitSimple(g_dteMain)
        StatusBar.SetText("Loading the SmartComplete Manager...")

        If g_oCA.InitCodeAutomation() Then
            ' Reinitializing before ShowManager makes the manager start from the settings
            ' currently stored.
            g_oTextSuggest.Shutdown()
            g_oTextSuggest.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oCodeWindowHook)

            StatusBar.SetText("Ready")
            g_oTextSuggest.ShowManager()

            'Reseting the TextSuggest variables to their values before the manager was run. For example, it could be that I'm running a shared manager and PC-only settings are to be used for future PC-only insertion.
            g_oTextSuggest.Shutdown()
            g_oTextSuggest.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oCodeWindowHook)
        End If
        StatusBar = Nothing

    End Sub

End Class


''' <summary>
''' Wraps the code-flow COM object and its tool window, both created on the first ShowWindow.
''' </summary>
Friend Class CodeFlow

    Dim m_dteMain As EnvDTE.DTE
    Dim m_addinMain As EnvDTE.AddIn
    Dim m_oAppSettings_HKCU As SolvaRen.CAppSettings
    Dim m_oAppSettings_HKLM As SolvaRen.CAppSettings

    Dim m_wndCodeFlow As EnvDTE.Window
    Private m_oCodeFlowCOM As DalroTo.CCodeFlow = Nothing

    Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, ByVal AppSettingsObject_HKLM As SolvaRen.CAppSettings)
        m_dteMain = DteObject 'Needs to be before Shutdown
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
    End Sub

    Public Property Window() As EnvDTE.Window
        Get
            Return m_wndCodeFlow
        End Get
        Set(ByVal Value As EnvDTE.Window)
            m_wndCodeFlow = Value
        End Set
    End Property

    Private Sub InsureCreated()
        ' A Static local in an instance method is per instance. It is set only after a
        ' successful creation, so a failed creation is tried again, and ShowWindow after
        ' Shutdown does not recreate.
        Static bHasRun As Boolean = False

        If bHasRun Then Exit Sub
        Try
            'do the costly init
            m_oCodeFlowCOM = New DalroTo.CCodeFlowClass
            m_oCodeFlowCOM.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM)
            m_oCodeFlowCOM.Create()
            ' A tab image failure is reported on its own, and the window is still kept.
            Dim oTabImages As AxCsTinyToolsNet2K3.CTabImages = New AxCsTinyToolsNet2K3.CTabImagesClass

            m_wndCodeFlow = m_oCodeFlowCOM.WindowObject
            If Not m_wndCodeFlow Is Nothing Then
                Try
                    m_wndCodeFlow.SetTabPicture(oTabImages.GetTabImage(AxCsTinyToolsNet2K3.ETabPicture.etpCodeFlow))
                Catch ex As Exception
                    Utils.ExceptionMessage("Exception while setting the 'Code Flow' tab image.", ex)
                End Try
            End If
            oTabImages = Nothing
            bHasRun = True
        Catch e As Exception
            m_wndCodeFlow = Nothing
            m_oCodeFlowCOM = Nothing
            Utils.ExceptionMessage("Exception while creating the 'Code Flow' objects.", e)
        End Try
    End Sub

    Public Sub ShowWindow()
        InsureCreated()
        If Not m_oCodeFlowCOM Is Nothing Then
            m_oCodeFlowCOM.ShowWindow()
        End If
    End Sub

    ''' <summary>
    ''' The window reference is cleared only when the COM object exists.
    ''' </summary>
    Public Sub Shutdown()
        If Not m_oCodeFlowCOM Is Nothing Then
            m_oCodeFlowCOM.Shutdown()
            m_wndCodeFlow = Nothing
            m_oCodeFlowCOM = Nothing
        End If
    End Sub

    Public Sub Clear()
        If Not m_oCodeFlowCOM Is Nothing Then
        End If
    End Sub

    Public Sub CloseWindow()
        If Not m_wndCodeFlow Is Nothing Then
            ' The window is closed saving changes, but the reference is kept, so IsVisible
            ' still queries it.
            m_wndCodeFlow.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes)
            m_wndCodeFlow.Visible = False
        End If
    End Sub

    Public Sub ResetCaptions()
        If Not m_wndCodeFlow Is Nothing Then
            m_wndCodeFlow.Caption = "Code Flow Explorer - by CodeSMART"
        End If
    End Sub

    Public Function IsCreated() As Boolean
        ' Stays False after a failed creation or after Shutdown.
        IsCreated = Not m_oCodeFlowCOM Is Nothing
    End Function

    Public Function IsVisible() As Boolean
        If Not m_wndCodeFlow Is Nothing Then
            Return m_wndCodeFlow.Visible
        End If
        Return False
    End Function

    Public Sub Parse()
        If Not m_oCodeFlowCOM Is Nothing Then
            m_oCodeFlowCOM.Parse()
        End If
    End Sub

    Public Property AutoHides() As Boolean
        Get
            ' Returns False when no window exists.
            If Not m_wndCodeFlow Is Nothing Then
                Return m_wndCodeFlow.AutoHides
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Not m_wndCodeFlow Is Nothing Then
                m_wndCodeFlow.AutoHides = Value
            End If
        End Set
    End Property

End Class
