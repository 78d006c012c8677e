' The VS 2003 edition's Spelling Checker, which no file held: it hands its work on to CodeSMART 10's
' (SyvoRix.CodeSMART10.SpChecker.SpellingChecker), with the IDE taken as the DTE2 it also is and the
' add-in's SolvaRen settings seen through SupportSettings as the DraraRen settings that one takes.

Namespace Global.SyvoRix.CodeSMART2008_2K3.SpChecker

    ''' <summary>
    ''' The Spelling Checker tool window and its commands, as the connector uses them.
    ''' </summary>
    Public Class SpellingChecker

        Private m_oSpChecker As SyvoRix.CodeSMART10.SpChecker.SpellingChecker

        Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, ByVal AppSettingsObject_HKLM As SolvaRen.CAppSettings, ByVal WorkspaceObject As DAO.Workspace)
            m_oSpChecker = New SyvoRix.CodeSMART10.SpChecker.SpellingChecker(CType(DteObject, EnvDTE80.DTE2), AddinObject, _
                New SupportSettings(AppSettingsObject_HKCU), New SupportSettings(AppSettingsObject_HKLM), WorkspaceObject)
        End Sub

        ''' <summary>
        ''' True for the spelling and result pane commands, which are then run; False passes the
        ''' command on.
        ''' </summary>
        Public Function HandleCommand(ByVal CmdName As String) As Boolean
            Return m_oSpChecker.HandleCommand(CmdName)
        End Function

        Public Sub DoSpelling()
            m_oSpChecker.DoSpelling()
        End Sub

        Public Sub ShowResults(Optional ByVal EmptyGrid As Boolean = False)
            m_oSpChecker.ShowResults(EmptyGrid)
        End Sub

        Public Sub Clear()
            m_oSpChecker.Clear()
        End Sub

        Public Sub CloseWindow()
            m_oSpChecker.CloseWindow()
        End Sub

        Public Sub ResetCaptions()
            m_oSpChecker.ResetCaptions()
        End Sub

        Public Sub Shutdown()
            m_oSpChecker.Shutdown()
        End Sub

        Public Function IsCreated() As Boolean
            Return m_oSpChecker.IsCreated()
        End Function

        Public Function IsVisible() As Boolean
            Return m_oSpChecker.IsVisible()
        End Function

        Public Property AutoHides() As Boolean
            Get
                Return m_oSpChecker.AutoHides
            End Get
            Set(ByVal Value As Boolean)
                m_oSpChecker.AutoHides = Value
            End Set
        End Property

        Public ReadOnly Property Window() As EnvDTE.Window
            Get
                Return m_oSpChecker.Window
            End Get
        End Property

        ''' <summary>
        ''' A SolvaRen settings store seen as the DraraRen one: every member goes to the store itself,
        ''' LastApiError included, so its callers see the store's own errors.
        ''' </summary>
        Private NotInheritable Class SupportSettings
            Implements DraraRen.CAppSettings

            Private ReadOnly m_oSettings As SolvaRen.CAppSettings

            Public Sub New(ByVal Settings As SolvaRen.CAppSettings)
                m_oSettings = Settings
            End Sub

            ' The two roots hold the same registry values.
            Public Property RootKey() As DraraRen.ESettingsRoot Implements DraraRen._CAppSettings.RootKey
                Get
                    Return CType(CInt(m_oSettings.RootKey), DraraRen.ESettingsRoot)
                End Get
                Set(ByVal Value As DraraRen.ESettingsRoot)
                    m_oSettings.RootKey = CType(CInt(Value), SolvaRen.ESettingsRoot)
                End Set
            End Property

            Public Property MainBranch() As String Implements DraraRen._CAppSettings.MainBranch
                Get
                    Return m_oSettings.MainBranch
                End Get
                Set(ByVal Value As String)
                    m_oSettings.MainBranch = Value
                End Set
            End Property

            Public Property CompanyName() As String Implements DraraRen._CAppSettings.CompanyName
                Get
                    Return m_oSettings.CompanyName
                End Get
                Set(ByVal Value As String)
                    m_oSettings.CompanyName = Value
                End Set
            End Property

            Public Property AppName() As String Implements DraraRen._CAppSettings.AppName
                Get
                    Return m_oSettings.AppName
                End Get
                Set(ByVal Value As String)
                    m_oSettings.AppName = Value
                End Set
            End Property

            Public ReadOnly Property LastApiError() As Integer Implements DraraRen._CAppSettings.LastApiError
                Get
                    Return m_oSettings.LastApiError
                End Get
            End Property

            Public Sub Init(ByRef CompanyName As String, ByRef AppName As String) Implements DraraRen._CAppSettings.Init
                m_oSettings.Init(CompanyName, AppName)
            End Sub

            Public Function GetSetting(ByRef Section As String, ByRef Key As String, Optional ByRef [Default] As Object = Nothing) As Object Implements DraraRen._CAppSettings.GetSetting
                Return m_oSettings.GetSetting(Section, Key, [Default])
            End Function

            Public Sub SaveSetting(ByRef Section As String, ByRef Key As String, ByRef Setting As Object) Implements DraraRen._CAppSettings.SaveSetting
                m_oSettings.SaveSetting(Section, Key, Setting)
            End Sub
        End Class

    End Class

End Namespace
