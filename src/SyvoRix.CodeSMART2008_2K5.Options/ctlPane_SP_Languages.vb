' Lets the user pick the spelling checker's dictionary language, and shows delayed hint text while
' the mouse moves over the pane. InitOptions reads the stored dictionary file name, fills the
' combo with one entry per .lex file found in the dictionary folder, then validates the selection;
' SaveOptions writes the chosen file name back. FileFromCombo and the Select Case in InitOptions
' map between display names and file names in both directions. m_iLastIndex lets a click on the
' download entry fall back to the previous language. A restartable 500 ms timer turns mouse
' movement into ShowHint events.
#Region "Namespace list"
Option Strict On
Option Explicit On 

Imports System.IO
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Globals.Constants
#End Region

Friend Class ctlPane_SP_Languages

    ''' <summary>
    ''' Carries the text a host should display as the current explanation, either a control's hint
    ''' or the pane's generic text.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)
    ''' <summary>
    ''' While False, CheckComboSelectionValidity clears a missing dictionary's selection silently
    ''' instead of showing a message box.
    ''' </summary>
    Public bInitDone As Boolean = False

#Region "Control members"
    ''' <summary>
    ''' Stored dictionary file name, lowercased so it matches the lowercase Case labels and StrComp
    ''' checks.
    ''' </summary>
    Private m_sMainDic As String = ""
    ''' <summary>
    ''' Index of the last real selection, restored when the user picks the download entry.
    ''' </summary>
    Private m_iLastIndex As Integer
#End Region

#Region "Constants"
    Private Const S_REG_KEY As String = "Spelling"
    Private Const MORE_DICT As String = "<Click here to download more dictionaries>"
#End Region

