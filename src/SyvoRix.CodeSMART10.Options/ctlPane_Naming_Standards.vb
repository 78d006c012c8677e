' Options pane with one button that opens the Naming Standards Manager, and a hint line fed
' through the ShowHint event. Focusing the button raises its hint at once. Mouse movement goes
' through SetDelayedHint, which stores the pending text and restarts a 500 ms timer, so the hint
' is raised only when the timer elapses. Moving over the pane itself sets an empty hint, which the
' timer turns into a generic prompt. Load fills in the hint text before queuing that prompt, and
' Disposed stops and frees the timer.
#Region " Imports "

Imports EnvDTE
Imports EnvDTE80
Imports SyvoRix.CodeSMART10.Utility
Imports System.Timers
Imports SyvoRix.CodeSMART10.Globals

#End Region

Friend Class ctlPane_Naming_Standards

#Region " Events "

    ''' <summary>
    ''' Raised with the text a host should display; the pane itself only raises it and never shows
    ''' text.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)

#End Region

#Region " Event Handlers "

    Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles btnStandards.Enter
        RaiseEvent ShowHint(sHintStandards)
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Created lazily by SetDelayedHint; sDelayedHint holds the text it raises when it elapses.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As Timers.Timer
    Private sDelayedHint As String

    Private sHintStandards As String

#End Region

#Region " Methods "

#Region " Private Methods "

    Private Sub SetHintVariables()
        sHintStandards = "Click to open the Naming Standards Manager."
    End Sub

    Private Sub btnStandards_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        SetDelayedHint(e.X, e.Y, sHintStandards)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Only a hint different from the pending one restarts the timer. While the mouse keeps moving
    ''' over the button, the hint appears 500 ms after the pointer first arrives, not after it
    ''' stops. ShowDescription is still called on every move to record the position.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        Dim bShow As Boolean

        bShow = ShowDescription(X, Y)


        If bShow Or Not String.Equals(sHint, sDelayedHint) Then

            If String.Equals(sHint, sDelayedHint) Then Return

            sDelayedHint = sHint

            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If


            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        ' this delay often seems to make the likelihood of exceptions much greater... 
        On Error Resume Next
        ' Stopping makes each Start fire once. The pane is the SynchronizingObject, so Elapsed and
        ' the ShowHint handlers run on the UI thread.
        oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ''' <summary>
    ''' Last pointer position recorded by ShowDescription; its parameters of the same name shadow
    ''' these, hence Me.X and Me.Y there.
    ''' </summary>
    Private X As Integer
    Private Y As Integer

    ''' <summary>
    ''' Returns True for the (-1, -1) sentinel or for a new position, and False when the point
    ''' equals the last one stored.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        If X = -1 And Y = -1 Then Return True

        If Me.X = X And Me.Y = Y Then Return False

        Me.X = X
        Me.Y = Y
        Return True
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' this seems to always cause an exception when first being called... 
        On Error Resume Next
        SetHintVariables()
        ' sDelayedHint starts as Nothing, which String.Equals does not treat as equal to the empty
        ' hint. So this call sets it to "" and starts the timer, and 500 ms later the generic
        ' prompt is raised.
        ClearDescription(-1, -1)
    End Sub


    Private Sub btnStandards_Click(sender As Object, e As EventArgs) Handles btnStandards.Click
        Try
            ' Any failure while building or showing the manager is reported through
            ' ExceptionMessage rather than escaping the click handler.
            Dim manager As New Standards.StandardsManager(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, GlobalTypes.g_oAppSettings_HKCU, GlobalTypes.g_oAppSettings_HKLM, GlobalTypes.g_oDbServer, GlobalTypes.g_oWorkspace)
            manager.ShowManager()
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
        End Try
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Stopping and releasing the timer here means it raises no further hints once the pane is
        ' disposed.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

#End Region

#End Region

End Class
