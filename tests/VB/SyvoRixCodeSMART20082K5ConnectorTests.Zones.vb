Imports Xunit

Partial Public Class SyvoRixCodeSMART20082K5ConnectorTests

    ''' <summary>
    ''' A zone is the selected lines collapsed, kept for the document and not written in it: Collapse Zones collapses
    ''' the same lines again, where an edit above them has moved them.
    ''' </summary>
    <Fact>
    Public Sub CreateZoneCollapsesTheSelectedLinesAndCollapseZonesCollapsesThemAgain()
        Start("Sample.vb", S_VB)
        m_oIde.Select(2, 5, 4, 5)

        Dim aShown = Exec("CreateZoneFromSelection")
        m_oIde.MoveTo(1, 1)
        m_oIde.Type("' Sample" & vbCrLf)
        aShown.AddRange(Exec("CollapseZones"))

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Dim sZone = "    Public Sub Run()" & vbCrLf & "        Dim a As Integer = 1" & vbCrLf & "    End Sub"
        Assert.Equal({sZone, sZone}, m_oIde.CollapsedText)
        Assert.Equal("' Sample" & vbCrLf & S_VB, m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub CreateZoneWithNothingSelectedMakesNoZone()
        Start("Sample.vb", S_VB)
        m_oIde.MoveTo(3, 9)

        Dim aShown = Exec("CreateZoneFromSelection")
        aShown.AddRange(Exec("CollapseZones"))

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.Empty(m_oIde.CollapsedText)
        Assert.Equal("Create Zone From Selection: select the lines of the zone first.", m_oIde.Dte.StatusBar.Text)
    End Sub

End Class
