' Lets the user pick the spelling checker's main dictionary and stores the choice as a file name
' in a per-user settings object. InitOptions reads the stored name and fills the language combo
' with only those languages whose .lex file exists in the dictionary folder. It then selects the
' stored language and checks that its file exists. SaveOptions turns the combo text back into a
' file name and writes it. The combo's last entry is a download link, not a language, so choosing
' it opens the download page and rolls the selection back to m_iLastIndex. A 500 ms timer, shared
' by the mouse-move handlers, delays hint text so ShowHint is raised only when the pointer rests
' on an element.
Option Strict Off
Option Explicit On

Imports System.IO
Imports EnvDTE
Imports EnvDTE80
Imports VB = Microsoft.VisualBasic

Imports DraraRen

Friend Class ctlPane_SP_Languages

    'local event used to send messages back to the options dialog parent
    Public Event ShowHint(ByVal HintMsg As String)

    ''' <summary>
    ''' While False, CheckComboSelectionValidity clears a missing dictionary selection without
    ''' showing its message box; this class only reads the flag.
    ''' </summary>
    Public bInitDone As Boolean = False
    ''' <summary>
    ''' Lowercased dictionary file name from settings; LoadAvailableDictionaries compares each file
    ''' it finds against it to choose the initial combo text.
    ''' </summary>
    Private m_sMainDic As String = ""
    ''' <summary>
    ''' Index of the last real language choice, restored when the user picks the download entry; -1
    ''' means nothing selected.
    ''' </summary>
    Private m_iLastIndex As Integer
    ''' <summary>
    ''' Settings section holding both MainDicFile and MainDicPath.
    ''' </summary>
    Private Const S_REG_KEY As String = "Spelling"
    ''' <summary>
    ''' Sentinel item appended after the languages; FileFromCombo maps it to an empty name, so it is
    ''' never saved as a dictionary.
    ''' </summary>
    Private Const MORE_DICT As String = "<Click here to download more dictionaries>"

#Region " Load CodeSMART settings from registry "

    ''' <summary>
    ''' The text set by the Select is provisional: LoadAvailableDictionaries overwrites it with the
    ''' language actually found on disk, so a stored file missing from the folder ends with no
    ''' selection.
    ''' </summary>
    Public Sub InitOptions()

        ' LCase lets the Select and the later StrComp checks ignore stored casing; the default
        ' "SpellUS.lex" written by SaveOptions comes back as "spellus.lex" and selects English
        ' (U.S.).
        m_sMainDic = LCase(CStr(GlobalTypes.g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MainDicFile", "SpellUs.lex")))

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

            ' An unknown stored name leaves the combo empty, and SaveOptions would then write the
            ' U.S. default.
            Case Else
                cmbLang.SelectedIndex = -1

        End Select

        ' Items are loaded before the validity check, and m_iLastIndex is captured last, so a
        ' later rollback returns to this checked start state.
        LoadAvailableDictionaries()
        CheckComboSelectionValidity()
        m_iLastIndex = cmbLang.SelectedIndex

    End Sub

#End Region

#Region " Save CodeSMART settings to registry "

    ''' <summary>
    ''' An empty mapping happens when the combo is blank or shows the download entry; in both cases
    ''' the U.S. file is stored instead.
    ''' </summary>
    Public Sub SaveOptions()
        Dim sOutMainDic As String = ""

        sOutMainDic = FileFromCombo()
        If sOutMainDic.Length = 0 Then
            sOutMainDic = "SpellUS.lex"
        End If

        GlobalTypes.g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "MainDicFile", sOutMainDic)

    End Sub

#End Region

#Region " Load available dictionaries from CodeSMARTs installation folder "

    ''' <summary>
    ''' Probes a fixed list of file names in a fixed display order and adds a language only if its
    ''' file exists; the download entry is always added last, so with no dictionaries found the list
    ''' holds exactly one item, which the combo handlers test with Count = 1.
    ''' </summary>
    Private Sub LoadAvailableDictionaries()
        Dim sMainDicPath As String
        Dim fiDict As FileInfo
        Dim sSelectedDic As String = ""

        ' Folder lookup falls back from MainDicPath to Settings/AppPath, and when both are empty,
        ' to this assembly's own folder.
        sMainDicPath = CStr(GlobalTypes.g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MainDicPath", _
                                                               GlobalTypes.g_oAppSettings_HKCU.GetSetting("Settings", "AppPath", "")))
        If sMainDicPath.Length = 0 Then
            sMainDicPath = Me.GetType.Assembly.Location
            ' For example, "C:\Addin\bin\Tool.dll" becomes "C:\Addin\bin", and the next line
            ' appends the backslash so file names can be concatenated directly.
            sMainDicPath = sMainDicPath.Substring(0, sMainDicPath.LastIndexOf("\"))
        End If
        If Not sMainDicPath.EndsWith("\") Then sMainDicPath = sMainDicPath + "\"

        With cmbLang

            fiDict = New FileInfo(sMainDicPath & "spellus.lex")
            If fiDict.Exists Then
                .Items.Add("English (U.S.)")
                If StrComp(m_sMainDic, "spellus.lex", CompareMethod.Text) = 0 Then
                    sSelectedDic = "English (U.S.)"
                End If
            End If

            fiDict = New FileInfo(sMainDicPath & "spelluk.lex")
            If fiDict.Exists Then
                .Items.Add("English (U.K.)")
                If StrComp(m_sMainDic, "spelluk.lex", CompareMethod.Text) = 0 Then
                    sSelectedDic = "English (U.K.)"
                End If
            End If

            fiDict = New FileInfo(sMainDicPath & "spellcz.lex")
            If fiDict.Exists Then
                .Items.Add("Czech")
                If StrComp(m_sMainDic, "spellcz.lex", CompareMethod.Text) = 0 Then
                    sSelectedDic = "Czech"
                End If
            End If

            fiDict = New FileInfo(sMainDicPath & "spelldan.lex")
            If fiDict.Exists Then
                .Items.Add("Danish")
                If StrComp(m_sMainDic, "spelldan.lex", CompareMethod.Text) = 0 Then
                    sSelectedDic = "Danish"
                End If
            End If

            fiDict = New FileInfo(sMainDicPath & "spellnl.lex")
            If fiDict.Exists Then
                .Items.Add("Dutch")
                If StrComp(m_sMainDic, "spellnl.lex", CompareMethod.Text) = 0 Then
                    sSelectedDic = "Dutch"
                End If
            End If

            fiDict = New FileInfo(sMainDicPath & "spellfra.lex")
            If fiDict.Exists Then
                .Items.Add("French")
                If StrComp(m_sMainDic, "spellfra.lex", CompareMethod.Text) = 0 Then
                    sSelectedDic = "French"
                End If
            End If

            fiDict = New FileInfo(sMainDicPath & "spellger.lex")
            If fiDict.Exists Then
                .Items.Add("German")
                If StrComp(m_sMainDic, "spellger.lex", CompareMethod.Text) = 0 Then
                    sSelectedDic = "German"
                End If
            End If

            fiDict = New FileInfo(sMainDicPath & "spellita.lex")
            If fiDict.Exists Then
                .Items.Add("Italian")
                If StrComp(m_sMainDic, "spellita.lex", CompareMethod.Text) = 0 Then
                    sSelectedDic = "Italian"
                End If
            End If

            fiDict = New FileInfo(sMainDicPath & "spellpl.lex")
            If fiDict.Exists Then
                .Items.Add("Polish")
                If StrComp(m_sMainDic, "spellpl.lex", CompareMethod.Text) = 0 Then
                    sSelectedDic = "Polish"
                End If
            End If

            fiDict = New FileInfo(sMainDicPath & "spellesp.lex")
            If fiDict.Exists Then
                .Items.Add("Spanish")
                If StrComp(m_sMainDic, "spellesp.lex", CompareMethod.Text) = 0 Then
                    sSelectedDic = "Spanish"
                End If
            End If

            fiDict = New FileInfo(sMainDicPath & "spellsve.lex")
            If fiDict.Exists Then
                .Items.Add("Swedish")
                If StrComp(m_sMainDic, "spellsve.lex", CompareMethod.Text) = 0 Then
                    sSelectedDic = "Swedish"
                End If
            End If

            .Items.Add(MORE_DICT)

            ' sSelectedDic stays empty when the stored file was not found, which clears the text
            ' InitOptions set earlier.
            .Text = sSelectedDic
        End With

        fiDict = Nothing
    End Sub

    ''' <summary>
    ''' Resolves the same folder as LoadAvailableDictionaries and tests whether the selected
    ''' language's file exists; an empty name is skipped because the FileInfo would then point at
    ''' the folder itself.
    ''' </summary>
    Private Sub CheckComboSelectionValidity()
        Dim sCombo As String = ""
        Dim sMainPath As String = ""
        Dim diDic As FileInfo

        Try
            sCombo = FileFromCombo()

            sMainPath = CStr(GlobalTypes.g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MainDicPath", _
                                                   GlobalTypes.g_oAppSettings_HKCU.GetSetting("Settings", "AppPath", "")))
            If sMainPath.Length = 0 Then
                sMainPath = Me.GetType.Assembly.Location
                sMainPath = sMainPath.Substring(0, sMainPath.LastIndexOf("\"))
            End If
            If Not sMainPath.EndsWith("\") Then sMainPath = sMainPath + "\"

            diDic = New FileInfo(sMainPath & sCombo)

            If (sCombo.Length > 0) Then
                If Not diDic.Exists Then
                    If bInitDone Then
                        MsgBox("The dictionary file: '" & sMainPath & sCombo & "'" & _
                               vbCrLf & "could not be found. Please make sure the file exists." & _
                               vbCrLf & vbCrLf & _
                               "If you have selected a language different than 'English (U.S.)' then" & vbCrLf & _
                               "please make sure you have downloaded and correctly installed the" & vbCrLf & _
                               "'CodeSMART Extended Dictionaries' additional package as explained" & vbCrLf & _
                               "below the language selection combo-box.", vbOKOnly, "CodeSMART")
                    End If
                    ' After clearing, the combo text maps to no file, so SaveOptions falls back to
                    ' the U.S. default.
                    cmbLang.SelectedIndex = -1
                End If
            End If

        Catch ex As Exception
            ' Failures go to the shared exception helper instead of propagating into the options
            ' dialog.
            SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Exception while checking selected dictionary validity.", ex)

        End Try
    End Sub

#End Region

#Region " Gets dictionary filename from combo box selection "

    ''' <summary>
    ''' Inverse of the mapping in InitOptions; it matches the display text exactly, and any other
    ''' text, including the download entry or blank, returns an empty name.
    ''' </summary>
    Private Function FileFromCombo() As String
        FileFromCombo = ""
        Dim sCombo As String = cmbLang.Text

        Select Case sCombo
            Case "Czech"
                FileFromCombo = "spellcz.lex"
            Case "Danish"
                FileFromCombo = "spelldan.lex"
            Case "Spanish"
                FileFromCombo = "spellesp.lex"
            Case "French"
                FileFromCombo = "spellfra.lex"
            Case "German"
                FileFromCombo = "spellger.lex"
            Case "Italian"
                FileFromCombo = "spellita.lex"
            Case "Dutch"
                FileFromCombo = "spellnl.lex"
            Case "Polish"
                FileFromCombo = "spellpl.lex"
            Case "Swedish"
                FileFromCombo = "spellsve.lex"
            Case "English (U.K.)"
                FileFromCombo = "spelluk.lex"
            Case "English (U.S.)"
                FileFromCombo = "spellus.lex"

            Case Else 'leave blank

        End Select
    End Function

#End Region

#Region " Link label "

    ''' <summary>
    ''' Opens the dictionaries download page by starting an external browser process; a launch
    ''' failure is reported, not thrown.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            System.Diagnostics.Process.Start("IExplore.exe", "http://www.vendor.example/CsExtDict.exe")
        Catch ex As Exception
            SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Exception while accessing the SyvoRix home page.", ex)

        End Try
    End Sub

#End Region

#Region " cmbLang "

    ''' <summary>
    ''' Worked example: items [English (U.S.), German, download] with m_iLastIndex 1; picking index
    ''' 2 opens the page and sets the index back to 1, and the last line records 1 again.
    ''' </summary>
    Private Sub cmbLang_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLang.Click
        If (cmbLang.Text = MORE_DICT) Then
            Try
                System.Diagnostics.Process.Start("IExplore.exe", "http://www.vendor.example/CsExtDict.exe")
            Catch ex As Exception
                SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Exception while accessing the SyvoRix home page.", ex)

            End Try
            ' One item means only the download entry exists, so there is no language to return to.
            If cmbLang.Items.Count = 1 Then
                cmbLang.SelectedIndex = -1
            Else
                cmbLang.SelectedIndex = m_iLastIndex
            End If
        End If

        m_iLastIndex = cmbLang.SelectedIndex
    End Sub

    ''' <summary>
    ''' Repeats the Click rollback, then validates whatever selection remains; setting SelectedIndex
    ''' here raises this handler again for the restored item, which passes through the same check.
    ''' </summary>
    Private Sub cmbLang_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLang.SelectedIndexChanged
        If (cmbLang.Text = MORE_DICT) Then
            Try
                System.Diagnostics.Process.Start("IExplore.exe", "http://www.vendor.example/CsExtDict.exe")
            Catch ex As Exception
                SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Exception while accessing the SyvoRix home page.", ex)

            End Try
            If cmbLang.Items.Count = 1 Then
                cmbLang.SelectedIndex = -1
            Else
                cmbLang.SelectedIndex = m_iLastIndex
            End If
        End If

        CheckComboSelectionValidity()
        m_iLastIndex = cmbLang.SelectedIndex

    End Sub

    ''' <summary>
    ''' Gaining focus shows the combo's hint at once, bypassing the delay timer.
    ''' </summary>
    Private Sub cmbLang_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLang.Enter
        RaiseEvent ShowHint(sHintcmbLang)
    End Sub


#End Region

#Region " Tooltips handling functions & sub "
    ''' <summary>
    ''' Created lazily by the first SetDelayedHint call and released in Me_Disposed.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As Timers.Timer
    ''' <summary>
    ''' sDelayedHint starts as Nothing, which lets the first SetDelayedHint call through;
    ''' sHintcmbLang is filled by SetHintVariables on load.
    ''' </summary>
    Dim sDelayedHint, sHintcmbLang As String

    Private Sub SetHintVariables()

        sHintcmbLang = "Select the dictionary used by the spelling checker subsystem."

    End Sub

    Private Sub cmbLang_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbLang.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmbLang)
    End Sub


    ''' <summary>
    ''' An empty hint makes the Elapsed handler show the generic prompt.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Or, unlike OrElse, always evaluates ShowDescription, so the pointer position is recorded on
    ''' every call. Example: on load, (-1, -1, "") with sDelayedHint Nothing passes, stores "" and
    ''' starts the timer; moving onto the combo passes its hint text, which differs from "", and
    ''' restarts it.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' The timer only restarts when the hint text changes.
        ' Repeated MouseMove events with the same text do not keep postponing the hint.
        If ((ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint)) AndAlso (sDelayedHint Is Nothing OrElse sHint <> sDelayedHint)) Then
            'Don't show anything when we just landed under the button we need
            'this (otherwise duplicate tooltips will pop-up)
            sDelayedHint = sHint

            If (oTmrDelayedHint Is Nothing) Then
                oTmrDelayedHint = New Timers.Timer
                ' A System.Timers.Timer fires on a thread-pool thread unless SynchronizingObject
                ' is set; this marshals Elapsed onto the pane's UI thread before ShowHint is
                ' raised.
                oTmrDelayedHint.SynchronizingObject = Me
                oTmrDelayedHint.Interval = 500 'Milliseconds
            End If

            'Avoid displaying a hint if you just quickly pass over an element
            '(see timer elapsed event below)
            oTmrDelayedHint.Stop()
            ' Stop followed by Start restarts the full 500 ms countdown.
            oTmrDelayedHint.Start()
        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        'This timer elapsed event will only be called if the oTmrDelayedHint timer has not been
        'stop()'ed or start()'ed again in the meantime (meaning you didn't move your mouse away
        'from the element you used to put on the current delayed hint and didn't move your mouse
        'away from the option button or checkbox you entered before to diplay the hint.
        On Error Resume Next

        ' AutoReset is left at its default, so this Stop is what makes each hint fire once instead
        ' of every 500 ms.
        oTmrDelayedHint.Stop()

        ' An empty hint means the pointer rests on the pane background, not on a described
        ' control.
        If (sDelayedHint.Length > 0) Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ''' <summary>
    ''' Last recorded pointer position, shared by the combo and pane MouseMove paths.
    ''' </summary>
    Dim iLastX As Integer
    Dim iLastY As Integer
    ''' <summary>
    ''' (-1, -1) returns True without recording anything, a repeat of the stored position returns
    ''' False, and any new position is stored and returns True; two MouseMove events at (10, 4) give
    ''' True and then False.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        If (X = -1 And Y = -1) Then
            ShowDescription = True
        ElseIf (iLastX = X And iLastY = Y) Then
            'Don't show anything when we just landed under the button we need
            'this (otherwise duplicate tooltips will pop-up)
            ShowDescription = False
        Else
            iLastX = X
            iLastY = Y
            ShowDescription = True
        End If
    End Function

#End Region

#Region " Form load "

    ''' <summary>
    ''' Moving over the pane background schedules the generic prompt in place of any control hint.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Hint texts are filled before the first call, which schedules the generic prompt to appear
    ''' after the timer delay.
    ''' </summary>
    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        SetHintVariables()

        ClearDescription(-1, -1)
    End Sub

    ''' <summary>
    ''' Stopping and disposing the timer keeps Elapsed from being raised for a pane that no longer
    ''' exists.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

#End Region

End Class
