Imports EnvDTE
Imports SyvoRix.CodeSMART2008_2K5.Connector.GlobalTypes

'-
'- Class that manages the Code Flow Explorer
'-
Friend Class CodeFlow
    '- Private members
    '- Object variables
    Private m_dteMain As DTE
    Private m_addinMain As AddIn
    Private m_oAppSettings_HKCU As CyvaTor.CAppSettings
    Private m_oAppSettings_HKLM As CyvaTor.CAppSettings
    Private m_wndCodeFlow As Window
    Private m_oCodeFlowCOM As ObvaVo.CCodeFlow = Nothing


    '- Public members
    '- Constructor
    Sub New(DteObject As DTE, AddinObject As AddIn, AppSettingsObject_HKCU As CyvaTor.CAppSettings, AppSettingsObject_HKLM As CyvaTor.CAppSettings)
        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
    End Sub

    Property Window() As Window
        Get
            Window = m_wndCodeFlow
        End Get
        Set(ByVal Value As Window)
            m_wndCodeFlow = Value
        End Set
    End Property

    '- Private methods
    Private Sub InsureCreated()
        ' Static keeps this flag per instance across calls. It is set only when creation
        ' succeeds, so a failed creation is attempted again. After Shutdown, ShowWindow and Parse
        ' do nothing because m_oCodeFlowCOM stays Nothing.
        Static created As Boolean = False

        If created Then Return

        Try
            ' Init must come before Create, and the window object is only read after Create.
            m_oCodeFlowCOM = New ObvaVo.CCodeFlow
            m_oCodeFlowCOM.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM)
            m_oCodeFlowCOM.Create()
            m_wndCodeFlow = m_oCodeFlowCOM.WindowObject()

            If m_wndCodeFlow IsNot Nothing Then
                ' A tab image failure is caught on its own, so the window and COM object
                ' created above are kept.
                Try
                    SyvoRix.CodeSMART2008_2K5.Globals.CbrButtonInitializer.SetWindowTabPicture(m_wndCodeFlow, SyvoRix.CodeSMART2008_2K5.Globals.EResImage.eciCodeFlow)
                Catch ex As Exception
                    Globals.Utils.ExceptionMessage("Exception while setting the 'Code Flow' tab image.", ex)
                End Try
            End If

            created = True
        Catch ex As Exception
            m_wndCodeFlow = Nothing
            m_oCodeFlowCOM = Nothing
            Globals.Utils.ExceptionMessage("Exception while creating the 'Code Flow' objects.", ex)
        End Try
    End Sub

    '- Public methods
    '- Interface
    Sub ShowWindow()
        '- Ensure the correct state
        InsureCreated()

        '- Show it
        If m_oCodeFlowCOM IsNot Nothing Then
            ' Nothing is shown if creation failed and left m_oCodeFlowCOM as Nothing.
            m_oCodeFlowCOM.ShowWindow()
        End If

    End Sub

    ''' <summary>
    ''' Shuts down everything and releases memory.
    ''' </summary>
    ''' <remarks></remarks>
    Sub Shutdown()
        If m_oCodeFlowCOM IsNot Nothing Then
            ' Both references are cleared, so IsCreated then returns False.
            m_oCodeFlowCOM.Shutdown()
            m_wndCodeFlow = Nothing
            m_oCodeFlowCOM = Nothing
        End If
    End Sub

    Sub Clear()
        If m_oCodeFlowCOM IsNot Nothing Then
        End If
    End Sub

    Sub CloseWindow()
        '- Close and hide it
        If m_wndCodeFlow IsNot Nothing Then
            ' Pending changes are saved on close, and the window is then hidden.
            m_wndCodeFlow.Close(vsSaveChanges.vsSaveChangesYes)
            m_wndCodeFlow.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Resets the captions of the controls in this view.
    ''' </summary>
    ''' <remarks></remarks>
    Sub ResetCaptions()
        If m_wndCodeFlow IsNot Nothing Then
            m_wndCodeFlow.Caption = "Code Flow Explorer - by CodeSMART"
        End If
    End Sub

    Function IsCreated() As Boolean
        '- Return the state
        IsCreated = (Not m_oCodeFlowCOM Is Nothing)
    End Function

    ''' <summary>
    ''' Indicates whether the window is visible or not.
    ''' </summary>
    ''' <returns>Returns a Boolean value.</returns>
    ''' <remarks></remarks>
    Function IsVisible() As Boolean
        If m_wndCodeFlow IsNot Nothing Then
            IsVisible = m_wndCodeFlow.Visible
        Else
            IsVisible = False
        End If
    End Function

    Sub Parse()
        '- Parse
        If m_oCodeFlowCOM IsNot Nothing Then
            m_oCodeFlowCOM.Parse()
        End If
    End Sub

    Property AutoHides() As Boolean
        Get
            If m_wndCodeFlow IsNot Nothing Then
                ' With no window, the getter returns the Boolean default False and the setter
                ' is ignored.
                AutoHides = m_wndCodeFlow.AutoHides
            End If
        End Get
        Set(ByVal value As Boolean)
            If m_wndCodeFlow IsNot Nothing Then
                m_wndCodeFlow.AutoHides = value
            End If
        End Set
    End Property

End Class
