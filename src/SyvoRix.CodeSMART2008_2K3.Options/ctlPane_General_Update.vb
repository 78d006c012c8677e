' Lets the user choose between automatic and manual update checks and set proxy options, loads
' these from the current user's registry branch, saves them back, and can run an update check
' immediately. The host calls InitOptions to fill the controls and SaveOptions to write them back.
' Both use the same subkeys and value names, and the proxy password is encrypted on save and
' decrypted on load with one key and IV. Focus changes raise ShowHint at once. Mouse moves go
' through SetDelayedHint, which restarts a 500 ms timer whose Elapsed handler raises ShowHint on
' the control's own thread. Hint texts are filled in on Load.
Imports EnvDTE
Imports Microsoft.Win32
Imports SolvaRen
Imports SyvoRix.CodeSMART2008_2K3.Globals

Imports SyvoRix.CodeSMART2008_2K3.WebUpdate


''' <summary>
''' Option pane General/Update
''' </summary>
Friend Class ctlPane_General_Update : Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised with the text the host should display as a quick explanation; an empty delayed hint
    ''' is replaced by a default prompt before raising.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)

    ''' <summary>
    ''' Created lazily by SetDelayedHint and disposed in Me_Disposed; WithEvents hooks Elapsed to
    ''' oTmrDelayedHint_Elapsed whenever a timer is assigned.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub


#Region "Constants"
    ''' <summary>
    ''' Registry subkeys read by InitOptions and written by SaveOptions; both methods must use the
    ''' same names, or saved settings are not found on reload.
    ''' </summary>
    Private Const S_REG_KEY_WEB_UPDATE As String = "WebUpdate"
    Private Const S_REG_KEY_PROXY As String = "VS2003\Proxy"
    ''' <summary>
    ''' Key and IV handed to Utils for the stored proxy password; changing either makes previously
    ''' saved passwords fail to decrypt.
    ''' </summary>
    Private Const S_KEY As String = "KEY_HERE"
    Private Const S_IV As String = "IV_HERE_"
#End Region


    Private Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

#Region "Methods - public"

    ''' <summary>
    ''' Reads each setting with a default, so a first run with no stored values gives automatic
    ''' checking, proxy autodetection, no authentication and empty text fields.
    ''' </summary>
    Public Sub InitOptions()

        Dim bUseProxyAutodetection As Boolean


        Dim oAppSettings As New CAppSettings
        With oAppSettings
            .RootKey = ESettingsRoot.HKEY_CURRENT_USER
            .MainBranch = "Software"
            .CompanyName = "SyvoRix"
            .AppName = "CodeSMART 2009 for VS.NET"

            ' Any nonzero stored value counts as on, so a stored 2 also selects automatic
            ' checking.
            radAutomaticallyCheck.Checked = CInt(.GetSetting(S_REG_KEY_WEB_UPDATE, "Enable", 1)) <> 0
            radManuallyCheck.Checked = Not radAutomaticallyCheck.Checked

            ' Autodetection disables pnlPanel2, which holds the manual proxy fields; manual
            ' configuration enables it.
            bUseProxyAutodetection = CInt(.GetSetting(S_REG_KEY_PROXY, "ConfigurationType", 1)) <> 0
            If bUseProxyAutodetection Then
                radDetectSettings.Checked = True
                radManualConfiguration.Checked = False
                pnlPanel2.Enabled = False
            Else
                radDetectSettings.Checked = False
                radManualConfiguration.Checked = True
                pnlPanel2.Enabled = True
            End If

            txtAddress.Text = CStr(.GetSetting(S_REG_KEY_PROXY, "Address", ""))
            txtPort.Text = CStr(.GetSetting(S_REG_KEY_PROXY, "Port", ""))
            chkProxyRequires.Checked = CInt(.GetSetting(S_REG_KEY_PROXY, "Authentication", 0)) <> 0
            txtUserName.Text = CStr(.GetSetting(S_REG_KEY_PROXY, "UserName", ""))
            txtPassword.Text = CStr(.GetSetting(S_REG_KEY_PROXY, "Password", ""))

            ' SaveOptions writes an empty password without encrypting it, so only non-empty text
            ' is decrypted.
            If txtPassword.Text.Length > 0 Then
                txtPassword.Text = Utils.DecryptData(txtPassword.Text, S_KEY, S_IV)
            End If

            ' The authentication fields are disabled when the checkbox is clear.
            If chkProxyRequires.Checked = False Then
                pnlPanel3.Enabled = False
            End If
        End With
        oAppSettings = Nothing
    End Sub

    Public Sub SaveOptions()

        Dim oAppSettings As New CAppSettings
        With oAppSettings
            .RootKey = ESettingsRoot.HKEY_CURRENT_USER
            .MainBranch = "Software"
            .CompanyName = "SyvoRix"
            .AppName = "CodeSMART 2009 for VS.NET"

            ' Booleans are stored as 1 or 0, matching the nonzero tests in InitOptions.
            .SaveSetting(S_REG_KEY_WEB_UPDATE, "Enable", IIf(radAutomaticallyCheck.Checked = True, 1, 0))

            .SaveSetting(S_REG_KEY_PROXY, "ConfigurationType", IIf(radDetectSettings.Checked, 1, 0))
            .SaveSetting(S_REG_KEY_PROXY, "Address", txtAddress.Text)
            .SaveSetting(S_REG_KEY_PROXY, "Port", txtPort.Text)
            .SaveSetting(S_REG_KEY_PROXY, "Authentication", IIf(chkProxyRequires.Checked, 1, 0))
            .SaveSetting(S_REG_KEY_PROXY, "UserName", txtUserName.Text)

            ' Encrypted with the same key and IV that InitOptions decrypts with. An empty password
            ' is written as is, so on load decryption is skipped.
            If txtPassword.Text.Length > 0 Then
                .SaveSetting(S_REG_KEY_PROXY, "Password", Utils.EncryptData(txtPassword.Text, S_KEY, S_IV))
            Else
                .SaveSetting(S_REG_KEY_PROXY, "Password", txtPassword.Text)
            End If
        End With
        oAppSettings = Nothing
    End Sub

#End Region
    ''' <summary>
    ''' Runs an update check synchronously: it fetches the update information, hands it to Process
    ''' for analysis, then shuts the connection down and restores the button.
    ''' </summary>
    Private Sub btnCheckNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckNow.Click

        Dim sOld As String
        Dim oProcess As WebUpdate.Process
        Dim oConnectToServer As ConnectToServer


        ' The caption is kept so it can be restored, and the button stays disabled until the check
        ' finishes.
        sOld = btnCheckNow.Text
        btnCheckNow.Text = "Checking..."
        btnCheckNow.Enabled = False

        ' Set only while this check runs and cleared again at the end.
        Utils.bManualUpdateActivated = True

        oConnectToServer = New ConnectToServer(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
                       GlobalTypes.g_oAppSettings_HKCU, GlobalTypes.g_oAppSettings_HKLM)
        ' Failures are caught so that Analyze, Shutdown and the button restore still run.
        Try
            oConnectToServer.GetInformation()
        Catch ex As Exception

        End Try

        ' Process analyzes the information that GetInformation fetched, so GetInformation is
        ' called first and Shutdown only after Analyze.
        oProcess = New WebUpdate.Process(oConnectToServer.GetUpdateInformation)
        Try
            oProcess.Analyze()
        Catch ex As Exception

        End Try

        oProcess = Nothing
        oConnectToServer.Shutdown()
        oConnectToServer = Nothing

        Utils.bManualUpdateActivated = False
        btnCheckNow.Text = sOld
        btnCheckNow.Enabled = True
    End Sub

#Region "OnEnter"

    Private Sub btnCheckNow_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCheckNow.Enter
        RaiseEvent ShowHint(sHintbtnCheckNow)
    End Sub

    ''' <summary>
    ''' Only the radio button becoming checked acts here; the other radio's handler covers the
    ''' opposite state.
    ''' </summary>
    Private Sub radManualConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radManualConfiguration.Click
        If radManualConfiguration.Checked Then
            pnlPanel2.Enabled = True
        End If
    End Sub

    Private Sub radDetectSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radDetectSettings.Click
        If radDetectSettings.Checked Then
            pnlPanel2.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Keeps pnlPanel3 (the authentication fields) enabled exactly when the checkbox is set.
    ''' </summary>
    Private Sub chkProxyRequires_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProxyRequires.Click
        If chkProxyRequires.Checked Then
            pnlPanel3.Enabled = True
        Else
            pnlPanel3.Enabled = False
        End If
    End Sub

    Private Sub radAutomaticallyCheck_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAutomaticallyCheck.Enter
        RaiseEvent ShowHint(sHintradAutomaticallyCheck)
    End Sub

    Private Sub radManuallyCheck_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles radManuallyCheck.Enter
        RaiseEvent ShowHint(sHintradManuallyCheck)
    End Sub

