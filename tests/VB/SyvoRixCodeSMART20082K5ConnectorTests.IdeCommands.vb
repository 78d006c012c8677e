Imports System.IO
Imports Xunit

''' <summary>
''' The VS 2005/2008 edition's jobs that reach the stand-in IDE's own behaviour: the IDE's
''' Edit.UncommentSelection, the import statements' Alias and Namespace that the code analyzer reads, and Build Web
''' Comment Pages on a VB class with a constructor for a user with no saved output folder.
''' </summary>
Partial Public Class SyvoRixCodeSMART20082K5ConnectorTests

    <Fact>
    Public Sub UncommentBlockTakesTheCommentsOffTheSelectedLines()
        Dim sCode As String = S_VB.Replace("        Dim a As Integer = 1", "        Dim a As Integer = 1" & vbCrLf & "        a += 1")
        Start("Sample.vb", sCode.Replace("        Dim a", "        'Dim a").Replace("        a +=", "        'a +="))
        m_oIde.Select(3, 1, 5, 1)

        Dim aShown = Exec("UncommentBlock")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.Equal(sCode, m_oIde.ActiveText)
    End Sub

    ''' <summary>The rows of the code analyzer's results window as "category|name|line".</summary>
    Private Function AnalyzerRows() As String()
        Dim oWindow = m_oIde.ToolWindowsMade.Single(Function(w) w.Caption = "Code Analyzer Problems")
        Dim lvwX = CType(CType(oWindow.Object, Control).Controls(0), ListView)
        Return lvwX.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(0).Text & "|" & i.SubItems(2).Text & "|" & i.SubItems(4).Text).ToArray()
    End Function

    ' The analyzer reads each import's Alias and Namespace (looking for Microsoft.VisualBasic under an alias).
    <Fact>
    Public Sub CodeAnalyzerListsTheProblemsOfAVbFileWithImports()
        Start("Sample.vb", "Imports System.Text" & vbCrLf & "Imports VB = Microsoft.VisualBasic" & vbCrLf & vbCrLf & S_VB)

        Dim aShown = Exec("CodeAnalyzer")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.Contains("Dead Code|a|6", AnalyzerRows())
    End Sub

    ''' <summary>The output folder that Build Web Comment Pages remembers (the XML Comments setting LastOutputPath).</summary>
    Private Shared Sub ForgetWebCommentsFolder()
        Using oKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SyvoRix\CodeSMART 2009 for VS.NET\XML Comments")
            oKey.DeleteValue("LastOutputPath", False)
        End Using
    End Sub

    ' With no folder saved, the pages go to the solution's folder; the constructor (a Sub New, of type Void) has its page.
    <Fact>
    Public Sub BuildWebCommentPagesWithNoSavedFolderWritesThePagesIntoTheSolutionsFolder()
        ForgetWebCommentsFolder()
        Try
            Start("Order.vb", "''' <summary>An order of the shop.</summary>" & vbCrLf &
                              "Public Class Order" & vbCrLf &
                              "    Private m_iCount As Integer" & vbCrLf &
                              "    ''' <summary>A new order of one item.</summary>" & vbCrLf &
                              "    Public Sub New()" & vbCrLf &
                              "        m_iCount = 1" & vbCrLf &
                              "    End Sub" & vbCrLf &
                              "    ''' <summary>Ships the order.</summary>" & vbCrLf &
                              "    Public Sub Ship()" & vbCrLf &
                              "    End Sub" & vbCrLf &
                              "End Class" & vbCrLf)
            Dim sFolder As String = Path.GetDirectoryName(m_oIde.Dte.Solution.FullName)

            ' The report's pages are written through the console, whose own writer is put back: it still writes.
            Dim aShown = Exec("BuildWebCommentPages",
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
