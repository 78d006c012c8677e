Imports System.IO
Imports Xunit

''' <summary>
''' Parts 051 (VS 2005/2008) and 072 (VS 2003): the assembly data that the product's COM components ask
''' for, the root namespace of a built assembly, and an empty answer where the file can't be read.
''' </summary>
Public Class SyvoRixCodeSMART2008SuppForComTests

    Private Shared ReadOnly s_sSqliteBatteries As String = Path.Combine(Path.GetDirectoryName(GetType(SyvoRixCodeSMART2008SuppForComTests).Assembly.Location), "SQLitePCLRaw.batteries_v2.dll")

    <Fact>
    Public Sub AssemblyNameIsTheNamespaceOfItsTypes2K5()
        Dim oData As SyvoRix.CodeSMART2008_2K5.SuppForCom._CAsmData = New SyvoRix.CodeSMART2008_2K5.SuppForCom.CAsmData()
        Assert.Equal("SQLitePCL", oData.GetAssemblyName(s_sSqliteBatteries))
        Assert.Equal("", oData.GetAssemblyName(Path.Combine(Path.GetTempPath(), "NoSuchAssembly.dll")))
    End Sub

    <Fact>
    Public Sub AssemblyNameIsTheNamespaceOfItsTypes2K3()
        Dim oData As New SyvoRix.CodeSMART2008_2K3.SuppForCom.CAsmData()
        Assert.Equal("SQLitePCL", oData.GetAssemblyName(s_sSqliteBatteries))
        Assert.Equal("", oData.GetAssemblyName(Path.Combine(Path.GetTempPath(), "NoSuchAssembly.dll")))
    End Sub

End Class
