' Shows an about pane with the revision level and evaluation days read from registry settings, a
' web link, a help topic and a manual update check. It also raises ShowHint so a host can display
' help text. Focus changes raise a hint at once, while mouse moves go through SetDelayedHint.
' ShowDescription drops repeated positions, and a 500 ms timer raises the hint from its Elapsed
' handler. Load must run SetHintVariables before any handler reads the hint fields.
Imports EnvDTE
Imports SyvoRix.CodeSMART2008_2K3.Globals

Friend Class ctlPane_About_LD
    Inherits UserControl

#Region " Component Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

#End Region

    Public Event ShowHint(ByVal HintMsg As String)


    Public Sub InitOptions()

        ' A separate settings object is built just to read the web-update version under the
        ' CurrentUser Software branch.
        Dim oAppSettings As New SolvaRen.CAppSettings
        oAppSettings.RootKey = SolvaRen.ESettingsRoot.HKEY_CURRENT_USER
        oAppSettings.MainBranch = "Software"
        oAppSettings.CompanyName = "SyvoRix"
        oAppSettings.AppName = "CodeSMART 2009 for VS.NET"

        Dim sVersion As String = oAppSettings.GetSetting("WebUpdate", "CurrentVersion", "6.3")
        ' A stored value of 5.6 is shown as 6.3.
        If sVersion = "5.6" Then sVersion = "6.3"
        ' Everything from the third character on picks the label, so "6.0" gives "0" (Initial
        ' Release) and "6.3" gives "FixPack 3".
        If sVersion.Substring(2) = "0" Then
            lblRevisionLevel.Text = "Revision level: Initial Release (RTM)"
        Else
            lblRevisionLevel.Text = "Revision level: FixPack " + sVersion.Substring(2)
        End If
        oAppSettings = Nothing
        Dim sSetting As String = g_oAppSettings_HKCU.GetSetting("Settings", "LastOutputPanePos", "")

        lblEvaluationVersion.Text = "EVALUATION VERSION - "
        ' The value of the LastOutputPanePos setting is shown as the number of days remaining, and
        ' zero shows EXPIRED.
        If CInt(sSetting) = 0 Then
            lblEvaluationVersion.Text = lblEvaluationVersion.Text & "EXPIRED"
        Else
            lblEvaluationVersion.Text = lblEvaluationVersion.Text & sSetting & " day(s) remaining"
        End If
    End Sub

    Private Sub AxLinkEx1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles AxLinkEx1.LinkClicked
        Try
            System.Diagnostics.Process.Start("http://www.vendor.example")
        Catch oEx As Exception
            Utils.ExceptionMessage("Exception while accessing SyvoRix home page.", oEx)
        End Try
    End Sub

    Private Sub Command1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command1.Click
        Dim oSuppGlobal As New SolvaRen.CSuppGlobal
        Try
            ' InitHtmlHelp has to run before the htmlhelp member can open a topic.
            oSuppGlobal.InitHtmlHelp()
            oSuppGlobal.htmlhelp.ShowTopic("htm/Purchase_PricesLicensing.htm")
        Catch oEx As Exception
            Utils.ExceptionMessage("Exception while looking for help.", oEx)
        Finally
            oSuppGlobal = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Keyboard focus raises the hint at once, without the timer delay used for mouse moves.
    ''' </summary>
    Private Sub Command1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command1.Enter
        RaiseEvent ShowHint(sHintCommand1)
    End Sub

    Private Sub AxLinkEx1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles AxLinkEx1.Enter
        RaiseEvent ShowHint(sHintAxLinkEx1)
    End Sub

#Region " Hint Text Variables (all instances)  "

    ''' <summary>
    ''' These are Nothing until Load calls SetHintVariables.
    ''' </summary>
    Dim sHintCommand1 As String
    Dim sHintAxLinkEx1 As String

#End Region

    Private Sub SetHintVariables()

        sHintCommand1 = "Click to see how to register this version of CodeSMART."
        sHintAxLinkEx1 = "SyvoRix web site address."

    End Sub

#Region " Begin Handling Individual Object Descriptions "

    Private Sub Command1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Command1.MouseMove
        SetDelayedHint(e.X, e.Y, sHintCommand1)
    End Sub

    Private Sub AxLinkEx1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AxLinkEx1.MouseMove
        SetDelayedHint(e.X, e.Y, sHintAxLinkEx1)
    End Sub

    ''' <summary>
    ''' Passing no hint asks for the generic prompt once the timer fires.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

#End Region

#Region " Set delayed hint- this will display a helpful screen tip if it is not removed "

    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sDelayedHint As String
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' Repeated MouseMove events at the same point with the same hint return here, so they never
        ' restart the timer.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub

        ' If the position changes but the hint does not, the running timer is left alone. At load,
        ' sDelayedHint is Nothing and the hint is "", so this branch stores "" and starts the
        ' timer, and the generic prompt appears after 500 ms.
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.SynchronizingObject = Me
                oTmrDelayedHint.Interval = 500
            End If
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If

    End Sub

    ''' <summary>
    ''' The pane is the timer's SynchronizingObject, so Elapsed runs on the UI thread. Stopping here
    ''' makes each hint fire once.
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

#End Region

    ''' <summary>
    ''' Returns True for the clear call (-1, -1) or for a new position, which it records. A second
    ''' move to (10, 5) after (10, 5) returns False.
    ''' </summary>
    Private Overloads Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        If (X = -1 And Y = -1) Then 'Is this a Clear command?
            Return True
        End If

        If lX = X And lY = Y Then
            'same mouse position as before
            Return False
        End If

        lX = X
        lY = Y
        Return True

    End Function

    ''' <summary>
    ''' The last position is shared by every MouseMove handler, whichever control raised the event.
    ''' </summary>
    Private lX As Integer
    Private lY As Integer
    ''' <summary>
    ''' Moving over the pane's background, outside the child controls, resets the hint to empty so
    ''' the generic prompt returns.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Stopping the timer first keeps Elapsed from raising ShowHint after the control is gone.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

    Private Sub btnCheckFor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCheckFor.Click
        ' The caption is saved so it can be put back, and the button stays disabled until both
        ' update steps have returned.
        Dim sTemp As String = btnCheckFor.Text
        btnCheckFor.Text = "Checking..."
        btnCheckFor.Enabled = False
        ' This flag is set only while the manual check runs.
        Utils.bManualUpdateActivated = True

        Dim oConnectToServer As New SyvoRix.CodeSMART2008_2K3.WebUpdate.ConnectToServer(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, GlobalTypes.g_oAppSettings_HKCU, GlobalTypes.g_oAppSettings_HKLM)
        Try
            ' Failures are swallowed on purpose, so the analysis step still runs with whatever
            ' GetUpdateInformation returns.
            oConnectToServer.GetInformation()
        Catch oEx As Exception
            ' users who already connected once don't need this message
            ' they can read it on the status bar
        End Try


        Dim oBgWorker1 As New SyvoRix.CodeSMART2008_2K3.WebUpdate.Process(oConnectToServer.GetUpdateInformation)

        Try
            oBgWorker1.Analyze()

        Catch oEx As Exception
            ' users who already connected once don't need this message
            ' they can read it on the status bar
        End Try


        oBgWorker1 = Nothing
        ' The connection is shut down before the button is restored.
        oConnectToServer.Shutdown()
        oConnectToServer = Nothing

        Utils.bManualUpdateActivated = False
        btnCheckFor.Text = sTemp
        btnCheckFor.Enabled = True
    End Sub
End Class
