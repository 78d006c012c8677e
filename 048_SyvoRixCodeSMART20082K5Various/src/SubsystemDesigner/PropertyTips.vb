Imports System.ComponentModel.Design

' The 2K5 edition's property tips of the designers, which the connector creates (CodeSMART2009.vb) and no file of the
' part held: only the members that the connector calls. It reads the PropertyTips settings and follows the active
' designer's selection; the tip window of the product's COM component (the 2K5 one is not in the repository) is not
' shown. See README.
Namespace SubsystemDesigner

    Public Class PropertyTips

        Private Const S_REG_KEY As String = "PropertyTips"

        Private m_oAppSettings_HKCU As CyvaTor.CAppSettings
        Private m_oSelectionService As ISelectionService = Nothing
        Private m_bEnabled As Boolean

        Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, _
                       ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings)
            m_oAppSettings_HKCU = AppSettingsObject_HKCU
            SetData()
        End Sub

        Public Sub SetData()
            m_bEnabled = CInt(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Enabled", 1)) <> 0
            If Not m_bEnabled Then Clear()
        End Sub

        Public Sub NewWindowActivated(ByVal GotFocus As EnvDTE.Window)
            Clear()
            If Not m_bEnabled OrElse GotFocus Is Nothing Then Exit Sub
            Dim oHost As IDesignerHost = Nothing
            Try
                oHost = DesignerHelper.GetDesignerHost(GotFocus)
            Catch
            End Try
            If oHost IsNot Nothing Then m_oSelectionService = CType(oHost.GetService(GetType(ISelectionService)), ISelectionService)
        End Sub

        Public Sub Clear()
            m_oSelectionService = Nothing
        End Sub

        Public Sub Shutdown()
            Clear()
        End Sub

    End Class

End Namespace
