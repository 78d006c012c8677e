Option Explicit On
Imports CyvaTor
Imports SyvoRix.CodeSMART2008_2K5.Globals

Friend Class ctlPane_SP_Paths

#Region " Private member vars."


    'Event that sends what control is currently being hovered over
    Public Event ShowHint(ByVal HintMsg As String)
    'Most recent Handle to the window that created this object, used to
    'parent the dlg box and set focus to the app if necessary
    Private l_hWnd As Integer
    'Temp variable which stores the last handle to the main window (Form working with options)
    'passed to this ctl's InitOptions event.
    Public hWndParent As Integer
    'One of the registry keys where we're storing some of our settings
    Private Const S_REG_KEY = "Spelling"

#End Region

#Region " Public functions."

    ''' <summary>
    ''' Fills both labels from the HKCU settings and records the owner window, so set hWndParent
    ''' before calling it.
    ''' </summary>
    Public Sub InitOptions()
        'reads the settings from the registry and puts
        'them into form controls for display

        Dim sDefaultPath As String = ""
        Dim sCustomDicPath As String = ""
        With g_oAppSettings_HKCU
            sDefaultPath = .GetSetting("Settings", "AppPath", "")
            If sDefaultPath.Length = 0 Then
                'This should never happen but if we didn't find the installation path of the application 
                'then try to get it manually. 
                sDefaultPath = Me.GetType.Assembly.Location
                ' Cut the file name from the assembly location, e.g. "C:\Tools\Add.dll" becomes
                ' "C:\Tools".
                sDefaultPath = sDefaultPath.Substring(0, sDefaultPath.LastIndexOf("\"))
            End If
            ' Make sure there is a trailing backslash, so "C:\Tools" becomes "C:\Tools\".
            If Not sDefaultPath.EndsWith("\") Then sDefaultPath += "\"
            ' The AppPath setting is read again as the fallback for MainDicPath, and sDefaultPath
            ' is only that inner read's fallback.
            lblMainDic.Text = .GetSetting(S_REG_KEY, "MainDicPath", .GetSetting("Settings", "AppPath", sDefaultPath))
        End With

        With New CSuppGlobal
            sCustomDicPath = ""
            ' AppDataFolder is joined without a separator, so it must already end with a
            ' backslash.
            sCustomDicPath = .AppDataFolder & "Proof\"
        End With

        With g_oAppSettings_HKCU
            lblCustDic.Text = .GetSetting(S_REG_KEY, "CustomDicPath", sCustomDicPath)
        End With
        ' The browse dialogs use this copy, so a later change to hWndParent takes effect only at
        ' the next InitOptions.
        l_hWnd = hWndParent

    End Sub

    Public Sub SaveOptions()
        'reads the settings from the form controls and save
        'them into the reg for use later

        With g_oAppSettings_HKCU
            ' The label text is the only place each path is kept, and a folder picked in the
            ' browser is saved as returned, so it may lack a trailing backslash.
            .SaveSetting(S_REG_KEY, "MainDicPath", lblMainDic.Text)
            .SaveSetting(S_REG_KEY, "CustomDicPath", lblCustDic.Text)
        End With

    End Sub

#End Region

#Region " Changing of the path locations."

    'allow people to change the location where the main dictionary is located. 
    Private Sub llbMain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbMain.Click
        Dim sPath As String = ""
        Try
            Dim BrowseFolder As New CBrowseForFolderEx
            With BrowseFolder
                .InitialPath = lblMainDic.Text
                .HWndOwner = l_hWnd
                .DialogTitle = "Please select below the location of the main dictionary file(s)"
                .Flags = EBrowseForFolderFlags.eBrowseForFolderFlag_ReturnOnlyFSDirs
                ' A cancelled dialog or an empty selection leaves the current path as it was.
                If .Browse() Then
                    sPath = .SelectedPath
                    If sPath.Length > 0 Then
                        lblMainDic.Text = sPath
                    End If
                End If
            End With
        Catch ex As Exception
            ' Any failure is reported and the label keeps its previous path.
            Utils.ExceptionMessage("Exception while locating the main dictionary file(s).", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Keyboard focus shows the hint at once, without the delay.
    ''' </summary>
    Private Sub llbMain_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbMain.Enter
        RaiseEvent ShowHint(sHintllbMain)
    End Sub


    'allow people to change the location where the user dictionary is located. 
    Private Sub llbCust_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbCust.Click
        Dim sPath As String = ""
        Try
            Dim BrowseFolder As New CBrowseForFolderEx
            With BrowseFolder
                .InitialPath = lblCustDic.Text
                .HWndOwner = l_hWnd
                .DialogTitle = "Please select below the location of the custom dictionary file"
                .Flags = EBrowseForFolderFlags.eBrowseForFolderFlag_ReturnOnlyFSDirs
                If .Browse() Then
                    sPath = .SelectedPath
                    If sPath.Length > 0 Then
                        lblCustDic.Text = sPath
                    End If
                End If
            End With
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while locating the custom dictionary file.", ex)
        End Try
    End Sub
    Private Sub llbCust_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbCust.Enter
        RaiseEvent ShowHint(sHintllbCust)
    End Sub

#End Region

#Region " Dispaying Hints"

    Private Sub lblMainDic_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMainDic.Enter
        RaiseEvent ShowHint(sHintlblMainDic)
    End Sub
    Private Sub lblCustDic_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCustDic.Enter
        RaiseEvent ShowHint(sHintlblCustDic)
    End Sub

    Private WithEvents oTmrDelayedHint As Timers.Timer
    Private sDelayedHint As String

    'AdvOptions_Dictionary Help variables
    Dim sHintllbMain As String
    Dim sHintllbCust As String
    Dim sHintlblMainDic As String
    Dim sHintlblCustDic As String

    Private Sub SetHintVariables()
        sHintllbMain = "The location of the main dictionary file used by the spelling checker subsystem. This path is set by default to the CodeSMART installation directory, where the 'SpellUS.lex' file initially resides."
        sHintllbCust = "Click to change the path where the custom dictionary file used by the spelling checker is located."
        sHintlblMainDic = "The location of the main dictionary file used by the spelling checker subsystem. This path is set by default to the CodeSMART installation directory, where the 'SpellUS.lex' file initially resides."
        sHintlblCustDic = "The location of the custom dictionary file used by the spelling checker subsystem. This path is set by default to the CodeSMART installation directory, where the 'SpellUS.lex' file initially resides."
    End Sub

    'AdvOptionsDic handlers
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

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        ' Clear the delayed description
        SetDelayedHint(X, Y, "")
    End Sub

    ''' <summary>
    ''' Only a change of hint text restarts the 500 ms timer, so moving within one control does not
    ''' keep putting off its hint.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Change the delayed description, restarting the timer.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub

        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
            'first time initialization of the timer
            ' Start or restart the description timer.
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

    ''' <summary>
    ''' The SynchronizingObject is the pane, so this handler and the ShowHint it raises run on the
    ''' UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        ' Show the delayed description
        On Error Resume Next
        ' Stopping here makes each hint fire once per change instead of every 500 ms.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            ' An empty hint, set when the pointer is over the pane itself, brings back the general
            ' prompt.
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Dim m_iLastX As Integer
    Dim m_iLastY As Integer


    ''' <summary>
    ''' Drops repeated MouseMove events at the same point, and (-1, -1) always passes without being
    ''' recorded. Coordinates are relative to each control, so entering another control at the same
    ''' X and Y as the last event is also dropped.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        If X = -1 And Y = -1 Then
            ShowDescription = True
        Else
            If m_iLastX = X And m_iLastY = Y Then
                ShowDescription = False
            Else
                m_iLastX = X
                m_iLastY = Y
                ShowDescription = True
            End If
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' The pointer over the pane background clears the pending hint.
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ' This skips the position filter. sDelayedHint is still Nothing here, which VB compares as
        ' equal to "", so no timer starts at load.
        ClearDescription(-1, -1)
    End Sub

#End Region

End Class
