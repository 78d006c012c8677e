#Region " Imports "

Imports CyvaTor
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.WebUpdate

#End Region

''' <summary>
''' Settings pane for update checking and proxy configuration. InitOptions copies registry values
''' into the controls and SaveOptions writes them back. A shared 500 ms timer shows a hint for the
''' control under the mouse through the ShowHint event, which the host displays.
''' </summary>
Friend Class ctlPane_General_Update

#Region " Constructor-Destructor "

	Public Sub New()

		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.

	End Sub

#End Region

#Region " Registry Constants "

	Private Const S_REG_KEY_WEB_UPDATE As String = "WebUpdate"
	Private Const S_REG_KEY_PROXY As String = "VS2005\Proxy"

#End Region

#Region " Proxy"

	''' <summary>
	''' Both DecryptData in InitOptions and EncryptData in SaveOptions take this same key and IV
	''' pair, so changing either value leaves earlier stored proxy passwords unreadable.
	''' </summary>
	Private Const S_KEY As String = "SD90snwq"
	Private Const S_IV As String = "odeSMART"

#End Region

	Private m_sPath As String = ""

#Region " Public "

#Region " Methods "

	''' <summary>
	''' A private CAppSettings is built here instead of using g_oAppSettings_HKCU. Its RootKey,
	''' MainBranch, CompanyName and AppName must match those in SaveOptions, or values are read from
	''' a different branch than they are saved to.
	''' </summary>
	Public Sub InitOptions()
		'---procedure to initialize the options form fields
		'---with data from the registry or custom settings file

		'---check if we should automatically check for updates
		Dim oAppSettings As CAppSettings = New CAppSettings
		With oAppSettings
			.RootKey = ESettingsRoot.HKEY_CURRENT_USER
			.MainBranch = "Software"
			.CompanyName = "SyvoRix"
			.AppName = "CodeSMART 2009 for VS.NET"

			' A missing Enable value defaults to 1, so automatic checking starts on. Any nonzero
			' stored value counts as on, and both radio buttons are set explicitly as complements.
			radAutomaticallyCheck.Checked = CInt(.GetSetting(S_REG_KEY_WEB_UPDATE, "Enable", 1)) <> 0
			radManuallyCheck.Checked = Not (radAutomaticallyCheck.Checked)

			'---check if the proxy settings are configured automatically or manually

			Dim bUseProxyAutodetection As Boolean = CInt(.GetSetting(S_REG_KEY_PROXY, "ConfigurationType", 1)) <> 0
			' ConfigurationType 1, the default, means autodetect. Setting Checked in code does not
			' raise the Click handlers below, so pnlPanel2 is enabled or disabled here directly to
			' match.
			If bUseProxyAutodetection = True Then
				radDetectSettings.Checked = True
				radManualConfiguration.Checked = False
				pnlPanel2.Enabled = False
			Else
				radDetectSettings.Checked = False
				radManualConfiguration.Checked = True
				pnlPanel2.Enabled = True
			End If

			'-- address
			txtAddress.Text = .GetSetting(S_REG_KEY_PROXY, "Address", "")
			'-- port 
			txtPort.Text = .GetSetting(S_REG_KEY_PROXY, "Port", "")
			'-- authentication 
			chkProxyRequires.Checked = CInt(.GetSetting(S_REG_KEY_PROXY, "Authentication", 0)) <> 0
			txtUserName.Text = .GetSetting(S_REG_KEY_PROXY, "UserName", "")
			txtPassword.Text = .GetSetting(S_REG_KEY_PROXY, "Password", "")
			' An empty stored password skips decryption, matching SaveOptions, which writes an
			' empty password unencrypted.
			If txtPassword.Text.Length > 0 Then
				txtPassword.Text = Utils.DecryptData(txtPassword.Text, S_KEY, S_IV)
			End If

			' The panel is only disabled here; when authentication is on, pnlPanel3 keeps the
			' Enabled state it already had.
			If chkProxyRequires.Checked = False Then
				pnlPanel3.Enabled = False
			End If

		End With
		oAppSettings = Nothing
	End Sub

	''' <summary>
	''' Every field is written whatever the radio and checkbox states. Proxy address, port and
	''' credentials therefore persist even while autodetect is chosen or authentication is off.
	''' </summary>
	Public Sub SaveOptions()

		Dim oAppSettings As CAppSettings = New CAppSettings
		With oAppSettings
			.RootKey = ESettingsRoot.HKEY_CURRENT_USER
			.MainBranch = "Software"
			.CompanyName = "SyvoRix"
			.AppName = "CodeSMART 2009 for VS.NET"

			'-- store in settings file whether to automatically
			'-- check for updates or not
			.SaveSetting(S_REG_KEY_WEB_UPDATE, "Enable", IIf(radAutomaticallyCheck.Checked, 1, 0))
			' Detect checked stores 1, the same value InitOptions treats as autodetect when the
			' key is missing.
			.SaveSetting(S_REG_KEY_PROXY, "ConfigurationType", _
			IIf(radDetectSettings.Checked, 1, 0))
			'-- address
			.SaveSetting(S_REG_KEY_PROXY, "Address", _
			txtAddress.Text)
			'-- port
			.SaveSetting(S_REG_KEY_PROXY, "Port", _
			txtPort.Text)
			'-- authentication
			.SaveSetting(S_REG_KEY_PROXY, "Authentication", _
			IIf(chkProxyRequires.Checked, 1, 0))
			.SaveSetting(S_REG_KEY_PROXY, "UserName", _
			txtUserName.Text)
			' Only a non-empty password is encrypted; an empty one is stored as an empty string so
			' InitOptions can tell there is nothing to decrypt.
			If txtPassword.Text.Length > 0 Then
				.SaveSetting(S_REG_KEY_PROXY, "Password", _
				Utils.EncryptData(txtPassword.Text, S_KEY, S_IV))
			Else
				.SaveSetting(S_REG_KEY_PROXY, "Password", _
				txtPassword.Text)
			End If

		End With
		oAppSettings = Nothing

	End Sub

