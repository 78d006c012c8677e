' Opens the naming-standards customization through its own COM builder. The constructor creates
' and initializes that builder the same way NameBuilder does.
Imports System.Runtime.InteropServices

Public Class StandardsManager

    Dim m_ComNameBuilder As AxCsNamingStandardsNet2K5.CNameBuilder

    Public Sub New(ByVal DteObject As EnvDTE.DTE, _
                    ByVal AddinObject As EnvDTE.AddIn, _
                    ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, _
                    ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings, _
                    ByVal DbServerObject As Globals.DbServer, _
                    ByVal WorkspaceObject As DAO.Workspace)

        m_ComNameBuilder = New AxCsNamingStandardsNet2K5.CNameBuilder

        m_ComNameBuilder.Init(DteObject, AddinObject, AppSettingsObject_HKCU, AppSettingsObject_HKLM, _
                                DbServerObject.gDbCode, DbServerObject.gDbTeam, WorkspaceObject)
    End Sub

    ''' <summary>
    ''' The builder has already run Init in the constructor when this delegates to Customize.
    ''' </summary>
    Public Sub ShowManager()
        m_ComNameBuilder.Customize()
    End Sub
End Class
