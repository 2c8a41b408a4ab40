Public Class MUtilitiesTests
    <Fact>
    Public Sub EvenDistributionSpreadsItemsOverColumns()
        Assert.Equal(4, MUtilities.EvenDistribution(10, 3))
    End Sub
End Class