#End Region

#End Region

#Region " Private "

#Region " Event Handlers "

#Region " Others "

	''' <summary>
	''' Each proxy radio handler acts only when its own button is checked, setting the panel for its
	''' case. The opposite case is left to the other radio's handler.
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
	''' The authentication panel simply mirrors the checkbox after each click.
	''' </summary>
	Private Sub chkProxyRequires_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProxyRequires.Click

		If chkProxyRequires.Checked Then
			pnlPanel3.Enabled = True
		Else
			pnlPanel3.Enabled = False
		End If

	End Sub

	''' <summary>
	''' The check runs synchronously on the UI thread. The button is disabled and relabelled for the
	''' duration, and Utils.bManualUpdateActivated stays True only between the start and the end of
	''' this handler.
	''' </summary>
	Private Sub btnCheckNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckNow.Click

		Dim sTextTemp As String = btnCheckNow.Text
		btnCheckNow.Text = "Checking..."
		btnCheckNow.Enabled = False
		Utils.bManualUpdateActivated = True

		' The shared DTE, add-in and both settings objects are handed to the connection. If
		' GetInformation throws, the error is ignored and processing still goes on with whatever
		' GetUpdateInformation returns.
		Dim oConnectToServer As New ConnectToServer(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM)
		Try
			oConnectToServer.GetInformation()
		Catch ex As Exception

		End Try

		'---get the information relevant for this application
		Dim oProcess As New Process(oConnectToServer.GetUpdateInformation, g_dteMain)
		'---check for updates
		Try
			' Exceptions from Analyze are ignored, so the shutdown and the restore of the flag and
			' button below still run.
			oProcess.Analyze()
		Catch ex As Exception

		End Try

		oProcess = Nothing
		oConnectToServer.Shutdown()
		oConnectToServer = Nothing
		Utils.bManualUpdateActivated = False

		btnCheckNow.Text = sTextTemp
		btnCheckNow.Enabled = True

	End Sub

	''' <summary>
	''' Keyboard focus raises the hint at once, bypassing the delay timer used for mouse movement.
	''' </summary>
	Private Sub btnCheckNow_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCheckNow.Enter
		RaiseEvent ShowHint(sHintbtnCheckNow)
	End Sub

	Private Sub radAutomaticallyCheck_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radAutomaticallyCheck.Enter
		RaiseEvent ShowHint(sHintradAutomaticallyCheck)
	End Sub

	Private Sub radManuallyCheck_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles radManuallyCheck.Enter
		RaiseEvent ShowHint(sHintradManuallyCheck)
	End Sub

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

#Region " Hints "

	''' <summary>
	''' ShowHint is raised both directly by the Enter handlers and, after the delay, by the timer.
	''' </summary>
	Public Event ShowHint(ByVal HintMsg As String)

	''' <summary>
	''' Created lazily in SetDelayedHint with SynchronizingObject set to the pane, so Elapsed and
	''' the ShowHint it raises run on the UI thread.
	''' </summary>
	Private WithEvents oTmrDelayedHint As System.Timers.Timer
	Private sDelayedHint As String

	'Declare the hint variables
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

	''' <summary>
	''' Called from Me_Load; until then every hint field is Nothing.
	''' </summary>
	Private Sub SetHintVariables()

		sHintbtnCheckNow = "Click to immediately check for updates."
		sHintradAutomaticallyCheck = "If you check this option, CodeSMART will automatically look for updates once a day."
		sHintradManuallyCheck = "Check for updates manually."
		sHintradDetectSettings = "Select this option in order to automatically detect the existing proxy settings."
		sHintradManualConfiguration = "Select this option in order to manually set the proxy settings."
		sHinttxtAddress = "Enter here the proxy address."
		sHinttxtPort = "Enter here the proxy port."
		sHintchkAuthentication = "Click this in order to be able to specify the authentication info."
		sHinttxtUserName = "Enter here the user name used in the authentication process."
		sHinttxtPassword = "Enter here the password used in the authentication process."

	End Sub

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

	''' <summary>
	''' Passing no hint sends an empty string, which makes the timer show the default prompt.
	''' </summary>
	Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
		SetDelayedHint(X, Y)
	End Sub

	''' <summary>
	''' A changed hint restarts the 500 ms countdown, so it shows only after the pointer stays on
	''' one control. For example, moving from txtAddress to txtPort starts a new countdown, while
	''' moving within txtPort sends the same hint and leaves the countdown running.
	''' </summary>
	Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
		'---set the delayed hint variable that will be used
		'---when you get to show the hint

		'---we only show a hint info once per control
		If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then
			Return
		End If

		' VB string comparison treats Nothing and "" as equal, so the Is Nothing test is what lets
		' the first call, Me_Load's empty hint, start the timer.
		If sDelayedHint Is Nothing OrElse sDelayedHint <> sHint Then
			sDelayedHint = sHint

			If oTmrDelayedHint Is Nothing Then
				oTmrDelayedHint = New System.Timers.Timer()
				oTmrDelayedHint.Interval = 500
				oTmrDelayedHint.SynchronizingObject = Me
			End If

			oTmrDelayedHint.Stop()
			oTmrDelayedHint.Start()
		End If

	End Sub

	''' <summary>
	''' AutoReset is True by default, so the timer is stopped here to make each hint fire only once.
	''' </summary>
	Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

		'---show the delayed hint
		On Error Resume Next

		oTmrDelayedHint.Stop()

		If sDelayedHint.Length > 0 Then
			RaiseEvent ShowHint(sDelayedHint)
		Else
			' An empty delayed hint, sent for movement over the pane itself, shows this default
			' prompt.
			RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
		End If

	End Sub

	''' <summary>
	''' Shared by every control. MouseMove coordinates are relative to the sender, so the same local
	''' point in two controls counts as no movement.
	''' </summary>
	Private m_iLastX As Integer
	Private m_iLastY As Integer
	''' <summary>
	''' Returns True for (-1, -1) without recording a position; otherwise it returns True only when
	''' the point differs from the stored one, which it then records. The stored point starts at (0,
	''' 0), so a first move exactly at (0, 0) returns False.
	''' </summary>
	Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

		'---check if the hint was already shown
		If X = -1 And Y = -1 Then
			ShowDescription = True
		ElseIf m_iLastX = X And m_iLastY = Y Then
			ShowDescription = False
		Else
			m_iLastX = X : m_iLastY = Y
			ShowDescription = True
		End If

	End Function

#End Region

#Region " Event Handlers "

	''' <summary>
	''' Each text box is placed right after its label. txtPort's right edge is aligned with
	''' txtUserName's right edge, shifted by pnlPanel3.Left. For example, txtUserName at 80 with
	''' width 150, txtPort width 50 and panel at 10 gives txtPort.Left 190, and lblPort then sits
	''' just to its left.
	''' </summary>
	Private Sub ctlPane_General_Update_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout

		txtUserName.Left = lblUserName.Left + lblUserName.Width
		txtPassword.Left = txtUserName.Left

		txtAddress.Left = lblAddress.Left + lblAddress.Width
		txtPort.Left = txtUserName.Left + txtUserName.Width - _
		txtPort.Width + pnlPanel3.Left

		lblPort.Left = txtPort.Left - lblPort.Width

	End Sub

	''' <summary>
	''' Movement over the pane background sends an empty hint, bringing back the default prompt
	''' after the delay.
	''' </summary>
	Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
		ClearDescription(e.X, e.Y)
	End Sub

	''' <summary>
	''' Errors are skipped so a hint failure cannot stop the pane from loading. Passing (-1, -1)
	''' bypasses the position check, so the default prompt appears 500 ms after load.
	''' </summary>
	Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

		On Error Resume Next

		'---initialize the help system
		SetHintVariables()
		ClearDescription(-1, -1)

	End Sub

#End Region

#End Region

End Class
