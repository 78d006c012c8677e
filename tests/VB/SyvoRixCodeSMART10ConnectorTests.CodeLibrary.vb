Imports SyvoRix.CodeSMART10.Connector
Imports Xunit

Partial Public Class SyvoRixCodeSMART10ConnectorTests

    ''' <summary>Runs, behind the evaluation check, the command bar system's hand-over of a command to the code library.</summary>
    Private Function CodeLibrary(ByVal sCommand As String, Optional ByVal Answer As Action(Of Form) = Nothing) As List(Of String)
        ' Reads two private fields by reflection, the Connect's _csAddin and then that object's
        ' m_oMainCommandbar, to reach the object whose private HandleCommand_CodeLibrary takes the
        ' command name. Nothing here goes through Connect.Exec, so the evaluation check is not on
        ' this path.
        Dim oAddin As Object = GetType(Connect).GetField("_csAddin", F_PRIVATE).GetValue(m_oConnect)
        Dim oSystem As Object = oAddin.GetType().GetField("m_oMainCommandbar", F_PRIVATE).GetValue(oAddin)
        ' The handler's Boolean result is asserted True inside the command given to Shown, so the
        ' dialogs it opens are answered while it runs; the caller gets back the titles of those
        ' dialogs.
        Return Shown(Sub() Assert.True(CBool(oSystem.GetType().GetMethod("HandleCommand_CodeLibrary", F_PRIVATE).Invoke(oSystem, {sCommand}))), Answer)
    End Function

    ' The Code Library Explorer's New Item and Insert Iterative Code
    <Fact>
    Public Sub CodeLibraryMakesAnItemAndInsertsItAsIterativeCode()
        Start("Sample.vb", S_VB)
        Run("oCbrManagers", "CodeLibraryManager")
        Dim sChosen As String = Nothing

        Assert.Equal({"New Item"}, CodeLibrary("CodeLibrary_NewItem",
            Sub(f)
                ' The new item's code carries the {MemberName} placeholder, which the insert below
                ' is expected to replace with each member's name.
                f.Controls.Find("txtName", True)(0).Text = "Trace exit"
                f.Controls.Find("txtCode", True)(0).Text = "Trace.WriteLine(""{MemberName} done"")"
                CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
            End Sub))
        Assert.Equal({"Insert Iterative Code"}, CodeLibrary("CodeLibrary_InsertIterativeCode",
            Sub(f)
                ' The selection is read before OK, so the assertion below checks that the item
                ' just made is the scheme already chosen when the window opens.
                sChosen = CStr(CType(f.Controls("lstSchemes"), ListBox).SelectedItem)
                CType(f.Controls("cboScope"), ComboBox).SelectedItem = "Current document"
                CType(f.Controls("cmdOK"), Button).PerformClick()
            End Sub))

        Assert.Equal("Trace exit", sChosen)
        ' S_VB has one member, Run, so exactly one line goes in after its header, with
        ' {MemberName} replaced by "Run".
        Assert.Equal(S_VB.Replace("Sub Run()" & vbCrLf, "Sub Run()" & vbCrLf & "        Trace.WriteLine(""Run done"")" & vbCrLf), m_oIde.ActiveText)
    End Sub

End Class
