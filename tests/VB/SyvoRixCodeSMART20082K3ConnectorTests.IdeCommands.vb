Imports System.IO
Imports Xunit

''' <summary>
''' The VS 2003 edition's jobs that reach the stand-in IDE's own behaviour: activating code windows after
''' the start, the IDE's Edit.UncommentSelection and Edit.CollapseToDefinitions, and Build Web Comment Pages on a VB
''' class with a constructor for a user with no saved output folder.
''' </summary>
Partial Public Class SyvoRixCodeSMART20082K3ConnectorTests

    ' ExtendedFind (052) reads the kind of each window activated: a code window's is the code editor's.
    <Fact>
    Public Sub OpeningAndActivatingCodeDocumentsAfterTheStartActivatesTheirCodeWindows()
        Start("Sample.vb", S_VB)
        Dim sOther As String = Path.Combine(Path.GetDirectoryName(m_oIde.Dte.ActiveDocument.FullName), "Other.vb")
        File.WriteAllText(sOther, "Public Class Other" & vbCrLf & "End Class" & vbCrLf)

        Dim aShown = Shown(Sub() m_oIde.OpenDocument(sOther))
        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.Equal("Other.vb", m_oIde.Dte.ActiveDocument.Name)

        aShown = Shown(Sub() m_oIde.Dte.Documents.Item("Sample.vb").Activate())
        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.Equal("Sample.vb", m_oIde.Dte.ActiveDocument.Name)
    End Sub

    <Fact>
    Public Sub UncommentBlockUndoesCommentBlockOnTheSelectedLines()
        Start("Sample.vb", S_VB)
        m_oIde.Select(2, 1, 5, 1)
        Exec("CommentBlock")
        Assert.Equal(S_VB.Replace("    Public Sub", "    'Public Sub").Replace("        Dim", "    '    Dim").Replace("    End Sub", "    'End Sub"), m_oIde.ActiveText)
        m_oIde.Select(2, 1, 5, 1)

        Dim aShown = Exec("UncommentBlock")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.Equal(S_VB, m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub CollapseDefinitionsFoldsTheBodyOfEachMember()
        Start("Counter.vb", "Public Class Counter" & vbCrLf &
                            "    Private m_iCount As Integer" & vbCrLf &
                            vbCrLf &
                            "    Public Property Count() As Integer" & vbCrLf &
                            "        Get" & vbCrLf &
                            "            Return m_iCount" & vbCrLf &
                            "        End Get" & vbCrLf &
                            "        Set(ByVal value As Integer)" & vbCrLf &
                            "            m_iCount = value" & vbCrLf &
                            "        End Set" & vbCrLf &
                            "    End Property" & vbCrLf &
                            vbCrLf &
                            "    Public Sub Add()" & vbCrLf &
                            "        m_iCount += 1" & vbCrLf &
                            "    End Sub" & vbCrLf &
                            "End Class" & vbCrLf)
        m_oIde.MoveTo(14, 1)

        Dim aShown = Exec("CollapseDefinitions")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.Equal({vbCrLf & "        Get" & vbCrLf & "            Return m_iCount" & vbCrLf & "        End Get" & vbCrLf &
                      "        Set(ByVal value As Integer)" & vbCrLf & "            m_iCount = value" & vbCrLf & "        End Set" & vbCrLf & "    End Property",
                      vbCrLf & "        m_iCount += 1" & vbCrLf & "    End Sub"}, m_oIde.CollapsedText.ToArray())
    End Sub

    ''' <summary>The output folder that Build Web Comment Pages remembers (the XML Comments setting LastOutputPath).</summary>
    Private Shared Sub ForgetWebCommentsFolder()
        Using oKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SyvoRix\CodeSMART 2009 for VS.NET\XML Comments")
            oKey.DeleteValue("LastOutputPath", False)
        End Using
    End Sub

    Private Const S_VB_ORDER As String = "''' <summary>An order of the shop.</summary>" & vbCrLf &
        "Public Class Order" & vbCrLf &
        "    Private m_iCount As Integer" & vbCrLf &
        "    ''' <summary>A new order of one item.</summary>" & vbCrLf &
        "    Public Sub New()" & vbCrLf &
        "        m_iCount = 1" & vbCrLf &
        "    End Sub" & vbCrLf &
        "    ''' <summary>Ships the order.</summary>" & vbCrLf &
        "    Public Sub Ship()" & vbCrLf &
        "    End Sub" & vbCrLf &
        "End Class" & vbCrLf

    ' With no folder saved, the pages go to the solution's folder; the constructor (a Sub New, of type Void) has its page.
    <Fact>
    Public Sub BuildCommentWebPagesWithNoSavedFolderWritesThePagesIntoTheSolutionsFolder()
        ForgetWebCommentsFolder()
        Try
            Start("Order.vb", S_VB_ORDER)
            Dim sFolder As String = Path.GetDirectoryName(m_oIde.Dte.Solution.FullName)

            ' The report's pages are written through the console, whose own writer is put back: it still writes.
            Dim aShown = Exec("BuildCommentWebPages",
                              Sub(f)
                                  If f.Name = "BuildWebComments" Then CType(f.Controls.Find("btnOK", True).Single(), Button).PerformClick()
                              End Sub)
            Console.Out.Flush()

            Assert.Equal({"Build Comment Web Pages - by CodeSMART"}, aShown)
            Dim asPages = Directory.GetFiles(Path.Combine(sFolder, "Order"), "*.HTM").Select(Function(f) File.ReadAllText(f)).ToList()
            Assert.Contains(asPages, Function(p) p.Contains("A new order of one item."))
            Assert.Contains(asPages, Function(p) p.Contains("Ships the order."))
        Finally
            ForgetWebCommentsFolder()
        End Try
    End Sub
End Class
