' Wraps a COM naming-standards builder so managed callers can get standard control, variable and
' class names and check names against the standards. The constructor creates the COM object and
' runs its Init with the environment, settings, database and workspace objects. Each public
' function then forwards its arguments unchanged and returns the COM result.
Imports System.Runtime.InteropServices

Public Class NameBuilder

    ''' <summary>
    ''' Set only in the constructor, so every call on this instance reaches a builder whose Init has
    ''' already run.
    ''' </summary>
    Dim m_ComNameBuilder As AxCsNamingStandardsNet2K5.CNameBuilder

    Public Sub New(ByVal DteObject As EnvDTE.DTE, _
                    ByVal AddinObject As EnvDTE.AddIn, _
                    ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, _
                    ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings, _
                    ByVal DbServerObject As Globals.DbServer, _
                    ByVal WorkspaceObject As DAO.Workspace)

        m_ComNameBuilder = New AxCsNamingStandardsNet2K5.CNameBuilder

        ' Only the code and team members of DbServerObject are passed on, so a Nothing
        ' DbServerObject fails here before Init runs.
        m_ComNameBuilder.Init(DteObject, AddinObject, AppSettingsObject_HKCU, AppSettingsObject_HKLM, _
                                DbServerObject.gDbCode, DbServerObject.gDbTeam, WorkspaceObject)
    End Sub

    Public Function GetStdControlName(ByVal SignificantText As String, _
                                        ByVal ControlTypeFulName As String, _
                                        ByVal CurrentLanguage As CyvaTor.EFileType) As String
        Return m_ComNameBuilder.GetStdControlName(SignificantText, ControlTypeFulName, CurrentLanguage)
    End Function

    Public Function GetStdVariableName(ByVal VariableName As String, _
                                        ByVal VariableTypeFullName As String, _
                                        ByVal VarPosition As Short, _
                                        ByVal CurrentLanguage As CyvaTor.EFileType) As String
        Return m_ComNameBuilder.GetStdVariableName(VariableName, VariableTypeFullName, VarPosition, CurrentLanguage)
    End Function

    ''' <summary>
    ''' AClassKind is passed through as is; its values match the class entries of ElementKind.
    ''' </summary>
    Public Function GetStdClassName(ByVal SignificantText As String, ByVal AClassKind As ClassKind) As String
        Return m_ComNameBuilder.GetStdClassName(SignificantText, AClassKind)
    End Function


    Public Function ConformsToStandards(ByVal Name As String, ByVal AnElementKind As ElementKind) As Boolean
        Return m_ComNameBuilder.ConformsToStandards(Name, AnElementKind)
    End Function
End Class
