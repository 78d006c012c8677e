' Holds the options pane where the user views and edits the format strings of the {Date} and
' {Time} standard parameters, which are stored under the "StandardParameters" settings key.
' InitOptions loads the saved formats into combo items, and selecting an item copies its format
' into the text box. Typing writes the text back into the selected item, and SaveOptions writes
' every item's format, falling back to its default when it is blank. The Enter handlers raise
' ShowHint at once, while mouse-move hints go through a 500 ms timer that restarts only when the
' hint text changes.
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Timers
Imports EnvDTE
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Globals.Utils
Imports SyvoRix.CodeSMART2008_2K5.Globals.GlobalTypes

Friend Class ctlPane_CodingTools_StandardParameters
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        InitializeComponent()
    End Sub

#Region " PrivateVariables "

    ''' <summary>
    ''' Set while code writes txtFormat.Text, so txtFormat_TextChanged does not copy that
    ''' programmatic text back into the selected item.
    ''' </summary>
    Private m_bIgnoreChange As Boolean

#End Region

#Region " Constants "
    Private Const S_REG_KEY As String = "StandardParameters"
#End Region

    ''' <summary>
    ''' One standard parameter: the display name, the settings value name, its default and current
    ''' format, and the help text shown under the combo. ToString returns the name, so the combo
    ''' lists "{Date}" and "{Time}".
    ''' </summary>
    Private Class MyComboItem
        Private sParameterName As String = ""
        Private sRegKey As String = ""
        Private sDefaultFormat As String = ""
        Private sFormat As String = ""
        Private sDescription As String = ""

        Public Sub New(ByVal ParameterName As String, ByVal RegKey As String, ByVal DefaultFormat As String, ByVal Format As String, Optional ByVal Description As String = "")
            sParameterName = ParameterName
            sRegKey = RegKey
            sDefaultFormat = DefaultFormat

            ' A Nothing or whitespace-only saved format falls back to the default, so a missing
            ' DateFormat value ("" from GetSetting) or "  " both become "m/d/yyyy".
            If Format Is Nothing Then
                Format = ""
            End If
            If Format.Trim.Length = 0 Then
                sFormat = DefaultFormat
            Else
                sFormat = Format
            End If
            sDescription = Description
        End Sub

        Public Property ParameterName() As String
            Get
                Return sParameterName
            End Get
            Set(ByVal Value As String)
                sParameterName = Value
            End Set
        End Property

        Public Property RegKey() As String
            Get
                Return sRegKey
            End Get
            Set(ByVal Value As String)
                sRegKey = Value
            End Set
        End Property

        Public Property DefaultFormat() As String
            Get
                Return sDefaultFormat
            End Get
            Set(ByVal Value As String)
                sDefaultFormat = Value
            End Set
        End Property

        Public Property Format() As String
            Get
                Return sFormat
            End Get
            Set(ByVal Value As String)
                sFormat = Value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return sDescription
            End Get
            Set(ByVal Value As String)
                sDescription = Value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return sParameterName
        End Function
    End Class

#Region " OptionEvents "
    Public Event ShowHint(ByVal HintMsg As String)
#End Region

#Region " Events "

    Public Sub InitOptions()
        Dim objComboItem As MyComboItem
        ' GetSetting is given "" as its fallback, so a value that was never saved reaches the
        ' constructor as blank and the default format is used.
        objComboItem = New MyComboItem("{Date}", "DateFormat", "m/d/yyyy", g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "DateFormat", ""))
        objComboItem.Description = "Characters you can use to create user-defined date formats:" & vbNewLine & vbNewLine & _
        "    m - Month" & vbNewLine & _
        "    d - Day" & vbNewLine & _
        "    y - Year" & vbNewLine & _
        "" & vbNewLine & _
        "    e.g. mm/d/yyyy, d/m/yyyy"

        Me.cmbStdParameters.Items.Add(objComboItem)

        objComboItem = New MyComboItem("{Time}", "TimeFormat", "hh:mm:ss", g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "TimeFormat", ""))
        objComboItem.Description = "Characters you can use to create user-defined time formats:" & vbNewLine & vbNewLine & _
         "    h - Hour" & vbNewLine & _
         "    m - Minutes" & vbNewLine & _
         "    s - Seconds" & vbNewLine & _
         "" & vbNewLine & _
         "    e.g. h:mm, hh:mm AM/PM"
        Me.cmbStdParameters.Items.Add(objComboItem)

        ' Must follow the Adds: setting the index raises SelectedIndexChanged, which fills
        ' txtFormat and lblDescription for {Date}.
        Me.cmbStdParameters.SelectedIndex = 0
    End Sub

    Public Sub SaveOptions()
        Dim oControl As MyComboItem
        Dim sFormat As String = ""
        For Each oControl In Me.cmbStdParameters.Items

            sFormat = oControl.Format
            ' Nothing and blank formats are both saved as the default, so clearing the {Time} text
            ' box saves "hh:mm:ss" rather than an empty value.
            If sFormat Is Nothing Then sFormat = oControl.DefaultFormat Else If sFormat.Trim.Length = 0 Then sFormat = oControl.DefaultFormat Else sFormat = oControl.Format
            g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, oControl.RegKey, sFormat)
        Next
    End Sub

    Private Sub cmbStdParameters_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbStdParameters.SelectedIndexChanged
        Try
            Dim cmbItem As MyComboItem
            cmbItem = CType(Me.cmbStdParameters.SelectedItem, MyComboItem)
            ' The flag is raised before Text is assigned, so the resulting TextChanged leaves the
            ' item untouched. It is reset after the Try block, so it is cleared even when an
            ' exception is caught.
            m_bIgnoreChange = True
            ' Only a Nothing Format falls back to the default here; a blank Format is shown as
            ' blank.
            If Not (cmbItem.Format Is Nothing) Then
                Me.txtFormat.Text = cmbItem.Format
            Else
                Me.txtFormat.Text = cmbItem.DefaultFormat
            End If
            Me.lblDescription.Text = cmbItem.Description
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while selecting standard parameters.", ex)
        End Try
        m_bIgnoreChange = False
    End Sub

    ''' <summary>
    ''' Keeps the selected item's Format in step with the text box, so edits survive switching
    ''' between parameters until SaveOptions runs. With no selected item, the assignment fails and
    ''' On Error Resume Next drops it.
    ''' </summary>
    Private Sub txtFormat_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFormat.TextChanged
        If m_bIgnoreChange Then Exit Sub
        On Error Resume Next
        Dim cmbItem As MyComboItem
        cmbItem = CType(Me.cmbStdParameters.SelectedItem, MyComboItem)
        cmbItem.Format = Me.txtFormat.Text
    End Sub

    Private Sub btnDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDefault.Click
        Try
            Dim cmbItem As MyComboItem
            cmbItem = CType(Me.cmbStdParameters.SelectedItem, MyComboItem)
            ' The item is reset before the text box, and the flag keeps TextChanged from writing
            ' the same value back a second time.
            cmbItem.Format = cmbItem.DefaultFormat
            m_bIgnoreChange = True
            Me.txtFormat.Text = cmbItem.Format
            m_bIgnoreChange = False

        Catch ex As Exception
            Utils.ExceptionMessage("Exception while setting default values.", ex)
        End Try
    End Sub

    Private Sub cmbStdParameters_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbStdParameters.Enter
        ' Focus hints are raised immediately, unlike the mouse-move hints, which wait for the
        ' timer.
        RaiseEvent ShowHint(sHintcmbStdParameters)
    End Sub

    Private Sub txtFormat_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFormat.Enter
        RaiseEvent ShowHint(sHinttxtFormat)
    End Sub

    Private Sub btnDefault_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDefault.Enter
        RaiseEvent ShowHint(sHintbtnDefault)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next
        ' The base OnLoad raises Load, so Me_Load has set up the hint texts before the font is
        ' applied. Failures from SetControlFont are ignored.
        MyBase.OnLoad(e)
        SetControlFont(txtFormat, g_dteMain)
    End Sub

