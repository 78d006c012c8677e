Imports SolvaRen
Imports SyvoRix.CodeSMART2008_2K3.Globals

''' <summary>
''' Options pane that shows the main and custom dictionary folders, keeps them in the "Spelling"
''' settings section, and reports hint text through ShowHint. Call InitOptions before SaveOptions,
''' or the designer's "Label3" placeholder text is what gets saved.
''' </summary>
Friend Class ctlPane_SP_Paths
    Inherits System.Windows.Forms.UserControl

#Region " Private variables "

    Private l_hWnd As Integer

    ' internal handle of the hosting dialog
    Public hWndParent As Integer

#End Region

#Region " Private constants "

    Private Const S_REG_KEY As String = "Spelling"

#End Region

#Region " Hint text variables "

    Private sDelayedHint As String

    Private sHintllbMain As String

    Private sHintllbCust As String

    Private sHintlblMainDic As String

    Private sHintlblCustDic As String

#End Region

#Region " Events "

    Public Event ShowHint(ByVal HintMsg As String)

#End Region

#Region " Current GUI controls' properties as needed "

    ''' <summary>
    ''' Elapsed is raised on the UI thread because the SynchronizingObject is the pane, so ShowHint
    ''' handlers run on the UI thread for delayed hints.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

#End Region

