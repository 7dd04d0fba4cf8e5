Imports Xunit

Public Class NormalizationEngineTests
    ''' <summary>
    ''' xUnit creates a new class instance for each test, so every test gets its own engine and no
    ''' state carries over.
    ''' </summary>
    Private ReadOnly engine As New SyriVel.NormalizationEngine

    <Fact>
    Public Sub NormalizeRebuildsTheClusterInSlotOrder()
        ' KA, E, COENG RO comes back as KA, COENG RO, E.
        Assert.Equal(ChrW(&H1780) & ChrW(&H17D2) & ChrW(&H179A) & ChrW(&H17C1), engine.Normalize(ChrW(&H1780) & ChrW(&H17C1) & ChrW(&H17D2) & ChrW(&H179A)))
    End Sub

    <Fact>
    Public Sub NormalizeMergesQuTriisapPoCoengThoAndKhanLoKhan()
        ' Each of these three inputs must collapse to one code point. CStr makes the lone ChrW a
        ' String, so Assert.Equal compares two strings rather than a Char with a String.
        Assert.Equal(CStr(ChrW(&H17A8)), engine.Normalize(ChrW(&H17A7) & ChrW(&H17CA)))
        Assert.Equal(CStr(ChrW(&H17B0)), engine.Normalize(ChrW(&H1796) & ChrW(&H17D2) & ChrW(&H1792)))
        Assert.Equal(CStr(ChrW(&H17D8)), engine.Normalize(ChrW(&H17D4) & ChrW(&H179B) & ChrW(&H17D4)))
        ' PO with another subscript stays a consonant cluster.
        Assert.Equal(ChrW(&H1796) & ChrW(&H17D2) & ChrW(&H179A), engine.Normalize(ChrW(&H1796) & ChrW(&H17D2) & ChrW(&H179A)))
    End Sub

    <Fact>
    Public Sub ReaderSkipsALineOfSpacesAndReadsOn()
        Dim path As String = IO.Path.GetTempFileName()
        ' The middle line holds only spaces. The reader must pass over it and still read the third
        ' line, which is why 17B6 gets type 3.
        IO.File.WriteAllLines(path, {"1780 0", "   ", "17B6 3"})
        Using boxes As New MessageBoxes
            Assert.Equal(3, CInt(New SyriVel.ReaderEngine(path).getUnicodeType(&H17B6)))
            ' Any box the reader raises is answered and recorded, so an empty list means the blank
            ' line raised no message.
            Assert.Empty(boxes.Shown)
        End Using
    End Sub
End Class
