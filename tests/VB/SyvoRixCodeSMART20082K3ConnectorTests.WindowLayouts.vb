Imports Xunit

Partial Public Class SyvoRixCodeSMART20082K3ConnectorTests

    ''' <summary>
    ''' CbrWindowLayouts: the manager saves the tool windows shown under the name typed, and applying that layout later
    ''' shows them again.
    ''' </summary>
    <Fact>
    Public Sub WindowLayoutsSaveTheToolWindowsShownAndApplyThemAgain()
        Start("Sample.vb", S_VB)
        ' A tool window is shown first, so the layout saved below has one to record.
        Exec("CodeLibraryExplorer")
        Dim oWindow = m_oIde.ToolWindowsMade.Single(Function(w) w.Caption.StartsWith("Code Library Explorer"))

        Dim aShown = Exec("WindowLayoutsManager",
            Sub(f)
                CType(f.Controls.Find("txtName", True)(0), TextBox).Text = "Coding"
                CType(f.Controls.Find("btnSave", True)(0), Button).PerformClick()
            End Sub)
        ' Hidden between save and apply, so the Apply step has something to show again.
        oWindow.Visible = False
        Exec("WindowLayoutsManager",
            Sub(f)
                CType(f.Controls.Find("lstLayouts", True)(0), ListBox).SelectedItem = "Coding"
                CType(f.Controls.Find("btnApply", True)(0), Button).PerformClick()
            End Sub)

        ' Only the first Exec's titles are checked; the second's are not kept.
        Assert.Equal({"Window Layouts Manager"}, aShown)
        Assert.True(oWindow.Visible)
        ' The add-in's HKCU settings object, read through GlobalField; the saved layout's name is
        ' stored under WindowLayouts, Names.
        Dim oHKCU = CType(GlobalField("g_oAppSettings_HKCU").GetValue(Nothing), SolvaRen.CAppSettings)
        Assert.Equal("Coding", oHKCU.GetSetting("WindowLayouts", "Names", ""))
    End Sub

End Class
