Imports Xunit

Public Class NormalizationEngineTests
    Private ReadOnly engine As New SyriVel.NormalizationEngine

    <Fact>
    Public Sub NormalizeRebuildsTheClusterInSlotOrder()
        ' KA, E, COENG RO comes back as KA, COENG RO, E.
        Assert.Equal(ChrW(&H1780) & ChrW(&H17D2) & ChrW(&H179A) & ChrW(&H17C1), engine.Normalize(ChrW(&H1780) & ChrW(&H17C1) & ChrW(&H17D2) & ChrW(&H179A)))
    End Sub
End Class