#Region " Methods "

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
    End Sub

    Public Sub InitOptions()

        Dim sCust As String = ""

        sCust = g_oAppSettings_HKCU.GetSetting("Settings", "AppPath", "")

        ' Because in certain cases the application can be run directly from the
        ' solution path where all the newest executables will be present immediatelly after building
        'the solution; just for debugging purposes, otherwise this should fail
        If sCust.Length = 0 Then
            ' Example: "C:\Tools\Add.dll" is cut at the last backslash to "C:\Tools", and the line
            ' below makes it "C:\Tools\".
            sCust = Me.GetType().Assembly.Location
            sCust = sCust.Substring(0, sCust.LastIndexOf("\"))
        End If

        If Not sCust.EndsWith("\") Then sCust = sCust + "\"

        ' When AppPath is stored, its raw value becomes the default, without the appended
        ' backslash. sCust is reached only through the inner call's own fallback.
        lblMainDic.Text = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MainDicPath", g_oAppSettings_HKCU.GetSetting("Settings", "AppPath", sCust))

        '' Note: this must _always_ point to the CodeSMART installation main folder

        ' Set custom dictionary path
        Dim oSupp As New CSuppGlobal
        Dim sCustDic As String = ""

        ' No separator is inserted before "Proof\", so the result depends on how AppDataFolder
        ' ends.
        sCustDic = oSupp.AppDataFolder & "Proof\"

        oSupp = Nothing

        lblCustDic.Text = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CustomDicPath", sCustDic)

        ' The owner handle is captured here, not at click time, so hWndParent must be set before
        ' InitOptions runs.
        l_hWnd = hWndParent

    End Sub

    Public Sub SaveOptions()

        ' UI To Registry
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "MainDicPath", lblMainDic.Text)
        ' Label text is saved as shown, with no check that the folder exists.
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "CustomDicPath", lblCustDic.Text)

    End Sub

    Private Sub llbMain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbMain.Click

        ' Choose a different location
        Dim sPath As String = ""
        Dim oMainDicPath As CBrowseForFolderEx

        Try

            oMainDicPath = New CBrowseForFolderEx
            With oMainDicPath
                .InitialPath = Me.lblMainDic.Text
                .HWndOwner = l_hWnd
                .DialogTitle = "Please select below the location of the main dictionary file(s)"
                .Flags = EBrowseForFolderFlags.eBrowseForFolderFlag_ReturnOnlyFSDirs

                If .Browse Then
                    sPath = .SelectedPath
                    ' A browse that returns an empty path leaves the current folder unchanged. The
                    ' same holds when Browse returns False or throws.
                    If sPath.Length > 0 Then
                        Me.lblMainDic.Text = sPath
                    End If
                End If

            End With

        Catch oEx As Exception
            ' The error is reported and the label keeps its previous folder.
            Utils.ExceptionMessage("Exception while locating the main dictionary file(s).", oEx)
        End Try

        oMainDicPath = Nothing

    End Sub

    Private Sub llbMain_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbMain.Enter

        ' Show tips at the bottom
        RaiseEvent ShowHint(sHintllbMain)

    End Sub

    Private Sub llbCust_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbCust.Click

        ' Choose a different location
        Dim sPath As String = ""
        ' Despite its name, this browser object serves the custom dictionary.
        Dim oMainDicPath As CBrowseForFolderEx

        Try

            oMainDicPath = New CBrowseForFolderEx
            With oMainDicPath
                .InitialPath = Me.lblCustDic.Text
                .HWndOwner = l_hWnd
                .DialogTitle = "Please select below the location of the custom dictionary file"
                .Flags = EBrowseForFolderFlags.eBrowseForFolderFlag_ReturnOnlyFSDirs

                If .Browse Then
                    sPath = .SelectedPath
                    If sPath.Length > 0 Then
                        Me.lblCustDic.Text = sPath
                    End If
                End If

            End With

        Catch oEx As Exception
            Utils.ExceptionMessage("Exception while locating the custom dictionary file.", oEx)
        End Try

        oMainDicPath = Nothing
    End Sub

    Private Sub llbCust_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbCust.Enter

        ' Show tips at the bottom
        RaiseEvent ShowHint(sHintllbCust)

    End Sub

    Private Sub lblMainDic_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMainDic.Enter

        ' Show tips at the bottom
        RaiseEvent ShowHint(sHintlblMainDic)

    End Sub

    Private Sub lblCustDic_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCustDic.Enter

        ' Show tips at the bottom
        RaiseEvent ShowHint(sHintlblCustDic)

    End Sub

#End Region

#Region " Subroutine Name : SetHintVariables"
    ' *********************************************************************************
    '   Procedure:              SetHintVariables
    '   Description:    Assign description strings to variables
    '
    '   Parameters:
    '                   None
    ' *********************************************************************************
    Private Sub SetHintVariables()

        sHintllbMain = "The location of the main dictionary file used by the spelling checker subsystem. " & _
                    "This path is set by default to the CodeSMART installation directory, " & _
                    "where the 'SpellUS.lex' file initially resides."
        sHintllbCust = "Click to change the path where the custom dictionary file " & _
                    "used by the spelling checker is located."
        sHintlblMainDic = "The location of the main dictionary file used by the spelling checker subsystem. " & _
                    "This path is set by default to the CodeSMART installation directory, " & _
                    "where the 'SpellUS.lex' file initially resides."
        sHintlblCustDic = "The location of the custom dictionary file used by the spelling checker subsystem. " & _
                    "This path is set by default to the CodeSMART installation directory, " & _
                    "where the 'SpellUS.lex' file initially resides."
    End Sub
#End Region

    '   Description:    Handler for MouseMove events for all user controls in this collection
#Region " Private Handlers for MouseMove events "

#Region " HANDLER Name : llbMain_MouseMove"
    ' *********************************************************************************
    '   Handler:           llbMain_MouseMove
    '   Description:    Set delayed hint
    '
    '   Parameters:
    '                   Standard handler parameters
    ' *********************************************************************************
    Private Sub llbMain_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles llbMain.MouseMove
        SetDelayedHint(e.X, e.Y, sHintllbMain)
    End Sub
#End Region

#Region " HANDLER Name : llbCust_MouseMove"
    ' *********************************************************************************
    '   Handler:           llbCust_MouseMove
    '   Description:    Set delayed hint
    '
    '   Parameters:
    '                   Standard handler parameters
    ' *********************************************************************************
    Private Sub llbCust_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles llbCust.MouseMove
        SetDelayedHint(e.X, e.Y, sHintllbCust)
    End Sub
#End Region
#Region " HANDLER Name : lblMainDic_MouseMove"
    ' *********************************************************************************
    '   Handler:           lblMainDic_MouseMove
    '   Description:    Set delayed hint
    '
    '   Parameters:
    '                   Standard handler parameters
    ' *********************************************************************************
    Private Sub lblMainDic_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblMainDic.MouseMove
        SetDelayedHint(e.X, e.Y, sHintlblMainDic)
    End Sub
#End Region

#Region " HANDLER Name : lblCustDic_MouseMove"
    ' *********************************************************************************
    '   Handler:           lblCustDic_MouseMove
    '   Description:    Set delayed hint
    '
    '   Parameters:
    '                   Standard handler parameters
    ' *********************************************************************************
    Private Sub lblCustDic_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblCustDic.MouseMove
        SetDelayedHint(e.X, e.Y, sHintlblCustDic)
    End Sub
#End Region

#End Region

#Region " Subroutine Name : ClearDescription"
    ' *********************************************************************************
    '   Procedure:              ClearDescription
    '   Description:    Clear the description line at the bottom of the Options dialog
    '
    '   Parameters:
    '                   X: Current mouse location
    '                   Y: Current mouse location
    ' *********************************************************************************
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)

        SetDelayedHint(X, Y)

    End Sub
