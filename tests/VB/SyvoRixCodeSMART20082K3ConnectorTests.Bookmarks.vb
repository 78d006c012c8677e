Imports Xunit

Partial Public Class SyvoRixCodeSMART20082K3ConnectorTests

    ''' <summary>Over the document (the command isn't from the code window); an else if is its if's part, not a statement of its own.</summary>
    <Fact>
    Public Sub ControlStatementBookmarksAreInsertedAboveEachControlStatementAndRemoved()
        Dim sText = "class Sample" & vbCrLf & "{" & vbCrLf & "    void Run(int n)" & vbCrLf & "    {" & vbCrLf &
            "        if (n > 0)" & vbCrLf & "            for (int i = 0; i < n; i++) { }" & vbCrLf & "        else if (n < 0)" & vbCrLf &
            "            n = 0;" & vbCrLf & "        try { n++; } finally { }" & vbCrLf & "    }" & vbCrLf & "}" & vbCrLf
        Start("Sample.cs", sText)

        Dim aShown = Exec("InsertCSBookmarks")
        Dim sInserted = m_oIde.ActiveText
        aShown.AddRange(Exec("RemoveCSBookmarks"))

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.Equal(sText.Replace("        if", "        // BOOKMARK" & vbCrLf & "        if").Replace("            for", "            // BOOKMARK" & vbCrLf & "            for").Replace("        try", "        // BOOKMARK" & vbCrLf & "        try"), sInserted)
        Assert.Equal(sText, m_oIde.ActiveText)
    End Sub

End Class
