Imports Xunit

''' <summary>
''' The VS 2003 edition's builders on a C# class that names no base: Visual Studio's C# code model gives
''' System.Object as its first base, which the builders read to write the base list.
''' </summary>
Partial Public Class SyvoRixCodeSMART20082K3AdvCodeBuTests

    Private Const S_CS_ORDER As String = "namespace Shop" & vbCrLf & "{" & vbCrLf & "    public class Order" & vbCrLf & "    {" & vbCrLf &
        "        private int count;|" & vbCrLf & "        public int Count() { return count; }" & vbCrLf & "    }" & vbCrLf & "}" & vbCrLf

    <Fact>
    Public Sub ImplementInterfaceStartsTheBaseListOfACSharpClassWithoutOne()
        Dim sText As String = RunBuilder("Order.cs", S_CS_ORDER, "ImplementInterface", _
            Sub(frm)
                Dim cmb As ComboBox = Find(Of ComboBox)(frm, "cmbInterfaces")
                cmb.SelectedItem = cmb.Items.Cast(Of Object)().First(Function(i) i.ToString() = "IDisposable (System)")
                Find(Of CheckBox)(frm, "chkEncloseTheInsertedTextInARegion").Checked = False
                Find(Of Button)(frm, "cmdOK").PerformClick()
            End Sub, _
            Sub(oEngine) oEngine.ImplementInterface())

        Assert.Empty(m_asMessages)
        Dim asLines() As String = CodeLines(sText)
        ' The base list goes in before the class's opening brace.
        Assert.Equal({"public class Order", ": IDisposable {"}, asLines.Skip(2).Take(2))
        Assert.Contains("public void Dispose()", asLines)
    End Sub

    <Fact>
    Public Sub ObjectConstructionStartsTheBaseListOfACSharpClassWithoutOne()
        Dim sText As String = RunBuilder("Order.cs", S_CS_ORDER, "ObjConstrDestr", _
            Sub(frm)
                Find(Of CheckBox)(frm, "chkEncloseTheInsertedTextInARegion").Checked = False
                Find(Of Button)(frm, "cmdInsert").PerformClick()
            End Sub, _
            Sub(oEngine) oEngine.ImplementObjectConstruction())

        Assert.Empty(m_asMessages)
        Dim asLines() As String = CodeLines(sText)
        ' The class's header is found from its navigate point, its name.
        Assert.Equal({"public class Order", ": IDisposable {"}, asLines.Skip(2).Take(2))
        Assert.Contains("public int Count() { return count; }", asLines)
        Assert.Contains("public Order() : base()", asLines)
        Assert.Contains("public void Dispose()", asLines)
    End Sub
End Class