#End Region


#Region " Approach 2 - App only redraws labels "

#Region " Vars "
    ''' <summary>
    ''' Created on the first SetDelayedHint call and released in Me_Disposed.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
#End Region

    ''' <summary>
    ''' The hint last scheduled; it stays Nothing until the first SetDelayedHint call.
    ''' </summary>
    Private sDelayedHint As String

#End Region

#Region " Hint Message "

    Private sHintcmbStdParameters As String
    Private sHinttxtFormat As String
    Private sHintbtnDefault As String

#End Region

#Region " Other Methods (Private) "

    Private Sub SetHintVariables()
        sHintcmbStdParameters = "Select a standard parameter from the list in order to see or change its format string."

        sHinttxtFormat = "Enter here the string format of the currently selected standard parameter."

        sHintbtnDefault = "Click to set the default string format for the currently selected standard parameter."

    End Sub

#End Region

#Region " Events "

    Private Sub cmbStdParameters_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbStdParameters.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmbStdParameters)
    End Sub

    Private Sub txtFormat_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtFormat.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtFormat)
    End Sub

    Private Sub btnDefault_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDefault.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnDefault)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    ''' <summary>
    ''' Returns early when the mouse has not moved and the hint is the same. ShowDescription records
    ''' the new position as a side effect. Moving within txtFormat from (3,4) to (5,4) passes the
    ''' first test, but the hint is unchanged, so the timer is not restarted.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        'Approach 2 - App only redraws when necessary
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub 'Didn't move to a new control. Thus, no need to redraw

        ' The Is Nothing test is needed because VB string comparison treats "" and Nothing as
        ' equal. Without it, the first call from Me_Load with "" would never start the timer.
        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
            'Doing this here will stop mysHint from being set if the _
                    'timer never elapses. Move to sub if you want _
                    'delayed mysHint unless a new control is _
                    'visited, but the timer never elapsed
            sDelayedHint = sHint

            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                ' With the pane as SynchronizingObject, Elapsed is marshalled onto the UI thread.
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop then Start restarts the 500 ms countdown, so only the last hint chosen within
            ' that time is shown.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' The SynchronizingObject is the pane, so this and its ShowHint handlers run on the UI
    ''' thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' The timer's AutoReset is left at its default (True), so it is stopped here to keep it
        ' from raising the same hint every 500 ms.
        oTmrDelayedHint.Stop()
        ' An empty hint, as set by mouse movement over the pane itself, shows the generic prompt
        ' instead.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

