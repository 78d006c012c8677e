' Provides the update options pane: it loads the update-check mode and proxy settings from
' per-user settings into the controls, and writes them back. InitOptions fills the controls and
' SaveOptions persists them under the same keys, names and 1/0 encodings. The password is stored
' through EncryptData and read back through DecryptData with the same two constants. Focus and
' mouse-move handlers raise ShowHint with a short help text; mouse moves go through a shared 500
' ms timer so the hint only changes once the pointer settles on a new setting.
Imports SyvoRix.CodeSMART10.WebUpdate

Partial Class ctlPane_General_Update

    ''' <summary>
    ''' Raised with the help text to display, either immediately on focus or after the delayed-hint
    ''' timer elapses.
    ''' </summary>
    Event ShowHint(ByVal HintMsg As String)

    ' Registry names
    Private Const S_REG_KEY_WEB_UPDATE As String = "WebUpdate"
    Private Const S_REG_KEY_PROXY As String = "VS2013\Proxy"

    ' Encryption variables
    Private Const S_KEY As String = "XXXXXXXX"
    Private Const S_IV As String = "YYYYYYYY"

    Private m_sPath As String = ""

    ''' <summary>
    ''' Reads each stored value with a default for a missing entry: automatic checking (1), detected
    ''' proxy settings (1), no authentication (0) and empty text for address, port, user name and
    ''' password.
    ''' </summary>
    Public Sub InitOptions()
        ' Get the current values

        ' Check for updates
        radAutomaticallyCheck.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY_WEB_UPDATE, "Enable", 1)) <> 0
        radManuallyCheck.Checked = Not radAutomaticallyCheck.Checked

        ' Proxy settings
        If CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY_PROXY, "ConfigurationType", 1)) <> 0 Then
            radDetectSettings.Checked = True
            radManualConfiguration.Checked = False
            pnlPanel2.Enabled = False
        Else
            radDetectSettings.Checked = False
            radManualConfiguration.Checked = True
            pnlPanel2.Enabled = True
        End If
        txtAddress.Text = CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY_PROXY, "Address", ""))
        txtPort.Text = CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY_PROXY, "Port", ""))
        chkProxyRequires.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY_PROXY, "Authentication", 0)) <> 0
        txtUserName.Text = CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY_PROXY, "UserName", ""))
        txtPassword.Text = CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY_PROXY, "Password", ""))

        ' An empty stored password is left empty and not passed to DecryptData, matching
        ' SaveOptions, which writes an empty password as is.
        If txtPassword.Text.Length > 0 Then
            txtPassword.Text = SyvoRix.CodeSMART10.Globals.Utils.DecryptData(txtPassword.Text, S_KEY, S_IV)
        End If

        ' This only disables the credentials panel; it is left in its designer state when
        ' authentication is on.
        If Not chkProxyRequires.Checked Then
            pnlPanel3.Enabled = False
        End If

    End Sub

    Public Sub SaveOptions()
        ' IIf yields 1 or 0, the same encoding InitOptions tests with "<> 0".
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY_WEB_UPDATE, "Enable", IIf(radAutomaticallyCheck.Checked, 1, 0))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY_PROXY, "ConfigurationType", IIf(radDetectSettings.Checked, 1, 0))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY_PROXY, "Address", txtAddress.Text)
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY_PROXY, "Port", txtPort.Text)
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY_PROXY, "Authentication", IIf(chkProxyRequires.Checked, 1, 0))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY_PROXY, "UserName", txtUserName.Text)
        ' encrypting the password keeps it from displaying in plain text to anyone with regedit access
        If txtPassword.Text.Length > 0 Then
            g_oAppSettings_HKCU.SaveSetting(S_REG_KEY_PROXY, "Password", SyvoRix.CodeSMART10.Globals.Utils.EncryptData(txtPassword.Text, S_KEY, S_IV))
        Else
            ' An empty password is saved unencrypted so InitOptions can recognise it by length and
            ' skip decryption.
            g_oAppSettings_HKCU.SaveSetting(S_REG_KEY_PROXY, "Password", txtPassword.Text)
        End If
    End Sub

    ''' <summary>
    ''' The two proxy radio buttons toggle whether the manual address and port panel can be edited.
    ''' </summary>
    Private Sub radManualConfiguration_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radManualConfiguration.Click
        If radManualConfiguration.Checked Then
            pnlPanel2.Enabled = True
        End If
    End Sub

    Private Sub radDetectSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radDetectSettings.Click
        If radDetectSettings.Checked Then
            pnlPanel2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The credentials panel follows the checkbox on every click, unlike InitOptions, which only
    ''' disables it.
    ''' </summary>
    Private Sub chkProxyRequires_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkProxyRequires.Click
        If chkProxyRequires.Checked Then
            pnlPanel3.Enabled = True
        Else
            pnlPanel3.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Runs the whole check synchronously on the UI thread: the button shows "Checking..." and
    ''' stays disabled until the server and process objects are done.
    ''' </summary>
    Private Sub btnCheckNow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCheckNow.Click
        Dim sBtnText As String
        sBtnText = btnCheckNow.Text
        btnCheckNow.Text = "Checking..."
        btnCheckNow.Enabled = False
        ' The flag is set for the duration of the manual check and cleared at the end, so code
        ' reading it sees True only while this handler runs.
        SyvoRix.CodeSMART10.Globals.Utils.bManualUpdateActivated = True

        Dim oServer As ConnectToServer
        oServer = New ConnectToServer(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM)
        ' get the most recent data before checking
        Try
            ' A failure here is only traced; the handler still goes on to analyse whatever
            ' GetUpdateInformation returns.
            oServer.GetInformation()
        Catch oEx As Exception
            Trace.Write("WebUpdate.ConnectToServer.GetInformation error: " & oEx.Message)
        End Try

        Dim oProcess As Process
        ' Only GetInformation and Analyze are wrapped in Try, so the flag reset and button restore
        ' below run only if the other calls return normally.
        oProcess = New Process(oServer.GetUpdateInformation, g_dteMain)

        Try
            oProcess.Analyze()
        Catch oEx As Exception
            Trace.Write("WebUpdate.Process.Analyze error: " & oEx.Message)
        End Try
        oProcess = Nothing

        ' Shut down after analysis, because the process object was built from this server's update
        ' information.
        oServer.Shutdown()
        oServer = Nothing

        SyvoRix.CodeSMART10.Globals.Utils.bManualUpdateActivated = False
        btnCheckNow.Text = sBtnText
        btnCheckNow.Enabled = True
    End Sub

    ''' <summary>
    ''' Focus handlers raise their hint at once, bypassing the mouse-move delay timer.
    ''' </summary>
    Private Sub btnCheckNow_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCheckNow.Enter
        RaiseEvent ShowHint(sHintbtnCheckNow)
    End Sub

    Private Sub radAutomaticallyCheck_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAutomaticallyCheck.Enter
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

#Region " Handle descriptions on mouse move"

    ' VARIABLES TO HOLD THE HINTS
    Dim sHintbtnCheckNow As String
    ''' <summary>
    ''' These stay Nothing until SetHintVariables runs from Me_Load.
    ''' </summary>
    Dim sHintradAutomaticallyCheck As String
    Dim sHintradManuallyCheck As String
    Dim sHintradDetectSettings As String
    Dim sHintradManualConfiguration As String
    Dim sHinttxtAddress As String
    Dim sHinttxtPort As String
    Dim sHintchkAuthentication As String
    Dim sHinttxtUserName As String
    Dim sHinttxtPassword As String

    ''' <summary>
    ''' Created lazily by SetDelayedHint; WithEvents lets oTmrDelayedHint_Elapsed handle its ticks.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Hint waiting to be shown when the timer elapses; an empty string means the default prompt.
    ''' </summary>
    Private sDelayedHint As String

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

    ''' <summary>
    ''' Each mouse-move handler queues its own control's hint; coordinates are relative to the
    ''' control that raised the event.
    ''' </summary>
    Private Sub chkProxyRequires_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkProxyRequires.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHintchkAuthentication)
    End Sub

    Private Sub radDetectSettings_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radDetectSettings.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHintradDetectSettings)
    End Sub

    Private Sub radManualConfiguration_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radManualConfiguration.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHintradManualConfiguration)
    End Sub

    Private Sub txtAddress_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtAddress.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHinttxtAddress)
    End Sub

    Private Sub txtPassword_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPassword.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHinttxtPassword)
    End Sub

    Private Sub txtPort_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPort.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHinttxtPort)
    End Sub

    Private Sub txtUserName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtUserName.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHinttxtUserName)
    End Sub

    Private Sub btnCheckNow_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCheckNow.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHintbtnCheckNow)
    End Sub

    Private Sub radAutomaticallyCheck_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radAutomaticallyCheck.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHintradAutomaticallyCheck)
    End Sub

    Private Sub radManuallyCheck_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radManuallyCheck.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHintradManuallyCheck)
    End Sub

    ''' <summary>
    ''' Queuing an empty hint makes the timer show the default prompt.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        ' clears the delayed description
        Me.SetDelayedHint(X, Y, "")
    End Sub

    ''' <summary>
    ''' Exits whenever the requested hint equals the pending one; otherwise it stores the new hint
    ''' and restarts the 500 ms countdown, so moving across several controls quickly only shows the
    ''' last one.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' if ShowDescription returns false (the pointer remained at the same location) and the hint
        ' is unchanged, exit
        If Me.ShowDescription(X, Y) = False AndAlso String.Equals(sHint, sDelayedHint) Then
            Exit Sub
        End If

        ' if no change in description, don't change
        If String.Equals(sHint, sDelayedHint) Then
            Exit Sub
        End If

        ' On load, sDelayedHint starts as Nothing and ClearDescription passes "", and
        ' String.Equals("", Nothing) is False, so the first call always gets here and starts the
        ' timer.
        sDelayedHint = sHint

        ' create the timer on first use
        If oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint = New System.Timers.Timer
            oTmrDelayedHint.Interval = 500
            ' Raises Elapsed on this control's thread, so handlers of ShowHint can touch UI
            ' controls.
            oTmrDelayedHint.SynchronizingObject = Me
        End If

        ' start the timer
        oTmrDelayedHint.Stop()
        ' Stop then Start restarts the 500 ms wait from zero instead of letting an earlier
        ' countdown fire.
        oTmrDelayedHint.Start()

    End Sub

    ''' <summary>
    ''' On Error Resume Next keeps any error in a ShowHint handler from escaping the timer callback.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        ' Stopping makes each Start a one-shot, since a System.Timers.Timer otherwise keeps firing
        ' every interval.
        Me.oTmrDelayedHint.Stop()

        If Me.sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(Me.sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ''' <summary>
    ''' Remembers the last coordinates in static variables shared by every caller; returns False
    ''' only when called again with the same X and Y.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static iX As Integer
        Static iY As Integer
        Dim bRet As Boolean

        ' The (-1, -1) call from Me_Load always returns True and does not overwrite the remembered
        ' position.
        If X = -1 And Y = -1 Then
            bRet = True

        ElseIf iX = X And iY = Y Then
            ' mouse remains at the same location
            ' wait for the mouse to leave and come back

            bRet = False

        Else
            ' mouse is at a new location
            iX = X
            iY = Y

            bRet = True
        End If
        ShowDescription = bRet

    End Function

