' Presents a modal options dialog for the Code View Assistant, filling its controls from the
' settings store under the "CVA" key when constructed and writing them back only when OK is
' pressed. A caller constructs the form, calls GetOption to show it and learn whether OK was
' chosen, then reads SettingsChanged to see whether any value differs from what was loaded or the
' colors were edited in the FColors dialog. Focus events put hint text into lblHint at once, while
' mouse moves route it through a half-second timer so the label changes only after the pointer
' settles. Every close path saves the selected tab and the window position.
Imports EnvDTE
Imports EnvDTE80
Imports SyvoRix.CodeSMART10.Globals
Imports System.Timers
Public Class FCVAOptions
    Private m_odteMain As EnvDTE80.DTE2
    Private m_oAddIn As EnvDTE.AddIn
    Private m_oAppSettings_HKCU As DraraRen.CAppSettings
    Private m_dteMain As DTE2
    Private m_oFormRestore As FormRestore
    Private m_oSupport As DraraRen.CSuppGlobal
    Private m_bOK As Boolean
    ''' <summary>
    ''' Becomes True only in btnOK_Click, so it stays False after Cancel or any other close.
    ''' </summary>
    Private m_bSettingsChanged As Boolean = False
    ''' <summary>
    ''' These m_b and m_i fields keep the values as loaded so btnOK_Click can tell whether the user
    ''' changed anything.
    ''' </summary>
    Private m_bEnable As Boolean
    Private m_bEOL As Boolean
    Private m_bShowBar As Boolean
    Private m_iRight As Integer
    Private m_bBranchLines As Boolean
    ''' <summary>
    ''' Defaults used when the store has no EOLColor or HotSpotColor entry; InitOptions converts
    ''' them with CInt before passing them as fallbacks.
    ''' </summary>
    Private EOLDEFCOLOR As UInt32 = 14145495
    Private HSPOTDEFCOLOR As UInt32 = 12500735
    Private m_iEOLColor As Integer = EOLDEFCOLOR
    Private m_iHSpotColor As Integer = HSPOTDEFCOLOR
    ''' <summary>
    ''' Set whenever the colors dialog returns OK, even if the user picked the same colors again,
    ''' because the colors are not compared with their loaded values.
    ''' </summary>
    Private m_bColorChanged As Boolean = False
    ''' <summary>
    ''' Section name shared by every setting this form reads or writes.
    ''' </summary>
    Const S_REG_KEY = "CVA"

    Public ReadOnly Property SettingsChanged() As Boolean
        Get
            Return m_bSettingsChanged
        End Get
    End Property

    ''' <summary>
    ''' InitializeComponent must run first because InitOptions writes to the controls, and the
    ''' settings object must be assigned before InitOptions reads from it.
    ''' </summary>
    Public Sub New(ByVal DteMainObj As DTE2, ByVal AddInObj As EnvDTE.AddIn, ByVal AppSettingsObj As DraraRen.CAppSettings, ByVal dteMain As DTE2)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        m_odteMain = DteMainObj
        m_oAddIn = AddInObj
        m_oAppSettings_HKCU = AppSettingsObj
        m_dteMain = dteMain

        InitOptions()

        ' The help support object is used only by btnHelp_Click.
        m_oSupport = New DraraRen.CSuppGlobal
        m_oSupport.InitHtmlHelp()
    End Sub

    ''' <summary>
    ''' Each checkbox defaults to checked (1) when nothing is stored, and the stored integer is
    ''' converted implicitly to Boolean.
    ''' </summary>
    Private Sub InitOptions()
        With m_oAppSettings_HKCU
            chkEnable.Checked = .GetSetting(S_REG_KEY, "Enabled", 1)
            m_bEnable = chkEnable.Checked

            chkEOL.Checked = .GetSetting(S_REG_KEY, "ShowEolDetails", 1)
            m_bEOL = chkEOL.Checked

            chkShowBar.Checked = .GetSetting(S_REG_KEY, "ShowRHS", 1)
            m_bShowBar = chkShowBar.Checked

            ' The column defaults to 80; m_iRight takes the text through implicit conversion.
            txtRight.Text = .GetSetting(S_REG_KEY, "RHSCharPos", 80)
            m_iRight = txtRight.Text
            ' The column box is enabled only while the bar is shown, matching chkShowBar_Click.
            txtRight.Enabled = chkShowBar.Checked

            chkBranchLines.Checked = .GetSetting(S_REG_KEY, "ShowBranchLines", 1)
            m_bBranchLines = chkBranchLines.Checked

            m_iEOLColor = CInt(.GetSetting(S_REG_KEY, "EOLColor", CInt(EOLDEFCOLOR)))
            m_iHSpotColor = CInt(.GetSetting(S_REG_KEY, "HotSpotColor", CInt(HSPOTDEFCOLOR)))

            Dim nTab As Integer
            ' Any stored value other than 0 selects the second tab, for example 2 or -1 both give
            ' index 1, and the default of 1 does the same.
            nTab = .GetSetting(S_REG_KEY, "LastTab", 1)
            If nTab = 0 Then
                TabControl1.SelectedIndex = 0
            Else
                TabControl1.SelectedIndex = 1
            End If
        End With
    End Sub

    ''' <summary>
    ''' ShowDialog blocks until the form closes; m_bOK is still False unless OK was clicked, so
    ''' closing from the title bar returns False.
    ''' </summary>
    Public Function GetOption() As Boolean
        Me.ShowDialog()
        Return m_bOK
    End Function

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            m_oSupport.htmlhelp.ShowTopic("htm\CodeViewAssistant_Overview.htm")
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while looking for help.", ex)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_bOK = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Settings are saved first, then compared, and booleans are stored as 1 or 0.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        m_bOK = True

        With m_oAppSettings_HKCU
            .SaveSetting(S_REG_KEY, "Enabled", IIf(chkEnable.Checked = True, 1, 0))
            .SaveSetting(S_REG_KEY, "ShowEolDetails", IIf(chkEOL.Checked = True, 1, 0))
            .SaveSetting(S_REG_KEY, "ShowRHS", IIf(chkShowBar.Checked = True, 1, 0))
            .SaveSetting(S_REG_KEY, "RHSCharPos", CInt(txtRight.Text))
            .SaveSetting(S_REG_KEY, "ShowBranchLines", IIf(chkBranchLines.Checked = True, 1, 0))
            .SaveSetting(S_REG_KEY, "EOLColor", m_iEOLColor)
            .SaveSetting(S_REG_KEY, "HotSpotColor", m_iHSpotColor)
        End With

        ' Or rather than OrElse means every comparison is evaluated; for example, a loaded column
        ' of 80 and an entered 120 differ, so SettingsChanged becomes True.
        If Not (m_bEnable = chkEnable.Checked) Or _
           Not (m_bEOL = chkEOL.Checked) Or _
           Not (m_bShowBar = chkShowBar.Checked) Or _
           Not (m_iRight = CInt(txtRight.Text)) Or _
           Not (m_bBranchLines = chkBranchLines.Checked) _
           Or m_bColorChanged Then
            m_bSettingsChanged = True
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on every close path, so LastTab and the window position are saved even after Cancel.
    ''' The timer is stopped and disposed here so Elapsed cannot fire after the form has closed.
    ''' m_oFormRestore is created in Me_Load.
    ''' </summary>
    Private Sub FCVAOptions_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        m_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "LastTab", TabControl1.SelectedIndex)
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
        m_oFormRestore.SavePosition(Me)
        m_oFormRestore = Nothing
    End Sub

#Region " Mouse movements and hints"
    ' hints..
    Private Sub chkEOL_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEOL.Enter
        ' Focus shows the hint immediately and skips the timer delay.
        lblHint.Text = sHintchkEOL
    End Sub

    ''' <summary>
    ''' Keeps the column box enabled only while the bar option is checked.
    ''' </summary>
    Private Sub chkShowBar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowBar.Click
        If chkShowBar.Checked = True Then
            txtRight.Enabled = True
        Else
            txtRight.Enabled = False
        End If
    End Sub

    Private Sub chkShowBar_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowBar.Enter
        lblHint.Text = sHintchkShowBar
    End Sub

    Private Sub btnColors_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColors.Enter
        lblHint.Text = sHintbtnColors
    End Sub

    Private Sub txtRight_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRight.Enter
        lblHint.Text = sHinttxtRight
        ' Selecting all lets typing replace the old column value.
        txtRight.SelectAll()
    End Sub

    Private Sub chkBranchLines_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBranchLines.Enter
        lblHint.Text = sHintchkBranchLines
    End Sub

    ''' <summary>
    ''' Limits the column to 20 through 400, falling back to 80. For example, "10" becomes 80, "abc"
    ''' becomes 80 through the Catch, and "120" is kept; Finally writes the normalized text back in
    ''' every case.
    ''' </summary>
    Private Sub txtRight_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRight.Leave
        Dim iCol As Integer
        Try
            iCol = CInt(txtRight.Text)
            If iCol < 20 Or iCol > 400 Then iCol = 80
        Catch
            iCol = 80
        Finally
            txtRight.Text = iCol.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Declared WithEvents so oTmrDelayedHint_Elapsed can handle it; SetDelayedHint creates it on
    ''' first use.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As Timers.Timer
