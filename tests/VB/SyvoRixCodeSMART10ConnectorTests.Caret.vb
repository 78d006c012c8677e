Imports Xunit

''' <summary>
''' Part 049's keyboard hook: the caret stands after the text that an AutoText alias expands to.
''' </summary>
Partial Public Class SyvoRixCodeSMART10ConnectorTests

    <Fact>
    Public Sub AKeyTypedAfterAnAutoTextExpansionGoesAfterItsText()
        Start("Sample.vb", S_VB)

        TypeAt(6, 1, "        msg" & DraraRenStandIn.CKeyboardEvents.ShiftTab & "x")

        Assert.Equal(S_VB.Replace("    End Sub", "        MsgBox("""")x    End Sub"), m_oIde.ActiveText)
    End Sub

End Class
