''' <summary>
''' Detects which of versions 10.0, 11.0 and 12.0 have a Setup registry key, removes list entries
''' for the versions not found, and lets the user tick entries and start a repair or a removal. The
''' load handler runs detection first, and the three flags it fills decide which of the first three
''' list items survive. Repair and Remove raise DoProcess once per checked item, passing the item
''' text and a repair flag, then close the form; subscribers do the real work and can report
''' progress through UpdateStatus. Ticking items re-enables the two action buttons while at least
''' one item stays checked.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Written only by CheckInstalledDevEnvAndCodeSMART; True when a Setup key for version 10.0
    ''' opened under either registry path (the next two flags do the same for 11.0 and 12.0).
    ''' </summary>
    Private m_bDevEnv10 As Boolean = False
    Private m_bDevEnv11 As Boolean = False
    Private m_bDevEnv12 As Boolean = False

    ''' <summary>
    ''' vsName is the Text of a checked list item, and IsRepair is True from Repair and False from
    ''' Remove; handlers run synchronously, so each finishes before the loop moves to the next item.
    ''' </summary>
    Public Event DoProcess(ByVal vsName As String, ByVal IsRepair As Boolean)


    ''' <summary>
    ''' For each version the native path is tried first, and the Wow6432Node path only if that gave
    ''' Nothing; OpenSubKey returns Nothing for a missing key, and any exception is swallowed, so a
    ''' key that cannot be read counts as not installed.
    ''' </summary>
    Private Sub CheckInstalledDevEnvAndCodeSMART()
        Dim vs10RegKeyAddIn As Microsoft.Win32.RegistryKey = Nothing
        Dim vs11RegKeyAddIn As Microsoft.Win32.RegistryKey = Nothing
        Dim vs12RegKeyAddIn As Microsoft.Win32.RegistryKey = Nothing

        ' These locals have no initializer, but reference locals start as Nothing, so the Is
        ' Nothing tests below still work when both Try blocks fail.
        Dim vs10RegKey As Microsoft.Win32.RegistryKey
        Dim vs11RegKey As Microsoft.Win32.RegistryKey
        Dim vs12RegKey As Microsoft.Win32.RegistryKey

        'Check if VS10 is installed
        Try
            vs10RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey( _
                                "Software\Microsoft\VisualStudio\10.0\Setup")
        Catch
        End Try

        'Some versions of Windows 7 are x64 bit, so must check 32 bit regkeys
        If vs10RegKey Is Nothing Then
            ' Wow6432Node is where entries from the 32-bit registry view appear when a 64-bit
            ' process reads HKLM.
            Try
                vs10RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey( _
                                    "Software\Wow6432Node\Microsoft\VisualStudio\10.0\Setup")
            Catch
            End Try
        End If

        'Check if CodeSMART is registered
        Try
            vs10RegKeyAddIn = Microsoft.Win32.Registry.CurrentUser.OpenSubKey( _
                            "Software\Microsoft\VisualStudio\10.0\AddIns\AxtCS10.Connect")
        Catch
        End Try

        'Check if VS11 is installed
        Try
            vs11RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey( _
                                 "Software\Microsoft\VisualStudio\11.0\Setup")
        Catch
        End Try

        'Some versions of Windows 7 are x64 bit, so must check 32 bit regkeys
        If vs11RegKey Is Nothing Then
            Try
                vs11RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey( _
                                    "Software\Wow6432Node\Microsoft\VisualStudio\11.0\Setup")
            Catch
            End Try
        End If

        'Check if CodeSMART is registered
        Try
            vs11RegKeyAddIn = Microsoft.Win32.Registry.CurrentUser.OpenSubKey( _
                           "Software\Microsoft\VisualStudio\11.0\AddIns\AxtCS11.Connect")
        Catch
        End Try

        'Check if VS12 is installed
        Try
            vs12RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey( _
                                "Software\Microsoft\VisualStudio\12.0\Setup")
        Catch
        End Try


        'Some versions of Windows 7 are x64 bit, so must check 32 bit regkeys
        If vs12RegKey Is Nothing Then
            Try
                vs12RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey( _
                                    "Software\Wow6432Node\Microsoft\VisualStudio\12.0\Setup")
            Catch
            End Try
        End If

        'Check if CodeSMART is registered
        Try
            vs12RegKeyAddIn = Microsoft.Win32.Registry.CurrentUser.OpenSubKey( _
                           "Software\Microsoft\VisualStudio\12.0\AddIns\AxtCS12.Connect")
        Catch
        End Try


        ' Only the Setup keys decide these flags; the add-in keys play no part in them.
        m_bDevEnv10 = Not vs10RegKey Is Nothing

        m_bDevEnv11 = Not vs11RegKey Is Nothing

        m_bDevEnv12 = Not vs12RegKey Is Nothing

        ' All six keys are closed here whatever the flags say, releasing their registry handles.
        If Not vs10RegKey Is Nothing Then vs10RegKey.Close()
        If Not vs11RegKey Is Nothing Then vs11RegKey.Close()
        If Not vs12RegKey Is Nothing Then vs12RegKey.Close()
        If Not vs10RegKeyAddIn Is Nothing Then vs10RegKeyAddIn.Close()
        If Not vs11RegKeyAddIn Is Nothing Then vs11RegKeyAddIn.Close()
        If Not vs12RegKeyAddIn Is Nothing Then vs12RegKeyAddIn.Close()

    End Sub


    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        CheckInstalledDevEnvAndCodeSMART()

        'Disable any options that are not activated
        With Me.lvwListView1

            ' All three items are taken by index before any removal, because removing item 0 would
            ' shift the rest; this needs the list to hold at least three items in 10, 11, 12
            ' order, or Items(2) throws. Example: if only 11.0 is found, vs10Item and vs12Item are
            ' removed by reference and vs11Item ends at index 0.
            Dim vs10Item As ListViewItem = .Items(0)
            Dim vs11Item As ListViewItem = .Items(1)
            Dim vs12Item As ListViewItem = .Items(2)

            If Not m_bDevEnv10 Then
                .Items.Remove(vs10Item)
            End If

            If Not m_bDevEnv11 Then
                .Items.Remove(vs11Item)
            End If

            If Not m_bDevEnv12 Then
                .Items.Remove(vs12Item)
            End If

            ' The message is set only when no item remains; button state is not changed here.
            If .Items.Count = 0 Then
                Me.ToolStripStatusLabel1.Text = "No VS versions identified on your system."
            End If

        End With

    End Sub

    Private Sub btnRepair_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRepair.Click

        Try

            ' All buttons are disabled so a second click cannot start another run, and DoEvents
            ' repaints them before the synchronous loop begins.
            Me.btnRepair.Enabled = False
            Me.btnRemove.Enabled = False
            Me.btnCancel.Enabled = False
            Application.DoEvents()

            For Each vIt As ListViewItem In Me.lvwListView1.Items
                If vIt.Checked Then
                    ' One event is raised per checked item, in list order; if a handler throws,
                    ' the remaining items are skipped and control goes to the Catch block.
                    RaiseEvent DoProcess(vIt.Text, True)
                End If
            Next

            Me.ToolStripStatusLabel1.Text = "Finished."

            MessageBox.Show("Done repairing. Commands should be regenerated upon the first CodeSMART load." & _
                    Environment.NewLine & Environment.NewLine & _
                   "Press OK to close.", _
                   "Command Assist", _
                   MessageBoxButtons.OK, _
                   MessageBoxIcon.Information)


            ' The form closes only after the user dismisses the message box.
            Me.Close()

        Catch x As Exception

            ' Only Cancel is re-enabled; Repair and Remove stay disabled until an ItemChecked
            ' event sets them again.
            Me.btnCancel.Enabled = True

            MessageBox.Show(x.Message & vbCrLf & "Call stack:" & vbCrLf & x.StackTrace, _
                               S_EXCEPTION_CAPTION, _
                               MessageBoxButtons.OK, _
                               MessageBoxIcon.Error)

        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Works the same way as the repair handler, but raises DoProcess with IsRepair set to False.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click

        Try

            Me.btnRemove.Enabled = False
            Me.btnRepair.Enabled = False
            Me.btnCancel.Enabled = False

            Application.DoEvents()

            For Each vIt As ListViewItem In Me.lvwListView1.Items
                If vIt.Checked Then
                    RaiseEvent DoProcess(vIt.Text, False)
                End If
            Next

            Me.ToolStripStatusLabel1.Text = "Finished."

            MessageBox.Show("Done removing. Commands should be regenerated upon the first CodeSMART load." & _
                        Environment.NewLine & Environment.NewLine & _
                       "Press OK to close.", _
                       "Command Assist", _
                       MessageBoxButtons.OK, _
                       MessageBoxIcon.Information)

            Me.Close()

        Catch x As Exception

            Me.btnCancel.Enabled = True

            MessageBox.Show(x.Message & vbCrLf & "Call stack:" & vbCrLf & x.StackTrace, _
                               S_EXCEPTION_CAPTION, _
                               MessageBoxButtons.OK, _
                               MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' Meant for event handlers to call during processing; DoEvents lets the label repaint while
    ''' the UI thread is busy in the button loop.
    ''' </summary>
    Public Sub UpdateStatus(ByVal StatusText As String)

        Me.ToolStripStatusLabel1.Text = StatusText
        Application.DoEvents()

    End Sub

    Private Sub lvwListView1_ItemChecked(ByVal sender As Object, _
                                         ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvwListView1.ItemChecked

        Dim bCheck As Boolean = False

        ' The loop ORs the Checked state of every item. Example: with two items, unchecking one
        ' while the other is still checked leaves bCheck True, so both buttons stay enabled.
        For i As Integer = 0 To Me.lvwListView1.Items.Count - 1
            bCheck = bCheck Or Me.lvwListView1.Items(i).Checked
        Next

        Me.btnRemove.Enabled = bCheck
        Me.btnRepair.Enabled = bCheck

    End Sub
End Class
