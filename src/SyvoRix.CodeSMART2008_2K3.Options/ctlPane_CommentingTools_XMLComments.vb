' Options pane for XML comment settings: it loads four checkboxes from per-user settings under one
' key, writes them back as 1 or 0, and opens a template dialog through an external component. It
' also feeds a hint area through the ShowHint event. Focusing a control raises that control's hint
' at once. Mouse movement goes through SetDelayedHint, which restarts a 500 ms timer whose Elapsed
' handler raises the pending hint, or a default message when the pending text is empty. Hint
' strings are filled in Load before the first hint is scheduled.
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports DAO
Friend Class ctlPane_CommentingTools_XMLComments

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    Private Const S_REG_KEY As String = "XML Comments"

    ''' <summary>
    ''' Hint raised when the timer elapses; an empty string selects the default message. It is
    ''' Nothing until the first SetDelayedHint call.
    ''' </summary>
    Private sDelayedHint As String

    Private sHintchkEnableVB As String
    Private sHintchkGenerateOnBuild As String
    Private sHintchkEnableCSharp As String
    Private sHintchkDocumentEventHandler As String
    Private sHintbtnWLCommand As String

    ''' <summary>
    ''' Values pass through CBool, so 0 unchecks a box and any nonzero value checks it; key and
    ''' names must match SaveOptions for settings to round-trip.
    ''' </summary>
    Public Sub InitOptions()

        Me.chkEnableVB.Checked = CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "EnableTemplatesSupportVB", 1))

        Me.chkGenerateOnBuild.Checked = CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "GenerateOnBuildVB", 1))

        Me.chkDocumentEventHandler.Checked = CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "DocumentEventHandlers", 0))

        Me.chkEnableCSharp.Checked = CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "EnableTemplatesSupportCSharp", 1))
    End Sub

    ''' <summary>
    ''' Writes 1 or 0 under the key and names that InitOptions reads back.
    ''' </summary>
    Public Sub SaveOptions()
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "EnableTemplatesSupportVB", IIf(chkEnableVB.Checked, 1, 0))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "GenerateOnBuildVB", IIf(chkGenerateOnBuild.Checked, 1, 0))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "DocumentEventHandlers", IIf(chkDocumentEventHandler.Checked, 1, 0))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "EnableTemplatesSupportCSharp", IIf(chkEnableCSharp.Checked, 1, 0))
    End Sub

    ''' <summary>
    ''' A fresh component is built on every click and must be given Init before CustomizeTemplates;
    ''' any exception is shown to the user rather than leaving the click handler.
    ''' </summary>
    Private Sub btnWLCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWLCommand.Click

        Dim oXMLComments As AxCsXMLCommentsNet2K3.CXMLComments
        Try
            oXMLComments = New AxCsXMLCommentsNet2K3.CXMLComments
            oXMLComments.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, Nothing)
            oXMLComments.CustomizeTemplates()

        Catch Ex As Exception
            Utils.ExceptionMessage("Exception while opening the Customize XML Comments dialog.", Ex)

        Finally
            ' Runs on success and failure, dropping the local reference once the call returns or
            ' fails.
            oXMLComments = Nothing

        End Try
    End Sub

    ''' <summary>
    ''' Raised with the text for the hint area, either at once from Enter handlers or after the
    ''' delay from oTmrDelayedHint_Elapsed.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)

    Private Sub chkEnableVB_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableVB.Enter
        RaiseEvent ShowHint(sHintchkEnableVB)
    End Sub

    Private Sub chkGenerateOnBuild_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGenerateOnBuild.Enter
        RaiseEvent ShowHint(sHintchkGenerateOnBuild)
    End Sub

    Private Sub chkEnableCSharp_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableCSharp.Enter
        RaiseEvent ShowHint(sHintchkEnableCSharp)
    End Sub

    Private Sub chkDocumentEventHandler_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDocumentEventHandler.Enter
        RaiseEvent ShowHint(sHintchkDocumentEventHandler)
    End Sub

    Private Sub btnWLCommand_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWLCommand.Enter
        RaiseEvent ShowHint(sHintbtnWLCommand)
    End Sub

    ' **************************************************************************
    '   Mouse tracking
    ' **************************************************************************
    Private Sub SetHintVariables()
        sHintchkEnableVB = "Check this option to enable insertion of XML comments in Visual Basic code when typing a triple-apostrophe (''') above method definitions."
        sHintchkGenerateOnBuild = "Check this option to generate the XML output file on project build (VB.NET only). The output file name must be previously set in the VS.NET built-in 'Properties' window."
        sHintchkEnableCSharp = "Check this option to use the CodeSMART customizable XML comments when documenting C# code by typing a triple-slash (///)."
        sHintchkDocumentEventHandler = "Check this option to apply XML comments to Visual Basic event implementor methods."
        sHintbtnWLCommand = "Click to open the 'XML Comment Templates Manager'."
    End Sub
    ''' <summary>
    ''' e.X and e.Y are relative to the control under the mouse, while ShowDescription keeps one
    ''' last position for all controls.
    ''' </summary>
    Private Sub chkEnableVB_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableVB.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintchkEnableVB)
    End Sub
    Private Sub chkGenerateOnBuild_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkGenerateOnBuild.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintchkGenerateOnBuild)
    End Sub
    Private Sub chkEnableCSharp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableCSharp.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintchkEnableCSharp)
    End Sub
    Private Sub chkDocumentEventHandler_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkDocumentEventHandler.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintchkDocumentEventHandler)
    End Sub
    Private Sub btnWLCommand_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnWLCommand.MouseMove
        Me.SetDelayedHint(e.X, e.Y, Me.sHintbtnWLCommand)
    End Sub

    ''' <summary>
    ''' Schedules an empty hint, which the timer turns into the default message.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' For a hint equal to the pending one, the method returns before touching the timer. While the
    ''' mouse keeps moving over one checkbox, its hint therefore appears 500 ms after entering it,
    ''' not after the mouse stops. Only a changed hint restarts the countdown.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' ShowDescription runs before the hint comparison, so it records each new mouse position
        ' even when this line returns.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Return

        ' Do not reload hint if it currently exists.
        If sDelayedHint IsNot Nothing AndAlso sHint = sDelayedHint Then
            ' VB string equality treats Nothing as equal to "", so without the IsNot Nothing test
            ' the first ClearDescription from Load would exit here and no default message would be
            ' scheduled.
            Exit Sub
        End If
        sDelayedHint = sHint

        If oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint = New System.Timers.Timer
            oTmrDelayedHint.Interval = 500
            oTmrDelayedHint.SynchronizingObject = Me
        End If
        ' Stop followed by Start restarts the full 500 ms interval, so a new hint replaces a
        ' pending one instead of firing on the old schedule.
        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Start()
    End Sub

    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on the UI thread because its SynchronizingObject is the
    ''' pane, so ShowHint handlers reached from here run on the UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' AutoReset is left at its default of True, so the timer is stopped here to raise one hint
        ' per scheduling instead of repeating every 500 ms.
        oTmrDelayedHint.Stop()
        ' Empty pending text, as scheduled by ClearDescription, selects the general instruction
        ' message.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ' **************************************************************************
    '   Mouse tracking
    ' **************************************************************************
    Private nLastMX As Integer
    ''' <summary>
    ''' Last position accepted by ShowDescription, starting at 0,0.
    ''' </summary>
    Private nLastMY As Integer

    ''' <summary>
    ''' Returns False only for a position equal to the stored one, so mouse events without real
    ''' motion are ignored; for example, (12,4) then (12,4) gives True then False. Passing -1,-1
    ''' returns True without changing the stored position.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        ' Self aware.
        If X = -1 And Y = -1 Then
            Return True

            ' Look for little motion.
        ElseIf nLastMX = X And nLastMY = Y Then
            Return False
        End If

        Me.nLastMX = X
        Me.nLastMY = Y
        Return True
    End Function

    ''' <summary>
    ''' Moving over the pane background, outside any child control, schedules the default message in
    ''' place of a control's hint.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    ' **************************************************************************
    '   Hint control
    ' **************************************************************************
    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        Me.SetHintVariables()
        ' -1,-1 makes ShowDescription accept the call, so the default message appears 500 ms after
        ' load.
        ClearDescription(-1, -1)
    End Sub

    ''' <summary>
    ''' Stops the timer so no further Elapsed raises ShowHint for a disposed pane, then releases it.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If Not oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub
End Class
