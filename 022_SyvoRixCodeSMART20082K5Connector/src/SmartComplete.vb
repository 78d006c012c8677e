' The 2K5 edition's SmartComplete list (SyvoRix.CodeSMART2008_2K5.SmartComplete), which no part holds: only the
' members that the keyboard hook calls. It shows no list of its own yet; see README.
Namespace Global.SyvoRix.CodeSMART2008_2K5.SmartComplete

    Public Class SmartComplete

        Private m_bAddControlStatements, m_bAddStandardStatements, m_bAddUserDefinedStatements As Boolean

        Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal DbServerObject As SyvoRix.CodeSMART2008_2K5.Globals.DbServer, ByVal CodeEngine As CyvaTor.CCodeEngine, ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, ByVal AddControlStatements As Boolean, ByVal AddStandardStatements As Boolean, ByVal AddUserDefinedStatements As Boolean)
            RebuildOnSettingsChanged(AddControlStatements, AddStandardStatements, AddUserDefinedStatements)
        End Sub

        Public Sub RebuildOnSettingsChanged(ByVal AddControlStatements As Boolean, ByVal AddStandardStatements As Boolean, ByVal AddUserDefinedStatements As Boolean)
            m_bAddControlStatements = AddControlStatements
            m_bAddStandardStatements = AddStandardStatements
            m_bAddUserDefinedStatements = AddUserDefinedStatements
        End Sub

        Public Function IsActive() As Boolean
            Return False
        End Function

        Public ReadOnly Property CertainCompletorVisible As Boolean
            Get
                Return False
            End Get
        End Property

        Public Sub ShowSC(ByVal TextDocument As EnvDTE.TextDocument, ByVal TypedChar As String, ByVal LastWord As String)
        End Sub

        Public Sub HideSC()
        End Sub

    End Class

End Namespace