#End Region

    ''' <summary>
    ''' Places each text box right after its label, and lines up the right edge of txtPort with that
    ''' of txtUserName, shifted by pnlPanel3.Left; for example a label at 8 with width 70 puts
    ''' txtUserName at 78, and with width 150, a 50-wide port box and a panel at 10, txtPort lands
    ''' at 78 + 150 - 50 + 10 = 188.
    ''' </summary>
    Private Sub ctlPane_General_Update_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles MyBase.Layout
        txtUserName.Left = lblUserName.Left + lblUserName.Width
        txtPassword.Left = txtUserName.Left

        txtAddress.Left = lblAddress.Left + lblAddress.Width
        txtPort.Left = txtUserName.Left + txtUserName.Width - txtPort.Width + pnlPanel3.Left
        lblPort.Left = txtPort.Left - lblPort.Width
    End Sub

    ''' <summary>
    ''' Moving over the pane's background queues the default prompt instead of a setting's hint.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Clear description if appropriate
        Me.ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' SetHintVariables must run before any focus or mouse event, or the hints raised would be
    ''' Nothing.
    ''' </summary>
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        Call Me.SetHintVariables()
        Call Me.ClearDescription(-1, -1)
    End Sub

    ''' <summary>
    ''' Stops and releases the timer so Elapsed cannot raise ShowHint after the control is gone.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

End Class
