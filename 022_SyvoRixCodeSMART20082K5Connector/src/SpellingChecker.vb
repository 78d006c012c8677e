' The 2K5 edition's spelling checker (SyvoRix.CodeSMART2008_2K5.SpChecker), which no part holds: only the members
' that the connector calls. Its checking engine (the product's spelling COM component) is not in the repository,
' so it keeps its state and hands nothing on; see README.
Namespace Global.SyvoRix.CodeSMART2008_2K5.SpChecker

    Public Class SpellingChecker

        Public Event SelectInCode(ByVal Line As Integer)

        Private m_dteMain As EnvDTE.DTE
        Private m_wndSpell As EnvDTE.Window
        Private m_bHighlight As Boolean

        Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings, ByVal WorkspaceObject As DAO.Workspace, ByVal TextDocumentAssistObject As SyvoRix.CodeSMART2008_2K5.CvaServer.TextDocumentAssist)
            m_dteMain = DteObject
        End Sub

        Public Property AutoHides As Boolean

        Public ReadOnly Property Window As EnvDTE.Window
            Get
                Return m_wndSpell
            End Get
        End Property

        Public Function HandleCommand(ByVal CmdName As String) As Boolean
            Return False
        End Function

        Public Sub DoSpelling()
        End Sub

        Public Sub ShowResults(Optional ByVal EmptyGrid As Boolean = False)
        End Sub

        Public Function IsCreated() As Boolean
            Return m_wndSpell IsNot Nothing
        End Function

        Public Function IsVisible() As Boolean
            Return IsCreated() AndAlso m_wndSpell.Visible
        End Function

        Public Sub Clear()
        End Sub

        Public Sub CloseWindow()
            If IsCreated() Then m_wndSpell.Visible = False
        End Sub

        Public Sub ResetCaptions()
        End Sub

        Public Sub ResetHighlightSettings(ByVal bMarkersSpellChecker As Boolean)
            m_bHighlight = bMarkersSpellChecker
        End Sub

        Public Sub MarkAllInActiveTextDocument()
        End Sub

        Public Sub ClearMarkers(ByVal tdX As EnvDTE.TextDocument)
        End Sub

        Public Sub Shutdown()
            m_wndSpell = Nothing
        End Sub

    End Class

End Namespace
