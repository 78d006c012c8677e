' Options pane that loads the error-reporting flags and the log size limit from
' g_oAppSettings_HKCU under the "General" key, and writes them back with the size forced into
' range. Focus events raise ShowHint at once. Mouse moves go through SetDelayedHint, which
' restarts a 500 ms timer whose Elapsed handler raises the pending hint, or a generic text when it
' is empty. Me_Load must run SetHintVariables before any hint has text. ShowDescription keeps the
' last mouse position in Static variables shared by every caller.
Imports System.Timers
Imports DraraRen
Imports SyvoRix.CodeSMART10.Utility

Friend Class ctlPane_General_ErrorReporting
    Inherits System.Windows.Forms.UserControl

    Const S_REG_KEY As String = "General"

    Public Event ShowHint(ByVal HintMsg As String)
    ''' <summary>
    ''' Created lazily in SetDelayedHint and released in Me_Disposed.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As Timer
    ' Delayed hint variables
    Dim sDelayedHint As String
    Dim sHintText1 As String
    Dim sHintchkReportErrors As String
    Dim sHintchkLogging As String

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub InitOptions()
        With g_oAppSettings_HKCU
            ' The stored value converts to Boolean, so any nonzero value checks the box, and a
            ' missing value defaults to checked.
            chkReportErrors.Checked = CInt(.GetSetting(S_REG_KEY, "ReportErrors", 1))
            chkLogging.Checked = CInt(.GetSetting(S_REG_KEY, "Logging", 1))   ' Error logging, formerly known as error reporting
            chkDebugTrace.Checked = CInt(.GetSetting(S_REG_KEY, "DebugLog", 0)) '*** disable in production
            Text1.Text = .GetSetting(S_REG_KEY, "LogFileSize", "512")   ' 512Kb

            Dim sLogFileLocation As String = ""
            sLogFileLocation = New CSuppGlobalClass().MyCsDocsFolder
            lblLogFileLocation.Text = sLogFileLocation & "ErrorLog.txt"
            ' Setting Checked in code does not raise Click, so the handler is called directly to
            ' match the enabled state of the dependent controls.
            chkLogging_Click(chkLogging, System.EventArgs.Empty)
        End With
    End Sub

    Public Sub SaveOptions()
        ' Validate the size of the log file
        Dim sLogSize As String = ""
        sLogSize = Text1.Text
        ' Only values above 0 and below 100000 are kept, e.g. "0", "100000" or "abc" are all saved
        ' as "512".
        If IsNumeric(sLogSize) Then
            If Not (Val(sLogSize) > 0 And Val(sLogSize) < 100000) Then
                sLogSize = "512"
            End If
        Else
            sLogSize = "512"
        End If
        With g_oAppSettings_HKCU
            ' Booleans are stored as 1 or 0, the form InitOptions reads back through CInt.
            .SaveSetting(S_REG_KEY, "ReportErrors", IIf(chkReportErrors.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "Logging", IIf(chkLogging.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "DebugLog", IIf(chkDebugTrace.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "LogFileSize", sLogSize)
        End With
    End Sub

    Private Sub UserControl_Initialize()
    End Sub

    Private Sub Text1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text1.Enter
        RaiseEvent ShowHint(sHintText1)
        With Text1
            ' Selecting the whole text lets typing replace the old size.
            .SelectionStart = 0
            .SelectionLength = Text1.Text.Length
        End With
    End Sub

    Private Sub Text1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text1.Leave
        Dim myVal As Long = 0
        ' A failed conversion (non-numeric or too large for CInt) is swallowed and leaves myVal at
        ' 0, which then fails the range check and resets the box to "512", while "2000" is kept.
        Try
            myVal = CInt(Text1.Text)
        Catch
        End Try
        If Not (myVal > 0 And myVal < 100000) Then
            Text1.Text = "512"
        End If
    End Sub
    ''' <summary>
    ''' This handler and the Resize handler both set Text1.Left, from different labels, so whichever
    ''' runs last decides the position.
    ''' </summary>
    Private Sub ctlPane_General_ErrorReporting_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        ' Adjust textbox size
        Text1.Left = Label3.Left + Label3.Width
    End Sub

    Private Sub chkLogging_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLogging.Click
        ' The size box and log path are usable only while logging is checked.
        Text1.Enabled = (chkLogging.Checked)
        Label3.Enabled = (chkLogging.Checked)
        lblLogFileLocation.Enabled = (chkLogging.Checked)
    End Sub

    Private Sub ctlPane_Other_EH_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        'Keeps positions of the controls intact when the user resizes the options window.
        On Error Resume Next
        With Text1
            .Left = Label1.Left + Label1.Width + 120
        End With
    End Sub

    Private Sub Text1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text1.Validated
        Dim myVal As Long = 0
        Try
            myVal = CInt(Text1.Text)
        Catch
        End Try
        If Not (myVal > 0 And myVal < 100000) Then
            Text1.Text = "512"
        End If
    End Sub

    Private Sub chkReportErrors_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkReportErrors.Enter
        RaiseEvent ShowHint(sHintchkReportErrors)
    End Sub

    Private Sub chkLogging_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLogging.Enter
        RaiseEvent ShowHint(sHintchkLogging)
    End Sub

    Private Sub SetHintVariables()
        ' Added for CodeSMART 2.5: Delayed hints
        ' This user control was created after the implementatino of delayed hints

        sHintText1 = "Enter here the maximum size (in Kb) of the 'ErrorLog.txt' file."
        sHintchkReportErrors = "Check this option if you want CodeSMART to immediately pop up an error dialog box containing detailed information about the error that occurred."
        sHintchkLogging = "With this option checked, CodeSMART will write information about errors and other events to the 'ErrorLog.txt' file (this one is created in the 'My CodeSMART Files' folder)."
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

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        ' Added for CodeSMART 2.5: Delayed hints
        SetDelayedHint(X, Y, "")
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Added for CodeSMART 2.5: Delayed hints
        If ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint) Then
            If Not String.Equals(sHint, sDelayedHint) Then
                sDelayedHint = sHint
                If oTmrDelayedHint Is Nothing Then
                    oTmrDelayedHint = New Timer
                    oTmrDelayedHint.Interval = 500
                    ' Raises Elapsed on this control's UI thread, so ShowHint handlers may touch
                    ' controls.
                    oTmrDelayedHint.SynchronizingObject = Me
                End If
                ' Stop then Start resets the countdown, so the hint appears 500 ms after the last
                ' change.
                oTmrDelayedHint.Stop()
                oTmrDelayedHint.Start()
            End If
        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        ' Added for CodeSMART 2.5: Delayed hints
        On Error Resume Next
        ' Stopping here makes the timer fire once per change.
        oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ''' <summary>
    ''' With both arguments -1 it returns True without touching the stored position; the Static
    ''' values start at 0.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        ' Added for CodeSMART 2.5
        Static lX As Integer
        Static lY As Integer

        If X = -1 And Y = -1 Then
            ShowDescription = True
            Exit Function
        End If

        ' The mouse has not moved
        If lX = X And lY = Y Then
            ShowDescription = False
            Exit Function
        Else
            lX = X
            lY = Y
            ShowDescription = True
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Moving over the pane itself schedules an empty hint, which shows the generic text after
        ' the delay.
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        SetHintVariables()
        ' sDelayedHint is still Nothing here and String.Equals("", Nothing) is False, so the timer
        ' starts and the generic text appears after 500 ms.
        ClearDescription(-1, -1)  ' Show generic text in the hint panel
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The guard covers a pane disposed before any hint created the timer.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub
End Class
