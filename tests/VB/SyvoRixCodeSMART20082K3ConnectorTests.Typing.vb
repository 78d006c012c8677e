Imports Xunit

''' <summary>
''' Typing jobs of part 016, run from its keyboard hook (KeyboardHook.oKeyboardEvents_KeyDownEx/KeyUpEx): the keys reach
''' it through the hook's stand-in, the editor taking each character between its key's down and up.
''' </summary>
Partial Public Class SyvoRixCodeSMART20082K3ConnectorTests

    Private Function TypeAt(ByVal iLine As Integer, ByVal iColumn As Integer, ByVal sKeys As String) As List(Of String)
        ' The code window is activated, as a click into it does.
        m_oIde.Dte.MainWindow.Activate()
        m_oIde.Dte.ActiveDocument.Activate()
        m_oIde.MoveTo(iLine, iColumn)
        Return Shown(Sub() DraraRenStandIn.CKeyboardEvents.Type(sKeys, AddressOf m_oIde.Type))
    End Function

    ' While the alias's tip is up, the hook hands the keys to the text suggest component, whose tip expands the alias on a
    ' period (as on Tab, Space or Enter) and hides.
    <Fact>
    Public Sub TypingAnAutoTextAliasAndAPeriodInsertsItsTextAndHidesTheTip()
        Start("Sample.vb", S_VB)

        Dim aShown = TypeAt(4, 1, "        msg.")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.Equal(S_VB.Replace("    End Sub", "        MsgBox("""")    End Sub"), m_oIde.ActiveText)
        Assert.False(Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Name = "AutoTextTip" AndAlso f.Visible))
    End Sub

    <Fact>
    Public Sub TypingAnOpeningBracketAddsTheClosingOne()
        Using oKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SyvoRix\CodeSMART 2009 for VS.NET\AutoBrackets")
            oKey.SetValue("EnableAutoBrackets", 1)
            oKey.SetValue("EnableRound", 1)
            Try
                Start("Sample.vb", S_VB)
            Finally
                oKey.DeleteValue("EnableAutoBrackets", False)
                oKey.DeleteValue("EnableRound", False)
            End Try
        End Using

        Dim aShown = TypeAt(3, 29, " + Math.Abs(")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.Equal(S_VB.Replace("= 1", "= 1 + Math.Abs()"), m_oIde.ActiveText)
    End Sub

End Class
