Imports Xunit

Partial Public Class SyvoRixCodeSMART20082K3ConnectorTests

    ' While the alias's tip is up, the hook hands the keys to the text suggest component, which expands on the tip's Tab.
    <Fact>
    Public Sub TypingAnAutoTextAliasAndTabInsertsItsTextAndHidesTheTip()
        Start("Sample.vb", S_VB)

        Dim aShown = TypeAt(4, 1, "        msg" & vbTab)

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.Equal(S_VB.Replace("    End Sub", "        MsgBox("""")    End Sub"), m_oIde.ActiveText)
        Assert.False(Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Name = "AutoTextTip" AndAlso f.Visible))
    End Sub

End Class