#Region "Proxy Settings"
    Private Sub chkProxyRequires_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkProxyRequires.Enter
        RaiseEvent ShowHint(sHintchkAuthentication)
    End Sub

    Private Sub radDetectSettings_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles radDetectSettings.Enter
        RaiseEvent ShowHint(sHintradDetectSettings)
    End Sub

    Private Sub radManualConfiguration_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles radManualConfiguration.Enter
        RaiseEvent ShowHint(sHintradManualConfiguration)
    End Sub


    Private Sub txtAddress_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAddress.Enter
        RaiseEvent ShowHint(sHinttxtAddress)
    End Sub

    Private Sub txtPassword_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.Enter
        RaiseEvent ShowHint(sHinttxtPassword)
    End Sub

    Private Sub txtPort_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPort.Enter
        RaiseEvent ShowHint(sHinttxtPort)
    End Sub

    Private Sub txtUserName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUserName.Enter
        RaiseEvent ShowHint(sHinttxtUserName)
    End Sub


#End Region

#End Region

#Region "Variables"

    Private m_sPath As String = ""

    ''' <summary>
    ''' Hint waiting for the timer. It is Nothing until the first SetDelayedHint call and empty when
    ''' the pane background is hovered.
    ''' </summary>
    Private sDelayedHint As String

    Private sHintbtnCheckNow As String

    Private sHintradAutomaticallyCheck As String
    Private sHintradManuallyCheck As String
    Private sHintradDetectSettings As String

    Private sHintradManualConfiguration As String
    Private sHinttxtAddress As String
    Private sHinttxtPort As String
    Private sHintchkAuthentication As String
    Private sHinttxtUserName As String
    Private sHinttxtPassword As String