#End Region

#Region " Subroutine Name : SetDelayedHint "

    ' *********************************************************************************
    '  Procedure:              SetDelayedHint
    '  Description:    Set a delayed hint
    '
    ' Parameters:
    '                   X: Current mouse location
    '                   Y: Current mouse location
    '               sHint: Current control hint
    ' *********************************************************************************
    Private Sub SetDelayedHint(ByVal X As Integer, _
                         ByVal Y As Integer, _
                         Optional ByVal sHint As String = "")


        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then
            Exit Sub
        End If

        ' VB string equality treats Nothing as "", so the initial unset sDelayedHint is tested on
        ' its own and an empty hint still starts the timer. A repeat of the current hint does not
        ' restart the countdown.
        If sDelayedHint IsNot Nothing AndAlso sHint = sDelayedHint Then
            Exit Sub
        End If

        sDelayedHint = sHint

        If oTmrDelayedHint Is Nothing Then
            ' Assigning the WithEvents field is what attaches oTmrDelayedHint_Elapsed. Creation is
            ' deferred until the first hint change.
            oTmrDelayedHint = New System.Timers.Timer
            oTmrDelayedHint.Interval = 500  ' msec
            oTmrDelayedHint.SynchronizingObject = Me
        End If

        ' Stop followed by Start resets the countdown, so the hint appears 500 ms after the last
        ' change of hint, not the first.
        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Start()

    End Sub
#End Region

#Region " EVENT Name : oTmrDelayedHint_Elapsed"
    ' *********************************************************************************
    '   Event:           oTmrDelayedHint_Elapsed
    '   Description:    Show a delayed hint
    '   Parameters:
    '                   (ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) 
    ' *********************************************************************************
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

        On Error Resume Next

        ' Stop the oTmr otherwise it will launch again on Elapsed
        oTmrDelayedHint.Stop()

        ' ClearDescription passes an empty hint, so moving over the pane's bare area falls back to
        ' the generic prompt.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If


    End Sub
#End Region

#Region " Function Name : ShowDescription "

    ' *********************************************************************************
    '  Procedure:              ShowDescription
    '  Description:    Decide whether a description may be shown
    '
    ' Parameters:
    '                   X: Current mouse location
    '                   Y: Current mouse location
    ' *********************************************************************************
    Private Function ShowDescription(Optional ByVal X As Integer = -1, _
                                     Optional ByVal Y As Integer = -1) As Boolean

        ' To show the description, either the mouse must have moved or
        ' all coordinates must be -1 (called on load)
        Static CoordX As Integer
        ' CoordX and CoordY start at 0 and persist across calls, so a first move reported at (0,
        ' 0) counts as "not moved".
        Static CoordY As Integer

        ' (-1, -1) always passes and is never stored, so it does not disturb the last remembered
        ' position.
        If (X = -1) And (Y = -1) Then
            ShowDescription = True
        ElseIf (CoordX = X) And (CoordY = Y) Then
            ShowDescription = False
        Else
            CoordX = X
            CoordY = Y
            ShowDescription = True
        End If

    End Function
#End Region

#Region " HANDLER Name : Me_MouseMove"
    ' *********************************************************************************
    '   Handler:           Me_MouseMove 
    '   Description:    Put explanations in the Tips ListBox 
    '
    '   Parameters:
    '                   Standard handler parameters
    ' *********************************************************************************
    Private Sub Me_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove

        ClearDescription(e.X, e.Y)

    End Sub
#End Region

#Region " HANDLER Name : Me_Load"

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        On Error Resume Next
        ' Hint strings are empty until this runs, so focus or mouse events before Load raise empty
        ' hints.
        SetHintVariables()
        ClearDescription(-1, -1)

    End Sub
#End Region

End Class
