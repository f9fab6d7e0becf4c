Imports Xunit

Public Class JalnoVanTests
    <Fact>
    Public Sub Placeholder_BuildRuns()
        Assert.NotNull(New JalnoVan.cIngPrice())
    End Sub
End Class
