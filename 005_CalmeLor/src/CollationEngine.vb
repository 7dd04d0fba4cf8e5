''' <summary>
''' Entry point that normalises input and chooses between the word list and the rule tables.
''' </summary>
Public Class CollationEngine
    'les collations differentes de la langue khmer

    Protected chounnat As CHOUNNAT
    Protected norEngine As SyriVel.NormalizationEngine
    Protected chounnatRule As GeneralRuleCollation
    Protected generalRule As GeneralRuleCollation
    Private norArrays As Hashtable

    ''' <summary>
    ''' These are Shared, so they are set from the current directory on the first construction.
    ''' Later instances reuse them even if the directory changes.
    ''' </summary>
    Private Shared chounnatfile As String = ""
    Private Shared generalRulefile As String = ""

#Region "Constrcutor"
    Public Sub New()
        chounnat = New CHOUNNAT()
        norEngine = New SyriVel.NormalizationEngine()
        If (chounnatfile = "") Then chounnatfile = System.Environment.CurrentDirectory & "\generalRuleFile\CollationSequenceChounnat.dat"
        If (generalRulefile = "") Then generalRulefile = System.Environment.CurrentDirectory & "\generalRuleFile\CollationSequence.dat"
        chounnatRule = New GeneralRuleCollation(chounnatfile)
        generalRule = New GeneralRuleCollation(generalRulefile)
        norArrays = New Hashtable
    End Sub

#End Region

#Region "public function"
    ''' <summary>
    ''' Returns 4 when either string holds anything other than Khmer digits, signs, point or comma.
    ''' </summary>
    Public Function collateNumber(ByVal str1 As String, ByVal str2 As String, ByVal format As FORMAT) As Byte
        Dim numberCollation As New NumberCollation
        ' With = rather than Is, an empty string counts as Nothing too, so two of them are equal
        ' and an empty or missing first argument sorts first.
        If (str1 = Nothing And str2 = Nothing) Then Return 0
        If (str1 = Nothing) Then Return 2
        If (str2 = Nothing) Then Return 1
        Dim result As Byte = numberCollation.collate(str1, str2, format)
        numberCollation = Nothing
        Return result
    End Function

    ''' <summary>
    ''' collate two string using the cambodgian collation rules
    ''' (Chounnat rule followed by the genral khmer rule)
    ''' </summary>
    ''' <param name="str1"></param>
    ''' <param name="str2"></param>
    ''' <returns>0 if the two string are equals
    ''' 1 if the string1 is greater than the string 2
    ''' 2 if the string1 is less than the string 2</returns>
    ''' <remarks>st1 et str2 ont ete normalises</remarks>
    Public Function collateString(ByVal str1 As String, ByVal str2 As String) As Byte
        If (str1 = Nothing And str2 = Nothing) Then Return 0
        If (str1 = Nothing) Then Return 2
        If (str2 = Nothing) Then Return 1

        ' Normalised forms are cached in norArrays keyed by the raw input.
        Dim nStr1 As String = getNormalisedString(str1)
        Dim nStr2 As String = getNormalisedString(str2)

        'try to collate using chounnatRule
        Dim collation As Byte = chounnat.collate(nStr1, nStr2)

        ' 3 means at least one string is absent from the word list; the rest of the comparison
        ' uses chounnatRule's table.
        If (collation <> 3) Then Return collation

        'collate using general rule
        collation = chounnatRule.collate(nStr1, nStr2)
        Return collation

    End Function

    ''' <summary>
    ''' The caller's strings are replaced by their normalised forms.
    ''' </summary>
    Public Function collateStringWithNormalizedOutput(ByRef str1 As String, ByRef str2 As String) As Byte

        If (str1 = Nothing And str2 = Nothing) Then Return 0
        If (str1 = Nothing) Then Return 2
        If (str2 = Nothing) Then Return 1

        getNormalisedStringWithNormalise(str1)
        getNormalisedStringWithNormalise(str2)

        'try to collate using chounnatRule
        Dim collation As Byte = chounnat.collate(str1, str2)

        ' Any result other than 3 comes from the word list ids.
        If (collation <> 3) Then Return collation

        'collate using general rule
        collation = chounnatRule.collate(str1, str2)
        Return collation

    End Function

    Public Function collateChounnatRule(ByVal str1 As String, ByVal str2 As String) As Byte
        If (str1 = Nothing And str2 = Nothing) Then Return 0
        If (str1 = Nothing) Then Return 2
        If (str2 = Nothing) Then Return 1

        Dim nStr1 As String = getNormalisedString(str1)
        Dim nStr2 As String = getNormalisedString(str2)

        'try to collate using chounnatRule
        Dim collation As Byte = chounnatRule.collate(nStr1, nStr2)
        Return collation
    End Function

    ''' <summary>
    ''' Uses the table from CollationSequence.dat only, without the word list.
    ''' </summary>
    Public Function collateGeneralRule(ByVal str1 As String, ByVal str2 As String) As Byte
        If (str1 = Nothing And str2 = Nothing) Then Return 0
        If (str1 = Nothing) Then Return 2
        If (str2 = Nothing) Then Return 1

        Dim nStr1 As String = getNormalisedString(str1)
        Dim nStr2 As String = getNormalisedString(str2)
        Dim collation As Byte = generalRule.collate(nStr1, nStr2)
        Return collation
    End Function

    Public Function collateChounnatRuleWithNormalisedOutput(ByRef str1 As String, ByRef str2 As String) As Byte
        If (str1 = Nothing And str2 = Nothing) Then Return 0
        If (str1 = Nothing) Then Return 2
        If (str2 = Nothing) Then Return 1

        getNormalisedStringWithNormalise(str1)
        getNormalisedStringWithNormalise(str2)

        'try to collate using chounnatRule
        Dim collation As Byte = chounnatRule.collate(str1, str2)
        Return collation
    End Function

    Public Function collateGeneralRuleWithNormalisedOutput(ByRef str1 As String, ByRef str2 As String) As Byte
        If (str1 = Nothing And str2 = Nothing) Then Return 0
        If (str1 = Nothing) Then Return 2
        If (str2 = Nothing) Then Return 1

        getNormalisedStringWithNormalise(str1)
        getNormalisedStringWithNormalise(str2)
        Dim collation As Byte = generalRule.collate(str1, str2)
        Return collation
    End Function
#End Region

    ''' <summary>
    ''' Replaces str with its normalised form, using norArrays when an entry is found.
    ''' </summary>
    Private Sub getNormalisedStringWithNormalise(ByRef str As String)
        If norArrays(str) = Nothing Then
            str = norEngine.Normalize(str)
            norArrays(str) = str
        Else
            str = norArrays(str)
        End If
    End Sub
    ''' <summary>
    ''' utilise pour optimiser la conversion des string au son formed unicode
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getNormalisedString(ByVal str As String) As String
        ' The cache grows with every distinct input and is never cleared.
        If norArrays(str) = Nothing Then
            norArrays(str) = norEngine.Normalize(str)
        End If
        Return norArrays(str)
    End Function
End Class
