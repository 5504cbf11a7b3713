Imports UpdateExchange

Public Class UpdatePreparatorTests
    <Fact>
    Public Sub VersionCompareIsNumericPerPart()
        ' Parts compare as numbers, so 1.10 is newer than 1.9.2 (10 > 9).
        Assert.True(CUpdatePreparator.IsNewerVersion("1.10", "1.9.2"))
        Assert.False(CUpdatePreparator.IsNewerVersion("1.9.2", "1.10"))
        ' 2.0 does not count as newer than 2.0.0.0.
        Assert.False(CUpdatePreparator.IsNewerVersion("2.0", "2.0.0.0"))
    End Sub
End Class
