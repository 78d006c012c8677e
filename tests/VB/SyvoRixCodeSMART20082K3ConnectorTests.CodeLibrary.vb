Imports Xunit

Partial Public Class SyvoRixCodeSMART20082K3ConnectorTests

    ' The Code Library Explorer's New Item and Insert In Code
    <Fact>
    Public Sub CodeLibraryMakesAnItemAndInsertsItInCode()
        Start("Sample.vb", S_VB)
        Exec("CodeLibraryExplorer")

        ' The callback fills the New Item window. The code's trailing newline and eight spaces
        ' keep the following line indented after insertion.
        Dim aShown = Exec("CodeLibrary_NewItem",
            Sub(f)
                f.Controls.Find("txtName", True)(0).Text = "Break"
                f.Controls.Find("txtCode", True)(0).Text = "Stop" & vbCrLf & "        "
                CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
            End Sub)
        ' The caret goes where the expected text puts the snippet, just before "Dim a".
        m_oIde.MoveTo(3, 9)
        Exec("CodeLibrary_InsertInCode")

        ' Only the New Item window may have been shown.
        Assert.Equal({"New Item"}, aShown)
        Assert.Equal(S_VB.Replace("        Dim a", "        Stop" & vbCrLf & "        Dim a"), m_oIde.ActiveText)
    End Sub

End Class
