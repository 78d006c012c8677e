' Options pane that loads and saves error-reporting settings through the "General" section of
' GlobalTypes.g_oAppSettings_HKCU: error pop-ups, logging, debug trace and maximum log size.
' InitOptions fills the controls from stored values. SaveOptions checks the size and writes every
' value back. Focus handlers raise ShowHint at once. Mouse moves go through SetDelayedHint, which
' restarts a 500 ms timer, so a hint appears only once the pointer settles. Load fills the hint
' strings before any hint can hold text.
Option Strict Off
Option Explicit On

Imports System
Imports SolvaRen

Friend Class ctlPane_General_ErrorReporting
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Created on first use in SetDelayedHint and released in Me_Disposed.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    Public Event ShowHint(ByVal HintMsg As String)

    Private Const S_REG_KEY As String = "General"
    ''' <summary>
    ''' Hint waiting for the timer: Nothing until the first SetDelayedHint call, and an empty string
    ''' stands for the default prompt.
    ''' </summary>
    Private sDelayedHint As String
    Private sHintText1 As String
    Private sHintchkReportErrors As String
    Private sHintchkLogging As String

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub InitOptions()
        With GlobalTypes.g_oAppSettings_HKCU
            ' Any nonzero stored value counts as checked. When nothing is stored, error reporting
            ' and logging default to on and debug trace to off.
            chkReportErrors.Checked = CInt(.GetSetting(S_REG_KEY, "ReportErrors", 1)) <> 0
            chkLogging.Checked = CInt(.GetSetting(S_REG_KEY, "Logging", 1)) <> 0
            chkDebugTrace.Checked = CInt(.GetSetting(S_REG_KEY, "DebugLog", 0)) <> 0
            Text1.Text = .GetSetting(S_REG_KEY, "LogFileSize", "512")

            Dim sMyCsDocsFolder As String = ""
            With New CSuppGlobal
                sMyCsDocsFolder = .MyCsDocsFolder
            End With
            lblLogFileLocation.Text = sMyCsDocsFolder & "ErrorLog.txt"
        End With
        ' Called directly because setting Checked in code does not raise Click, and the size box
        ' must follow the loaded Logging value.
        chkLogging_Click(chkLogging, System.EventArgs.Empty)
    End Sub

    Public Sub SaveOptions()
        Dim sLogSize As String = ""

        sLogSize = Text1.Text
        ' The size is kept only if it is numeric and strictly between 0 and 100000; "0", "100000"
        ' and "abc" are all saved as "512".
        If IsNumeric(sLogSize) Then
            If Not (Val(sLogSize) > 0 And Val(sLogSize) < 100000) Then
                sLogSize = "512"
            End If
        Else
            sLogSize = "512"
        End If

        With GlobalTypes.g_oAppSettings_HKCU
            ' Stored as 1/0 so that InitOptions' nonzero test reads them back correctly.
            .SaveSetting(S_REG_KEY, "ReportErrors", IIf(chkReportErrors.Checked = True, 1, 0))
            .SaveSetting(S_REG_KEY, "Logging", IIf(chkLogging.Checked = True, 1, 0))
            .SaveSetting(S_REG_KEY, "DebugLog", IIf(chkDebugTrace.Checked = True, 1, 0))
            .SaveSetting(S_REG_KEY, "LogFileSize", sLogSize)
        End With
    End Sub

    Private Sub UserControl_Initialize()
    End Sub

    ''' <summary>
    ''' Selecting the whole text lets typing replace the old size.
    ''' </summary>
    Private Sub Text1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text1.Enter
        RaiseEvent ShowHint(sHintText1)

        With Text1
            .SelectionStart = 0
            .SelectionLength = Text1.Text.Length
        End With
    End Sub

    Private Sub Text1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text1.Leave
        Dim L As Long = 0

        ' If the text cannot be converted, L stays 0, fails the range test and the box resets to
        ' 512; an empty box behaves the same way.
        Try
            L = CInt(Text1.Text)
        Catch ex As Exception
        End Try

        If Not (L > 0 And L < 100000) Then
            Text1.Text = "512"
        End If
    End Sub

    Private Sub chkLogging_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLogging.Click
        ' The size box and log location are editable only while logging is checked.
        Text1.Enabled = (chkLogging.Checked = True)
        Label3.Enabled = (chkLogging.Checked = True)
        lblLogFileLocation.Enabled = (chkLogging.Checked = True)
    End Sub
    Private Sub ctlPane_Other_EH_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        With Text1
            ' Keeps the size box beside Label1 whenever the pane is resized.
            .Left = Label1.Left + Label1.Width + 120
        End With
    End Sub

    Private Sub Text1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text1.Validated
        Dim L As Long = 0

        Try
            L = CInt(Text1.Text)
        Catch ex As Exception
        End Try

        ' Applies the same range rule as Leave, after validation has passed.
        If Not (L > 0 And L < 100000) Then
            Text1.Text = "512"
        End If
    End Sub

    Private Sub chkReportErrors_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkReportErrors.Enter
        RaiseEvent ShowHint(sHintchkReportErrors)
    End Sub

    Private Sub chkLogging_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLogging.Enter
        RaiseEvent ShowHint(sHintchkLogging)
    End Sub
    ''' <summary>
    ''' Called from Me_Load; until then the hint fields are Nothing.
    ''' </summary>
    Private Sub SetHintVariables()
        sHintText1 = "Enter here the maximum size (in Kb) of the 'ErrorLog.txt' file."
        sHintchkReportErrors = "Check this option if you want CodeSMART to immediately pop up an error dialog box containing " & _
                                "detailed information about the error that occurred."
        sHintchkLogging = "With this option checked, CodeSMART will write information about errors and other events to the " & _
                        "'ErrorLog.txt' file (this one is created in the 'My CodeSMART Files' folder)."
    End Sub


    Private Sub Text1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Text1.MouseMove
        SetDelayedHint(e.X, e.Y, sHintText1)
    End Sub

    Private Sub chkReportErrors_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkReportErrors.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkReportErrors)
    End Sub

    Private Sub chkLogging_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkLogging.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkLogging)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)           'Clears the current description
        ' The hint defaults to "", so after the delay the general prompt replaces any control
        ' hint.
        SetDelayedHint(X, Y)                                                 'Remove any previously displayed hint
    End Sub
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")        'Shows a hint about the current setting after a specific period


        'This is to avoid flickering when the mouse passes over an ever changing series of controls - this way 
        'the hint is show only for a control the mouse hasn't left
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Exit Sub
        'If we are already showing the same hint, exit the sub
        If sDelayedHint IsNot Nothing AndAlso sHint = sDelayedHint Then Exit Sub

        ' The next two checks skip a restart when nothing new would be shown, so the pending hint
        ' never flickers.
        sDelayedHint = sHint  'Set the value of the hint to be shown

        If oTmrDelayedHint Is Nothing Then      'Initialize the timer if needed
            oTmrDelayedHint = New System.Timers.Timer
            oTmrDelayedHint.Interval = 500
            ' Raises Elapsed on this control's thread, so ShowHint listeners can touch controls.
            oTmrDelayedHint.SynchronizingObject = Me
        End If
        ' Stop then Start resets the countdown, so Elapsed fires only 500 ms after the last change
        ' of hint.
        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Start()
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        oTmrDelayedHint.Stop()
        ' An empty hint means the pointer is over the pane itself, so the general prompt is shown.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ''' <summary>
    ''' The static coordinates persist between calls. (-1,-1) always returns True without storing
    ''' anything, and a repeat of the last stored point returns False; for example, (10,5) followed
    ''' by (10,5) gives True, then False.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean   'This is to avoid flickering when the mouse 
        Static iLast_X As Integer         'Holds the last X coordinate
        Static iLast_Y As Integer

        If X = -1 And Y = -1 Then                                                               'passes over an ever changing series of controls 
            ShowDescription = True                                                      'This will check if we're already in the same control
        ElseIf iLast_X = X And iLast_Y = Y Then                                         'as before and skips over if we are
            ShowDescription = False
        Else
            iLast_X = X
            iLast_Y = Y
            ShowDescription = True
        End If
    End Function


    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Stopping and disposing keeps a pending Elapsed from raising ShowHint on a disposed
        ' control.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ' Starts with sDelayedHint Nothing and (-1,-1), so both checks in SetDelayedHint pass. The
        ' empty hint is stored and the timer shows the general prompt after 500 ms.
        ClearDescription(-1, -1)
    End Sub

End Class
