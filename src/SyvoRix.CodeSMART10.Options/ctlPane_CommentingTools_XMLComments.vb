' An options pane that loads and saves four XML-comment checkbox settings under one settings
' section, opens the template customization dialog, and reports help text through ShowHint.
' Focusing a control raises its hint at once, while mouse movement goes through SetDelayedHint,
' which restarts a 500 ms timer so a hint appears only after the pointer settles on a control.
' Moving over the pane's own surface queues an empty hint, which the timer turns into a default
' prompt. The hint fields stay Nothing until Load runs SetHintVariables.
Imports SyvoRix.CodeSMART10.Globals
Partial Friend Class ctlPane_CommentingTools_XMLComments
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised both directly from Enter handlers and later from the delayed-hint timer.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)

    ''' <summary>
    ''' Section name shared by InitOptions and SaveOptions, so both must use the same value names
    ''' under it.
    ''' </summary>
    Private Const S_REG_KEY As String = "XML Comments"

#Region "Built-in Help Strings"

#Region "Dynamic Help Strings"
    ''' <summary>
    ''' The hint the timer will show next; an empty string selects the default prompt, and comparing
    ''' against it keeps repeated moves over one control from restarting the countdown.
    ''' </summary>
    Private sDelayedHint As String
    Private sHintchkEnableVB As String
    Private sHintchkGenerateOnBuild As String
    Private sHintchkEnableCSharp As String
    Private sHintchkDocumentEventHandler As String
    Private sHintbtnWLCommand As String
#End Region

#End Region

#Region "Options"

    Public Sub InitOptions()

        ' The third argument is the default passed for each value; only DocumentEventHandlers is
        ' given 0.
        chkEnableVB.Checked = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "EnableTemplatesSupportVB", 1)
        chkGenerateOnBuild.Checked = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "GenerateOnBuildVB", 1)
        chkDocumentEventHandler.Checked = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "DocumentEventHandlers", 0)
        chkEnableCSharp.Checked = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "EnableTemplatesSupportCSharp", 1)
    End Sub

    Public Sub SaveOptions()

        ' Booleans are written as 1 or 0, matching the integer defaults read back in InitOptions.
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "EnableTemplatesSupportVB", IIf(chkEnableVB.Checked, 1, 0))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "GenerateOnBuildVB", IIf(chkGenerateOnBuild.Checked, 1, 0))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "DocumentEventHandlers", IIf(chkDocumentEventHandler.Checked, 1, 0))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "EnableTemplatesSupportCSharp", IIf(chkEnableCSharp.Checked, 1, 0))
    End Sub

#End Region

#Region "Command Click Functions"

    Private Sub btnWLCommand_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnWLCommand.Click
        Try
            ' A fresh object is created and initialised with the shared environment, settings and
            ' database objects on each click; any exception is shown through ExceptionMessage
            ' instead of escaping the handler.
            Dim oXMLComments As New AxCsXmlCommentsNet10.CXMLCommentsClass
            oXMLComments.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, Nothing)
            oXMLComments.CustomizeTemplates()
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while opening the Customize XML Comments dialog.", ex)
        Finally
        End Try
    End Sub

#End Region

#Region "Show Hints"

    ''' <summary>
    ''' Focus hints skip the timer and appear immediately.
    ''' </summary>
    Private Sub chkEnableVB_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles chkEnableVB.Enter
        RaiseEvent ShowHint(sHintchkEnableVB)
    End Sub

    Private Sub chkGenerateOnBuild_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles chkGenerateOnBuild.Enter
        RaiseEvent ShowHint(sHintchkGenerateOnBuild)
    End Sub

    Private Sub chkEnableCSharp_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles chkEnableCSharp.Enter
        RaiseEvent ShowHint(sHintchkEnableCSharp)
    End Sub

    Private Sub chkDocumentEventHandler_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles chkDocumentEventHandler.Enter
        RaiseEvent ShowHint(sHintchkDocumentEventHandler)
    End Sub

    Private Sub btnWLCommand_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles btnWLCommand.Enter
        RaiseEvent ShowHint(sHintbtnWLCommand)
    End Sub

#End Region

    ''' <summary>
    ''' Created on first use by SetDelayedHint and released in Me_Disposed.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private Sub SetHintVariables()
        sHintchkEnableVB = "Check this option to enable insertion of XML comments in Visual Basic " & _
                         "code when typing a triple-apostrophe (''') above method definitions."
        sHintchkGenerateOnBuild = "Check this option to generate the XML output file on project build (VB.NET only). " & _
                                "The output file name must be previously set in the 'Properties' window."
        sHintchkEnableCSharp = "Check this option to use the CodeSMART customizable XML comments when documenting " & _
                             "C# code by typing a triple-slash (///)."
        sHintchkDocumentEventHandler = "Check this option to apply XML comments to Visual Basic event implementor methods."
        sHintbtnWLCommand = "Click to open the 'XML Comment Templates Manager'."
    End Sub

    Private Sub chkEnableVB_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableVB.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableVB)
    End Sub

    Private Sub chkGenerateOnBuild_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkGenerateOnBuild.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkGenerateOnBuild)
    End Sub

    Private Sub chkEnableCSharp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableCSharp.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableCSharp)
    End Sub

    Private Sub chkDocumentEventHandler_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkDocumentEventHandler.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkDocumentEventHandler)
    End Sub

    Private Sub btnWLCommand_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnWLCommand.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnWLCommand)
    End Sub

    ''' <summary>
    ''' Passing no hint queues the empty string, so the timer later shows the default prompt.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Or does not short-circuit, so ShowDescription always runs and records the position; the
        ' timer is only touched when the hint text differs from the one already pending.
        If ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint) Then
            If Not String.Equals(sHint, sDelayedHint) Then
                sDelayedHint = sHint
                If oTmrDelayedHint Is Nothing Then
                    oTmrDelayedHint = New System.Timers.Timer
                    oTmrDelayedHint.Interval = 500
                    oTmrDelayedHint.SynchronizingObject = Me
                End If
                ' Stop then Start restarts the countdown: moving from chkEnableVB to
                ' chkEnableCSharp 300 ms in restarts the wait, and only the C# hint is shown, 500
                ' ms after the last change.
                oTmrDelayedHint.Stop()
                oTmrDelayedHint.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Elapsed is raised on the UI thread, because the pane is the SynchronizingObject. ShowHint
    ''' listeners therefore run on the UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' System.Timers.Timer repeats by default, so stopping here makes each countdown fire once.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Dim mnSaveX As Integer
    Dim mnSaveY As Integer
    ''' <summary>
    ''' Returns True for the (-1, -1) sentinel without storing it, False when the position equals
    ''' the last stored one, and otherwise stores it and returns True; for example (10, 5) twice in
    ''' a row gives True then False.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        If X = -1 And Y = -1 Then
            ShowDescription = True
            Exit Function
        ElseIf mnSaveX = X And mnSaveY = Y Then
            ShowDescription = False
        Else
            mnSaveX = X
            mnSaveY = Y
            ShowDescription = True
        End If
    End Function

    ''' <summary>
    ''' Fires only over the pane itself, not its child controls, so leaving a control for empty
    ''' space clears the pending hint.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next

        SetHintVariables()

        ' sDelayedHint starts as Nothing, which String.Equals treats as different from "", so this
        ' call queues the empty hint and the default prompt appears 500 ms after loading.
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Stopping and disposing keeps a pending Elapsed from raising ShowHint after the pane is
        ' gone.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

End Class
