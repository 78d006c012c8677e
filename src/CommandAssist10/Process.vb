Imports System
Imports System.Collections
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.Win32

''' <summary>
''' Runs one repair or removal pass, unattended from the command line or driven by Form1 through its
''' DoProcess event; frmX serves only as the status display and source of that event.
''' </summary>
Public Class Process

    Private m_bUnattended As Boolean
    Private m_bDevEnv10 As Boolean = False
    Private m_bDevEnv11 As Boolean = False
    Private m_bDevEnv12 As Boolean = False
    Private WithEvents frmX As Form1
    Sub New(unattended As Boolean, Optional devEnv10 As Boolean = False, Optional devEnv11 As Boolean = False, Optional devEnv12 As Boolean = False)
        m_bUnattended = unattended
        m_bDevEnv10 = devEnv10
        m_bDevEnv11 = devEnv11
        m_bDevEnv12 = devEnv12
    End Sub

    Public Sub Go()
        Try
            frmX = New Form1
            If m_bUnattended = True Then
                ' Height is just caption plus 3D border plus status strip, so only the title bar
                ' and status line show during an unattended run.
                frmX.Height = SystemInformation.CaptionHeight + SystemInformation.Border3DSize.Height + frmX.statusStrip1.Height
                frmX.TopMost = True
                frmX.Show()
                DoMain()
            Else
                ' In dialog mode the work runs inside this modal call, through frmX_DoProcess and
                ' then DoMain.
                frmX.ShowDialog()
            End If
            frmX.Close()
            frmX = Nothing
        Catch ex As Exception
            ExceptionMessage("Exception in 'Process': ", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only clears flags: a requested version whose Setup key is missing in both the native and
    ''' Wow6432Node views is turned off. Returns True even when no version is left, and False only
    ''' when reading the registry throws.
    ''' </summary>
    Private Function ValidateInstalledDevEnvVersions()
        Dim oRoot As RegistryKey
        If m_bDevEnv10 = True Then
            Try
                oRoot = Registry.LocalMachine.OpenSubKey("Software\Microsoft\VisualStudio\10.0\Setup")
                If oRoot Is Nothing Then
                    ' we're probably running a 64 bit machine
                    oRoot = Registry.LocalMachine.OpenSubKey("Software\Wow6432Node\Microsoft\VisualStudio\10.0\Setup")
                End If
            Catch oEx As Security.SecurityException
                ExceptionMessage("Security exception while reading registry. You probably run tool this from an untrusted location or account. Exiting.", oEx)
                Return False
            Catch oEx As Exception
                ExceptionMessage("Exception while reading registry. Exiting.", oEx)
                Return False
            End Try
            ' False here when neither registry view has the Setup key, so DoMain skips that
            ' version.
            m_bDevEnv10 = (oRoot IsNot Nothing)
            If oRoot IsNot Nothing Then oRoot.Close()
        End If
        oRoot = Nothing
        If m_bDevEnv11 = True Then
            Try
                oRoot = Registry.LocalMachine.OpenSubKey("Software\Microsoft\VisualStudio\11.0\Setup")
                If oRoot Is Nothing Then
                    ' we're probably running a 64 bit machine
                    oRoot = Registry.LocalMachine.OpenSubKey("Software\Wow6432Node\Microsoft\VisualStudio\11.0\Setup")
                End If
            Catch oEx As Security.SecurityException
                ExceptionMessage("Security exception while reading registry. You probably run tool this from an untrusted location or account. Exiting.", oEx)
                Return False
            Catch oEx As Exception
                ExceptionMessage("Exception while reading registry. Exiting.", oEx)
                Return False
            End Try
            m_bDevEnv11 = (oRoot IsNot Nothing)
            If oRoot IsNot Nothing Then oRoot.Close()
        End If
        oRoot = Nothing
        If m_bDevEnv12 = True Then
            Try
                oRoot = Registry.LocalMachine.OpenSubKey("Software\Microsoft\VisualStudio\12.0\Setup")
                If oRoot Is Nothing Then
                    ' we're probably running a 64 bit machine
                    oRoot = Registry.LocalMachine.OpenSubKey("Software\Wow6432Node\Microsoft\VisualStudio\12.0\Setup")
                End If
            Catch oEx As Security.SecurityException
                ExceptionMessage("Security exception while reading registry. You probably run tool this from an untrusted location or account. Exiting.", oEx)
                Return False
            Catch oEx As Exception
                ExceptionMessage("Exception while reading registry. Exiting.", oEx)
                Return False
            End Try
            m_bDevEnv12 = (oRoot IsNot Nothing)
            If oRoot IsNot Nothing Then oRoot.Close()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Versions run in the fixed order 10, 11, 12, each with its own session. The toolbar reset
    ''' runs once, after all of them, and only for a repair with at least one version still
    ''' selected.
    ''' </summary>
    Private Sub DoMain()
        If Not ValidateInstalledDevEnvVersions() Then
            Exit Sub
        End If
        If m_bDevEnv10 = True Then
            DoMain_ForVsVersion("10.0", "VisualStudio.DTE.10.0", "Visual Studio 2010")
        End If
        If m_bDevEnv11 = True Then
            DoMain_ForVsVersion("11.0", "VisualStudio.DTE.11.0", "Visual Studio 2012")
        End If
        If m_bDevEnv12 = True Then
            DoMain_ForVsVersion("12.0", "VisualStudio.DTE.12.0", "Visual Studio 2013")
        End If
        If m_sArgs(2).Equals("/repair") And (m_bDevEnv10 Or m_bDevEnv11 Or m_bDevEnv12) Then
            ' re-set the 'Initialized' value in the UI toolbars under 
            ' HKEY_CURRENT_USER\Software\SyvoRix\CodeSMART 10\Settings\Toolbars 
            ' registry so that CodeSMART's UI menus will be re-created upon next startup
            Dim oKeyToolbar As RegistryKey = Nothing
            Try
                ' Opened writable so the value can be set. If the key is absent or cannot be
                ' opened, oKeyToolbar stays Nothing and the reset is skipped without a message.
                oKeyToolbar = Registry.CurrentUser.OpenSubKey("Software\SyvoRix\CodeSMART 10\Settings\Toolbars", True)
            Catch
            End Try
            If oKeyToolbar Is Nothing = False Then
                Try
                    oKeyToolbar.SetValue("Initialized", 0)
                Catch
                End Try
                oKeyToolbar.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Order matters: save LoadBehavior, set it to 0, start a session, delete the commands, quit,
    ''' then restore the saved value only on repair. On remove the value is left at 0.
    ''' </summary>
    Private Sub DoMain_ForVsVersion(sRegVersionNumber As String, sPid As String, sDescriptiveVsVersion As String)
        Dim oDte As DTE2 = Nothing
        Dim iOriginalLoadBehavior As Integer = 0
        Dim oRegAddInKey As RegistryKey
        Try
            ' Opened writable because both the zeroing and the later restore write through this
            ' same handle.
            oRegAddInKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\VisualStudio\" & sRegVersionNumber & "\AddIns\AxtCS10.Connect", True)
        Catch
            ' With no handle, LoadBehavior is neither zeroed nor restored, but the session and
            ' command removal still go ahead.
            oRegAddInKey = Nothing
        End Try
        If oRegAddInKey Is Nothing = False Then
            ' store VS' LoadBehavior setting for the add-in, 
            ' so we can restore it once we're done.
            iOriginalLoadBehavior = oRegAddInKey.GetValue("LoadBehavior", 0)

            ' Set VS's LoadBehavior setting for the add-in to 'Do not load' (=0) here, 
            ' BEFORE instantiating a VS session, 
            ' so that when VS is started by this posted job, 
            ' VS does not load CodeSMART but bypasses its add-in;
            ' this is done without raising a prompt (in VS) to the user,
            ' no prompt to user means an unattended repair;
            ' VS would normall raise a prompt to the user if we were only 
            ' to set the Visible attribute of the toolbars to False, 
            ' and vice-versa (Visible to True if set to 'true').
            If iOriginalLoadBehavior Then
                Try
                    oRegAddInKey.SetValue("LoadBehavior", 0)
                Catch oEx As Security.SecurityException
                    ' A failed write is reported, but processing continues.
                    ExceptionMessage("Security exception while writing to the registry. A few errors may follow, but will do the job.", oEx)
                Catch oEx As Exception
                    ExceptionMessage("Exception while writing to the registry. A few errors may follow, but will do the job.", oEx)
                End Try
            End If
        End If

        frmX.UpdateStatus(sDescriptiveVsVersion + " - creating session...")
        Try
            ' create a DTE2 handle
            oDte = CType(CreateObject(sPid), DTE2)
        Catch oEx As Security.SecurityException
        Catch oEx As Exception
        End Try
        ' A session that cannot be created skips this version's cleanup silently; the restore
        ' below still runs, so a LoadBehavior zeroed above is set back on repair.
        If oDte Is Nothing = False Then
            frmX.UpdateStatus(sDescriptiveVsVersion + " - session created")

            ' Remove CodeSMART commands from VS
            RemoveCodeSMART_UI(oDte, sDescriptiveVsVersion + " - ")

            ' close instance
            frmX.UpdateStatus(sDescriptiveVsVersion + " - closing session...")
            Try
                ' Quit errors are ignored so that the restore below still runs.
                oDte.Quit()
            Catch
            End Try
        End If

        ' re-set the LoadBehavior to the value it had 
        ' originally, before we 'snuck in' at runtime and 
        ' set it to '0' (zero).
        If m_sArgs(2).Equals("/repair") AndAlso oRegAddInKey Is Nothing = False Then
            Try
                ' Writes back the saved value, which is 0 if the value was missing when read.
                oRegAddInKey.SetValue("LoadBehavior", iOriginalLoadBehavior)
            Catch oEx As Security.SecurityException
                ExceptionMessage("Security exception while writing to the registry. You will have to manually re-enable CodeSMART from the VS 'Add-in Manager'.", oEx)
            Catch oEx As Exception
                ExceptionMessage("Exception while writing to the registry. You will have to manually re-enable CodeSMART from the VS 'Add-in Manager'.", oEx)
            End Try
        End If
        If oRegAddInKey Is Nothing = False Then oRegAddInKey.Close()

    End Sub

    ''' <summary>
    ''' Matching commands are gathered first and deleted in a second loop, so dteMain.Commands is
    ''' not changed while it is being enumerated.
    ''' </summary>
    Private Sub RemoveCodeSMART_UI(dteMain As EnvDTE80.DTE2, StatusPart As String)

        Dim oList As New Generic.List(Of EnvDTE.Command)

        ' get a list of all our commands
        frmX.UpdateStatus(StatusPart + "attempting to remove CodeSMART UI elements")
        Dim sCmd As String
        Dim oCmd As Command
        For Each oCmd In dteMain.Commands
            ' Reset for each command, so one whose Name throws gives an empty name and is skipped
            ' rather than reusing the previous name.
            sCmd = ""
            Try
                sCmd = oCmd.Name
            Catch
            End Try
            frmX.UpdateStatus(StatusPart + "analyzing command " & sCmd)
            If sCmd.Length > 0 Then
                ' The prefix matches the add-in name AxtCS10 used in its registry key. The test is
                ' case-sensitive.
                If sCmd.StartsWith("AxtCS10") Then
                    oList.Add(oCmd)
                End If
            End If
        Next

        ' delete all CodeSMART commands from VS
        frmX.UpdateStatus(StatusPart + "removing CodeSMART commands")
        For Each oCmd In oList
            oCmd.Delete()
        Next

        frmX.UpdateStatus(StatusPart + "finished processing.")
    End Sub

    ''' <summary>
    ''' Stores the action in m_sArgs(2), where DoMain reads it, and sets the named version's flag
    ''' alone, so each event processes that version once. An unknown vsName sets none.
    ''' </summary>
    Private Sub frmX_DoProcess(ByVal vsName As String, ByVal IsRepair As Boolean) Handles frmX.DoProcess
        If IsRepair = True Then
            m_sArgs(2) = "/repair"
        Else
            m_sArgs(2) = "/remove"
        End If
        m_bDevEnv10 = False
        m_bDevEnv11 = False
        m_bDevEnv12 = False
        Select Case vsName
            Case "Visual Studio 2010"
                m_bDevEnv10 = True
            Case "Visual Studio 2012"
                m_bDevEnv11 = True
            Case "Visual Studio 2013"
                m_bDevEnv12 = True
        End Select
        DoMain()
    End Sub

End Class
