Imports EnvDTE
Imports SyvoRix.CodeSMART2008_2K3.XmlExtender
Imports Xunit
Imports StandInIde = VisualStudioStandIn.StandInIde

''' <summary>
''' Part 066 (XmlExtend): the XML comments properties that the extender adds to a VB project, kept in the
''' project's variables, on the stand-in IDE.
''' </summary>
Public Class SyvoRixCodeSMART20082K3XmlExtendTests

    <Fact>
    Public Sub OutputFile_DefaultsToProjectNameAndStoresCleanedName()
        Dim oIde As StandInIde = StandInIde.Open(IdeFolder("Foo.vbproj", "<Project><ItemGroup><Compile Include=""A.vb"" /></ItemGroup></Project>", "A.vb", "Module A" & vbLf & "End Module" & vbLf))
        Dim oExt As New VBProjExtender
        oExt.Init(oIde.Dte.Solution.Projects.Item(1), 1, Nothing)

        Assert.Equal("Foo.xml", oExt.XMLCommentsOutputFile)
        Assert.True(oExt.XMLCommentsActionBuild)
        oExt.XMLCommentsOutputFile = " *my.Doc. "
        Assert.Equal("my.Doc.xml", oExt.XMLCommentsOutputFile)
        oExt.XMLCommentsOutputFile = "*?"
        Assert.Equal("", oExt.XMLCommentsOutputFile)
        oExt.XMLCommentsActionBuild = False
        Assert.False(oExt.XMLCommentsActionBuild)
    End Sub

End Class
