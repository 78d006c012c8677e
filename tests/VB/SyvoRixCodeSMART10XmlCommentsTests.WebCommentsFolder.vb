Imports System.IO
Imports System.Windows.Forms
Imports SyvoRix.CodeSMART10.XmlComments
Imports StandInIde = VisualStudioStandIn.StandInIde
Imports Xunit

''' <summary>
''' Build Web Comment Pages for a user with no saved output folder: the dialog starts on the solution's
''' folder, the directory of its .sln file, and the pages are written there; a constructor (a Sub New, whose type
''' Visual Studio gives as Void) has its page.
''' </summary>
Partial Public Class SyvoRixCodeSMART10XmlCommentsTests

    <Fact>
    Public Sub CreateWebCommentsWithNoSavedFolderWritesThePagesIntoTheSolutionsFolder()
        Dim sSolution As String = NewFolder()
        File.WriteAllText(Path.Combine(sSolution, "Shop.sln"),
            "Microsoft Visual Studio Solution File, Format Version 11.00" & vbCrLf &
            "Project(""{F184B08F-C81C-45F6-A57F-5ABD9991F28F}"") = ""Shop"", ""Shop.vbproj"", ""{0B1E3A4C-6D12-4F7E-9A55-3C2B1D0E8F21}""" & vbCrLf &
            "EndProject" & vbCrLf)
        File.WriteAllText(Path.Combine(sSolution, "Shop.vbproj"), "<Project Sdk=""Microsoft.NET.Sdk"" />")
        File.WriteAllText(Path.Combine(sSolution, "Order.vb"),
            "''' <summary>An order of the shop.</summary>" & vbCrLf &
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
        ComStandIns.ComStandIns.Register()
        Dim oIde As StandInIde = StandInIde.Open(Path.Combine(sSolution, "Shop.sln"))
        oIde.OpenDocument(Path.Combine(sSolution, "Order.vb"))
        Dim sShownFolder As String = Nothing
        Dim aMessages As List(Of String) = WhenShown("BuildWebComments",
            Sub(f)
                sShownFolder = CType(f.Controls.Find("SaveTextBox", True).Single(), TextBox).Text
                CType(f.Controls.Find("btnOK", True).Single(), Button).PerformClick()
            End Sub)
        Dim oCommands As New XMLCommentsCommands
        oCommands.Init(oIde.Dte, Nothing, New Settings, New Settings, NewDbServer(), Nothing)

        ' The report's pages are written through the console, whose own writer is put back: it still writes.
        oCommands.CreateWebComments()
        Console.Out.Flush()

        Assert.Empty(aMessages)
        Assert.Equal(sSolution, sShownFolder)
        Assert.True(File.Exists(Path.Combine(sSolution, "Solution_Shop.HTM")))
        Dim asPages = Directory.GetFiles(Path.Combine(sSolution, "Shop"), "*.HTM").Select(Function(p) File.ReadAllText(p)).ToList()
        Assert.Contains(asPages, Function(p) p.Contains("A new order of one item."))
        Assert.Contains(asPages, Function(p) p.Contains("Ships the order."))
    End Sub
End Class
