''' <summary>
''' Compares two normalised strings by turning each into a flat array of collation elements and
''' walking both arrays together. getKey splits the text into dictionary keys, preferring a
''' two-character key when the dictionary has it. getCollationSequenceArray appends each key's
''' elements in order. compareTwoCollationSequenceArray compares elements by level1 then level2,
''' after detectCaseIgnorable skips elements whose level1 is zero, so such elements only decide
''' between strings that are otherwise equal.
''' </summary>
Public Class GeneralRuleCollation

    Protected collationDict As CollationElementDictionary
    ''' <summary>
    ''' NO_LEV1_IGNORABLE is both a flag value and the level1 value, zero, that marks an element as
    ''' ignorable at the first level.
    ''' </summary>
    Private Const NO_LEV1_IGNORABLE As Byte = 0
    Private Const SEQ1_LEV1_IGNORABLE As Byte = 1
    Private Const SEQ2_LEV1_IGNORABLE As Byte = 2

#Region "COnstructor"
    Public Sub New(ByVal filename As String)
        collationDict = New CollationElementDictionary(filename)
    End Sub
#End Region

#Region "public functions"
    ''' <summary>
    ''' compare deux chaines de caracteres selon les regles
    ''' de linguistiques de la cambodgien
    ''' </summary>
    ''' <param name="nStr1">string mormalise</param>
    ''' <param name="nStr2">string mormalise</param>
    ''' <returns>
    ''' O si nStr1 == nStr2
    ''' 1 si nStr1 > nStr2
    ''' 2 si nStr2 < nStr2
    '''</returns>
    ''' <remarks></remarks>
    Public Function collate(ByVal nStr1 As String, ByVal nStr2 As String) As Byte


        Dim keys2() As CollationElement
        Dim keys1() As CollationElement

        Dim collation As Byte
        keys2 = getCollationSequenceArray(nStr2)
        keys1 = getCollationSequenceArray(nStr1)

        collation = compareTwoCollationSequenceArray(keys1, keys2)
        keys1 = Nothing
        keys2 = Nothing
        Return collation
    End Function
#End Region

#Region "private function"
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="nString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getCollationSequenceArray(ByVal nString As String) As CollationElement()

        ' Starts as an empty array, so an empty string yields zero elements; i, left at its
        ' default of zero, walks from the first character.
        ReDim getCollationSequenceArray(-1)
        Dim i As Integer
        Dim j As Integer
        Dim value As String
        Dim lastPos As Integer = 0
        While (i < nString.Length)

            ' getKey moves i forward by one or two characters, so the loop always ends.
            value = getKey(nString, i)
            Dim newcs() As CollationElement = collationDict.getCollationSequences(value)
            lastPos = getCollationSequenceArray.Length
            ' Grows the array to hold the new elements; with 3 elements held and 2 new, the upper
            ' bound becomes 4 and copying starts at lastPos 3.
            ReDim Preserve getCollationSequenceArray(getCollationSequenceArray.Length - 1 + newcs.Length)
            For j = 0 To newcs.Length - 1
                getCollationSequenceArray.SetValue(newcs(j), lastPos + j)
            Next
            newcs = Nothing
        End While
    End Function


    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="seq1"></param>
    ''' <param name="seq2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function compareTwoCollationSequenceArray(ByVal seq1() As CollationElement, _
                                                      ByVal seq2() As CollationElement) As Byte

        Dim index1 As Integer = 0
        Dim index2 As Integer = 0
        Dim flag As Byte = NO_LEV1_IGNORABLE
        Dim result As Byte = 0

        ' Stops at the first differing element or when either array runs out; ignorables are
        ' skipped before each comparison, so the two indexes can drift apart.
        While index1 < seq1.Length And index2 < seq2.Length And result = 0

            detectCaseIgnorable(seq1, seq2, index1, index2, flag)
            If (index1 < seq1.Length And index2 < seq2.Length) Then
                result = seq1(index1).compare(seq2(index2))
                index1 = index1 + 1
                index2 = index2 + 1
            End If
        End While

        ' Tie-breaks in order: first level difference, then leftover elements, then the ignorable
        ' flag. For seq1 = (0,5),(10,1) and seq2 = (10,1), the leading ignorable sets SEQ1, (10,1)
        ' ties, and 1 is returned.
        If (result <> 0) Then
            Return result
        ElseIf (index1 < seq1.Length) Then
            Return 1
        ElseIf (index2 < seq2.Length) Then
            Return 2
        ElseIf (flag = SEQ1_LEV1_IGNORABLE) Then
            Return 1
        ElseIf (flag = SEQ2_LEV1_IGNORABLE) Then
            Return 2
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Recurses until neither current element has level1 zero or an array is exhausted, consuming
    ''' at least one element per call; only the last verdict survives in flag, and two equal
    ''' ignorables reset it.
    ''' </summary>
    Private Sub detectCaseIgnorable(ByVal seq1() As CollationElement, ByVal seq2() As CollationElement, _
                                    ByRef i1 As Integer, ByRef i2 As Integer, ByRef flag As Byte)

        If (i1 < seq1.Length And i2 < seq2.Length) Then
            If (seq1(i1).level1 = NO_LEV1_IGNORABLE OrElse seq2(i2).level1 = NO_LEV1_IGNORABLE) Then
                If ((seq1(i1).level1 = NO_LEV1_IGNORABLE) And (seq2(i2).level1 = NO_LEV1_IGNORABLE)) Then
                    If (seq1(i1).level2 > seq2(i2).level2) Then
                        flag = SEQ1_LEV1_IGNORABLE
                    ElseIf (seq1(i1).level2 < seq2(i2).level2) Then
                        flag = SEQ2_LEV1_IGNORABLE
                    Else
                        flag = NO_LEV1_IGNORABLE
                    End If
                    i1 = i1 + 1
                    i2 = i2 + 1
                ElseIf (seq1(i1).level1 = NO_LEV1_IGNORABLE) Then
                    i1 = i1 + 1
                    flag = SEQ1_LEV1_IGNORABLE
                ElseIf (seq2(i2).level1 = NO_LEV1_IGNORABLE) Then
                    i2 = i2 + 1
                    flag = SEQ2_LEV1_IGNORABLE
                End If
                detectCaseIgnorable(seq1, seq2, i1, i2, flag)
            End If
        End If
    End Sub

    Private Function getKey(ByVal nStr As String, ByRef index As Integer) As String

        ' With two or more characters left, the pair is tried as a dictionary key first; otherwise
        ' a single character is returned.
        If (index < nStr.Length - 1) Then
            Dim _tmp As String = nStr.Substring(index, Constant.KEY_LENGTH)
            If (collationDict.exist(_tmp)) Then
                index = index + 2
                Return _tmp
            Else
                index = index + 1
                Return _tmp.Chars(0)
            End If

        Else
            index = index + 1
            Return nStr.Chars(index - 1)
        End If
    End Function
#End Region
End Class
