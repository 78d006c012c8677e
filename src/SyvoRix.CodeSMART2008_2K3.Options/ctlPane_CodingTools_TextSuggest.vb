' Loads six text-suggest settings from the per-user settings store under one key into four check
' boxes and two text boxes, and SaveOptions writes them back. Every input change sets a dirty
' flag, which InitOptions and SaveOptions clear and NeedMessage reads to decide whether to warn
' that a restart is needed. The first check box controls whether the other inputs and their labels
' are enabled. The two numeric boxes are forced into range when the user leaves them. Focusing or
' hovering over an input sends its help text out through ShowHint; hover hints go through a
' half-second timer.
Option Strict Off
Option Explicit On

''' <summary>
''' UserControl-holder for CodeSMART text auto-complete Options
''' </summary>
Friend Class ctlPane_CodingTools_TextSuggest
	Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Subkey name used by every read in InitOptions and every write in SaveOptions, so the two
    ''' stay paired.
    ''' </summary>
    Private Const S_REG_KEY As String = "TextSuggest"

    ''' <summary>
    ''' Set by Option_Changed, cleared at the end of InitOptions and SaveOptions, and read only by
    ''' NeedMessage.
    ''' </summary>
    Private m_IsDirty As Boolean

    ''' <summary>
    ''' Raised directly when an input gets focus, and from the timer's Elapsed handler for hover
    ''' hints and the default prompt.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
	End Sub

    Public Sub InitOptions()
        ' With Option Strict Off the Integer converts to Boolean, so a stored 0 unchecks the box
        ' and any other number checks it.
        chkEnableText.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "EnableTextSuggestList", 1))
        chkADd.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "AddControlStatements", 1))
        chkAddStatements.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "AddStandardStatements", 1))
        chkAddUser.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "AddUserDefinedStatements", 1))
        ' The fallbacks 8 and 60 are the same values the Leave and Validated handlers restore when
        ' the text is out of range.
        textMaxList.Text = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MaxListRows", 8)
        textMaxCol.Text = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "MaxColumnChars", 60)

        ' Repeats the logic of chkEnableText_Click, because setting Checked from code does not
        ' raise Click, so the enabled state must be applied here too.
        If chkEnableText.Checked = False Then
            chkADd.Enabled = False
            chkAddStatements.Enabled = False
            chkAddUser.Enabled = False
            textMaxCol.Enabled = False
            textMaxList.Enabled = False
            lblLabel1.Enabled = False
            lblLabel2.Enabled = False
            lblMAximum.Enabled = False
            lblMaximumNumber.Enabled = False
        Else
            chkADd.Enabled = True
            chkAddStatements.Enabled = True
            chkAddUser.Enabled = True
            textMaxCol.Enabled = True
            textMaxList.Enabled = True
            lblLabel1.Enabled = True
            lblLabel2.Enabled = True
            lblMAximum.Enabled = True
            lblMaximumNumber.Enabled = True
        End If

        ' Assigning Checked and Text above can raise CheckedChanged and TextChanged, which run
        ' Option_Changed. Clearing the flag last keeps a freshly loaded pane from counting as
        ' changed.
        m_IsDirty = False
    End Sub

    ''' <summary>
    ''' Check boxes are stored as 1 or 0. Text boxes are stored as their current text, which only
    ''' the Leave and Validated handlers limit to range.
    ''' </summary>
    Public Sub SaveOptions()
        With g_oAppSettings_HKCU
            .SaveSetting(S_REG_KEY, "EnableTextSuggestList", IIf(chkEnableText.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "AddControlStatements", IIf(chkADd.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "AddStandardStatements", IIf(chkAddStatements.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "AddUserDefinedStatements", IIf(chkAddUser.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "MaxListRows", textMaxList.Text)
            .SaveSetting(S_REG_KEY, "MaxColumnChars", textMaxCol.Text)
        End With

        ' After this, NeedMessage warns only about changes made after the last load or save.
        m_IsDirty = False
    End Sub

    Public Sub NeedMessage()

        ' The flag is not cleared here, so calling this again without a load or save shows the
        ' message again.
        If m_IsDirty = True Then
            MsgBox("Changing these options setting require 'CodeSMART 2009 for VS.NET' to be re-initialized. Please restart all currently loaded Visual Basic/C# instances or unload/reload CodeSMART by using the 'Add-In Manager' in each of these instances.", MsgBoxStyle.Exclamation, "CodeSMART")
        End If

    End Sub

    ''' <summary>
    ''' One handler serves all six inputs. Any change marks the pane dirty, even one that puts back
    ''' the loaded value.
    ''' </summary>
    Private Sub Option_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableText.CheckedChanged, chkADd.CheckedChanged, chkAddStatements.CheckedChanged, chkAddUser.CheckedChanged, textMaxList.TextChanged, textMaxCol.TextChanged
        m_IsDirty = True
    End Sub

    Private Sub chkEnableText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableText.Click

        If chkEnableText.Checked = False Then
            chkADd.Enabled = False
            chkAddStatements.Enabled = False
            chkAddUser.Enabled = False
            textMaxCol.Enabled = False
            textMaxList.Enabled = False
            lblLabel1.Enabled = False
            lblLabel2.Enabled = False
            lblMAximum.Enabled = False
            lblMaximumNumber.Enabled = False

        Else
            chkADd.Enabled = True
            chkAddStatements.Enabled = True
            chkAddUser.Enabled = True
            textMaxCol.Enabled = True
            textMaxList.Enabled = True
            lblLabel1.Enabled = True
            lblLabel2.Enabled = True
            lblMAximum.Enabled = True
            lblMaximumNumber.Enabled = True
        End If

    End Sub

    Private Sub textMaxList_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles textMaxList.Enter
        RaiseEvent ShowHint(sHinttextMaxList)
        ' Selecting the whole value lets typed digits replace it rather than append to it.
        textMaxList.SelectAll()

    End Sub

    ''' <summary>
    ''' Non-numeric text makes CInt throw, so i stays 0 and the box shows "0", which the range check
    ''' then replaces with the default. Example: "abc" becomes "0", then "8"; "25" becomes "8".
    ''' Numeric text too large for an Integer throws in the range check, and the outer Catch
    ''' replaces it with the default.
    ''' </summary>
    Private Sub textMaxList_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles textMaxList.Leave
        Try
            If IsNumeric(textMaxList.Text) = False Then
                Dim i As Integer = 0
                Try
                    i = CInt(textMaxList.Text)
                Catch ex As Exception

                End Try
                textMaxList.Text = i.ToString
            End If

            ' The bounds 2 and 20 are inclusive. Numeric text is kept as typed, so "7.5" passes
            ' (CInt gives 8) and keeps its fraction.
            If CInt(textMaxList.Text) < 2 Or CInt(textMaxList.Text) > 20 Then
                textMaxList.Text = "8"
            End If
        Catch e1 As Exception
            textMaxList.Text = "8"
        End Try

    End Sub

    Private Sub textMaxCol_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles textMaxCol.Enter
        RaiseEvent ShowHint(sHinttextMaxCol)
        textMaxCol.SelectAll()
    End Sub

    ''' <summary>
    ''' Range 30 to 100 inclusive with default 60. For example, "abc" becomes "0" and then "60", and
    ''' "120" becomes "60". This box has only this Validated handler, with no Leave handler.
    ''' </summary>
    Private Sub textMaxCol_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles textMaxCol.Validated
        Try
            If IsNumeric(textMaxCol.Text) = False Then
                Dim i As Integer = 0
                Try
                    i = CInt(textMaxCol.Text)
                Catch ex As Exception

                End Try
                textMaxCol.Text = i.ToString
            End If

            If CInt(textMaxCol.Text) < 30 Or CInt(textMaxCol.Text) > 100 Then
                textMaxCol.Text = "60"
            End If

        Catch e1 As Exception
            textMaxCol.Text = "60"
        End Try
    End Sub

    Private Sub chkEnableText_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableText.Enter
        RaiseEvent ShowHint(sHintchkEnableText)
    End Sub

    Private Sub chkAdd_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkADd.Enter
        RaiseEvent ShowHint(sHintchkAdd)
    End Sub

    Private Sub chkAddStatements_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAddStatements.Enter
        RaiseEvent ShowHint(sHintchkAddStatements)
    End Sub

    Private Sub chkAddUser_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAddUser.Enter
        RaiseEvent ShowHint(sHintchkAddUser)
    End Sub

    ''' <summary>
    ''' The outer Catch leaves the text alone here. Leave runs before Validated, so
    ''' textMaxList_Leave has already replaced any overflowing text with "8".
    ''' </summary>
    Private Sub textMaxList_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles textMaxList.Validated
        Try
            If IsNumeric(textMaxList.Text) = False Then
                Dim i As Integer = 0
                Try
                    i = CInt(textMaxList.Text)
                Catch ex As Exception

                End Try
                textMaxList.Text = i.ToString
            End If

            If CInt(textMaxList.Text) < 2 Or CInt(textMaxList.Text) > 20 Then
                textMaxList.Text = "8"
            End If
        Catch e1 As Exception

        End Try
    End Sub

#Region " Hints "

    ''' <summary>
    ''' Created on first use in SetDelayedHint and released in Me_Disposed.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As Timers.Timer
    ''' <summary>
    ''' The hint waiting for the timer. It is Nothing until the first SetDelayedHint call, and an
    ''' empty string means the default prompt.
    ''' </summary>
    Private sDelayedHint As String

    Private sHinttextMaxList As String
    Private sHinttextMaxCol As String
    Private sHintchkEnableText As String
    Private sHintchkAdd As String
    Private sHintchkAddStatements As String
    Private sHintchkAddUser As String

    ''' <summary>
    ''' Runs from Me_Load. Until then every hint field is Nothing.
    ''' </summary>
    Private Sub SetHintVariables()
        sHinttextMaxList = "Specify the maximum number of list items" & " that will be displayed in the SmartComplete window."
        sHinttextMaxCol = "Specify the maximum number of characters used to display a list item" & " in the SmartComplete window."
        sHintchkEnableText = "Check this option in order to activate the SmartComplete feature."
        sHintchkAdd = "Use this option to specify whether or not should CodeSMART show control statement" & " items when displaying the SmartComplete window."
        sHintchkAddStatements = "Use this option to specify whether or not should CodeSMART show regular statement" & " items when displaying the SmartComplete window."
        sHintchkAddUser = "Use this option to specify whether or not should CodeSMART show user defined statement" & " items when displaying the SmartComplete window."
    End Sub

    Private Sub textMaxList_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles textMaxList.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttextMaxList)
    End Sub

    Private Sub textMaxCol_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles textMaxCol.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttextMaxCol)
    End Sub

    Private Sub chkEnableText_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableText.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableText)
    End Sub

    Private Sub chkAdd_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkADd.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkAdd)
    End Sub

    Private Sub chkAddStatements_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkAddStatements.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkAddStatements)
    End Sub

    Private Sub chkAddUser_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkAddUser.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkAddUser)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        ' Passing no hint schedules an empty hint, which the Elapsed handler turns into the
        ' default prompt.
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' A repeated MouseMove at the same position with the same hint is ignored. Coordinates are
        ' local to the sending control, so the same X,Y over another control counts as no move and
        ' only its different hint lets it through.
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Exit Sub
        ' Even at a new position, an unchanged hint does not restart the timer. The hint therefore
        ' appears half a second after the pointer first reaches a control, not after it stops
        ' moving.
        If sDelayedHint IsNot Nothing AndAlso StrComp(sHint, sDelayedHint) = 0 Then Exit Sub

        sDelayedHint = sHint

        If oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint = New Timers.Timer
            ' Half-second delay between the last accepted hint change and its display.
            oTmrDelayedHint.Interval = 500
            oTmrDelayedHint.SynchronizingObject = Me
        End If

        ' Stop followed by Start restarts the countdown, so only the last hint chosen within 500
        ' ms is shown.
        oTmrDelayedHint.Stop()

        oTmrDelayedHint.Start()

    End Sub

    ''' <summary>
    ''' Elapsed is raised on the UI thread because the timer's SynchronizingObject is the pane, so
    ''' ShowHint handlers reached from here run on the UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

        On Error Resume Next

        ' Timers.Timer repeats by default. Stopping here makes each accepted change show its hint
        ' once.
        oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If

    End Sub

    Private m_iLastX As Integer
    Private m_iLastY As Integer

    ''' <summary>
    ''' X and Y of -1 together are a sentinel that returns True without recording a position.
    ''' Otherwise it returns True and records the point only when it differs from the last one. The
    ''' last point starts at 0,0, so a first move reported at 0,0 counts as no move.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        If X = -1 And Y = -1 Then
            ShowDescription = True
            Exit Function
        End If

        If m_iLastX = X And m_iLastY = Y Then
            ShowDescription = False
            Exit Function
        Else
            m_iLastX = X
            m_iLastY = Y
            ShowDescription = True
            Exit Function
        End If

    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Moving over the pane's own surface, outside the inputs, returns the hint area to the
        ' default prompt after the delay.
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Stopping and disposing the timer keeps Elapsed from raising ShowHint on a disposed pane.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next

        ' Hint texts must be set before any focus or hover handler reads them.
        SetHintVariables()
        ' The -1,-1 sentinel gets past the position check, and sDelayedHint is still Nothing,
        ' which gets past the same-hint check. The timer therefore starts, and the default prompt
        ' appears 500 ms after loading.
        ClearDescription(-1, -1)
    End Sub

#End Region


End Class
