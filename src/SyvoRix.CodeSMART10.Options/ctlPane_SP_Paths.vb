' Options pane that loads the main and custom dictionary folder paths from per-user settings into
' two labels, lets the user pick new folders with a folder browser, and writes the label texts
' back in SaveOptions. The host must set hWndParent before calling InitOptions, and SaveOptions
' stores whatever the labels hold at that moment. Hints go out through ShowHint: Enter handlers
' raise it at once, while mouse moves go through SetDelayedHint, which restarts a 500 ms timer
' whose Elapsed handler raises the pending hint. Load fills the hint strings and queues the
' default prompt.
Imports DraraRen

Friend Class ctlPane_SP_Paths

#Region "Delegates and events" '=========================================

    ''' <summary>
    ''' Enter handlers raise this on the UI thread at once. Delayed hints raise it there from the
    ''' timer.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)

#End Region 'Delegates and events ------------------------------------------

#Region "Declarations" '================================================

    ''' <summary>
    ''' Copy of hWndParent taken in InitOptions and used as the owner of both browse dialogs, so
    ''' later changes to hWndParent are not seen here.
    ''' </summary>
    Private l_hWnd As Integer
    Public hWndParent As Integer

    'Registry base key for this group of settings
    Private Const S_REG_KEY As String = "Spelling"

#End Region 'Declarations --------------------------------------------

#Region "Init/Load" '===================================================

    Public Sub InitOptions()
        Dim l_default_cs_path As String = ""
        ' An empty AppPath result falls back to the folder of the running assembly.
        l_default_cs_path = GlobalTypes.g_oAppSettings_HKCU.GetSetting("Settings", "AppPath", "")
        If l_default_cs_path.Length = 0 Then
            l_default_cs_path = Me.GetType.Assembly.Location
            l_default_cs_path = l_default_cs_path.Substring(0, l_default_cs_path.LastIndexOf("\"))
        End If
        If Not l_default_cs_path.EndsWith("\") Then l_default_cs_path &= "\"
        ' Nested lookup: MainDicPath first, then the stored AppPath, then the computed folder as
        ' the last argument.
        lblMainDic.Text = GlobalTypes.g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MainDicPath", GlobalTypes.g_oAppSettings_HKCU.GetSetting("Settings", "AppPath", l_default_cs_path))

        Dim l_appdata As String = ""
        Dim oUtils As New CSuppGlobalClass
        ' "Proof\" is appended directly, with no separator added, to whatever AppDataFolder
        ' returns.
        l_appdata = oUtils.AppDataFolder & "Proof\"
        lblCustDic.Text = GlobalTypes.g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CustomDicPath", l_appdata)

        'Store parent hWnd safely so that it can be used by the directory selector tool.
        l_hWnd = hWndParent
    End Sub

#End Region

#Region "OK/Cancel/Apply" '==============================================

    ''' <summary>
    ''' Saves both label texts unchanged; nothing checks that the folders exist.
    ''' </summary>
    Public Sub SaveOptions()
        GlobalTypes.g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "MainDicPath", lblMainDic.Text)
        GlobalTypes.g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "CustomDicPath", lblCustDic.Text)
    End Sub

#End Region 'OK/Cancel/Apply -----------------------------------------

#Region "Buttons" '=====================================================

    ''' <summary>
    ''' Browse returning True means the dialog was accepted; an accepted but empty SelectedPath
    ''' keeps the old label text. Any exception is reported and leaves the label as it was.
    ''' </summary>
    Private Sub llbMain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles llbMain.Click
        Dim sTempPath As String = ""

        Try
            Dim oBffEx As New CBrowseForFolderExClass
            With oBffEx
                .InitialPath = lblMainDic.Text
                .HWndOwner = l_hWnd
                .DialogTitle = "Please select below the location of the main dictionary file(s)"
                .Flags = EBrowseForFolderFlags.eBrowseForFolderFlag_UseNewUI
                If .Browse Then
                    sTempPath = .SelectedPath
                    If sTempPath.Length > 0 Then
                        lblMainDic.Text = sTempPath
                    End If
                End If
            End With

            oBffEx = Nothing

        Catch ex As Exception
            Call SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Exception while locating the main dictionary file(s).", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the hint immediately, bypassing the delay timer.
    ''' </summary>
    Private Sub llbMain_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbMain.Enter
        RaiseEvent ShowHint(sHintllbMain)
    End Sub

    ''' <summary>
    ''' Same flow as llbMain_Click, applied to the custom dictionary label.
    ''' </summary>
    Private Sub llbCust_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles llbCust.Click
        Dim sTempPath As String = ""

        Try
            Dim oBffEx As New CBrowseForFolderExClass
            With oBffEx
                .InitialPath = lblCustDic.Text
                .HWndOwner = l_hWnd
                .DialogTitle = "Please select below the location of the custom dictionary file"
                .Flags = EBrowseForFolderFlags.eBrowseForFolderFlag_UseNewUI
                If .Browse Then
                    sTempPath = .SelectedPath
                    If sTempPath.Length > 0 Then
                        lblCustDic.Text = sTempPath
                    End If
                End If
            End With

            oBffEx = Nothing

        Catch ex As Exception
            Call SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Exception while locating the custom dictionary file.", ex)
        End Try
    End Sub

    Private Sub llbCust_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbCust.Enter
        RaiseEvent ShowHint(sHintllbCust)
    End Sub

    Private Sub lblMainDic_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMainDic.Enter
        RaiseEvent ShowHint(sHintlblMainDic)
    End Sub

    Private Sub lblCustDic_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCustDic.Enter
        RaiseEvent ShowHint(sHintlblCustDic)
    End Sub