#End Region
    ''' <summary>
    ''' Called from Load, so the hint fields are Nothing until the pane has loaded.
    ''' </summary>
    Private Sub SetHintVariables()
        ' When to Check
        sHintbtnCheckNow = "Click to immediately check for updates."
        sHintradAutomaticallyCheck = "If you check this option, CodeSMART will automatically look for updates once a day."
        sHintradManuallyCheck = "Check for updates manually."

        ' Proxy Settings
        sHintradDetectSettings = "Select this option in order to automatically detect the existing proxy settings."
        sHintradManualConfiguration = "Select this option in order to manually set the proxy settings."
        sHinttxtAddress = "Enter here the proxy address."
        sHinttxtPort = "Enter here the proxy port."
        sHintchkAuthentication = "Click this in order to be able to specify the authentication info."
        sHinttxtUserName = "Enter here the user name used in the authentication process."
        sHinttxtPassword = "Enter here the password used in the authentication process."

    End Sub
    ''' <summary>
    ''' The mouse coordinates are relative to the control raising the event, so ShowDescription
    ''' compares positions in each control's own coordinates.
    ''' </summary>
    Private Sub chkProxyRequires_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkProxyRequires.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkAuthentication)
    End Sub

    Private Sub radDetectSettings_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radDetectSettings.MouseMove
        SetDelayedHint(e.X, e.Y, sHintradDetectSettings)
    End Sub

    Private Sub radManualConfiguration_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radManualConfiguration.MouseMove
        SetDelayedHint(e.X, e.Y, sHintradManualConfiguration)
    End Sub

    Private Sub txtAddress_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtAddress.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtAddress)
    End Sub

    Private Sub txtPassword_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPassword.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtPassword)
    End Sub

    Private Sub txtPort_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPort.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtPort)
    End Sub

    Private Sub txtUserName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtUserName.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtUserName)
    End Sub

    Private Sub btnCheckNow_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCheckNow.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnCheckNow)
    End Sub

    Private Sub radAutomaticallyCheck_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radAutomaticallyCheck.MouseMove
        SetDelayedHint(e.X, e.Y, sHintradAutomaticallyCheck)
    End Sub

    Private Sub radManuallyCheck_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radManuallyCheck.MouseMove
        SetDelayedHint(e.X, e.Y, sHintradManuallyCheck)
    End Sub


#Region "Delayed Hint"


    ''' <summary>
    ''' An empty hint makes the timer show the default prompt.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    ''' <summary>
    ''' Schedules sHint to be shown after the timer delay. It skips scheduling when the hint is
    ''' already pending, so moving within one control does not restart the countdown.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' ShowDescription is always evaluated here, so it records the new position even when the
        ' call goes on. VB string equality treats Nothing as "", which lets the first empty hint
        ' pass only if the position changed or was -1,-1.
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Exit Sub
        ' For example, moving from (5,7) to (9,7) over the same control passes the first test but
        ' exits here, because the pending hint is unchanged.
        If sDelayedHint IsNot Nothing AndAlso sHint = sDelayedHint Then
            Exit Sub
        End If
        sDelayedHint = sHint
        ' SynchronizingObject = Me marshals Elapsed onto this control's thread, so ShowHint
        ' handlers can touch the UI.
        If oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint = New Timers.Timer()
            oTmrDelayedHint.Interval = 500
            oTmrDelayedHint.SynchronizingObject = Me
        End If

        ' Stopping before starting restarts the 500 ms countdown, so only the last hint chosen
        ' within that span is shown.
        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Start()
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stopped first so each scheduling raises the hint once instead of every 500 ms.
        oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ''' <summary>
    ''' Returns False when the position equals the last one recorded. The Static locals hold that
    ''' position per instance and start at 0,0, so a first call at (0,0) returns False. Calling with
    ''' -1,-1 returns True without recording anything.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static lMouseMoveX As Integer
        Static lMouseMoveY As Integer

        If X = -1 And Y = -1 Then Return True
        If lMouseMoveX = X And lMouseMoveY = Y Then Return False

        lMouseMoveX = X
        lMouseMoveY = Y
        Return True
    End Function


#End Region

    ''' <summary>
    ''' Hovering the pane background outside any child control clears the hint, which brings back
    ''' the default prompt after the delay.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub


    ''' <summary>
    ''' Stopping and disposing the timer here keeps Elapsed from firing on a disposed control.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    ''' <summary>
    ''' ClearDescription(-1, -1) always passes ShowDescription. With sDelayedHint still Nothing, it
    ''' stores an empty hint and starts the timer, so the default prompt appears 500 ms after
    ''' loading.
    ''' </summary>
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub
End Class 'ctlPane_General_Update
