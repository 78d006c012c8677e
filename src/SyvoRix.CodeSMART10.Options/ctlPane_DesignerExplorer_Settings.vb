' Loads, shows and stores four Designer Explorer display switches, kept as 1/0 values under the
' DesignerExplorer key of the per-user settings, and shows a hint for each switch. InitOptions
' must run first, because it sets the check boxes and snapshots their values. SaveOptions writes
' all four values back and compares them with that snapshot to decide SettingsChanged. Mouse
' movement and focus on each check box feed a delayed-hint timer and the ShowHint event, and the
' default prompt is raised when the pointer is over the pane itself.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Environment
Imports SyvoRix.CodeSMART10.Globals
Imports EnvDTE
Imports EnvDTE80

Friend Partial Class ctlPane_DesignerExplorer_Settings

    Private Const S_REG_KEY = "DesignerExplorer"
    ''' <summary>
    ''' Only SaveOptions assigns this field, and only to True, so once a save finds a difference the
    ''' field stays True for later reads.
    ''' </summary>
    Private m_bChanges As Boolean = False
    Public Event ShowHint(ByVal HintMsg As String)
    ''' <summary>
    ''' These hold the values read by InitOptions. They are not refreshed after a save, so a second
    ''' save still compares against the loaded values.
    ''' </summary>
    Private m_bEmph As Boolean
    Private m_bShow As Boolean
    Private m_bShowType As Boolean
    Private m_bSWF As Boolean
#Region "Options"
    Public ReadOnly Property SettingsChanged() As Boolean
        Get
            Return m_bChanges
        End Get
    End Property
    Public Sub InitOptions()
        ' A missing setting defaults to 1, so each switch starts checked, and any nonzero stored
        ' value also counts as checked.
        chkEmphasizeControls.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "BoldControls", 1)) <> 0
        m_bEmph = chkEmphasizeControls.Checked

        chkShowTree.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowTextName", 1)) <> 0
        m_bShow = chkShowTree.Checked

        chkShowType.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowType", 1)) <> 0
        m_bShowType = chkShowType.Checked

        chkDoNot.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShortFormForSystemWindowForms", 1)) <> 0
        m_bSWF = chkDoNot.Checked
        ' chkDoNot is enabled only while chkShowType is checked, and chkShowType_Click keeps this
        ' rule afterwards.
        chkDoNot.Enabled = chkShowType.Checked
    End Sub
    Public Sub SaveOptions()
        ' All four values are written on every call, whether or not they changed. IIf maps Checked
        ' to 1 or 0, which is the form InitOptions reads back.
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "BoldControls", IIf(chkEmphasizeControls.Checked, 1, 0))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "ShowTextName", IIf(chkShowTree.Checked, 1, 0))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "ShowType", IIf(chkShowType.Checked, 1, 0))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "ShortFormForSystemWindowForms", IIf(chkDoNot.Checked, 1, 0))
        ' Example: if ShowType was loaded as 1 and chkShowType is cleared before saving, the
        ' values differ and m_bChanges becomes True. Saving unchanged boxes leaves m_bChanges as
        ' it was.
        If m_bEmph <> chkEmphasizeControls.Checked OrElse m_bShow <> chkShowTree.Checked OrElse m_bShowType <> chkShowType.Checked OrElse m_bSWF <> chkDoNot.Checked Then
            m_bChanges = True
        End If
    End Sub
#End Region
#Region "Click"
    Private Sub chkEmphasizeControls_Enter(sender As Object, e As EventArgs) Handles chkEmphasizeControls.Enter
        RaiseEvent ShowHint(sHintchkEmphasizeControls)
    End Sub
    Private Sub chkShowTree_Enter(sender As Object, e As EventArgs) Handles chkShowTree.Enter
        RaiseEvent ShowHint(sHintchkShowTree)
    End Sub
    Private Sub chkShowType_Click(sender As Object, e As EventArgs) Handles chkShowType.Click
        ' This uses the current Checked value, so chkDoNot is enabled or disabled in step with
        ' chkShowType.
        chkDoNot.Enabled = chkShowType.Checked
    End Sub
    Private Sub chkShowType_Enter(sender As Object, e As EventArgs) Handles chkShowType.Enter
        RaiseEvent ShowHint(sHintchkShowType)
    End Sub
    Private Sub chkDoNot_Enter(sender As Object, e As EventArgs) Handles chkDoNot.Enter
        RaiseEvent ShowHint(sHintchkDoNot)
    End Sub
#End Region
#Region "Flyover"
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sDelayedHint As String

    Private sHintchkEmphasizeControls As String
    Private sHintchkShowTree As String
    Private sHintchkShowType As String
    Private sHintchkDoNot As String

#Region "Set the variables that will hold the description"
    ''' <summary>
    ''' Called from Me_Load, and the Enter and MouseMove handlers read these fields.
    ''' </summary>
    Private Sub SetHintVariables()
        sHintchkEmphasizeControls = "Check this if you want to emphasize nodes corresponding to controls that have the TabStop property set to True."
        sHintchkShowTree = "Check / uncheck this if you want to see control nodes like 'Control Text [Control Name] or in 'Control Name [Control Text]' format."
        sHintchkShowType = "Check this if you want to add the control's type to the corresponding tree node."
        sHintchkDoNot = "Check this if you want to hide 'System.Windows.Forms' from the type name."
    End Sub
#End Region

#Region "Mouse Move events on all Options Controls"
    Private Sub chkEmphasizeControls_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEmphasizeControls.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEmphasizeControls)
    End Sub
    Private Sub chkShowTree_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkShowTree.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkShowTree)
    End Sub
    Private Sub chkDoNot_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkDoNot.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkDoNot)
    End Sub
    Private Sub chkShowType_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkShowType.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkShowType)
    End Sub
#End Region

    Private Sub ClearDescription(ByVal X As Int32, ByVal Y As Int32)
        SetDelayedHint(X, Y)
    End Sub
    Private Sub SetDelayedHint(ByVal X As Int32, ByVal Y As Int32, Optional ByVal sHint As String = "")
        ' Whether the timer restarts depends only on the hint text changing. Moving from one check
        ' box to another restarts it, but moving inside one check box does not.
        If ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint) Then
            If Not String.Equals(sHint, sDelayedHint) Then
                sDelayedHint = sHint
                If oTmrDelayedHint Is Nothing Then
                    oTmrDelayedHint = New System.Timers.Timer
                    oTmrDelayedHint.Interval = 500
                    oTmrDelayedHint.SynchronizingObject = Me
                End If
                oTmrDelayedHint.Stop()
                oTmrDelayedHint.Start()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs on the UI thread because the timer's SynchronizingObject is the pane. Any error is
    ''' skipped.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub
    Private iX As Int32
    Private iY As Int32
    ''' <summary>
    ''' Returns False only for a repeat of the last stored point. The (-1, -1) call from Load
    ''' returns True and leaves iX and iY unchanged.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Int32 = -1, Optional ByVal Y As Int32 = -1) As Boolean
        If X = -1 And Y = -1 Then
            Return True
        ElseIf iX = X And iY = Y Then
            Return False
        Else
            iX = X
            iY = Y
            Return True
        End If
    End Function
    ''' <summary>
    ''' The pane background passes no hint, so leaving a check box queues the default prompt after
    ''' 500 ms.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub
#End Region
End Class