#End Region

#Region " Other Methods (Private) "

    ''' <summary>
    ''' Returns False only when X and Y equal the last recorded pair. (-1, -1) always returns True
    ''' and is not recorded. Coordinates are relative to each control, so the same pair over another
    ''' control counts as unchanged; the hint comparison in SetDelayedHint covers that case.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, _
                Optional ByVal Y As Integer = -1) As Boolean
        'Without worrying about resize, you must re-process after a _
        'resize (or any other event, such as window repositoning)

        If X = -1 And Y = -1 Then
            Return True 'Obviously processing in an external event (just process this)
        ElseIf nTmpX = X And nTmpY = Y Then
            Return False 'Don't process this event as it's the same as the last
        Else
            nTmpX = X
            nTmpY = Y
            Return True
        End If
    End Function
#End Region

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Moving over the pane background schedules an empty hint, which becomes the generic
        ' prompt after the delay.
        ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' The last mouse position seen by ShowDescription; both start at 0.
    ''' </summary>
    Private nTmpX As Integer
    Private nTmpY As Integer

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ' Passing (-1, -1) bypasses the position check, so the generic prompt appears 500 ms after
        ' load.
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Stopping and disposing the timer here prevents a pending Elapsed from raising ShowHint
        ' after the pane is gone.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub
End Class
