Imports Xunit

''' <summary>
''' Typing jobs of part 049, run from its keyboard hook (KeyboardHook.oKeyboardEvents_KeyDownEx/KeyUpEx, not behind the
''' evaluation check): the keys reach it through the hook's stand-in, the editor taking each character between its key's
''' down and up.
''' </summary>
Partial Public Class SyvoRixCodeSMART10ConnectorTests

    Private Function TypeAt(ByVal iLine As Integer, ByVal iColumn As Integer, ByVal sKeys As String) As List(Of String)
        ' The hook follows the code window activated, as a click into it activates it.
        m_oIde.Dte.MainWindow.Activate()
        m_oIde.Dte.ActiveDocument.Activate()
        m_oIde.MoveTo(iLine, iColumn)
        Return Shown(Sub() DraraRenStandIn.CKeyboardEvents.Type(sKeys, AddressOf m_oIde.Type))
    End Function

    ''' <summary>Start, with the add-in's settings of the section set to the names and values given (name, value, ...),
    ''' as the Options store them; they go again after the start.</summary>
    Private Sub StartWith(ByVal sSection As String, ByVal ParamArray aNamesAndValues() As Object)
        Using oKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SyvoRix\CodeSMART 10\" & sSection)
            For i As Integer = 0 To aNamesAndValues.Length - 1 Step 2
                oKey.SetValue(CStr(aNamesAndValues(i)), aNamesAndValues(i + 1))
            Next
            Try
                Start("Sample.vb", S_VB)
            Finally
                For i As Integer = 0 To aNamesAndValues.Length - 1 Step 2
                    oKey.DeleteValue(CStr(aNamesAndValues(i)), False)
                Next
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TypingAnAutoTextAliasAndShiftTabInsertsItsText()
        Start("Sample.vb", S_VB)

        ' The alias's highlight and tip window are the VS10X editor's (WPF, which Mono lacks): its last key reports
        ' that failure, without a box.
        TypeAt(6, 1, "        msg" & DraraRenStandIn.CKeyboardEvents.ShiftTab)

        Assert.Equal(S_VB.Replace("    End Sub", "        MsgBox("""")    End Sub"), m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub TypingAnAutoTextAliasAndTwoDotsInsertsItsTextWithoutShiftTab()
        StartWith("AutoText", "UseShiftTab", 0)

        TypeAt(6, 1, "        msg..")

        Assert.Equal(S_VB.Replace("    End Sub", "        MsgBox("""")    End Sub"), m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub TypingAnOpeningBracketAddsTheClosingOne()
        StartWith("AutoBrackets", "EnableAutoBrackets", 1, "EnableRound", 1)

        Dim aShown = TypeAt(3, 29, " + Math.Abs(")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.Equal(S_VB.Replace("= 1", "= 1 + Math.Abs()"), m_oIde.ActiveText)
    End Sub

End Class
