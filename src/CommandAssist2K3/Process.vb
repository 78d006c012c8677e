' Removes an add-in's commands, command bars and main-menu entry from Visual Studio .NET 2002
' and/or 2003 by automating each installed version. In unattended mode, Go shows a small
' always-on-top status window and runs DoMain at once. Otherwise it shows the form modally, and
' the form's DoProcess event chooses the version and action before it calls DoMain. For each
' chosen version, the add-in's registry load settings are saved and zeroed. Then a DTE session is
' started, the UI is cleaned, and the session is quit. On "/repair" the saved settings are
' restored.
Option Explicit On

Imports EnvDTE
Imports Microsoft.Office.Core
Imports Microsoft.Win32
Imports Microsoft.VisualBasic

Public Class Process

#Region "Form/Control Declaration Events"

    ''' <summary>
    ''' Declared WithEvents so that frmX_DoProcess receives the form's DoProcess event in
    ''' interactive mode.
    ''' </summary>
    Private WithEvents frmX As Form1

#End Region

    Private m_bUnattended As Boolean
    Private m_bDevEnv70 As Boolean = False
    Private m_bDevEnv71 As Boolean = False

    Public Sub New(ByVal unattended As Boolean, Optional ByVal devEnv71 As Boolean = False, Optional ByVal devEnv70 As Boolean = False)
        m_bUnattended = unattended
        m_bDevEnv71 = devEnv71
        m_bDevEnv70 = devEnv70
    End Sub

    Public Sub Go()
        Try
            frmX = New Form1
            If m_bUnattended Then
                ' Sizes the form to its caption, border and status bar, so only progress text
                ' shows during an unattended run.
                frmX.Height = SystemInformation.CaptionHeight + SystemInformation.Border3DSize.Height + frmX.stbStatusBar1.Height
                frmX.TopMost = True
                frmX.Show()
                ' Runs synchronously while the non-modal form stays visible, which is why
                ' DoMain_ForVsVersion calls DoEvents to refresh it.
                Me.DoMain()
            Else
                frmX.ShowDialog()
            End If

            ' Reached after DoMain returns in unattended mode, or after the dialog closes in
            ' interactive mode.
            frmX.Close()
            frmX = Nothing
        Catch oE As Exception
            Call Start.ExceptionMessage("Exception in 'Process': ", oE)
        End Try
    End Sub

    ''' <summary>
    ''' Clears each requested version flag whose Setup key is missing under HKLM. It returns False
    ''' only when the registry read throws, which stops DoMain before any work.
    ''' </summary>
    Private Function ValidateInstalledDevEnvVersions()
        Dim oKey As RegistryKey

        If m_bDevEnv71 Then
            Try
                oKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\VisualStudio\7.1\Setup")
            Catch secEx As System.Security.SecurityException
                Call Start.ExceptionMessage("Security exception while reading registry. You probably run tool this from an untrusted location or account. Exiting.", secEx)
                Return False
            Catch ex As Exception
                Call Start.ExceptionMessage("Exception while reading registry. Exiting.", ex)
                Return False
            End Try

            If oKey Is Nothing Then
                ' A missing Setup key means that version is not installed, so DoMain skips it
                ' instead of failing in CreateObject.
                m_bDevEnv71 = False
            Else
                m_bDevEnv71 = True
                oKey.Close()
            End If
        End If

        If m_bDevEnv70 Then
            Try
                oKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\VisualStudio\7.0\Setup")
            Catch secEx As System.Security.SecurityException
                Call Start.ExceptionMessage("Security exception while reading registry. You probably run tool this from an untrusted location or account. Exiting.", secEx)
                Return False
            Catch ex As Exception
                Call Start.ExceptionMessage("Exception while reading registry. Exiting.", ex)
                Return False
            End Try

            If oKey Is Nothing Then
                m_bDevEnv70 = False
            Else
                m_bDevEnv70 = True
                oKey.Close()
            End If
        End If

        Return True

    End Function

    Private Sub DoMain()
        If Not ValidateInstalledDevEnvVersions() Then Exit Sub

        ' When both flags are set, 2003 is processed before 2002, each in its own DTE session.
        If m_bDevEnv71 Then Call DoMain_ForVsVersion("7.1", "VisualStudio.DTE.7.1", "Visual Studio .NET 2003")
        If m_bDevEnv70 Then Call DoMain_ForVsVersion("7.0", "VisualStudio.DTE.7", "Visual Studio .NET 2002")

        ' The comparison is case-sensitive, so it relies on m_sArgs(2) having been lowercased by
        ' ParametersAreOK or set by frmX_DoProcess.
        If ((Start.m_sArgs(2).Equals("/repair")) And (m_bDevEnv71 Or m_bDevEnv70)) Then
            Dim oKeyToolbar As RegistryKey = Nothing
            Try
                oKeyToolbar = Registry.CurrentUser.OpenSubKey("Software\SyvoRix\CodeSMART 2009 for VS.NET\VS2003\Settings\Toolbars", True)
            Catch
            End Try

            If Not oKeyToolbar Is Nothing Then
                Try
                    ' Resetting this value to 0 in the current user's hive is the only toolbar
                    ' step taken on repair. Failures are ignored, so a missing value or a denied
                    ' write does not stop the run.
                    oKeyToolbar.SetValue("Initialized", 0)
                Catch
                End Try
                oKeyToolbar.Close()
            End If
        End If
    End Sub

    Private Sub DoMain_ForVsVersion(ByVal sRegVersionNumber As String, ByVal sPid As String, ByVal sDescriptiveVsVersion As String)
        Dim dteMain As EnvDTE.DTE = Nothing

        ' Both values default to 0, so a missing registry value is both read and later restored as
        ' 0.
        Dim CodeSMART_LoadBehavior As Integer = 0
        Dim CodeSMART_CommandPreload As Integer = 0

        Dim oKey As RegistryKey
        Try
            ' Opened writable because the load settings are changed here and may be written back
            ' later.
            oKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\VisualStudio\" & sRegVersionNumber & "\AddIns\AxtCs2008_2K3.Connect", True)
        Catch
            oKey = Nothing
        End Try

        If Not oKey Is Nothing Then
            CodeSMART_LoadBehavior = CInt(oKey.GetValue("LoadBehavior", 0))
            CodeSMART_CommandPreload = CInt(oKey.GetValue("CommandPreload", 0))
            ' The values are zeroed only when LoadBehavior is nonzero, so the add-in does not load
            ' inside the automation session. Example: LoadBehavior 1 and CommandPreload 1 become 0
            ' and 0, and only "/repair" puts 1 and 1 back.
            If CodeSMART_LoadBehavior <> 0 Then
                Try
                    oKey.SetValue("LoadBehavior", 0)
                    oKey.SetValue("CommandPreload", 0)
                Catch secEx As System.Security.SecurityException
                    Call Start.ExceptionMessage("Security exception while writing to the registry. A few errors may follow, but will do the job.", secEx)
                Catch ex As Exception
                    Call Start.ExceptionMessage("Exception while writing to the registry. A few errors may follow, but will do the job.", ex)
                End Try
            End If
        End If

        frmX.UpdateStatus(sDescriptiveVsVersion & " - creating session...")
        Try
            ' The empty server name makes CreateObject start a local instance by ProgID, such as
            ' "VisualStudio.DTE.7.1".
            dteMain = CType(CreateObject(sPid, ""), EnvDTE.DTE)
        Catch secEx As System.Security.SecurityException
            Call Start.ExceptionMessage("Security exception while creating the VS object. Will not be able to do the job.", secEx)
        Catch ex As Exception
            Call Start.ExceptionMessage("Exception while creating the VS object. Will not be able to do the job.", ex)
        End Try

        ' Without a session the cleanup is skipped, but the restore below still runs on repair.
        If Not dteMain Is Nothing Then

            ' Lets the status window repaint before the slow cleanup starts.
            System.Windows.Forms.Application.DoEvents()
            Me.RemoveCodeSMART_UI(dteMain, sDescriptiveVsVersion & " - ")

            frmX.UpdateStatus(sDescriptiveVsVersion & " - closing session...")
            Try
                dteMain.Quit()
            Catch
            End Try
        End If

        ' On "/remove" the zeroed values are left in place, so the add-in stays disabled for that
        ' version.
        If ((Start.m_sArgs(2).Equals("/repair")) AndAlso (Not oKey Is Nothing)) Then
            Try
                oKey.SetValue("LoadBehavior", CodeSMART_LoadBehavior)
                oKey.SetValue("CommandPreload", CodeSMART_CommandPreload)
            Catch secEx As System.Security.SecurityException
                Call Start.ExceptionMessage("Security exception while writing to the registry. You will have to manually re-enable CodeSMART from the VS 'Add-in Manager'.", secEx)
            Catch ex As Exception
                Call Start.ExceptionMessage("Exception while writing to the registry. You will have to manually re-enable CodeSMART from the VS 'Add-in Manager'.", ex)
            End Try
        End If
        If Not oKey Is Nothing Then oKey.Close()
    End Sub

    Private Sub RemoveCodeSMART_UI(ByVal dteMain As EnvDTE.DTE, ByVal StatusPart As String)

        ' Any failing automation call is skipped and the loop goes on, so one bad command or bar
        ' does not stop the cleanup.
        On Error Resume Next
        Dim oBars As CommandBars
        Dim oCmd As EnvDTE.Command
        Dim iIndex As Integer

        Dim CommandsToClean As Object

        Dim i As Integer = 0

        ' Delete the commands
        CommandsToClean = dteMain.Commands.Count
        ' Walks backwards so that deleting an item does not shift the indexes still to be visited.
        For iIndex = CommandsToClean To 1 Step -1
            oCmd = dteMain.Commands.Item(iIndex, -1)
            ' The percentage is computed from items already visited. Example: with 200 commands,
            ' the 51st pass shows 50 * 100 \ 200 = 25%. With no commands, the loop never runs, so
            ' there is no division by zero.
            frmX.UpdateStatus(StatusPart & "removing CodeSMART commands (" & (i * 100 \ CommandsToClean).ToString & "%)...")
            i += 1
            ' Caps the counter at the total so the shown percentage cannot pass 100.
            If i > CommandsToClean Then i = CommandsToClean
            ' Only commands whose names carry the add-in's Connect prefix are deleted.
            If oCmd.Name.StartsWith("AxtCs2008_2K3.Connect.") Then oCmd.Delete()
        Next

        ' Sort out the commandbars
        i = 0
        oBars = dteMain.CommandBars
        CommandsToClean = oBars.Count
        For iIndex = oBars.Count To 1 Step -1

            Dim CommandBarX As CommandBar = oBars(iIndex)

            frmX.UpdateStatus(StatusPart & "removing CodeSMART commandbars (" & (i * 100 \ CommandsToClean).ToString & "%)...")
            i += 1
            If i > CommandsToClean Then i = CommandsToClean

            ' Whole bars created by the add-in are recognised by their name suffix and removed
            ' through the Commands collection.
            If CommandBarX.Name.EndsWith("- by CodeSMART") Then
                dteMain.Commands.RemoveCommandBar(CommandBarX)
            ElseIf CommandBarX.Name = "MenuBar" Then

                Dim oCmdBarControl As CommandBarControl
                Dim controlCount As Integer = 0
                Dim controlCountTotal As Integer = CommandBarX.Controls.Count
                ' Just in case, cycle through all top level items in menubar control
                For Each oCmdBarControl In CommandBarX.Controls
                    frmX.UpdateStatus(StatusPart & "removing CodeSMART main menu (" & (controlCount * 100 \ controlCountTotal).ToString & "%)...")
                    controlCount += 1
                    If controlCount > controlCountTotal Then controlCount = controlCountTotal

                    ' Only the first top-level menu entry with this accessible name is deleted.
                    ' Exit For then also avoids enumerating a collection that has just changed.
                    If oCmdBarControl.accName = "CodeSMART" Then
                        oCmdBarControl.Delete()
                        Exit For
                    End If
                Next oCmdBarControl
            End If

        Next

    End Sub

    ''' <summary>
    ''' Maps the form's choice onto the shared argument slot and version flags that DoMain reads. A
    ''' vsName matching neither case leaves both flags as they were.
    ''' </summary>
    Private Sub frmX_DoProcess(ByVal vsName As String, ByVal IsRepair As Boolean) Handles frmX.DoProcess
        If IsRepair Then
            Start.m_sArgs(2) = "/repair"
        Else
            Start.m_sArgs(2) = "/remove"
        End If

        Select Case vsName
            Case "Visual Studio .NET 2003"
                m_bDevEnv70 = False
                m_bDevEnv71 = True
            Case "Visual Studio .NET 2002"
                m_bDevEnv70 = True
                m_bDevEnv71 = False
        End Select
        Me.DoMain()
    End Sub

End Class