#Region "Private methods"
    Public Sub InitOptions()

        ' A stored value of "SpellGer.lex" becomes "spellger.lex" and selects "German"; an unknown
        ' name leaves no selection.
        m_sMainDic = LCase$(CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MainDicFile", "SpellUs.lex")))

        Select Case m_sMainDic
            Case "spellcz.lex"
                cmbLang.Text = "Czech"
            Case "spelldan.lex"
                cmbLang.Text = "Danish"
            Case "spellesp.lex"
                cmbLang.Text = "Spanish"
            Case "spellfra.lex"
                cmbLang.Text = "French"
            Case "spellger.lex"
                cmbLang.Text = "German"
            Case "spellita.lex"
                cmbLang.Text = "Italian"
            Case "spellnl.lex"
                cmbLang.Text = "Dutch"
            Case "spellpl.lex"
                cmbLang.Text = "Polish"
            Case "spellsve.lex"
                cmbLang.Text = "Swedish"
            Case "spelluk.lex"
                cmbLang.Text = "English (U.K.)"
            Case "spellus.lex"
                cmbLang.Text = "English (U.S.)"
            Case Else
                cmbLang.SelectedIndex = -1
        End Select

        ' Loading the items resets the text to the stored language only if its file exists, so the
        ' check that follows sees the final state.
        Call LoadAvailableDictionaries()
        Call CheckComboSelectionValidity()
        m_iLastIndex = cmbLang.SelectedIndex
    End Sub

    Public Sub SaveOptions()
        Dim sFile As String = ""
        sFile = FileFromCombo()
        ' With no language chosen, or the download entry selected, FileFromCombo returns "" and
        ' the U.S. English file is stored.
        If sFile.Length = 0 Then sFile = "SpellUS.lex"
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "MainDicFile", CObj(sFile))
    End Sub

    Private Sub LoadAvailableDictionaries()
        Dim oFile As FileInfo
        Dim sRet As String = ""

        ' The folder is looked up in order: the MainDicPath setting, then the Settings AppPath
        ' value, then the folder of this assembly. For a location "dir\pane.dll" the last case
        ' yields "dir", and a trailing backslash is then added, giving "dir\".
        Dim sAppPath As String = CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MainDicPath", g_oAppSettings_HKCU.GetSetting("Settings", "AppPath", "")))
        If sAppPath.Length = 0 Then
            sAppPath = Me.GetType().Assembly.Location
            sAppPath = sAppPath.Substring(0, sAppPath.LastIndexOf("\"))
        End If

        If Not sAppPath.EndsWith("\") Then sAppPath &= "\"

        ' Only dictionaries whose file exists get an entry, with the two English entries first.
        ' sRet remembers which one matches the stored file, case-insensitively.
        With cmbLang
            'English:
            oFile = New FileInfo(sAppPath & "spellus.lex")
            If oFile.Exists Then
                .Items.Add("English (U.S.)")
                If StrComp(m_sMainDic, "spellus.lex", CompareMethod.Text) = 0 Then sRet = "English (U.S.)"
            End If

            oFile = New FileInfo(sAppPath & "spelluk.lex")
            If oFile.Exists Then
                .Items.Add("English (U.K.)")
                If StrComp(m_sMainDic, "spelluk.lex", CompareMethod.Text) = 0 Then sRet = "English (U.K.)"
            End If

            oFile = New FileInfo(sAppPath & "spellcz.lex")
            If oFile.Exists Then
                .Items.Add("Czech")
                If StrComp(m_sMainDic, "spellcz.lex", CompareMethod.Text) = 0 Then sRet = "Czech"
            End If

            oFile = New FileInfo(sAppPath & "spelldan.lex")
            If oFile.Exists Then
                .Items.Add("Danish")
                If StrComp(m_sMainDic, "spelldan.lex", CompareMethod.Text) = 0 Then sRet = "Danish"
            End If

            oFile = New FileInfo(sAppPath & "spellnl.lex")
            If oFile.Exists Then
                .Items.Add("Dutch")
                If StrComp(m_sMainDic, "spellnl.lex", CompareMethod.Text) = 0 Then sRet = "Dutch"
            End If

            oFile = New FileInfo(sAppPath & "spellfra.lex")
            If oFile.Exists Then
                .Items.Add("French")
                If StrComp(m_sMainDic, "spellfra.lex", CompareMethod.Text) = 0 Then sRet = "French"
            End If

            oFile = New FileInfo(sAppPath & "spellger.lex")
            If oFile.Exists Then
                .Items.Add("German")
                If StrComp(m_sMainDic, "spellger.lex", CompareMethod.Text) = 0 Then sRet = "German"
            End If

            oFile = New FileInfo(sAppPath & "spellita.lex")
            If oFile.Exists Then
                .Items.Add("Italian")
                If StrComp(m_sMainDic, "spellita.lex", CompareMethod.Text) = 0 Then sRet = "Italian"
            End If

            oFile = New FileInfo(sAppPath & "spellpl.lex")
            If oFile.Exists Then
                .Items.Add("Polish")
                If StrComp(m_sMainDic, "spellpl.lex", CompareMethod.Text) = 0 Then sRet = "Polish"
            End If

            oFile = New FileInfo(sAppPath & "spellesp.lex")
            If oFile.Exists Then
                .Items.Add("Spanish")
                If StrComp(m_sMainDic, "spellesp.lex", CompareMethod.Text) = 0 Then sRet = "Spanish"
            End If

            oFile = New FileInfo(sAppPath & "spellsve.lex")
            If oFile.Exists Then
                .Items.Add("Swedish")
                If StrComp(m_sMainDic, "spellsve.lex", CompareMethod.Text) = 0 Then sRet = "Swedish"
            End If

            ' The download entry is always added last, so with no dictionary files it is the only
            ' item.
            .Items.Add(MORE_DICT)
            ' If the stored dictionary's file was not found, sRet is "" and the combo shows no
            ' language.
            .Text = sRet
        End With

    End Sub

    ''' <summary>
    ''' Uses the same folder lookup as LoadAvailableDictionaries and clears the selection when the
    ''' chosen language's file is missing. An empty file name, meaning no language or the download
    ''' entry, is not checked.
    ''' </summary>
    Private Sub CheckComboSelectionValidity()
        Dim sFile As String = ""
        Dim sAppPath As String = ""
        Dim oFile As FileInfo
        Try
            sFile = FileFromCombo()
            sAppPath = CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MainDicPath", g_oAppSettings_HKCU.GetSetting("Settings", "AppPath", "")))
            If sAppPath.Length = 0 Then
                sAppPath = Me.GetType().Assembly.Location
                sAppPath = sAppPath.Substring(0, sAppPath.LastIndexOf("\"))
            End If

            If Not sAppPath.EndsWith("\") Then sAppPath &= "\"

            oFile = New FileInfo(sAppPath & sFile)
            If sFile.Length > 0 AndAlso Not oFile.Exists Then
                If bInitDone Then MsgBox("The dictionary file: '" & sAppPath & sFile & "'" & vbCrLf & _
                        "could not be found. Please make sure the file exists." & vbCrLf & vbCrLf & _
                        "If you have selected a language different than 'English (U.S.)' then" & vbCrLf & _
                        "please make sure you have downloaded and correctly installed the" & vbCrLf & _
                        "'CodeSMART Extended Dictionaries' additional package as explained" & vbCrLf & _
                        "below the language selection combo-box.", MsgBoxStyle.OkOnly, "CodeSMART")
                ' Clearing the index changes the selection, which raises SelectedIndexChanged and
                ' runs this check again.
                cmbLang.SelectedIndex = -1
            End If


        Catch ex As Exception
            CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while checking selected dictionary validity.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns "" for any text that is not a known language name, including the download entry.
    ''' </summary>
    Private Function FileFromCombo() As String
        Dim sRet As String = ""
        Select Case cmbLang.Text
            Case "Czech"
                sRet = "spellcz.lex"
            Case "Danish"
                sRet = "spelldan.lex"
            Case "Spanish"
                sRet = "spellesp.lex"
            Case "French"
                sRet = "spellfra.lex"
            Case "German"
                sRet = "spellger.lex"
            Case "Italian"
                sRet = "spellita.lex"
            Case "Dutch"
                sRet = "spellnl.lex"
            Case "Polish"
                sRet = "spellpl.lex"
            Case "Swedish"
                sRet = "spellsve.lex"
            Case "English (U.K.)"
                sRet = "spelluk.lex"
            Case "English (U.S.)"
                sRet = "spellus.lex"
        End Select

        Return sRet
    End Function
#End Region

#Region "Control events"
    ''' <summary>
    ''' Starts an external process that opens the extended dictionary download address; any failure
    ''' is only reported.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            Process.Start("IExplore.exe", "http://www.dictionaries.example/CsExtDict.exe")
        Catch ex As Exception
            CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while accessing the SyvoRix home page.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Picking the download entry opens the download and then puts back the previous selection. If
    ''' the download entry is the only item, no selection is left.
    ''' </summary>
    Private Sub cmbLang_Click(sender As Object, e As EventArgs) Handles cmbLang.Click
        If cmbLang.Text = MORE_DICT Then
            Try
                Process.Start("IExplore.exe", "http://www.dictionaries.example/CsExtDict.exe")
            Catch ex As Exception
                CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while accessing the SyvoRix home page.", ex)
            End Try
            If cmbLang.Items.Count = 1 Then
                cmbLang.SelectedIndex = -1
            Else
                cmbLang.SelectedIndex = m_iLastIndex
            End If
        End If

        ' Records the index after any restore, so a later pick of the download entry returns here.
        m_iLastIndex = cmbLang.SelectedIndex
    End Sub

    ''' <summary>
    ''' Repeats the Click logic because a keyboard selection raises only this event. Setting
    ''' SelectedIndex back to m_iLastIndex raises this event again, this time for a language, so the
    ''' nested call validates it and ends.
    ''' </summary>
    Private Sub cmbLang_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLang.SelectedIndexChanged
        If cmbLang.Text = MORE_DICT Then
            Try
                Process.Start("IExplore.exe", "http://www.dictionaries.example/CsExtDict.exe")
            Catch ex As Exception
                CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while accessing the SyvoRix home page.", ex)
            End Try
            If cmbLang.Items.Count = 1 Then
                cmbLang.SelectedIndex = -1
            Else
                cmbLang.SelectedIndex = m_iLastIndex
            End If
        End If
        ' Every change is re-validated, so picking a language whose file has vanished clears it
        ' again.
        Call CheckComboSelectionValidity()
        m_iLastIndex = cmbLang.SelectedIndex
    End Sub
#End Region

#Region "Methods for displaying spelling language combo-box tip window"
    ''' <summary>
    ''' Created on first use; its Elapsed event publishes the pending hint.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    ''' <summary>
    ''' Hint waiting for the timer; "" stands for the pane's generic text.
    ''' </summary>
    Private sDelayedHint As String
    ''' <summary>
    ''' Filled by SetHintVariables on load and empty until then.
    ''' </summary>
    Private sHintcmbLang As String

    ''' <summary>
    ''' Keyboard focus shows the combo's hint at once, with no delay.
    ''' </summary>
    Private Sub cmbLang_Enter(sender As Object, e As EventArgs) Handles cmbLang.Enter
        RaiseEvent ShowHint(sHintcmbLang)
    End Sub

    Private Sub SetHintVariables()
        sHintcmbLang = "Select the dictionary used by the spelling checker subsystem."
    End Sub

    Private Sub cmbLang_MouseMove(sender As Object, e As MouseEventArgs) Handles cmbLang.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmbLang)
    End Sub

    ''' <summary>
    ''' Moving over the pane background requests the empty hint, which later shows the generic text.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Each time a different hint is requested, the 500 ms countdown starts over. For example,
    ''' moving from the combo onto the pane switches the pending hint to "" and restarts the timer,
    ''' so the generic text appears only after the cursor has moved for 500 ms without asking for
    ''' another hint.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' A repeated position with the same hint does nothing. A new position with the same hint
        ' also falls through, but the next check skips it, so the running countdown is not
        ' restarted.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Return

        ' In VB, Nothing compares equal to "", so the Load call with an empty hint is let through
        ' explicitly and starts the timer.
        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
            sDelayedHint = sHint

            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If

            ' Stopping before starting resets any countdown in progress.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' The timer auto-resets, so stopping it here makes each hint fire once. Since the
        ' SynchronizingObject is the pane, this handler runs on the UI thread, and ShowHint
        ' handlers run there too.
        oTmrDelayedHint.Stop()

        ' sDelayedHint is always assigned before the timer starts, so it holds a string here.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ''' <summary>
    ''' Returns False only when the position equals the last one recorded. The statics start at 0,
    ''' and the -1, -1 call does not update them.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static iLastX As Integer
        Static iLastY As Integer
        If X = -1 And Y = -1 Then
            ' Called only once from Form_Load to clear any description
            ShowDescription = True
        ElseIf iLastX = X And iLastY = Y Then
            ' iLastX and iLastY are the Cursor Column and Cursor Row of the last time we were called
            ' skip the processing since the cursor has not moved
            ShowDescription = False
        Else
            iLastX = X
            iLastY = Y
            ShowDescription = True
        End If
    End Function

    ''' <summary>
    ''' The pane's mouse coordinates share the same last-position statics as the combo's
    ''' coordinates.
    ''' </summary>
    Private Sub Me_MouseMove(sender As Object, e As MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Hint texts are set first. The -1, -1 call then starts the timer with an empty hint, so the
    ''' generic text appears shortly after load.
    ''' </summary>
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub
#End Region
End Class
