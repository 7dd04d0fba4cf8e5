Imports Xunit
Imports CalmeLor

Public Class CollationEngineTests
    Private ReadOnly engine As New CollationEngine
    ' ka-aa, ka-coeng-ro, a word list pair (bau before pa, whose shifter the tables ignore)
    Private Const KAA As String = ChrW(&H1780) & ChrW(&H17B6)
    Private Const KRO As String = ChrW(&H1780) & ChrW(&H17D2) & ChrW(&H179A)
    Private Const BAU As String = ChrW(&H1794) & ChrW(&H17C5)
    Private Const PA As String = ChrW(&H1794) & ChrW(&H17C9) & ChrW(&H17B6)

    <Fact>
    Public Sub CollateStringTakesTheWordListBeforeTheChounnatTable()
        Assert.Equal(2, CInt(engine.collateString(BAU, PA)))
        Assert.Equal(1, CInt(engine.collateChounnatRule(BAU, PA)))
        ' KRO is not listed, so the Chounnat table decides.
        Assert.Equal(1, CInt(engine.collateString(KRO, KAA)))
    End Sub

    <Fact>
    Public Sub ChounnatAndPanRulesPlaceASubscriptDifferently()
        Assert.Equal(1, CInt(engine.collateChounnatRule(KRO, KAA)))
        Assert.Equal(2, CInt(engine.collateGeneralRule(KRO, KAA)))
        ' In the PAN rule a subscript weighs as its consonant and comes after it at level 2.
        Assert.Equal(1, CInt(engine.collateGeneralRule(KRO, ChrW(&H1780) & ChrW(&H179A))))
    End Sub

    <Fact>
    Public Sub NormalisedOutputFormsReplaceTheStrings()
        Dim raw As String = ChrW(&H1780) & ChrW(&H17C1) & ChrW(&H17D2) & ChrW(&H179A)
        Dim normalised As String = ChrW(&H1780) & ChrW(&H17D2) & ChrW(&H179A) & ChrW(&H17C1)
        Dim s1 As String = raw, s2 As String = KAA
        Assert.Equal(1, CInt(engine.collateStringWithNormalizedOutput(s1, s2)))
        Assert.Equal(normalised, s1)
        s1 = raw
        Assert.Equal(1, CInt(engine.collateChounnatRuleWithNormalisedOutput(s1, s2)))
        Assert.Equal(normalised, s1)
        s1 = raw
        Assert.Equal(2, CInt(engine.collateGeneralRuleWithNormalisedOutput(s1, s2)))
        Assert.Equal(normalised, s1)
    End Sub

    <Fact>
    Public Sub IgnorablesAndTwoCharacterKeys()
        ' A zero width joiner is skipped at level 1 and only breaks the tie.
        Assert.Equal(1, CInt(engine.collateGeneralRule(ChrW(&H1780) & ChrW(&H200D) & ChrW(&H17B6), KAA)))
        Assert.Equal(2, CInt(engine.collateGeneralRule(ChrW(&H1780) & ChrW(&H200D) & ChrW(&H17B6), ChrW(&H1780) & ChrW(&H17B7))))
        ' U plus NIKAHIT is one compound vowel, after UU; read one by one it would come before.
        Assert.Equal(1, CInt(engine.collateChounnatRule(ChrW(&H1780) & ChrW(&H17BB) & ChrW(&H17C6), ChrW(&H1780) & ChrW(&H17BC))))
    End Sub

    <Fact>
    Public Sub CollateNumberComparesValuesAndRefusesOtherText()
        Assert.Equal(1, CInt(engine.collateNumber(ChrW(&H17E1) & ChrW(&H17E0), ChrW(&H17E2), FORMAT.INUMBER)))
        Assert.Equal(CInt(ERROR_RETURN.Not_Number), CInt(engine.collateNumber(ChrW(&H17E1), KAA, FORMAT.INUMBER)))
        ' A sign alone and two decimal points pass the character filter but are no number.
        Assert.Equal(CInt(ERROR_RETURN.Not_Number), CInt(engine.collateNumber("-", ChrW(&H17E1), FORMAT.INUMBER)))
        Assert.Equal(CInt(ERROR_RETURN.Not_Number), CInt(engine.collateNumber(ChrW(&H17E1), ChrW(&H17E1) & "." & ChrW(&H17E2) & "." & ChrW(&H17E3), FORMAT.INUMBER)))
    End Sub

    <Fact>
    Public Sub DateCollationReadsBothFormatsAndRefusesNonDates()
        Dim dates As New DateCollation
        ' 02/01/2020 and 01/02/2020 in Khmer digits
        Dim first As String = "០២/០១/២០២០", second As String = "០១-០២-២០២០"
        Assert.Equal(2, CInt(dates.collate(first, second, FORMAT.METRICSYSTEM)))
        Assert.Equal(1, CInt(dates.collate(first, second, FORMAT.USSYSTEM)))
        Assert.Equal(0, CInt(dates.collate(first, "០២.០១.២០២០", FORMAT.METRICSYSTEM)))
        Assert.Equal(4, CInt(dates.collate(first, KAA, FORMAT.METRICSYSTEM)))
        Assert.Equal(4, CInt(dates.collate(first, "០១/១៣/២០២០", FORMAT.METRICSYSTEM)))
    End Sub
End Class
