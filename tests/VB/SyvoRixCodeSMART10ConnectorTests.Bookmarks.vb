Imports Xunit

Partial Public Class SyvoRixCodeSMART10ConnectorTests

    ''' <summary>From the code window: the control statements of the member at the caret only; none where the caret is in no member.</summary>
    <Fact>
    Public Sub ControlStatementBookmarksGoAboveTheStatementsOfTheMemberAtTheCaret()
        Dim sText = S_VB.Replace("        a = b", "        Do While a < b" & vbCrLf & "            a += 1" & vbCrLf & "        Loop") &
            "Public Module Other" & vbCrLf & "    Sub Go(ByVal n As Integer)" & vbCrLf & "        Select Case n" & vbCrLf & "        End Select" & vbCrLf & "    End Sub" & vbCrLf & "End Module" & vbCrLf
        Start("Sample.vb", sText)

        m_oIde.MoveTo(1, 1)
        Assert.Empty(Run("oCbrBookmarks", "InsertCSBookmarks"))
        Assert.Equal(sText, m_oIde.ActiveText)
        Assert.Equal("Control Statement Bookmarks: there is no member at the caret.", m_oIde.Dte.StatusBar.Text)

        m_oIde.MoveTo(3, 9)
        Assert.Empty(Run("oCbrBookmarks", "InsertCSBookmarks"))
        Assert.Equal(sText.Replace("        Do While", "        ' BOOKMARK" & vbCrLf & "        Do While"), m_oIde.ActiveText)
    End Sub

End Class
