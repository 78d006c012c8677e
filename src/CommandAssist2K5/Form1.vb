Imports Microsoft.Win32

Public Class Form1
    ''' <summary>
    ''' Set only by CheckInstalledDevEnvAndCodeSMART; True when the 8.0 Setup key exists under HKLM.
    ''' </summary>
    Private m_bDevEnv80 As Boolean = False
    Private m_bDevEnv90 As Boolean = False

    ''' <summary>
    ''' Raised once per checked item, in list order; IsRepair is True for Repair and False for
    ''' Remove.
    ''' </summary>
    Public Event DoProcess(ByVal vsName As String, ByVal IsRepair As Boolean)

    ''' <summary>
    ''' Any exception while opening a key counts the same as the key not existing. Each key that did
    ''' open is closed before returning.
    ''' </summary>
    Private Sub CheckInstalledDevEnvAndCodeSMART()
        Dim RegSubKey As RegistryKey
        Dim RegSubKey90 As RegistryKey
        Dim RegSubKeyCodeSMART2k5 As RegistryKey
        Dim RegSubKeyCodeSMART2k8 As RegistryKey
        Try
            RegSubKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\VisualStudio\8.0\Setup")
        Catch
            RegSubKey = Nothing
        End Try
        Try
            RegSubKey90 = Registry.LocalMachine.OpenSubKey("Software\Microsoft\VisualStudio\9.0\Setup")
        Catch
            RegSubKey90 = Nothing
        End Try

        Try
            RegSubKeyCodeSMART2k5 = Registry.CurrentUser.OpenSubKey("Software\Microsoft\VisualStudio\8.0\AddIns\AxtCs2008_2K5.Connect")
        Catch
            RegSubKeyCodeSMART2k5 = Nothing
        End Try
        Try
            RegSubKeyCodeSMART2k8 = Registry.CurrentUser.OpenSubKey("Software\Microsoft\VisualStudio\9.0\AddIns\AxtCs2008_2K5.Connect")
        Catch
            RegSubKeyCodeSMART2k8 = Nothing
        End Try

        ' Only the two Setup keys decide the flags; the add-in keys under HKCU do not change any
        ' field.
        m_bDevEnv80 = (Not RegSubKey Is Nothing)
        m_bDevEnv90 = (Not RegSubKey90 Is Nothing)
        If Not RegSubKey Is Nothing Then RegSubKey.Close()
        If Not RegSubKey90 Is Nothing Then RegSubKey90.Close()
        If Not RegSubKeyCodeSMART2k5 Is Nothing Then RegSubKeyCodeSMART2k5.Close()
        If Not RegSubKeyCodeSMART2k8 Is Nothing Then RegSubKeyCodeSMART2k8.Close()

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lvitem80 As ListViewItem
        Dim lvitem90 As ListViewItem

        CheckInstalledDevEnvAndCodeSMART()

        ' Both items are read before either is removed. Removing index 0 first would shift the 9.0
        ' item down to index 0, and Items(1) would then fail. This assumes the list holds at least
        ' two items, with 8.0 first.
        lvitem90 = lvwListView1.Items(1)
        lvitem80 = lvwListView1.Items(0)

        If Not m_bDevEnv90 Then lvwListView1.Items.Remove(lvitem90)
        If Not m_bDevEnv80 Then lvwListView1.Items.Remove(lvitem80)

        ' With neither version found, the list is empty and the action buttons stay as they are.
        If lvwListView1.Items.Count = 0 Then
            ToolStripStatusLabel1.Text = "No VS versions identified on your system."
        End If
    End Sub

    Private Sub btnRepair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRepair.Click
        Dim lvitem As ListViewItem
        Try
            ' Disabling all three buttons stops a second click from re-entering while DoEvents
            ' pumps messages during processing.
            btnRepair.Enabled = False
            btnRemoVe.Enabled = False
            btnCancel.Enabled = False

            Application.DoEvents()

            ' Handlers run one after another on this thread. An exception from any of them skips
            ' the rest and goes to the Catch, where only Cancel is turned back on.
            For Each lvitem In lvwListView1.Items
                If lvitem.Checked Then
                    RaiseEvent DoProcess(lvitem.Text, True)
                End If
            Next

            ToolStripStatusLabel1.Text = "Finished."
            MessageBox.Show("Done repairing. Commands should be regenerated upon the first CodeSMART load." & Environment.NewLine & Environment.NewLine & "Press OK to close.", "Command Assist", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        Catch ex As Exception
            btnCancel.Enabled = True
            MessageBox.Show(ex.Message & vbCrLf & "Call stack:" & vbCrLf & ex.StackTrace, CStr(Start.S_EXCEPTION_CAPTION), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnRemoVe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoVe.Click
        Dim lvitem As ListViewItem
        Try
            btnRemoVe.Enabled = False
            btnRepair.Enabled = False
            btnCancel.Enabled = False

            Application.DoEvents()

            ' Same flow as repair, but each DoProcess call passes False.
            For Each lvitem In lvwListView1.Items
                If lvitem.Checked Then
                    RaiseEvent DoProcess(lvitem.Text, False)
                End If
            Next

            ToolStripStatusLabel1.Text = "Finished."
            MessageBox.Show("Done removing. Commands should be regenerated upon the first CodeSMART load." & Environment.NewLine & Environment.NewLine & "Press OK to close.", "Command Assist", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        Catch ex As Exception
            btnCancel.Enabled = True
            MessageBox.Show(ex.Message & vbCrLf & "Call stack:" & vbCrLf & ex.StackTrace, CStr(Start.S_EXCEPTION_CAPTION), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' DoEvents lets the label repaint while a DoProcess handler is still running the loop.
    ''' </summary>
    Public Sub UpdateStatus(ByVal StatusText As String)
        ToolStripStatusLabel1.Text = StatusText
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Enables both actions exactly when at least one item is checked. For example, with two items
    ''' where only the second is checked, False Or True gives True.
    ''' </summary>
    Private Sub lvwListView1_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvwListView1.ItemChecked
        Dim bIsEnabled As Boolean
        Dim i As Integer
        bIsEnabled = False
        For i = 0 To lvwListView1.Items.Count - 1
            bIsEnabled = bIsEnabled Or lvwListView1.Items(i).Checked
        Next
        btnRemoVe.Enabled = bIsEnabled
        btnRepair.Enabled = bIsEnabled
    End Sub
End Class