#Region "Hint text"
    ''' <summary>
    ''' Holds the hint waiting for the timer; an empty string means the default prompt is shown.
    ''' </summary>
    Private sDelayedHint As String

#Region "Variables that will hold the text for the hints"
    'Hints
    'Strings for hints
    Private sHintchkEOL As String
    Private sHintchkShowBar As String
    Private sHinttxtRight As String
    Private sHintchkBranchLines As String
    Private sHintchkEnable As String
    Private sHintbtnColors As String
    Private sHintbtnOK As String
    Private sHintbtnCancel As String
    Private sHintbtnHelp As String
#End Region

#Region "Set variables for hints"
    ''' <summary>
    ''' Called from Me_Load, so the hint strings are Nothing until the form loads.
    ''' </summary>
    Private Sub SetHintVariables()
        ' Set strings
        sHintchkEOL = "Check this option in order to have end-of-line descriptive information displayed."
        sHintchkShowBar = "Check this to display a vertical line in the code editor window, which can be used to visualize a virtual maximum line length."
        sHinttxtRight = "Enter here the code editor column at which the right hand indicator should be shown."
        sHintchkBranchLines = "Check this to display branch lines for members."
        sHintchkEnable = "Check to enable Code View Assistant."
        sHintbtnColors = "Click to change the current colors."
        sHintbtnOK = "Click to apply changes (this dialog will close)."
        sHintbtnCancel = "Click to cancel changes and close this dialog."
        sHintbtnHelp = "Click to view this subsystem's online documentation."
    End Sub
