' The naming standards of CodeSMART 10, which the code builders (008), the controls renamer (046) and the
' connector (049) import. No part held them; written from their callers over the product's naming component
' AxCsNamingStandardsNet10.CNameBuilder, as the 2K5 edition's Standards part does over its own.
Namespace Global.SyvoRix.CodeSMART10.Standards

    ''' <summary>
    ''' Opens the naming component's customisation screen, after initialising it with the add-in's settings and
    ''' databases.
    ''' </summary>
    Public Class StandardsManager

        Dim m_ComNameBuilder As AxCsNamingStandardsNet10.CNameBuilder

        Public Sub New(ByVal DteObject As EnvDTE80.DTE2, _
                        ByVal AddinObject As EnvDTE.AddIn, _
                        ByVal AppSettingsObject_HKCU As DraraRen.CAppSettings, _
                        ByVal AppSettingsObject_HKLM As DraraRen.CAppSettings, _
                        ByVal DbServerObject As Globals.DbServer, _
                        ByVal WorkspaceObject As DAO.Workspace)

            m_ComNameBuilder = New AxCsNamingStandardsNet10.CNameBuilder
            m_ComNameBuilder.Init(DteObject, AddinObject, AppSettingsObject_HKCU, AppSettingsObject_HKLM, _
                                    DbServerObject.gDbCode, DbServerObject.gDbTeam, WorkspaceObject)
        End Sub

        Public Sub ShowManager()
            m_ComNameBuilder.Customize()
        End Sub
    End Class

    ''' <summary>
    ''' Gives names that follow the naming standards, through its own naming component.
    ''' </summary>
    Public Class NameBuilder

        Dim m_ComNameBuilder As AxCsNamingStandardsNet10.CNameBuilder

        Public Sub New(ByVal DteObject As EnvDTE80.DTE2, _
                        ByVal AddinObject As EnvDTE.AddIn, _
                        ByVal AppSettingsObject_HKCU As DraraRen.CAppSettings, _
                        ByVal AppSettingsObject_HKLM As DraraRen.CAppSettings, _
                        ByVal DbServerObject As Globals.DbServer, _
                        ByVal WorkspaceObject As DAO.Workspace)

            m_ComNameBuilder = New AxCsNamingStandardsNet10.CNameBuilder
            m_ComNameBuilder.Init(DteObject, AddinObject, AppSettingsObject_HKCU, AppSettingsObject_HKLM, _
                                    DbServerObject.gDbCode, DbServerObject.gDbTeam, WorkspaceObject)
        End Sub

        Public Function GetStdControlName(ByVal SignificantText As String, _
                                            ByVal ControlTypeFullName As String, _
                                            ByVal CurrentLanguage As DraraRen.EFileType) As String
            Return m_ComNameBuilder.GetStdControlName(SignificantText, ControlTypeFullName, CurrentLanguage)
        End Function
    End Class

    Public Module Standards
    End Module

End Namespace
