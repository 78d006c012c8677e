' An options pane for the {Date} and {Time} standard parameters that loads each one's format
' string from the per-user settings under "StandardParameters" and writes it back. InitOptions
' fills the combo with one MyComboItem per parameter. Selecting an item copies its format into
' txtFormat, typing copies the text back into the selected item, and SaveOptions stores every
' item's format. A blank format falls back to the default. Focus changes raise ShowHint at once,
' while mouse moves go through SetDelayedHint, which shows the hint 500 ms after the pointer
' settles on a different control.
Imports System.Timers
Imports System.Windows.Forms
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SolvaRen

Partial Friend Class ctlPane_CodingTools_StandardParameters


   '---------------------------------------------------------------
   ' HELPER CLASSES
   '---------------------------------------------------------------
   Private Class MyComboItem
      ''' <summary>
      ''' Each item carries a display name, the registry value name it is saved under, a fixed
      ''' default, and the current edited format.
      ''' </summary>
      Private sParameterName As String = ""
      Private sRegKey As String = ""
      Private sDefaultFormat As String = ""
      Private sFormat As String = ""
      Private sDescription As String = ""

      ''' <summary>
      ''' A Nothing or whitespace-only Format falls back to DefaultFormat. For example, a missing
      ''' DateFormat value read back as "" becomes "m/d/yyyy".
      ''' </summary>
      Public Sub New(ByVal ParameterName As String, ByVal RegKey As String, ByVal DefaultFormat As String, ByVal Format As String, Optional ByVal Description As String = "")
         sParameterName = ParameterName
         sRegKey = RegKey
         sDefaultFormat = DefaultFormat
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

      ''' <summary>
      ''' The combo shows this text for each item, so the list reads "{Date}" and "{Time}".
      ''' </summary>
      Public Overrides Function ToString() As String
         Return sParameterName
      End Function

   End Class


   ' registry key name
   Private Const S_REG_KEY As String = "StandardParameters"
   ''' <summary>
   ''' sDelayedHint holds the hint waiting for the timer. It starts as Nothing, and SetDelayedHint
   ''' relies on that to arm the timer on its first call.
   ''' </summary>
   Private sDelayedHint, sHintcmbStdParameters, sHinttxtFormat, sHintbtnDefault As String
   ''' <summary>
   ''' True while code writes txtFormat.Text itself, so txtFormat_TextChanged does not copy that
   ''' text back into the item.
   ''' </summary>
   Private m_bIgnoreChange As Boolean
   Private WithEvents oTmrDelayedHint As System.Timers.Timer

   '---------------------------------------------------------------

   Public Sub New()
      InitializeComponent()
   End Sub

   Public Sub InitOptions()
      With cmbStdParameters.Items
         ' The empty Description argument is replaced by the With initializer, which runs after
         ' the constructor.
         .Add(New MyComboItem("{Date}", "DateFormat", "m/d/yyyy", CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "DateFormat", "")), "") With {.Description = "Characters you can use to create user-defined date formats:" _
                                                               & vbCrLf _
                                                               & vbCrLf & "    m - Month" _
                                                               & vbCrLf & "    d - Day" _
                                                               & vbCrLf & "    y - Year" _
                                                               & vbCrLf _
                                                               & vbCrLf & "    e.g. mm/d/yyyy, d/m/yyyy"})
         .Add(New MyComboItem("{Time}", "TimeFormat", "hh:mm:ss", CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "TimeFormat", "")), "") With {.Description = "Characters you can use to create user-defined time formats:" _
                                                               & vbCrLf _
                                                               & vbCrLf & "    h - Hour" _
                                                               & vbCrLf & "    m - Minutes" _
                                                               & vbCrLf & "    s - Seconds" _
                                                               & vbCrLf _
                                                               & vbCrLf & "    e.g. h:mm, hh:mm AM/PM"})
      End With
      ' Changing the index from -1 to 0 raises SelectedIndexChanged, which fills txtFormat and
      ' lblDescription for the first item.
      cmbStdParameters.SelectedIndex = 0
   End Sub

   Public Sub SaveOptions()
      Dim s As String = ""
      ' Every item is saved, not just the selected one, because edits are kept on each item as the
      ' user switches between them.
      For Each Item As MyComboItem In cmbStdParameters.Items
         s = Item.Format
         ' A format the user cleared (for example txtFormat emptied, so Format = "") is saved as
         ' the default instead of an empty string.
         If s Is Nothing Then
            s = Item.DefaultFormat
         ElseIf s.Trim.Length = 0 Then
            s = Item.DefaultFormat
         Else
            s = Item.Format
         End If
         g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, Item.RegKey, s)
      Next
   End Sub

   Private Sub cmbStdParameters_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbStdParameters.SelectedIndexChanged
   Try
      With CType(cmbStdParameters.SelectedItem, MyComboItem)
         ' The flag is raised before txtFormat is written, so the resulting TextChanged does not
         ' overwrite the item. It is cleared after the Try, so an exception cannot leave it set.
         m_bIgnoreChange = True
         If .Format IsNot Nothing Then
            txtFormat.Text = .Format
         Else
            txtFormat.Text = .DefaultFormat
         End If
         lblDescription.Text = .Description
      End With
   Catch ex As Exception
      Utils.ExceptionMessage("Exception while selecting standard parameters.", ex)
   End Try
   m_bIgnoreChange = False
  End Sub

   Private Sub txtFormat_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFormat.TextChanged
      If m_bIgnoreChange = False Then
         ' Any error here, such as no selected item, is passed over and the typed text is not
         ' stored.
         On Error Resume Next
         With CType(cmbStdParameters.SelectedItem, MyComboItem)
            .Format = txtFormat.Text
         End With
      End If
   End Sub
   
   Private Sub btnDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDefault.Click
   Try
      With CType(cmbStdParameters.SelectedItem, MyComboItem)
         ' The item is reset first, then the text box is updated under the flag, so TextChanged
         ' does not assign the same value again.
         .Format = .DefaultFormat
         m_bIgnoreChange = True
         txtFormat.Text = .Format
         m_bIgnoreChange = False
      End With
   Catch ex As Exception
      Utils.ExceptionMessage("Exception while setting default values.", ex)
   End Try
  End Sub

   ''' <summary>
   ''' Called from Me_Load. Until then the hint strings are Nothing.
   ''' </summary>
   Private Sub SetHintVariables()
      sHintcmbStdParameters = "Select a standard parameter from the list in order to see or change its format string."
      sHinttxtFormat = "Enter here the string format of the currently selected standard parameter."
      sHintbtnDefault = "Click to set the default string format for the currently selected standard parameter."
   End Sub

   ''' <summary>
   ''' Moving over the pane itself, outside the child controls, queues an empty hint, which the
   ''' timer turns into the generic message.
   ''' </summary>
   Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
      ClearDescription(e.X, e.Y)
   End Sub

   Private Sub btnDefault_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDefault.MouseMove
      SetDelayedHint(e.X, e.Y, sHintbtnDefault)
   End Sub

   Private Sub cmbStdParameters_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbStdParameters.MouseMove
      SetDelayedHint(e.X, e.Y, sHintcmbStdParameters)
   End Sub

   Private Sub txtFormat_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFormat.Enter
      RaiseEvent ShowHint(sHinttxtFormat)
   End Sub

   Private Sub txtFormat_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtFormat.MouseMove
      SetDelayedHint(e.X, e.Y, sHinttxtFormat)
   End Sub

   Private Sub btnDefault_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDefault.Enter
      RaiseEvent ShowHint(sHintbtnDefault)
   End Sub

   Private Sub cmbStdParameters_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbStdParameters.Enter
      RaiseEvent ShowHint(sHintcmbStdParameters)
   End Sub

   Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
      SetDelayedHint(X, Y, "")
   End Sub

   ''' <summary>
   ''' Returns early when the pointer has not moved and the hint is unchanged. A new hint restarts
   ''' the timer; the same hint at a new position leaves it running. VB treats Nothing and "" as
   ''' equal here, so the Is Nothing test is what arms the timer on the first call.
   ''' </summary>
   Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
      If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then
         Return
      End If
      If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then
         sDelayedHint = sHint
         If oTmrDelayedHint Is Nothing Then
            ' The timer's SynchronizingObject is the pane, so Elapsed, and the ShowHint raised from
            ' it, run on the UI thread.
            oTmrDelayedHint = New System.Timers.Timer
            oTmrDelayedHint.Interval = 500
            oTmrDelayedHint.SynchronizingObject = Me
         End If
         ' Stop followed by Start restarts the full 500 ms countdown, so moving quickly across
         ' controls shows only the last one's hint.
         oTmrDelayedHint.Stop()
         oTmrDelayedHint.Start()
      End If
   End Sub

   Private Sub oTmrDelayedHint_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
      On Error Resume Next
      ' Stopping makes each arming produce a single ShowHint.
      oTmrDelayedHint.Stop()
      ' An empty pending hint, set by ClearDescription, shows the generic prompt instead.
      If sDelayedHint.Length > 0 Then
         RaiseEvent ShowHint(sDelayedHint)
         Return
      End If
      RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
   End Sub

   ''' <summary>
   ''' The static coordinates persist across calls. (-1, -1) always returns True. A repeat of the
   ''' last position returns False, and since the statics start at 0, a first call at (0, 0) also
   ''' returns False.
   ''' </summary>
   Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
      Static m_mouse_x As Integer ' when the mouse move event comes in...
      Static m_mouse_y As Integer ' ...ignore it if it's for the same spot as last time.
      If X = -1 And Y = -1 Then
         ShowDescription = True
      ElseIf m_mouse_x = X And m_mouse_y = Y Then
         ShowDescription = False
      Else
         m_mouse_x = X
         m_mouse_y = Y
         ShowDescription = True
      End If
   End Function

   ''' <summary>
   ''' Stops and releases the timer so Elapsed cannot raise ShowHint after the pane is disposed.
   ''' </summary>
   Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
      If oTmrDelayedHint IsNot Nothing Then
         oTmrDelayedHint.Stop()
         oTmrDelayedHint.Dispose()
         oTmrDelayedHint = Nothing
      End If
   End Sub

   Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      On Error Resume Next
      SetHintVariables()
      ' Passing (-1, -1) bypasses the same-position check and arms the timer, so the generic
      ' prompt appears 500 ms after the pane loads.
      ClearDescription(-1, -1)
   End Sub

   Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
      On Error Resume Next
      ' MyBase.OnLoad raises Load, so Me_Load (hint setup) finishes before SetControlFont is
      ' applied to txtFormat.
      MyBase.OnLoad(e)
      SetControlFont(txtFormat, g_dteMain)
   End Sub

   ''' <summary>
   ''' Raised with the text the host should display as a quick explanation of the control under the
   ''' pointer or in focus.
   ''' </summary>
   Public Event ShowHint(ByVal HintMsg As String)

End Class
