' Wraps a COM code-flow component and the IDE tool window it supplies, creating both on the first
' ShowWindow call. Two fields hold the shared state: component calls such as ShowWindow, Parse and
' Shutdown check m_oCodeFlowCOM, and window calls such as CloseWindow, captions, visibility and
' AutoHides check m_wndCodeFlow. Each call does nothing when its object is Nothing. Parse
' therefore has no effect until ShowWindow has created the component, and Shutdown drops both
' references.
Imports DraraRen
Imports EnvDTE80

Class CodeFlow

    Private m_dteMain As EnvDTE80.DTE2
    Private m_addinMain As EnvDTE.AddIn
    Private m_oAppSettings_HKCU As DraraRen.CAppSettings
    Private m_oAppSettings_HKLM As DraraRen.CAppSettings

    Private m_wndCodeFlow As EnvDTE.Window
    Private m_oCodeFlowCOM As SynoLia.CCodeFlow = Nothing

    Public Sub New(ByVal DteObject As EnvDTE80.DTE2, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As DraraRen.CAppSettings, ByVal AppSettingsObject_HKLM As DraraRen.CAppSettings)
        m_dteMain = DteObject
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

    ''' <summary>
    ''' s_bInitialized is a Static local in an instance method, so each CodeFlow instance has its
    ''' own flag, starting False. The component must get Init with the IDE and settings objects
    ''' before Create, and WindowObject is read only after Create.
    ''' </summary>
    Private Sub InsureCreated()
        Static s_bInitialized As Boolean

        If Not s_bInitialized Then
            Try
                m_oCodeFlowCOM = New SynoLia.CCodeFlowClass()
                m_oCodeFlowCOM.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM)
                m_oCodeFlowCOM.Create()
                m_wndCodeFlow = m_oCodeFlowCOM.WindowObject

                If Not m_wndCodeFlow Is Nothing Then
                    ' A failure to set the tab image is reported on its own and does not undo
                    ' creation, so the flag below is still set.
                    Try
                        m_wndCodeFlow.SetTabPicture(SyvoRix.CodeSMART10.Globals.CommandbarGlobals.GetResourceBitmap(SyvoRix.CodeSMART10.Globals.EResImage.eciCodeFlow, m_dteMain))
                    Catch oEx As Exception
                        SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Exception while setting the 'Code Flow' tab image.", oEx)
                    End Try
                End If
                ' This is set only when creation succeeded, so a failed creation is attempted
                ' again. After Shutdown, m_oCodeFlowCOM stays Nothing, and ShowWindow and Parse
                ' do nothing.
                s_bInitialized = True
            Catch Ex As Exception
                ' Both references are cleared so IsCreated reports False even when the component
                ' was built but a later step threw.
                m_wndCodeFlow = Nothing
                m_oCodeFlowCOM = Nothing
                SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Exception while creating the 'Code Flow' objects.", Ex)
            End Try
        End If
    End Sub

    Public Sub ShowWindow()
        InsureCreated()

        If Not m_oCodeFlowCOM Is Nothing Then
            m_oCodeFlowCOM.ShowWindow()
        End If
    End Sub

    Public Sub Shutdown()

        ' Only a created component is shut down; a window assigned through the Window property
        ' alone is left in place.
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
            ' The window is closed with vsSaveChangesYes before being hidden.
            m_wndCodeFlow.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes)
            m_wndCodeFlow.Visible = False
        End If
    End Sub

    Public Sub ResetCaptions()
        If Not m_wndCodeFlow Is Nothing Then
            m_wndCodeFlow.Caption = "Code Flow Explorer - by CodeSMART"
        End If
    End Sub

    ''' <summary>
    ''' Goes by the component, not the window, so it is False before ShowWindow and again after
    ''' Shutdown.
    ''' </summary>
    Public Function IsCreated() As Boolean
        Return Not m_oCodeFlowCOM Is Nothing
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

    ''' <summary>
    ''' With no window, the getter returns False and the setter is ignored.
    ''' </summary>
    Public Property AutoHides() As Boolean
        Get
            If Not m_wndCodeFlow Is Nothing Then
                Return m_wndCodeFlow.AutoHides
            End If

            Return False
        End Get
        Set(ByVal Value As Boolean)
            If Not m_wndCodeFlow Is Nothing Then
                m_wndCodeFlow.AutoHides = Value
            End If
        End Set
    End Property
End Class
