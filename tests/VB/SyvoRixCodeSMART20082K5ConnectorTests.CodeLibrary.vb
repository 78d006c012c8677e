Imports Xunit

Partial Public Class SyvoRixCodeSMART20082K5ConnectorTests

    ''' <summary>Answers the Code Library Explorer's window: the name and, where it asks for it, the code.</summary>
    Private Shared Function Entry(ByVal sName As String, Optional ByVal sCode As String = Nothing) As Action(Of Form)
        Return Sub(f)
                   f.Controls.Find("txtName", True)(0).Text = sName
                   If sCode IsNot Nothing Then f.Controls.Find("txtCode", True)(0).Text = sCode
                   CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
               End Sub
    End Function

    ''' <summary>The Code Library Explorer's tree, no node selected (the tests of the class share the library).</summary>
    Private Function LibraryTree() As TreeView
        Exec("CodeLibraryManager")
        Dim tvwLibrary = CType(m_oIde.ToolWindowsMade.Last().Form.Controls.Find("tvwLibrary", True)(0), TreeView)
        tvwLibrary.SelectedNode = Nothing
        Return tvwLibrary
    End Function

    ' The Code Library Explorer's New Folder, New Item and Insert In Code
    <Fact>
    Public Sub CodeLibraryMakesAFolderAndAnItemInItAndInsertsTheItem()
        Start("Sample.vb", S_VB)
        Dim tvwLibrary = LibraryTree()
        Dim iNodes = tvwLibrary.GetNodeCount(True)

        ' A name left empty makes nothing.
        Assert.Equal({"New Folder"}, Exec("CodeLibrary_NewFolder", Entry("")))
        Assert.Equal(iNodes, tvwLibrary.GetNodeCount(True))

        Exec("CodeLibrary_NewFolder", Entry("Debugging"))
        Assert.Equal({"New Item"}, Exec("CodeLibrary_NewItem", Entry("Break", "Stop" & vbCrLf & "        ")))
        m_oIde.MoveTo(3, 9)
        Exec("CodeLibrary_InsertInCode")

        Assert.Equal("Debugging\Break", tvwLibrary.SelectedNode.FullPath)
        Assert.Equal(S_VB.Replace("        Dim a", "        Stop" & vbCrLf & "        Dim a"), m_oIde.ActiveText)
    End Sub

    ' The Code Library Explorer's Rename and Delete
    <Fact>
    Public Sub CodeLibraryRenamesAndDeletesTheSelectedFolderWithItsItems()
        Start("Sample.vb", S_VB)
        Dim tvwLibrary = LibraryTree()
        Exec("CodeLibrary_NewFolder", Entry("Drafts"))
        Exec("CodeLibrary_NewItem", Entry("Beep", "Beep()"))
        Dim sFolder = tvwLibrary.SelectedNode.Parent.Name, sItem = tvwLibrary.SelectedNode.Name
        tvwLibrary.SelectedNode = tvwLibrary.SelectedNode.Parent

        Assert.Equal({"Rename"}, Exec("CodeLibrary_Rename", Entry("Old drafts")))
        Assert.Equal("Old drafts\Beep", tvwLibrary.Nodes.Find(sItem, True)(0).FullPath)

        tvwLibrary.SelectedNode = tvwLibrary.Nodes.Find(sFolder, True)(0)
        Exec("CodeLibrary_Delete")
        Exec("CodeLibrary_Refresh")

        Assert.Empty(tvwLibrary.Nodes.Find(sFolder, True))
        Assert.Empty(tvwLibrary.Nodes.Find(sItem, True))
    End Sub

End Class
