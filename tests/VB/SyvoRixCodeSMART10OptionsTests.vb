Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports DraraRen
Imports SyvoRix.CodeSMART10.Options
Imports Xunit

''' <summary>
''' Part 089 (SyvoRix.CodeSMART10.Options): the Options dialog as the Options command opens it, on the stand-in
''' IDE, with the settings kept by the settings component's stand-in (stubs/DraraRen) in Mono's registry.
''' </summary>
Public Class SyvoRixCodeSMART10OptionsTests
    Implements IDisposable

    Private ReadOnly m_sAppName As String = "CodeSMART 10 Options Tests " & Guid.NewGuid().ToString("N")
    Private ReadOnly m_sFolder As String = Path.Combine(Path.GetTempPath(), m_sAppName)
    Private ReadOnly m_oHKCU As CAppSettings
    Private ReadOnly m_oHKLM As CAppSettings

    Public Sub New()
        ComStandIns.ComStandIns.Register()
        Directory.CreateDirectory(m_sFolder)
        m_oHKCU = NewSettings(ESettingsRoot.eSettingsRoot_HKeyCurrentUser)
        m_oHKLM = NewSettings(ESettingsRoot.eSettingsRoot_HKeyLocalMachine)
        ' What the add-in has stored by the time its Options command runs: its folder and the offline databases'.
        m_oHKCU.SaveSetting("Settings", "AppPath", m_sFolder & "\")
        m_oHKCU.SaveSetting("Databases", "OfflineDbPath", m_sFolder & "\")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\SyvoRix\" & m_sAppName, False)
        Directory.Delete(m_sFolder, True)
    End Sub

    Private Function NewSettings(ByVal eRoot As ESettingsRoot) As CAppSettings
        Dim oSettings As CAppSettings = New CAppSettingsClass()
        oSettings.RootKey = eRoot
        oSettings.MainBranch = "Software"
        oSettings.CompanyName = "SyvoRix"
        oSettings.AppName = m_sAppName
        Return oSettings
    End Function

    ''' <summary>
    ''' Runs the Options command's steps (Init, the evaluation setting, GetOptions); once the dialog shows, Act
    ''' works on it. A dialog that Act leaves open is closed, so the modal loop always ends.
    ''' </summary>
    Private Function RunOptions(ByVal Act As Action(Of Form)) As Boolean
        Dim oIde = VisualStudioStandIn.StandInIde.Open(m_sFolder)
        Dim oOptions As New COptions
        oOptions.Init(oIde.Dte, Nothing, m_oHKCU, m_oHKLM, Nothing, Nothing)
        m_oHKCU.SaveSetting("Settings", "LastOutputPanePos", m_oHKLM.LastApiError)

        Dim oTimer As New Timer With {.Interval = 50}
        AddHandler oTimer.Tick, Sub()
                                    Dim oForm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "FOptions" AndAlso f.Visible)
                                    If oForm Is Nothing Then Return
                                    oTimer.Stop()
                                    Try
                                        Act(oForm)
                                    Finally
                                        If oForm.Visible Then oForm.Close()
                                    End Try
                                End Sub
        oTimer.Start()
        Try
            Return oOptions.GetOptions()
        Finally
            oTimer.Dispose()
        End Try
    End Function

    Private Shared Function Find(Of T As Control)(ByVal oForm As Form, ByVal sName As String) As T
        Return CType(oForm.Controls.Find(sName, True).Single(), T)
    End Function

    <Fact>
    Public Sub AChangedOptionIsSavedOnOK()
        Dim bOK = RunOptions(Sub(f)
                                 Find(Of TextBox)(f, "txtDelay").Text = "400"
                                 Find(Of Button)(f, "cmdOK").PerformClick()
                             End Sub)

        Assert.True(bOK)
        Assert.Equal("400", m_oHKCU.GetSetting("PropertyTips", "Delay", ""))
    End Sub

End Class
