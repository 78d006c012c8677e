''' <summary>
''' Drives removal or repair of an add-in's commands, command bars and main-menu entry inside Visual
''' Studio 2008 and/or 2005, reporting progress through the Form1 status strip. Start builds the
''' form. In unattended mode it shows a short topmost window and calls DoMain at once; otherwise it
''' shows the form modally and waits for its DoProcess event, which sets the action and the version
''' flags before calling DoMain. DoMain first clears the flag of any version whose Setup registry
''' key is absent. For each remaining version it disables the add-in's LoadBehavior, starts a fresh
''' DTE automation instance, strips the UI and quits it, and on repair restores the old
''' LoadBehavior. The shared m_sArgs(2) from the Start module decides between repair and remove
''' throughout.
''' </summary>
Public Class Process
    ''' <summary>
    ''' True means the work runs immediately instead of waiting for the user to pick a version in
    ''' the form.
    ''' </summary>
    Private m_bUnattended As Boolean
    ''' <summary>
    ''' These flags select which versions to process. ValidateInstalledDevEnvVersions clears one
    ''' when that version is not installed, and frmX_DoProcess overwrites both from the user's
    ''' choice.
    ''' </summary>
    Private m_bDevEnv80 As Boolean = False
    Private m_bDevEnv90 As Boolean = False
    ''' <summary>
    ''' WithEvents lets frmX_DoProcess handle the form's event, and the worker methods post status
    ''' text through this field, so it must be set before DoMain runs.
    ''' </summary>
    Private WithEvents frmX As Form1

    Sub New(unattended As Boolean, Optional ByVal devEnv90 As Boolean = False, Optional ByVal devenv80 As Boolean = False)
        m_bUnattended = unattended
        m_bDevEnv90 = devEnv90
        m_bDevEnv80 = devenv80
    End Sub

    Public Sub Start()
        Try
            frmX = New Form1

            If m_bUnattended Then
                'Set height to just form border & caption & toolbars
                frmX.Height = SystemInformation.CaptionHeight + SystemInformation.Border3DSize.Height + frmX.statusStrip1.Height
                frmX.TopMost = True
                ' Show returns at once, so DoMain runs on this same thread while the form stays
                ' visible.
                frmX.Show()
                DoMain()
            Else
                ' In interactive mode the work happens inside the DoProcess handler while this
                ' modal call blocks.
                frmX.ShowDialog()
            End If

            ' Both paths reach this point. Any exception is reported through ExceptionMessage
            ' instead of reaching Main.
            frmX.Close()
            frmX = Nothing
        Catch ex As Exception
            ExceptionMessage("Exception in 'Process': ", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False only when reading the registry throws, which makes DoMain stop. A missing key
    ''' is not an error: it just clears the matching flag so that version is skipped.
    ''' </summary>
    Private Function ValidateInstalledDevEnvVersions()
        Dim RegKey As Microsoft.Win32.RegistryKey
        If m_bDevEnv90 Then
            Try
                RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Microsoft\VisualStudio\9.0\Setup")
            Catch excTrusted As System.Security.SecurityException
                ExceptionMessage("Security exception while reading registry. You probably run tool this from an untrusted location or account. Exiting.", excTrusted)
                Return False
            Catch exc As Exception
                ExceptionMessage("Exception while reading registry. Exiting.", exc)
                Return False
            End Try
            ' With /devenv90 on a machine lacking the 9.0 Setup key, OpenSubKey yields Nothing and
            ' the flag becomes False, so DoMain does no 2008 work.
            m_bDevEnv90 = Not RegKey Is Nothing
            If Not RegKey Is Nothing Then RegKey.Close()
        End If

        If m_bDevEnv80 Then
            Try
                RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Microsoft\VisualStudio\8.0\Setup")
            Catch excTrusted As System.Security.SecurityException
                ExceptionMessage("Security exception while reading registry. You probably run tool this from an untrusted location or account. Exiting.", excTrusted)
                Return False
            Catch exc As Exception
                ExceptionMessage("Exception while reading registry. Exiting.", exc)
                Return False
            End Try
            m_bDevEnv80 = Not RegKey Is Nothing
            If Not RegKey Is Nothing Then RegKey.Close()
        End If

        Return True
    End Function

    ''' <summary>
    ''' Processes 2008 before 2005, then on repair resets a toolbar Initialized value under the
    ''' current user.
    ''' </summary>
    Private Sub DoMain()
        If Not ValidateInstalledDevEnvVersions() Then Return

        If m_bDevEnv90 Then
            DoMain_ForVsVersion("9.0", "VisualStudio.DTE.9.0", "Visual Studio 2008")
        End If

        If m_bDevEnv80 Then
            DoMain_ForVsVersion("8.0", "VisualStudio.DTE.8.0", "Visual Studio 2005")
        End If

        'Reset all initialized flags
        If m_sArgs(2).Equals("/repair") And (m_bDevEnv90 Or m_bDevEnv80) Then
            ' On repair, Initialized is set to 0 in the add-in's toolbar settings key. Failures to
            ' open or write are silently ignored.
            Dim RegKey As Microsoft.Win32.RegistryKey = Nothing
            Try
                RegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\SyvoRix\CodeSMART 2009 for VS.NET\VS2005\Settings\Toolbars", True)
            Catch

            End Try
            If Not RegKey Is Nothing Then
                Try
                    RegKey.SetValue("Initialized", 0)
                Catch

                End Try
                RegKey.Close()
            End If
        End If

    End Sub

    ''' <summary>
    ''' sRegVersionNumber picks the registry path, sPid is the ProgID given to CreateObject, and
    ''' sDescriptiveVsVersion prefixes every status message.
    ''' </summary>
    Private Sub DoMain_ForVsVersion(ByVal sRegVersionNumber As String, ByVal sPid As String, ByVal sDescriptiveVsVersion As String)
        Dim dteMain As EnvDTE.DTE = Nothing
        Dim iOldValue As Integer = 0
        Dim RegKeyAddin As Microsoft.Win32.RegistryKey
        Try
            ' The key is opened writable so LoadBehavior can be changed and later restored. A
            ' failure leaves RegKeyAddin Nothing, which skips both registry steps.
            RegKeyAddin = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\VisualStudio\" & sRegVersionNumber & "\AddIns\AxtCs2008_2K5.Connect", True)
        Catch
            RegKeyAddin = Nothing
        End Try

        If Not RegKeyAddin Is Nothing Then
            iOldValue = RegKeyAddin.GetValue("LoadBehavior", 0)
            ' iOldValue is tested as a Boolean, so only a nonzero LoadBehavior is overwritten with
            ' 0, keeping the add-in from loading in the new instance. The original value is kept
            ' for the repair restore.
            If iOldValue Then
                Try
                    RegKeyAddin.SetValue("LoadBehavior", 0)
                Catch excTrusted As System.Security.SecurityException
                    ExceptionMessage("Security exception while writing to the registry. A few errors may follow, but will do the job.", excTrusted)
                Catch exc As Exception
                    ExceptionMessage("Exception while writing to the registry. A few errors may follow, but will do the job.", exc)
                End Try
            End If
        End If

        frmX.UpdateStatus(sDescriptiveVsVersion & " - creating session...")

        'Create new DTE instance
        Try
            ' CreateObject starts a new automation instance by ProgID. On failure dteMain stays
            ' Nothing and a message is shown, but the method carries on.
            dteMain = CType(CreateObject(sPid), EnvDTE.DTE)
        Catch excTrusted As System.Security.SecurityException
            ExceptionMessage("Security exception while creating the VS object. Will not be able to do the job.", excTrusted)
        Catch exc As Exception
            ExceptionMessage("Exception while creating the VS object. Will not be able to do the job.", exc)
        End Try
        ' Without a session the cleanup is skipped, but the restore below still runs on repair.
        If Not dteMain Is Nothing Then
            ' Lets the status form handle pending messages before the long removal loops.
            Application.DoEvents()

            'Remove CodeSMART 
            RemoveCodeSMART_UI(dteMain, sDescriptiveVsVersion & " - ")

            frmX.UpdateStatus(sDescriptiveVsVersion & " - closing session...")

            'Close instance 
            Try
                ' Errors from Quit are ignored so the LoadBehavior restore below still runs.
                dteMain.Quit()
            Catch

            End Try
        End If

        'Reset state of addin
        If m_sArgs(2).Equals("/repair") AndAlso (Not RegKeyAddin Is Nothing) Then
            Try
                ' Writes back the value read earlier, which is 0 if it was absent. On remove
                ' nothing is restored, so the add-in stays disabled.
                RegKeyAddin.SetValue("LoadBehavior", iOldValue)
            Catch excTrusted As System.Security.SecurityException
                ExceptionMessage("Security exception while writing to the registry. You will have to manually re-enable CodeSMART from the VS 'Add-in Manager'.", excTrusted)
            Catch exc As Exception
                ExceptionMessage("Exception while writing to the registry. You will have to manually re-enable CodeSMART from the VS 'Add-in Manager'.", exc)
            End Try
        End If
        If Not RegKeyAddin Is Nothing Then RegKeyAddin.Close()
    End Sub

    ''' <summary>
    ''' On Error Resume Next lets any failing COM call skip to the next statement, so one bad
    ''' command or bar does not stop the sweep.
    ''' </summary>
    Private Sub RemoveCodeSMART_UI(ByVal dteMain As EnvDTE.DTE, ByVal StatusPart As String)
        On Error Resume Next

        'Get rid of commands
        Dim ICounter As Integer = 0
        Dim vCnt As Object = dteMain.Commands.Count
        ' Walks from the end so deleting an item does not shift indexes still to visit. Progress
        ' is ICounter*100\vCnt in integer division: with 200 commands, the 50th item shows 24%.
        For MenuCounter As Integer = CInt(vCnt) To 1 Step -1
            Dim oCmd As EnvDTE.Command = dteMain.Commands.Item(MenuCounter, -1)
            frmX.UpdateStatus(StatusPart & "removing CodeSMART commands (" & (ICounter * 100 \ vCnt).ToString() & "%)...")
            ICounter += 1
            If (ICounter > vCnt) Then ICounter = vCnt
            ' Deletes the command with the .Fake suffix and then stops, so add-in commands at
            ' lower indexes are not visited.
            If oCmd.Name = "AxtCs2008_2K5.Connect.Fake" Then oCmd.Delete() : Exit For
            If oCmd.Name.StartsWith("AxtCs2008_2K5.Connect.") Then oCmd.Delete()
        Next

        'Get rid of all toolbars! 
        ICounter = 0
        Dim oCmdBars As Microsoft.VisualStudio.CommandBars.CommandBars = dteMain.CommandBars
        vCnt = oCmdBars.Count
        ' Also walks backwards so RemoveCommandBar does not shift remaining indexes. Bars whose
        ' name carries the add-in's suffix are removed whole.
        For MenuCounter As Integer = oCmdBars.Count To 1 Step -1
            Dim oCmdBar As Microsoft.VisualStudio.CommandBars.CommandBar = oCmdBars.Item(CObj(MenuCounter))
            frmX.UpdateStatus(StatusPart & "removing CodeSMART commandbars (" & (ICounter * 100 \ vCnt).ToString() & "%)...")
            ICounter += 1
            If (ICounter > vCnt) Then ICounter = vCnt
            If oCmdBar.Name.EndsWith("- by CodeSMART") Then
                dteMain.Commands.RemoveCommandBar(oCmdBar)
            ElseIf oCmdBar.Name = "MenuBar" Then 'remove our main menu
                ' In the main menu bar, only the first control whose accessible name matches is
                ' deleted, and then the inner loop stops.
                Dim MainMenuCounter As Integer = 0
                Dim MainMenuCount As Integer = oCmdBar.Controls.Count
                For Each oCmdBarControl As Microsoft.VisualStudio.CommandBars.CommandBarControl In oCmdBar.Controls
                    frmX.UpdateStatus(StatusPart & "removing CodeSMART main menu (" & (MainMenuCounter * 100 \ MainMenuCount).ToString() & "%)...")
                    MainMenuCounter += 1
                    If (MainMenuCounter > MainMenuCount) Then MainMenuCounter = MainMenuCount
                    If oCmdBarControl.accName = "CodeSMART" Then oCmdBarControl.Delete() : Exit For
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the action into the shared m_sArgs(2) that DoMain and DoMain_ForVsVersion read, and
    ''' selects exactly one version. Any other vsName leaves both flags unchanged.
    ''' </summary>
    Private Sub frmX_DoProcess(ByVal vsName As String, ByVal IsRepair As Boolean) Handles frmX.DoProcess
        If IsRepair Then
            m_sArgs(2) = "/repair"
        Else
            m_sArgs(2) = "/remove"
        End If

        Select Case vsName
            Case "Visual Studio 2008"
                m_bDevEnv80 = False
                m_bDevEnv90 = True
            Case "Visual Studio 2005"
                m_bDevEnv80 = True
                m_bDevEnv90 = False
        End Select

        DoMain()
    End Sub
End Class
