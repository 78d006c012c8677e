' Loads four Designer Explorer display flags from the per-user settings store into check boxes. It
' writes them back as 1 or 0 and reports through SettingsChanged whether the saved values differ
' from those loaded. InitOptions must run before SaveOptions, because it records the loaded values
' that SaveOptions compares against. chkDoNot is enabled only while chkShowType is checked. Focus
' and mouse movement raise ShowHint with per-control explanations, and the mouse path is delayed
' by a 500 ms timer.
Imports System.Timers
Imports SyvoRix.CodeSMART2008_2K3.Globals

Friend Class ctlPane_DesignerExplorer_Settings
    Inherits System.Windows.Forms.UserControl
    'CodeSMART/W Code (start)

    Const S_REG_KEY As String = "DesignerExplorer"

    ''' <summary>
    ''' Only ever set to True, and InitOptions does not reset it, so once a save detects a change it
    ''' stays reported for the life of the pane.
    ''' </summary>
    Private m_bChanges As Boolean = False
    ''' <summary>
    ''' These hold the check states as loaded by InitOptions. If InitOptions never ran they are all
    ''' False, so any checked box counts as a change.
    ''' </summary>
    Private m_bEmph As Boolean
    Private m_bShow As Boolean
    Private m_bShowType As Boolean
    Private m_bSWF As Boolean

    Public ReadOnly Property SettingsChanged() As Boolean
        Get
            Return m_bChanges
        End Get
    End Property

    Public Sub InitOptions()
        ' Each setting defaults to 1, so a missing value shows the box checked, and any non-zero
        ' stored value also counts as checked.
        Me.chkEmphasizeControls.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "BoldControls", 1)) <> 0
        m_bEmph = Me.chkEmphasizeControls.Checked
        Me.chkShowTree.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowTextName", 1)) <> 0
        m_bShow = Me.chkShowTree.Checked
        Me.chkShowType.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowType", 1)) <> 0
        m_bShowType = Me.chkShowType.Checked
        Me.chkDoNot.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShortFormForSystemWindowForms", 1)) <> 0
        m_bSWF = Me.chkDoNot.Checked
        ' Example: if ShowType is stored as 0, chkShowType is unchecked, so chkDoNot shows its
        ' loaded value but is disabled.
        Me.chkDoNot.Enabled = Me.chkShowType.Checked
    End Sub

    ''' <summary>
    ''' Values are written before the comparison, so the store is updated even when nothing changed.
    ''' </summary>
    Public Sub SaveOptions()
        With g_oAppSettings_HKCU
            ' IIf maps each check state to 1 or 0, the encoding InitOptions reads back.
            .SaveSetting(S_REG_KEY, "BoldControls", IIf(Me.chkEmphasizeControls.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ShowTextName", IIf(Me.chkShowTree.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ShowType", IIf(Me.chkShowType.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ShortFormForSystemWindowForms", IIf(Me.chkDoNot.Checked, 1, 0))
        End With
        ' Example: BoldControls loaded as 1 and the box now unchecked gives m_bEmph True <> False,
        ' which sets m_bChanges.
        If m_bEmph <> Me.chkEmphasizeControls.Checked OrElse m_bShow <> Me.chkShowTree.Checked OrElse m_bShowType <> Me.chkShowType.Checked _
        OrElse m_bSWF <> Me.chkDoNot.Checked Then
            m_bChanges = True
        End If
    End Sub

    Private Sub chkEmphasizeControls_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEmphasizeControls.Enter
        RaiseEvent ShowHint(sHintchkEmphasizeControls)
    End Sub

    Private Sub chkShowTree_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowTree.Enter
        RaiseEvent ShowHint(sHintchkShowTree)
    End Sub

    Private Sub chkShowType_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowType.Click
        ' Keeps chkDoNot's enabled state tied to chkShowType after each click, matching what
        ' InitOptions sets at load.
        Me.chkDoNot.Enabled = Me.chkShowType.Checked
    End Sub

    Private Sub chkShowType_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowType.Enter
        RaiseEvent ShowHint(sHintchkShowType)
    End Sub

    Private Sub chkDoNot_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDoNot.Enter
        RaiseEvent ShowHint(sHintchkDoNot)
    End Sub

    Private sDelayedHint As String
    Private sHintchkEmphasizeControls As String
    Private sHintchkShowTree As String
    Private sHintchkShowType As String
    Private sHintchkDoNot As String

    Private Sub SetHintVariables()
        sHintchkEmphasizeControls = "Check this if you want to emphasize nodes corresponding to controls that have the TabStop property set to True."
        sHintchkShowTree = "Check / uncheck this if you want to see control nodes like 'Control Text [Control Name] or in 'Control Name [Control Text]' format."
        sHintchkShowType = "Check this if you want to add the control's type to the corresponding tree node."
        sHintchkDoNot = "Check this if you want to hide 'System.Windows.Forms' from the type name."
    End Sub

    Private Sub chkEmphasizeControls_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEmphasizeControls.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEmphasizeControls)
    End Sub

    Private Sub chkShowTree_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkShowTree.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkShowTree)
    End Sub

    Private Sub chkDoNot_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkDoNot.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkDoNot)
    End Sub

    Private Sub chkShowType_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkShowType.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkShowType)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Repeated MouseMove events at the same point with the same hint are dropped.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub
        ' Nothing compares equal to "" in VB, so the Is Nothing test is what lets the first empty
        ' hint from Me_Load store "" and start the timer.
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Restarting on every hint change means only the hint chosen last, and left unchanged
            ' for 500 ms, is raised.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' The timer's SynchronizingObject is the pane, so System.Timers.Timer raises Elapsed on the UI
    ''' thread, and ShowHint handlers run there.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        ' Errors here are skipped, including any raised by ShowHint handlers.
        On Error Resume Next
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static iLastX As Integer
        Static iLastY As Integer
        ' Static locals keep the last position per instance, starting at 0, and (-1, -1) always
        ' returns True without changing it.
        If X = -1 And Y = -1 Then
            ShowDescription = True
        Else
            ' Example: a MouseMove at (5, 8) followed by another at (5, 8) returns False the
            ' second time, and SetDelayedHint then exits if the hint is unchanged.
            If iLastX = X And iLastY = Y Then
                Return False
            Else
                iLastX = X : iLastY = Y
                Return True
            End If
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If Not oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub
    Public Event ShowHint(ByVal HintMsg As String)

    'CodeSMART/W Code (end)
End Class
