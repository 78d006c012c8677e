Imports System.IO
Imports System.Windows.Forms
Imports SyvoRix.CodeSMART10.XmlComments
Imports StandInIde = VisualStudioStandIn.StandInIde
Imports Xunit

Partial Public Class SyvoRixCodeSMART10XmlCommentsTests

    ''' <summary>
    ''' Build Web Comment Pages on a folder of VB files opened without a solution or project file: the folder is the
    ''' solution's (its solution named after it, inside it), its files a Visual Basic project, whose pages are written.
    ''' </summary>
    <Fact>
    Public Sub CreateWebCommentsOnAFolderOfVbFilesWritesTheirPagesIntoTheFolder()
        Dim sFolder As String = Path.Combine(NewFolder(), "Shop")
        Directory.CreateDirectory(sFolder)
        File.WriteAllText(Path.Combine(sFolder, "Order.vb"),
            "Public Class Order" & vbCrLf &
            "    ''' <summary>Ships the order.</summary>" & vbCrLf &
            "    Public Sub Ship()" & vbCrLf &
            "    End Sub" & vbCrLf &
            "End Class" & vbCrLf)
        ComStandIns.ComStandIns.Register()
        Dim oIde As StandInIde = StandInIde.Open(sFolder)
        Dim sShownFolder As String = Nothing
        Dim aMessages As List(Of String) = WhenShown("BuildWebComments",
            Sub(f)
                sShownFolder = CType(f.Controls.Find("SaveTextBox", True).Single(), TextBox).Text
                CType(f.Controls.Find("btnOK", True).Single(), Button).PerformClick()
            End Sub)
        Dim oCommands As New XMLCommentsCommands
        oCommands.Init(oIde.Dte, Nothing, New Settings, New Settings, NewDbServer(), Nothing)

        oCommands.CreateWebComments()

        Assert.Empty(aMessages)
        Assert.Equal(sFolder, sShownFolder)
        Assert.Contains(Directory.GetFiles(Path.Combine(sFolder, "Shop"), "*.HTM"), Function(p) File.ReadAllText(p).Contains("Ships the order."))
    End Sub
End Class