#End Region 'Buttons -------------------------------------------------

#Region "Description/MouseMove" '=======================================

    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sDelayedHint As String
    Private sHintllbMain As String
    Private sHintllbCust As String
    Private sHintlblMainDic As String
    Private sHintlblCustDic As String

    ''' <summary>
    ''' The hint fields stay Nothing until Load calls this, so any hint raised earlier would carry
    ''' Nothing.
    ''' </summary>
    Private Sub SetHintVariables()
        sHintllbMain = "The location of the main dictionary file used by the spelling checker subsystem. This path is set by default to the CodeSMART installation directory, where the 'SpellUS.lex' file initially resides."
        sHintllbCust = "Click to change the path where the custom dictionary file used by the spelling checker is located."
        sHintlblMainDic = "The location of the main dictionary file used by the spelling checker subsystem. This path is set by default to the CodeSMART installation directory, where the 'SpellUS.lex' file initially resides."
        sHintlblCustDic = "The location of the custom dictionary file used by the spelling checker subsystem. This path is set by default to the CodeSMART installation directory, where the 'SpellUS.lex' file initially resides."
    End Sub

    Private Sub llbMain_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles llbMain.MouseMove
        SetDelayedHint(e.X, e.Y, sHintllbMain)
    End Sub

    Private Sub llbCust_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles llbCust.MouseMove
        SetDelayedHint(e.X, e.Y, sHintllbCust)
    End Sub

    Private Sub lblMainDic_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblMainDic.MouseMove
        SetDelayedHint(e.X, e.Y, sHintlblMainDic)
    End Sub

    Private Sub lblCustDic_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblCustDic.MouseMove
        SetDelayedHint(e.X, e.Y, sHintlblCustDic)
    End Sub

    ''' <summary>
    ''' An empty hint over the pane background makes the timer eventually show the generic prompt.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Or, not OrElse, so ShowDescription runs on every call and always records the latest
        ' position. On the first call sDelayedHint is Nothing, so String.Equals("", Nothing) is
        ' False and the block is entered.
        If ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint) Then
            ' Moving around inside one control keeps the same hint, so the pending countdown is
            ' not pushed back; only a change of hint restarts it.
            If sDelayedHint IsNot Nothing AndAlso sDelayedHint = sHint Then Exit Sub 'don't reset the timer
            sDelayedHint = sHint
            ' The timer is created lazily. SynchronizingObject set to the pane marshals Elapsed
            ' onto the UI thread.
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop then Start restarts the full 500 ms countdown.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' Elapsed runs on the UI thread, since the pane is the SynchronizingObject, so ShowHint
    ''' handlers reached from here run on the UI thread and need not marshal any control updates
    ''' themselves.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stopping here makes each start fire once, since a Timers.Timer repeats by default.
        oTmrDelayedHint.Stop()
        ' An empty pending hint, as queued by ClearDescription, selects the generic prompt.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ''' <summary>
    ''' (-1,-1) always returns True and is not recorded. Any other point returns False only when it
    ''' equals the last recorded one. The statics start at 0, so a first call at (0,0) returns
    ''' False. Coordinates are relative to whichever control raised the move, so equal values from
    ''' two controls count as unchanged.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static iLastX As Integer
        Static iLastY As Integer
        If (X = -1) And (Y = -1) Then
            Return True
        Else
            If iLastX = X And iLastY = Y Then
                Return False
            Else
                iLastX = X
                iLastY = Y
                Return True
            End If
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        SetHintVariables()
        ' Queues the generic prompt, which shows after 500 ms because (-1,-1) forces
        ' ShowDescription to True.
        ClearDescription(-1, -1)
    End Sub

    ''' <summary>
    ''' Stops and releases the timer so Elapsed cannot raise ShowHint after the pane is gone.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

#End Region 'Description/MouseMove -----------------------------------

End Class
