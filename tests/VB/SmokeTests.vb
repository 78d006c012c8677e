Imports Xunit

Public Class SmokeTests
    <Fact>
    Public Sub RunnerWorks()
        Assert.True(True)
    End Sub
End Class
