Imports Xunit

Partial Public Class SyvoRixCodeSMART20082K3ConnectorTests

    ' The property tips follow the designer window activated (Connect's window events, FormPropertyTipsHook).
    <Fact>
    Public Sub SelectingAControlOnADesignerShowsItsPropertyTips()
        ' The settings are written before Start and removed in Finally right after it, so they are
        ' cleaned up even when Start throws and no later test inherits them.
        Using oKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SyvoRix\CodeSMART 2009 for VS.NET\PropertyTips")
            oKey.SetValue("Delay", 10)
            ' A semicolon-separated list; it becomes the three rows asserted below, in this order.
            oKey.SetValue("Properties", "(Type);Name;Text")
            Try
                Start("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
            Finally
                oKey.DeleteValue("Delay", False)
                oKey.DeleteValue("Properties", False)
            End Try
        End Using
        Dim oHost = CType(m_oIde.Dte.ActiveDocument.ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner).Object, ComponentModel.Design.IDesignerHost)
        Dim btnOK = CType(oHost.CreateComponent(GetType(Button), "btnOK"), Button)
        btnOK.Text = "OK"
        CType(oHost.RootComponent, Form).Controls.Add(btnOK)

        ' The button is selected through the designer's selection service, as a click on it in the
        ' designer would select it.
        CType(btnOK.Site.GetService(GetType(ComponentModel.Design.ISelectionService)), ComponentModel.Design.ISelectionService).SetSelectedComponents({btnOK})

        ' The tips show once the delay is over.
        Dim aTips As String() = Nothing
        Dim dtEnd As Date = Date.Now.AddSeconds(3)
        ' Polls for up to three seconds, pumping messages with DoEvents so the delay can run out;
        ' aTips stays Nothing if the PropertyTips form never becomes visible, and the assertion
        ' then fails.
        Do While aTips Is Nothing AndAlso Date.Now < dtEnd
            Application.DoEvents()
            Dim frmTips = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Name = "PropertyTips" AndAlso f.Visible)
            If frmTips IsNot Nothing Then aTips = CType(frmTips.Controls("lstProperties"), ListBox).Items.Cast(Of String)().ToArray()
        Loop
        ' The design surface goes now: its finalizer fails under Mono.
        CType(oHost.GetService(GetType(ComponentModel.Design.DesignSurface)), ComponentModel.Design.DesignSurface).Dispose()
        Assert.Equal({"(Type): System.Windows.Forms.Button", "Name: btnOK", "Text: OK"}, aTips)
    End Sub

End Class
