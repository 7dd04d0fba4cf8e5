''' <summary>
''' Turns a string into a Collection of UnicodeWithType items, one per character or per merged
''' character sequence, each tagged with a type from the table that ReaderEngine loads.
''' convertStrToUniWithType walks the string with one shared index. Four code points are handed to
''' detector routines, which look ahead, emit one item and advance the index ByRef by the number of
''' characters they consumed. Every other character is looked up and emitted alone.
''' NormalizationEngine groups the resulting list into clusters.
''' </summary>
Public Class Engine
    Dim reader As ReaderEngine
    ''' <summary>
    ''' Shared by all instances: the first default construction sets this path under the process's
    ''' current directory, and later default constructions reuse it.
    ''' </summary>
    Private Shared dataFileName As String = ""
    Public Sub New()
        If (dataFileName = "") Then
            dataFileName = Environment.CurrentDirectory & "\data\dataFile.dat"
        End If
        reader = New ReaderEngine(dataFileName)

    End Sub

    ''' <summary>
    ''' Loads the type table from filename instead of from the shared default path.
    ''' </summary>
    Public Sub New(ByVal filename As String)
        If (dataFileName = "") Then
            dataFileName = Environment.CurrentDirectory & "\data\dataFile.dat"
        End If
        dataFileName = Environment.CurrentDirectory & "\data\dataFile.dat"
        reader = New ReaderEngine(filename)
    End Sub

    ''' <summary>
    ''' Returns a VB Collection, so callers read it from index 1; an empty string yields an empty
    ''' collection.
    ''' </summary>
    Public Function convertStrToUniWithType(ByVal str As String) As Collection

        Dim i As Integer = 0
        Dim typeValue As Byte = 0
        Dim unicodeWithTypeArray As New Collection

        While (i < str.Length)
            Dim unicode As Integer = AscW(str.Chars(i))

            Select Case unicode
                Case KhmerCharacterSet.QU
                    detectCaseQu(str, i, unicodeWithTypeArray)
                Case KhmerCharacterSet.PO
                    detectCasePO(str, i, unicodeWithTypeArray)
                Case KhmerCharacterSet.COEUNG
                    detectCaseCOEUNG(str, i, unicodeWithTypeArray)
                Case KhmerCharacterSet.SIGN_KHAN
                    detectCaseLAK(str, i, unicodeWithTypeArray)

                Case Else
                    ' A consonant whose table type marks it as able to subscript is typed plain
                    ' CONSONANT here, because without a preceding COEUNG it stands as a base
                    ' letter. Only detectCaseCOEUNG hands out the subscript types.
                    typeValue = reader.getUnicodeType(AscW(str.Chars(i)))
                    'V 1.1
                    If typeValue = KhmerTypeset.C_EAST_SUBSCRIPT OrElse typeValue = KhmerTypeset.C_SOUTH_SUBSCRIPT Then 'it is subscript
                        typeValue = KhmerTypeset.CONSONANT 'change the type value to consonant
                    Else

                        If typeValue = KhmerTypeset.C_WEST_SUBSCRIPT Then 'it is subscript
                            typeValue = KhmerTypeset.CONSONANT 'change the type value to consonant
                        Else
                            'this is normal character
                        End If
                    End If
                    unicodeWithTypeArray.Add(New UnicodeWithType(AscW(str.Chars(i)), typeValue))
                    i += 1


            End Select

        End While

        Return unicodeWithTypeArray

    End Function

    ''' <summary>
    ''' Merges QU followed by TRIISAP into one QUK item and consumes two characters. Otherwise, or
    ''' when QU is the last character, QU is emitted alone; both outcomes are typed
    ''' INDEPENDENT_SCRIPT.
    ''' </summary>
    Private Sub detectCaseQu(ByVal str As String, ByRef index As Integer, ByRef UniWithTypeArray As Collection)
        If (index < str.Length - 1) Then
            If AscW(str.Chars(index + 1)) = KhmerCharacterSet.TRIISAP Then
                UniWithTypeArray.Add(New UnicodeWithType(KhmerCharacterSet.QUK, KhmerTypeset.INDEPENDENT_SCRIPT))
                index += 2
            Else
                UniWithTypeArray.Add(New UnicodeWithType(KhmerCharacterSet.QU, KhmerTypeset.INDEPENDENT_SCRIPT))
                index += 1
            End If
        Else ' end of the string
            UniWithTypeArray.Add(New UnicodeWithType(KhmerCharacterSet.QU, KhmerTypeset.INDEPENDENT_SCRIPT))
            index += 1
        End If
    End Sub

    ''' <summary>
    ''' Merges the run SIGN_KHAN, LO, SIGN_KHAN into one LAK item. The guard index &lt; Length - 2
    ''' makes sure index + 2 exists; for a three-character string starting at 0, the test 0 &lt; 1
    ''' passes.
    ''' </summary>
    Private Sub detectCaseLAK(ByVal str As String, ByRef index As Integer, ByRef UniWithTypeArray As Collection)
        If (index < str.Length - 2) Then
            If ((AscW(str.Chars(index + 1)) = KhmerCharacterSet.LO) AndAlso (AscW(str.Chars(index + 2)) = KhmerCharacterSet.SIGN_KHAN)) Then
                UniWithTypeArray.Add(New UnicodeWithType(KhmerCharacterSet.LAK, KhmerTypeset.INDEPENDENT_SCRIPT))
                index += 3
            Else
                UniWithTypeArray.Add(New UnicodeWithType(KhmerCharacterSet.SIGN_KHAN, KhmerTypeset.INDEPENDENT_SCRIPT))
                index += 1
            End If
        Else ' end of the string
            UniWithTypeArray.Add(New UnicodeWithType(KhmerCharacterSet.SIGN_KHAN, KhmerTypeset.INDEPENDENT_SCRIPT))
            index += 1
        End If

    End Sub

    ''' <summary>
    ''' Merges PO, COEUNG, THO into one QAI item typed INDEPENDENT_SCRIPT; a PO that does not start
    ''' that run stays a CONSONANT.
    ''' </summary>
    Private Sub detectCasePO(ByVal str As String, ByRef index As Integer, ByRef UniWithTypeArray As Collection)
        If (index < str.Length - 2) Then
            If (((AscW(str.Chars(index + 1)) = KhmerCharacterSet.COEUNG))) And ((AscW(str.Chars(index + 2)) = KhmerCharacterSet.THO)) Then
                UniWithTypeArray.Add(New UnicodeWithType(KhmerCharacterSet.QAI, KhmerTypeset.INDEPENDENT_SCRIPT))
                index += 3
            Else
                UniWithTypeArray.Add(New UnicodeWithType(KhmerCharacterSet.PO, KhmerTypeset.CONSONANT))
                index += 1
            End If
        Else ' end of the string
            UniWithTypeArray.Add(New UnicodeWithType(KhmerCharacterSet.PO, KhmerTypeset.CONSONANT))
            index += 1
        End If
    End Sub

    ''' <summary>
    ''' Folds COEUNG and the following consonant into one item. The next character is emitted as
    ''' EAST, SOUTH or WEST_SUBSCRIPT according to its table type, and the COEUNG is dropped;
    ''' NormalizationEngine puts it back when it writes the cluster. If the next character cannot
    ''' subscript, or COEUNG ends the string, COEUNG is emitted alone with its own table type.
    ''' </summary>
    Private Sub detectCaseCOEUNG(ByVal str As String, ByRef index As Integer, ByRef UniWithTypeArray As Collection)
        Dim typeValue As Byte
        If (index < str.Length - 1) Then
            typeValue = reader.getUnicodeType(AscW(str.Chars(index + 1)))
            If typeValue = KhmerTypeset.C_EAST_SUBSCRIPT Then
                UniWithTypeArray.Add(New UnicodeWithType(AscW(str.Chars(index + 1)), KhmerTypeset.EAST_SUBSCRIPT))
                index += 2
            Else
                If typeValue = KhmerTypeset.C_SOUTH_SUBSCRIPT Then
                    UniWithTypeArray.Add(New UnicodeWithType(AscW(str.Chars(index + 1)), KhmerTypeset.SOUTH_SUBSCRIPT))
                    index += 2
                Else
                    If typeValue = KhmerTypeset.C_WEST_SUBSCRIPT Then
                        UniWithTypeArray.Add(New UnicodeWithType(AscW(str.Chars(index + 1)), KhmerTypeset.WEST_SUBSCRIPT))
                        index += 2
                    Else
                        UniWithTypeArray.Add(New UnicodeWithType(KhmerCharacterSet.COEUNG, reader.getUnicodeType(KhmerCharacterSet.COEUNG)))
                        index += 1
                    End If
                End If
            End If
        Else
            UniWithTypeArray.Add(New UnicodeWithType(KhmerCharacterSet.COEUNG, reader.getUnicodeType(KhmerCharacterSet.COEUNG)))
            index += 1
        End If
    End Sub
End Class
