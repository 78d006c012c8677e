' Options pane for choosing the spelling dictionary. InitOptions reads the MainDicFile setting and
' maps the file name to a language label. It fills the combo with only those languages whose .lex
' file exists in the dictionary folder, then validates the choice. SaveOptions maps the label back
' to a file name and writes it. The label-to-file pairs live in three places (InitOptions,
' LoadAvailableDictionaries, FileFromCombo), and mouse and focus events drive a 500 ms timer that
' raises ShowHint for the host.
Imports Microsoft.Win32
Imports SolvaRen.CAppSettingsClass
Imports System
Imports System.Timers
Imports SyvoRix.CodeSMART2008_2K3.Globals

Friend Class ctlPane_SP_Languages
    ''' <summary>
    ''' Gates the missing-file message in CheckComboSelectionValidity: while False, a missing
    ''' dictionary still clears the selection, but silently. Nothing in this class sets it, so the
    ''' host must set it once the pane is shown.
    ''' </summary>
    Public bInitDone As Boolean = False

    'Variable used to store the file name of the original language dictionary
    Private m_sMainDic As String = ""
    ''' <summary>
    ''' Last real combo index, restored when the user picks the download pseudo-item so that item
    ''' never stays selected.
    ''' </summary>
    Private m_iLastIndex As Integer

    ''' <summary>
    ''' Registry section under HKCU that holds MainDicFile and MainDicPath.
    ''' </summary>
    Private Const S_REG_KEY As String = "Spelling"

    ''' <summary>
    ''' Display text of the final pseudo-item that opens the download page; FileFromCombo maps it to
    ''' an empty file name.
    ''' </summary>
    Private Const MORE_DICT As String = "<Click here to download more dictionaries>"

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Must run before LoadAvailableDictionaries because that method compares against m_sMainDic.
    ''' Items are appended without clearing, so one call per pane instance keeps the list free of
    ''' duplicates.
    ''' </summary>
    Public Sub InitOptions()
        ' Lower-casing makes the Case labels below match any stored casing. With no setting,
        ' "SpellUs.lex" becomes "spellus.lex" and selects English (U.S.).
        m_sMainDic = LCase$(CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MainDicFile", "SpellUs.lex")))
        Select Case m_sMainDic
            Case "spellcz.lex"
                Me.cmbLang.Text = "Czech"
            Case "spelldan.lex"
                Me.cmbLang.Text = "Danish"
            Case "spellesp.lex"
                Me.cmbLang.Text = "Spanish"
            Case "spellfra.lex"
                Me.cmbLang.Text = "French"
            Case "spellger.lex"
                Me.cmbLang.Text = "German"
            Case "spellita.lex"
                Me.cmbLang.Text = "Italian"
            Case "spellnl.lex"
                Me.cmbLang.Text = "Dutch"
            Case "spellpl.lex"
                Me.cmbLang.Text = "Polish"
            Case "spellsve.lex"
                Me.cmbLang.Text = "Swedish"
            Case "spelluk.lex"
                Me.cmbLang.Text = "English (U.K.)"
            Case "spellus.lex"
                Me.cmbLang.Text = "English (U.S.)"
            Case Else
                ' An unknown file name leaves no selection; the Text set in
                ' LoadAvailableDictionaries can still change it.
                Me.cmbLang.SelectedIndex = -1
        End Select

        LoadAvailableDictionaries()
        CheckComboSelectionValidity()
        ' Records the validated selection as the index to restore if the download item is clicked
        ' first.
        Me.m_iLastIndex = Me.cmbLang.SelectedIndex
    End Sub

    ''' <summary>
    ''' An empty or unrecognised combo text gives "" from FileFromCombo, so the U.S. dictionary is
    ''' saved. For example, after CheckComboSelectionValidity clears a missing German file, this
    ''' writes "SpellUS.lex".
    ''' </summary>
    Public Sub SaveOptions()
        Dim sMainDict As String = ""
        sMainDict = FileFromCombo()
        If sMainDict.Length = 0 Then
            sMainDict = "SpellUS.lex"
        End If

        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "MainDicFile", sMainDict)

    End Sub

    Private Sub LoadAvailableDictionaries()
        Dim sDictPath As String
        Dim sDefault As String
        Dim oComboEng As ComboBox

        ' sDictPath is a fresh local here, so this branch always runs and resolves the folder the
        ' same way as CheckComboSelectionValidity.
        If Len(Trim$(sDictPath)) = 0 Then
            ' Lookup order: Spelling\MainDicPath, then Settings\AppPath, then the folder of the
            ' running assembly.
            sDictPath = CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MainDicPath", _
                g_oAppSettings_HKCU.GetSetting("Settings", "AppPath", "")))
            If sDictPath.Length = 0 Then
                sDictPath = Me.GetType().Assembly.Location
                ' Cuts the path at the last backslash, leaving only the folder of the assembly
                ' file.
                sDictPath = sDictPath.Substring(0, sDictPath.LastIndexOf("\"))
            End If
        End If
        ' Ensures the trailing separator so the file names below can be appended directly.
        If sDictPath.EndsWith("\") = False Then sDictPath = sDictPath & "\"

        oComboEng = Me.cmbLang
        ' Each block adds a language only if its .lex file exists, and marks it as the default
        ' when it matches the stored file, compared case-insensitively. U.S. and U.K. English come
        ' first and the rest follow alphabetically.
        Dim fi As New System.IO.FileInfo(sDictPath & "spellus.lex")
        If (fi.Exists) Then
            oComboEng.Items.Add("English (U.S.)")
            If (StrComp(Me.m_sMainDic, "spellus.lex", CompareMethod.Text) = 0) Then
                sDefault = "English (U.S.)"
            End If
        End If

        fi = New System.IO.FileInfo(sDictPath & "spelluk.lex")
        If (fi.Exists) Then
            oComboEng.Items.Add("English (U.K.)")
            If (StrComp(Me.m_sMainDic, "spelluk.lex", CompareMethod.Text) = 0) Then
                sDefault = "English (U.K.)"
            End If
        End If

        fi = New System.IO.FileInfo(sDictPath & "spellcz.lex")
        If (fi.Exists) Then
            oComboEng.Items.Add("Czech")
            If (StrComp(Me.m_sMainDic, "spellcz.lex", CompareMethod.Text) = 0) Then
                sDefault = "Czech"
            End If
        End If

        fi = New System.IO.FileInfo(sDictPath & "spelldan.lex")
        If (fi.Exists) Then
            oComboEng.Items.Add("Danish")
            If (StrComp(Me.m_sMainDic, "spelldan.lex", CompareMethod.Text) = 0) Then
                sDefault = "Danish"
            End If
        End If

        fi = New System.IO.FileInfo(sDictPath & "spellnl.lex")
        If (fi.Exists) Then
            oComboEng.Items.Add("Dutch")
            If (StrComp(Me.m_sMainDic, "spellnl.lex", CompareMethod.Text) = 0) Then
                sDefault = "Dutch"
            End If
        End If

        fi = New System.IO.FileInfo(sDictPath & "spellfra.lex")
        If (fi.Exists) Then
            oComboEng.Items.Add("French")
            If (StrComp(Me.m_sMainDic, "spellfra.lex", CompareMethod.Text) = 0) Then
                sDefault = "French"
            End If
        End If

        fi = New System.IO.FileInfo(sDictPath & "spellger.lex")
        If (fi.Exists) Then
            oComboEng.Items.Add("German")
            If (StrComp(Me.m_sMainDic, "spellger.lex", CompareMethod.Text) = 0) Then
                sDefault = "German"
            End If
        End If

        fi = New System.IO.FileInfo(sDictPath & "spellita.lex")
        If (fi.Exists) Then
            oComboEng.Items.Add("Italian")
            If (StrComp(Me.m_sMainDic, "spellita.lex", CompareMethod.Text) = 0) Then
                sDefault = "Italian"
            End If
        End If

        fi = New System.IO.FileInfo(sDictPath & "spellpl.lex")
        If (fi.Exists) Then
            oComboEng.Items.Add("Polish")
            If (StrComp(Me.m_sMainDic, "spellpl.lex", CompareMethod.Text) = 0) Then
                sDefault = "Polish"
            End If
        End If

        fi = New System.IO.FileInfo(sDictPath & "spellesp.lex")
        If (fi.Exists) Then
            oComboEng.Items.Add("Spanish")
            If (StrComp(Me.m_sMainDic, "spellesp.lex", CompareMethod.Text) = 0) Then
                sDefault = "Spanish"
            End If
        End If

        fi = New System.IO.FileInfo(sDictPath & "spellsve.lex")
        If (fi.Exists) Then
            oComboEng.Items.Add("Swedish")
            If (StrComp(Me.m_sMainDic, "spellsve.lex", CompareMethod.Text) = 0) Then
                sDefault = "Swedish"
            End If
        End If

        ' Added unconditionally, so the list always has at least this one item; the Count = 1
        ' checks in the combo handlers rely on that.
        oComboEng.Items.Add(MORE_DICT)

        ' If the stored dictionary was not found on disk, sDefault is still Nothing and the combo
        ' text is cleared.
        oComboEng.Text = sDefault

        oComboEng = Nothing

    End Sub

    ''' <summary>
    ''' Builds the full path of the file behind the current label and clears the selection when that
    ''' file is missing. An empty label, such as no selection or the download item, is never
    ''' reported.
    ''' </summary>
    Private Sub CheckComboSelectionValidity()
        Dim sSelectedDict As String = ""
        Dim sDictionaryFolder As String = ""

        Try
            sSelectedDict = FileFromCombo()
            sDictionaryFolder = CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MainDicPath", _
                g_oAppSettings_HKCU.GetSetting("Settings", "AppPath", "")))
            If sDictionaryFolder.Length = 0 Then
                sDictionaryFolder = Me.GetType().Assembly.Location
                sDictionaryFolder = sDictionaryFolder.Substring(0, sDictionaryFolder.LastIndexOf("\"))
            End If

            If sDictionaryFolder.EndsWith("\") = False Then sDictionaryFolder = sDictionaryFolder & "\"

            Dim fi As New System.IO.FileInfo(sDictionaryFolder & sSelectedDict)
            ' Both conditions are needed: with an empty sSelectedDict the path is just the folder,
            ' which must not count as a missing file.
            If sSelectedDict.Length > 0 AndAlso (fi.Exists = False) Then
                'MsgBox will be shown only after form is loaded
                If Me.bInitDone Then
                    MsgBox("The dictionary file: '" & sDictionaryFolder & sSelectedDict & "'" & ControlChars.NewLine & _
                        "could not be found. Please make sure the file exists." & ControlChars.NewLine & _
                        ControlChars.NewLine & _
                        "If you have selected a language different than 'English (U.S.)' then" & ControlChars.NewLine & _
                        "please make sure you have downloaded and correctly installed the" & ControlChars.NewLine & _
                        "'CodeSMART Extended Dictionaries' additional package as explained" & ControlChars.NewLine & _
                        "below the language selection combo-box.", 0, "CodeSMART")
                End If

                'fall back to english dictionary
                Me.cmbLang.SelectedIndex = -1
            End If
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while checking selected dictionary validity.", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Reverse of the mapping in InitOptions; the labels must match the strings added in
    ''' LoadAvailableDictionaries exactly. Any other text, including MORE_DICT or an empty string,
    ''' yields "".
    ''' </summary>
    Private Function FileFromCombo() As String
        Dim sMainDict As String = ""
        Dim sLang As String = ""

        sLang = Me.cmbLang.Text
        Select Case sLang
            Case "Czech"
                sMainDict = "spellcz.lex"
            Case "Danish"
                sMainDict = "spelldan.lex"
            Case "Spanish"
                sMainDict = "spellesp.lex"
            Case "French"
                sMainDict = "spellfra.lex"
            Case "German"
                sMainDict = "spellger.lex"
            Case "Italian"
                sMainDict = "spellita.lex"
            Case "Dutch"
                sMainDict = "spellnl.lex"
            Case "Polish"
                sMainDict = "spellpl.lex"
            Case "Swedish"
                sMainDict = "spellsve.lex"
            Case "English (U.K.)"
                sMainDict = "spelluk.lex"
            Case "English (U.S.)"
                sMainDict = "spellus.lex"
        End Select

        Return sMainDict

    End Function

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            ' Starts a browser on the dictionary download page; any failure to start is reported
            ' to the user rather than thrown.
            Process.Start("IExplore.exe", "http://www.dictionaries.example/CsExtDict.exe")

        Catch ex As Exception
            Utils.ExceptionMessage("Exception while accessing the SyvoRix home page.", ex)
        End Try

    End Sub

    Private Sub cmbLang_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLang.Enter
        ' Focus shows the combo's hint at once, bypassing the delay timer.
        RaiseEvent ShowHint(sHintcmbLang)
    End Sub

    ''' <summary>
    ''' Mirrors the download-item handling of SelectedIndexChanged for clicks that do not change the
    ''' index. It then stores whatever index is current as the new restore point.
    ''' </summary>
    Private Sub cmbLang_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLang.Click
        If Me.cmbLang.Text = MORE_DICT Then
            'open the dictionaries download page
            Try
                Process.Start("IExplore.exe", "http://www.dictionaries.example/CsExtDict.exe")

            Catch ex As Exception
                Utils.ExceptionMessage("Exception while accessing the SyvoRix home page.", ex)
            End Try

            'ignore the link selection
            If Me.cmbLang.Items.Count = 1 Then
                'special condition for a combo with only 1 item
                Me.cmbLang.SelectedIndex = -1
            Else
                ' Setting SelectedIndex here raises SelectedIndexChanged, which validates the
                ' restored item and records it in m_iLastIndex.
                Me.cmbLang.SelectedIndex = Me.m_iLastIndex
            End If
        End If
        ' Stored after any revert, so m_iLastIndex never holds the download item's index.
        Me.m_iLastIndex = Me.cmbLang.SelectedIndex

    End Sub

    ''' <summary>
    ''' Runs for user and code changes alike. If the download item is chosen, it opens the page and
    ''' reverts. It then validates the resulting selection and records it as the new restore point.
    ''' </summary>
    Private Sub cmbLang_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLang.SelectedIndexChanged
        If Me.cmbLang.Text = MORE_DICT Then
            'open the dictionaries download page
            Try
                Process.Start("IExplore.exe", "http://www.dictionaries.example/CsExtDict.exe")

            Catch ex As Exception
                Utils.ExceptionMessage("Exception while accessing the SyvoRix home page.", ex)
            End Try

            'ignore the link selection
            If Me.cmbLang.Items.Count = 1 Then
                'special condition for a combo with only 1 item
                Me.cmbLang.SelectedIndex = -1
            Else
                ' This assignment re-enters this handler with the restored item; the outer call
                ' then validates again and stores the same index.
                Me.cmbLang.SelectedIndex = Me.m_iLastIndex
            End If
        End If

        ' Runs after any revert, so the check applies to a real language or to no selection.
        CheckComboSelectionValidity()

        Me.m_iLastIndex = Me.cmbLang.SelectedIndex

    End Sub

    '===================================================================================
    ' Raise Tooltip descriptions on label hover so the user can learn what a setting does
    '===================================================================================
    Private Sub SetHintVariables()
        ' Must run before any hover or focus event uses sHintcmbLang; Me_Load calls it first.
        sHintcmbLang = "Select the dictionary used by the spelling checker subsystem."
    End Sub

    ''' <summary>
    ''' Hint waiting for the timer; Nothing until the first SetDelayedHint call, and "" means show
    ''' the generic text.
    ''' </summary>
    Private sDelayedHint As String
    Private sHintcmbLang As String

    Private Sub cmbLang_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbLang.MouseMove
        ' Each mouse move over the combo offers its hint; SetDelayedHint drops it when it is
        ' already pending.
        SetDelayedHint(e.X, e.Y, sHintcmbLang)
    End Sub

    ''' <summary>
    ''' Passing no hint selects the generic message after the delay.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Repeated events at the same coordinates with the same hint are ignored, and (-1, -1)
        ' always passes.
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Exit Sub

        ' In VB, "" equals Nothing, so a first call with no hint passes only because sDelayedHint
        ' is still Nothing. Example: Me_Load's (-1, -1) call stores "" and arms the timer; later
        ' pane moves with "" then exit here.
        If sDelayedHint IsNot Nothing AndAlso sHint = sDelayedHint Then
            'do not set a hint again if already set
            Exit Sub
        End If

        ' A new hint replaces the pending one, so only the last hint within the delay is shown.
        sDelayedHint = sHint

        ' The timer is created lazily on first use and reused afterwards.
        If oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint = New System.Timers.Timer
            oTmrDelayedHint.Interval = 500
            oTmrDelayedHint.SynchronizingObject = Me
        End If

        ' Stop then Start restarts the 500 ms countdown, so rapid changes show only after the
        ' mouse settles.
        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Start()
    End Sub

    'Show a default tooltip if no control specific tooltip is displayed
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' SynchronizingObject is the pane, so this runs on the UI thread and ShowHint handlers
    ''' are called on the UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        'Show the specific control hint, if available and needed
        On Error Resume Next
        ' One-shot: stopped on the first tick, so it fires again only when SetDelayedHint re-arms
        ' it.
        oTmrDelayedHint.Stop()

        ' If sDelayedHint were Nothing, this line would raise an error, which On Error Resume Next
        ' skips; only SetDelayedHint starts the timer, and it sets the field first.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    'Prevent multiple execution with same information
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        ' Static locals keep the last coordinates across calls and start at 0, so a first call at
        ' (0, 0) already returns False.
        Static lastX As Integer
        Static lastY As Integer

        'Calling ShowDescription without parameters always allows a description to be fired
        If X = -1 And Y = -1 Then
            ShowDescription = True
            Exit Function
        End If

        ' Compares and then records, so each call updates the stored position as a side effect,
        ' even when SetDelayedHint exits afterwards.
        If lastX = X And lastY = Y Then
            ShowDescription = False
            Exit Function
        Else
            lastX = X
            lastY = Y
            ShowDescription = True
            Exit Function
        End If
    End Function

    Public Event ShowHint(ByVal HintMsg As String)

    ''' <summary>
    ''' Moving over the pane background, outside any control, falls back to the generic hint.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Stops and releases the timer so Elapsed cannot fire on the disposed pane.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        SetHintVariables()
        ' The (-1, -1) pair always passes the position check, so the generic hint appears 500 ms
        ' after load.
        ClearDescription(-1, -1)
    End Sub
End Class
