' Presents a form that checks whether development environment versions 7.0 and 7.1 each have a
' Setup key under HKEY_LOCAL_MACHINE, removes the list entries for versions without one, and lets
' the user check the remaining entries. Repair and Remove raise DoProcess once per checked entry,
' passing its text and a repair flag, and leave the actual work to whatever handles that event.
' The ItemCheck handler turns both action buttons on or off after each check change. UpdateStatus
' lets outside code show progress in the status bar while that work runs.
Option Strict On
Imports Microsoft
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Raised synchronously from the click handlers, so an exception thrown by a handler lands in
    ''' their Catch and stops the loop.
    ''' </summary>
    Public Event DoProcess(ByVal vsName As String, ByVal IsRepair As Boolean)

    Private m_bDevEnv70 As Boolean = False
    Private m_bDevEnv71 As Boolean = False

    Private Sub CheckInstalledDevEnvAndCodeSMART()
        Dim keyAxtDTE70, keyAxtDTE71 As RegistryKey
        Dim vs70InstalledKey, vs71InstalledKey As RegistryKey
        Try
            ' OpenSubKey returns Nothing for a missing key, and the Catch turns access failures
            ' into Nothing too, so both cases count as not installed.
            vs70InstalledKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\VisualStudio\7.0\Setup")
        Catch
            vs70InstalledKey = Nothing
        End Try
        Try
            vs71InstalledKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\VisualStudio\7.1\Setup")
        Catch
            vs71InstalledKey = Nothing
        End Try
        Try
            keyAxtDTE70 = Registry.CurrentUser.OpenSubKey("Software\Microsoft\VisualStudio\7.0\AddIns\AxtCs2008_2K3.Connect")
        Catch
            keyAxtDTE70 = Nothing
        End Try
        Try
            keyAxtDTE71 = Registry.CurrentUser.OpenSubKey("Software\Microsoft\VisualStudio\7.1\AddIns\AxtCs2008_2K3.Connect")
        Catch
            keyAxtDTE71 = Nothing
        End Try
        ' Only the two Setup keys set the flags. All four keys are closed once they have been
        ' checked.
        m_bDevEnv70 = Not (vs70InstalledKey Is Nothing)
        m_bDevEnv71 = Not (vs71InstalledKey Is Nothing)
        If vs70InstalledKey IsNot Nothing Then vs70InstalledKey.Close()
        If vs71InstalledKey IsNot Nothing Then vs71InstalledKey.Close()
        If keyAxtDTE70 IsNot Nothing Then keyAxtDTE70.Close()
        If keyAxtDTE71 IsNot Nothing Then keyAxtDTE71.Close()
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CheckInstalledDevEnvAndCodeSMART()
        'Remove some items bases on MDE existence
        Dim ListView As System.Windows.Forms.ListView
        Dim item70, item71 As System.Windows.Forms.ListViewItem
        ListView = Me.lvwListView1
        ' Both items are fetched before either is removed, so removing one does not shift the
        ' index of the other. The list must hold at least two items from the designer, or Item(1)
        ' throws.
        item71 = ListView.Items.Item(1)
        item70 = ListView.Items.Item(0)
        If Not m_bDevEnv71 Then ListView.Items.Remove(item71)
        If Not m_bDevEnv70 Then ListView.Items.Remove(item70)
        If ListView.Items.Count = 0 Then
            Me.StatusBarPanel1.Text = "No VS versions identified on your system."
        End If
        ListView = Nothing
        'Enough has been done...
    End Sub

    Private Sub btnRepair_Click(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles btnRepair.Click
        Dim oItem As System.Windows.Forms.ListViewItem
        Try
            ' The buttons are disabled and messages pumped so the form repaints before the
            ' handlers run on this thread. A click that was already queued then finds the buttons
            ' disabled.
            btnRepair.Enabled = False
            btnRemoVe.Enabled = False
            btnCancel.Enabled = False
            Application.DoEvents()
            For Each oItem In lvwListView1.Items
                If oItem.Checked Then
                    RaiseEvent DoProcess(oItem.Text, True)
                End If
            Next
            Me.StatusBarPanel1.Text = "Finished."
            MessageBox.Show("Done repairing. " & _
                "Commands should be regenerated upon the first CodeSMART load." & _
                System.Environment.NewLine & System.Environment.NewLine & _
                "Press OK to close.", _
                "Command Assist", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        Catch ex As Exception
            ' On failure, checked entries after the failing one are never processed. The buttons
            ' come back so the user can retry, and the form stays open.
            btnRepair.Enabled = True
            btnRemoVe.Enabled = True
            btnCancel.Enabled = True
            Me.StatusBarPanel1.Text = "Failed."
            MessageBox.Show(ex.Message, "Command Assist", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnRemoVe_Click(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles btnRemoVe.Click
        Dim oItem As System.Windows.Forms.ListViewItem
        Try
            ' Same sequence as Repair, except the event carries False to ask for removal.
            btnRemoVe.Enabled = False
            btnRepair.Enabled = False
            btnCancel.Enabled = False
            Application.DoEvents()
            For Each oItem In lvwListView1.Items
                If oItem.Checked Then
                    RaiseEvent DoProcess(oItem.Text, False)
                End If
            Next
            Me.StatusBarPanel1.Text = "Finished."
            MessageBox.Show("Done removing. " & _
                "Commands should be regenerated upon the first CodeSMART load." & _
                System.Environment.NewLine & System.Environment.NewLine & _
                "Press OK to close.", _
                "Command Assist", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        Catch ex As Exception
            btnRepair.Enabled = True
            btnRemoVe.Enabled = True
            btnCancel.Enabled = True
            Me.StatusBarPanel1.Text = "Failed."
            MessageBox.Show(ex.Message, "Command Assist", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Sub UpdateStatus(ByVal StatusText As String)
        Me.StatusBarPanel1.Text = StatusText
        ' Pumping messages shows the new text at once, even while a long DoProcess handler keeps
        ' the UI thread busy.
        Application.DoEvents()
    End Sub

    Private Sub lvwListView1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lvwListView1.ItemCheck
        'Enable the repair and remove buttons
        '  based on there being any checked items
        Dim bEnable As Boolean = False
        Dim i As Integer
        ' ItemCheck fires before the item's Checked property changes, so the toggled item is
        ' judged by e.NewValue and every other item by its current state. Example: with two items
        ' where only item 0 is checked, unchecking item 0 gives NewValue Unchecked and item 1
        ' False, so both buttons are disabled.
        For i = 0 To lvwListView1.Items.Count - 1
            If i = e.Index Then
                bEnable = bEnable Or (e.NewValue = CheckState.Checked)
            Else
                bEnable = bEnable Or (lvwListView1.Items.Item(i).Checked)
            End If
        Next
        btnRemoVe.Enabled = bEnable
        btnRepair.Enabled = bEnable
    End Sub
End Class
