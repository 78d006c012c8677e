' The 2K5 edition's spelling checker (SyvoRix.CodeSMART2008_2K5.SpChecker), which no part holds: only the members
' that the connector calls. It hands its work on to CodeSMART 10's (SyvoRix.CodeSMART10.SpChecker.SpellingChecker),
' with the IDE taken as the DTE2 it also is and the add-in's CyvaTor settings seen through SupportSettings as the
' DraraRen settings that one takes.
Namespace Global.SyvoRix.CodeSMART2008_2K5.SpChecker

    Public Class SpellingChecker

        Public Event SelectInCode(ByVal Line As Integer)

        Private m_oSpChecker As SyvoRix.CodeSMART10.SpChecker.SpellingChecker

        Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings, ByVal WorkspaceObject As DAO.Workspace, ByVal TextDocumentAssistObject As SyvoRix.CodeSMART2008_2K5.CvaServer.TextDocumentAssist)
            m_oSpChecker = New SpellingChecker10(DteObject, AddinObject, _
                New SupportSettings(AppSettingsObject_HKCU), New SupportSettings(AppSettingsObject_HKLM), WorkspaceObject)
            AddHandler m_oSpChecker.SelectInCode, Sub(Line As Integer) RaiseEvent SelectInCode(Line)
        End Sub

        Public Property AutoHides As Boolean
            Get
                Return m_oSpChecker.AutoHides
            End Get
            Set(ByVal Value As Boolean)
                m_oSpChecker.AutoHides = Value
            End Set
        End Property

        Public ReadOnly Property Window As EnvDTE.Window
            Get
                Return m_oSpChecker.Window
            End Get
        End Property

        ''' <summary>
        ''' True for the spelling and result pane commands, which are then run; False passes the command on.
        ''' </summary>
        Public Function HandleCommand(ByVal CmdName As String) As Boolean
            ' Group By This Field reads the column that this edition's menu kept.
            SyvoRix.CodeSMART10.Globals.ResultPanes.GroupByFieldTag = SyvoRix.CodeSMART2008_2K5.Globals.ResultPanes.GroupByFieldTag
            Return m_oSpChecker.HandleCommand(CmdName)
        End Function

        Public Sub DoSpelling()
            m_oSpChecker.DoSpelling()
        End Sub

        Public Sub ShowResults(Optional ByVal EmptyGrid As Boolean = False)
            m_oSpChecker.ShowResults(EmptyGrid)
        End Sub

        Public Function IsCreated() As Boolean
            Return m_oSpChecker.IsCreated()
        End Function

        Public Function IsVisible() As Boolean
            Return m_oSpChecker.IsVisible()
        End Function

        Public Sub Clear()
            m_oSpChecker.Clear()
        End Sub

        Public Sub CloseWindow()
            m_oSpChecker.CloseWindow()
        End Sub

        Public Sub ResetCaptions()
            m_oSpChecker.ResetCaptions()
        End Sub

        Public Sub ResetHighlightSettings(ByVal bMarkersSpellChecker As Boolean)
            m_oSpChecker.ResetHighlightSettings(bMarkersSpellChecker)
        End Sub

        Public Sub MarkAllInActiveTextDocument()
            m_oSpChecker.MarkAllInActiveTextDocument()
        End Sub

        Public Sub ClearMarkers(ByVal tdX As EnvDTE.TextDocument)
            m_oSpChecker.ClearMarkers(tdX)
        End Sub

        Public Sub Shutdown()
            m_oSpChecker.Shutdown()
        End Sub

        ''' <summary>
        ''' CodeSMART 10's checker, whose component's menu is this edition's result pane menu (as the 2K5 XmlAnalyzer's):
        ''' it names the spelling pane as the one that the ResultPane_* commands reach.
        ''' </summary>
        Private NotInheritable Class SpellingChecker10
            Inherits SyvoRix.CodeSMART10.SpChecker.SpellingChecker

            Private ReadOnly m_dteMain As EnvDTE.DTE
            Private ReadOnly m_addinMain As EnvDTE.AddIn

            Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As DraraRen.CAppSettings, ByVal AppSettingsObject_HKLM As DraraRen.CAppSettings, ByVal WorkspaceObject As DAO.Workspace)
                MyBase.New(CType(DteObject, EnvDTE80.DTE2), AddinObject, AppSettingsObject_HKCU, AppSettingsObject_HKLM, WorkspaceObject)
                m_dteMain = DteObject
                m_addinMain = AddinObject
            End Sub

            Protected Overrides Sub oSpCheckerCOM_SpellMenuPopupAsked(ByRef iHitTest As GridEX20.jgexHitTestConstants, ByRef Docked As Boolean, ByRef GroupByBoxVisible As Boolean, ByRef RowCount As Integer, ByRef IsRowSelected As Boolean, ByRef CanRefresh As Boolean, ByRef HitExtraInfo As String)
                Try
                    SyvoRix.CodeSMART2008_2K5.Globals.ResultPanes.SetNewButtonsVisibility(m_dteMain, m_addinMain, "SpellingChecker")
                    SyvoRix.CodeSMART2008_2K5.Globals.ResultPanes.ShowPopup(m_dteMain, m_addinMain, iHitTest, Docked, GroupByBoxVisible, RowCount, IsRowSelected, CanRefresh, HitExtraInfo)
                Catch ex As Exception
                    Globals.Utils.ExceptionMessage("Exception while opening the 'Result Pane' popup menu.", ex)
                End Try
            End Sub
        End Class

        ''' <summary>
        ''' A CyvaTor settings store seen as the DraraRen one: every member goes to the store itself, LastApiError
        ''' included, so its callers see the store's own errors.
        ''' </summary>
        Private NotInheritable Class SupportSettings
            Implements DraraRen.CAppSettings

            Private ReadOnly m_oSettings As CyvaTor.CAppSettings

            Public Sub New(ByVal Settings As CyvaTor.CAppSettings)
                m_oSettings = Settings
            End Sub

            ' The two roots hold the same registry values.
            Public Property RootKey() As DraraRen.ESettingsRoot Implements DraraRen._CAppSettings.RootKey
                Get
                    Return CType(CInt(m_oSettings.RootKey), DraraRen.ESettingsRoot)
                End Get
                Set(ByVal Value As DraraRen.ESettingsRoot)
                    m_oSettings.RootKey = CType(CInt(Value), CyvaTor.ESettingsRoot)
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
