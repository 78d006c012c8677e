' Options pane with two checkboxes for quick control renaming, one for enabling it and one for
' asking confirmation, both stored as 1 or 0 under QuickControlRenaming.
Option Strict On
Option Explicit On

Friend Class ctlPane_Other_ControlRenaming

    '//registry key for preferences
    Private Const S_REG_KEY As String = "QuickControlRenaming"

    Public Sub New()

        Me.InitializeComponent()

    End Sub

    Public Sub InitOptions()

        ' Both options are on by default when nothing is stored.
        Me.chkEnable.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Enable", 1)) <> 0
        Me.chkAsk.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "AskConfirmation", 1)) <> 0

    End Sub

    Public Sub SaveOptions()

        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "Enable", IIf(Me.chkEnable.Checked, 1, 0))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "AskConfirmation", IIf(Me.chkAsk.Checked, 1, 0))

    End Sub

End Class
