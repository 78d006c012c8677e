Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
''' <summary>
''' Options page for end-of-line details, the right-margin indicator column, branch lines and
''' display colours, all kept under the per-user "CVA" key.
''' </summary>
Friend Class ctlPane_CVA_Features
    Inherits System.Windows.Forms.UserControl

    Private m_bEOL, m_bShowRHS, m_bRHSCharPos, m_bBranchLines As Boolean
    Private EOLDEFCOLOR As UInteger = &HD7D7D7
    Private HSPOTDEFCOLOR As UInteger = &HBEBEFF
    Private m_iEOLColor, m_iHSpotColor As UInteger
    Private m_bModeChanged As Boolean = False
    Public Event ShowHint(ByVal HintMsg As String)
    Private Const S_REG_KEY As String = "CVA"
    Public ReadOnly Property ModeChanged() As Boolean
        Get
            Return m_bModeChanged
        End Get
    End Property

    Public Sub InitOptions()
        ' to initialize the options for the CVA pane
        chkEOL.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowEolDetails", 1))
        m_bEOL = chkEOL.Checked

        chkShowBar.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowRHS", 1))
        m_bShowRHS = chkShowBar.Checked

        txtRight.Text = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "RHSCharPos", 80)
        ' This only disables the box, which starts enabled. After loading, chkShowBar_Click keeps
        ' the two in step.
        If Not chkShowBar.Checked Then
            txtRight.Enabled = False
        End If

        chkBranchLines.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowBranchLines", 1))
        m_bBranchLines = chkBranchLines.Checked

        m_iEOLColor = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "EOLColor", EOLDEFCOLOR)
        m_iHSpotColor = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "HotSpotColor", HSPOTDEFCOLOR)
    End Sub
    Public Sub SaveOptions()
        ' to save the options for the CVA pane to registry
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "ShowEolDetails", IIf(chkEOL.Checked, 1, 0))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "ShowHotspots", IIf(chkEOL.Checked, 1, 0))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "ShowRHS", IIf(chkShowBar.Checked, 1, 0))
        ' CInt throws on non-numeric text. txtRight_Leave normally replaces such text with a
        ' number from 20 to 400 first.
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "RHSCharPos", CInt(txtRight.Text))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "ShowBranchLines", IIf(chkBranchLines.Checked, 1, 0))
        ' m_bRHSCharPos counts as a change on its own, and colour edits play no part here. Once
        ' set, ModeChanged stays True for the life of the control.
        If chkEOL.Checked <> m_bEOL _
        Or chkShowBar.Checked <> m_bShowRHS _
        Or m_bRHSCharPos _
        Or chkBranchLines.Checked <> m_bBranchLines Then

            m_bModeChanged = True
        End If
        ' CInt needs each colour to be at most Int32.MaxValue. 24-bit values such as the defaults
        ' fit.
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "EOLColor", CInt(m_iEOLColor))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "HotSpotColor", CInt(m_iHSpotColor))
    End Sub
    Private Sub chkEOL_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEOL.Enter
        RaiseEvent ShowHint(sHintchkEOL)
    End Sub
    Private Sub chkShowBar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowBar.Click
        ' enable or disable txtRight according to chkShowBar
        If chkShowBar.Checked Then
            txtRight.Enabled = True
        Else
            txtRight.Enabled = False
        End If
    End Sub
    Private Sub chkShowBar_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowBar.Enter
        RaiseEvent ShowHint(sHintchkShowBar)
    End Sub
    Private Sub txtRight_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRight.Enter
        RaiseEvent ShowHint(sHinttxtRight)
        ' Selecting the whole value lets typing replace it rather than append to it.
        txtRight.SelectAll()
    End Sub
    Private Sub chkBranchLines_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBranchLines.Enter
        RaiseEvent ShowHint(sHintchkBranchLines)
    End Sub
    Private Sub txtRight_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRight.TextChanged
        m_bRHSCharPos = True '' store the RHS setting change

    End Sub

    Private Sub txtRight_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRight.Leave
        'make sure txtRight is a number, if not set to 80
        Dim iRightMargin As Integer
        Try
            iRightMargin = txtRight.Text
            ' Out-of-range or non-numeric input falls back to 80. For example, "15" and "abc"
            ' become 80, while "120" stays 120.
            If iRightMargin < 20 Or iRightMargin > 400 Then iRightMargin = 80
        Catch
            iRightMargin = 80
        Finally
            txtRight.Text = iRightMargin.ToString
        End Try
    End Sub
    'mouse events for setting delayed hints

    Private WithEvents oTmrDelayedHint As System.Timers.Timer  'delayed descriptions
    Private sDelayedHint As String 'delayed description
    Private sHintchkEOL, sHintchkShowBar, sHinttxtRight, sHintchkBranchLines As String  'option description


    Private Sub SetHintVariables()
        sHintchkEOL = "Check this option in order to have end-of-line descriptive information displayed."
        sHintchkShowBar = "Check this to display a vertical line in the code editor window, which can be used to visualize a virtual maximum line length."
        sHinttxtRight = "Enter here the code editor column at which the right hand indicator should be shown."
        sHintchkBranchLines = "Check this to display branch lines for members."
    End Sub
    Private Sub chkHighlight_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEOL.MouseMove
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

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' sets the delayed description variable if new description is different from old, and turns on the oTmrDelayedDescription object 
        ' continous movement(due to different currPos) does not cause the object to be off but only causes sDelayedDescription to continously change
        ' the oTmrDelayedDescription only times out after 500 mSeconds of STATIC mouse-movements
        ' thus the timer does not fire until mouse is static for 500 mS
        If (Not ShowDescription(X, Y)) AndAlso sHint = sDelayedHint Then Return
        ' The timer restarts only when the hint text differs from the pending one. The hint
        ' therefore appears 500 ms after the pointer reaches a different control or blank area.
        ' Movement over the same control does not postpone it.
        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
            sDelayedHint = sHint
            If (oTmrDelayedHint Is Nothing) Then
                oTmrDelayedHint = New System.Timers.Timer  'timer objects
                oTmrDelayedHint.Interval = 500 '.5 second
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub
    ''' <summary>
    ''' The SynchronizingObject is the pane, so this and the ShowHint handlers raised from here
    ''' run on the UI thread. Stopping first makes each start fire once.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed 'timer object used to delay descriptions
        On Error Resume Next
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub
    ''' <summary>
    ''' PrevX and PrevY keep their values between calls. A repeat event at the same point, e.g. (5,
    ''' 7) twice, returns False. (-1, -1) always returns True and leaves them unchanged.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        'to test whether mouse-movement is significant enough to show a new description for a static control
        Static PrevX, PrevY As Integer
        If X = -1 And Y = -1 Then Return True
        If PrevX = X And PrevY = Y Then Return False
        PrevX = X : PrevY = Y
        Return True
    End Function
    Private Sub ctlPane_CVA_Features_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        ' Positions follow the check boxes' current widths, e.g. 12 + 191 + 6 = 209 for btnColors
        ' and 12 + 214 = 226 for txtRight, overriding the designer's placement.
        btnColors.Left = chkEOL.Left + chkEOL.Width + 6
        txtRight.Left = chkShowBar.Left + chkShowBar.Width
    End Sub
    Private Sub Me_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub
    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        '''' define description of settings here
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub
    Private Sub btnColors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColors.Click
        Dim txtColors As New FColors

        txtColors.Init(m_iEOLColor, m_iHSpotColor, g_oAppSettings_HKCU, g_dteMain)
        txtColors.ShowDialog()
        ' The colours are taken only when the dialog reports OK. Cancelling keeps the previous
        ' values.
        If txtColors.bOK Then
            m_iEOLColor = txtColors.EolColor
            m_iHSpotColor = txtColors.HSpotColor
        End If
        txtColors.Shutdown()
        txtColors = Nothing
    End Sub
End Class