#End Region


    'Hint mousemove events
#Region "MouseMove events"

    Private Sub chkEOL_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEOL.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEOL)
    End Sub

    Private Sub chkShowBar_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkShowBar.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkShowBar)
    End Sub

    Private Sub txtRight_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtRight.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtRight)
    End Sub

    Private Sub chkBranchLines_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkBranchLines.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkBranchLines)
    End Sub

    Private Sub chkEnable_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnable.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnable)
    End Sub

    Private Sub btnCancel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnCancel)
    End Sub

    Private Sub btnHelp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnHelp.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnHelp)
    End Sub

    Private Sub btnOK_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnOK)
    End Sub

    Private Sub btnColors_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnColors.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnColors)
    End Sub

#End Region

    ''' <summary>
    ''' Passes no hint text, which queues the default prompt.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' A repeated position is ignored through ShowDescription, and the timer restarts only when the
    ''' hint differs from the pending one. Stop followed by Start resets the 500 ms countdown.
    ''' SynchronizingObject set to the form raises Elapsed on the UI thread so lblHint can be set.
    ''' For example, moving within chkEOL keeps the same hint and does not reset the timer, while
    ''' moving onto the form background queues "" and the prompt appears 500 ms later.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        If ShowDescription(X, Y) Then
            If sHint <> sDelayedHint Then
                sDelayedHint = sHint
                If oTmrDelayedHint Is Nothing Then
                    oTmrDelayedHint = New Timers.Timer
                    oTmrDelayedHint.Interval = 500
                    oTmrDelayedHint.SynchronizingObject = Me
                End If
                oTmrDelayedHint.Stop()
                oTmrDelayedHint.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The timer stops itself so each restart shows one hint, and On Error Resume Next keeps errors
    ''' here from surfacing.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
        Else
            lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If
    End Sub

    ''' <summary>
    ''' Static locals remember the last coordinates between calls. (-1, -1) always returns True
    ''' without updating them. Coordinates are relative to each control, so after (10, 5) on chkEOL,
    ''' a move to (10, 5) on btnOK returns False and the hint is not changed.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static iLastX As Integer
        Static iLastY As Integer
        If X = -1 And Y = -1 Then
            ShowDescription = True
        Else
            If iLastX = X And iLastY = Y Then
                ShowDescription = False
            Else
                iLastX = X
                iLastY = Y
                ShowDescription = True
            End If
        End If
    End Function

#End Region
#End Region

    ''' <summary>
    ''' Pointing at the form background queues the default prompt.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Hint strings must be set before any hint event uses them. FormRestore is created here and
    ''' restores the saved position, and On Error Resume Next lets the form load even if either step
    ''' fails.
    ''' </summary>
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ClearDescription(-1, -1)

        m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_odteMain)
        m_oFormRestore.GetPosition(Me)
    End Sub

#Region " Colors... "
    ''' <summary>
    ''' FColors starts from the current colors, which are copied back only when it reports OK.
    ''' Shutdown runs either way, and the colors reach the store only when this dialog's OK is
    ''' pressed.
    ''' </summary>
    Private Sub btnColors_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColors.Click
        Dim dlg As FColors

        dlg = New FColors
        dlg.Init(m_iEOLColor, m_iHSpotColor, m_oAppSettings_HKCU, m_dteMain)

        dlg.ShowDialog()

        If dlg.bOK Then
            m_iEOLColor = dlg.EolColor
            m_iHSpotColor = dlg.HSpotColor
            m_bColorChanged = True
        End If

        dlg.Shutdown()
        dlg = Nothing
    End Sub
#End Region

End Class
