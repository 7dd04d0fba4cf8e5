''' <summary>
''' Rewrites a string so that the parts of each syllable cluster come out in one fixed order. Engine
''' first turns the text into typed items. DetectCombination gathers consecutive items into an
''' eight-slot buffer until a slot is already taken or the terminator graph says the next item
''' starts a new cluster. reformCombination then writes the buffer back out in slot order, restoring
''' a COEUNG before each subscript. The graph is read once from a file in the constructor, and every
''' call to Normalize shares it with the type mapping.
''' </summary>
Public Class NormalizationEngine
    ''' <summary>
    ''' The row is the current item's graph category and the column is the next item's; True means
    ''' the two may stay in the same cluster.
    ''' </summary>
    Private terminatorGraph(TerminatorGraphInfo.SIZE - 1, TerminatorGraphInfo.SIZE - 1) As Boolean
    Private eng As Engine
    ''' <summary>
    ''' Indexed by KhmerTypeset code from 0 to 20; any code not set in initializeTypeMapping keeps
    ''' 0, the same value as TerminatorGraphInfo.C.
    ''' </summary>
    Private typeMapp(KhmerTypeset.OTHERS) As Byte
    Private Shared terminatorFile As String = ""

    Public Sub New()
        If (terminatorFile = "") Then
            terminatorFile = Environment.CurrentDirectory & "\data\terminatorGraph.dat"
        End If
        initialTerminatorGraph(terminatorFile)
        eng = New Engine
        initializeTypeMapping()

    End Sub

    Public Function Normalize(ByVal str As String) As String
        Dim normalizeStr As String = ""
        ' Starts at 1 because VB Collection items are 1-based; an empty input never enters the
        ' loop and returns an empty string.
        Dim pos As Integer = 1
        Dim buffer(CollationBufferInfo.SIZE - 1) As UnicodeWithType
        Dim unicodetypes As Collection = eng.convertStrToUniWithType(str)
        Dim lenght As Integer = unicodetypes.Count

        While (pos <= lenght)  ' loop until the end of string
            ' DetectCombination advances pos past every item it buffers, so this branch runs once
            ' per cluster. Example: suppose graph(C, EV) is True and graph(EV, C) is False. The
            ' items consonant, east vowel, consonant give one cluster of the first two, pos
            ' becomes 3, and the last consonant goes out alone through the Else branch.
            If (pos <> lenght) Then

                buffer = DetectCombination(unicodetypes, pos, terminatorGraph)
                normalizeStr += reformCombination(buffer)

            Else

                ' Reached only when a cluster ended just before the last item; a lone subscript
                ' still gets its COEUNG put back in front.
                Dim type As Byte = (CType(unicodetypes.Item(pos), UnicodeWithType)).type
                If type = KhmerTypeset.EAST_SUBSCRIPT OrElse type = KhmerTypeset.SOUTH_SUBSCRIPT Then
                    'This is subscript
                    normalizeStr += ChrW(KhmerCharacterSet.COEUNG)
                Else
                    If type = KhmerTypeset.WEST_SUBSCRIPT Then
                        normalizeStr += ChrW(KhmerCharacterSet.COEUNG)
                    Else
                        'this is normal character
                    End If
                End If
                normalizeStr += ChrW((CType(unicodetypes.Item(pos), UnicodeWithType)).code)
                pos += 1
            End If
        End While

        unicodetypes = Nothing
        Return normalizeStr
    End Function

    ''' <summary>
    ''' Fills and returns a fresh buffer starting at index, moving index ByRef past each item it
    ''' takes. An item whose slot is already full is not consumed, so it begins the next cluster.
    ''' For example, when two consonants follow each other and the graph allows the pair, the second
    ''' fails fillConsonant and stays at index.
    ''' </summary>
    Private Function DetectCombination(ByVal unicodeTypes As Collection, ByRef index As Integer, ByVal terminatorGraph(,) As Boolean) As UnicodeWithType()
        Dim processing As Boolean = True
        Dim buffer(CollationBufferInfo.SIZE - 1) As UnicodeWithType
        Dim lenght As Integer = unicodeTypes.Count

        Do
            Dim current As UnicodeWithType = CType(unicodeTypes.Item(index), UnicodeWithType)
            ' The last item has no successor to test, so once it is buffered index becomes lenght
            ' + 1 and the caller's loop ends.
            If index = lenght Then 'at the end of the string
                If fillBuffer(current, buffer) Then 'buffering currrent item
                    index += 1
                    processing = False
                Else 'end of string
                    processing = False
                End If

            Else
                If fillBuffer(current, buffer) Then
                    ' The current item is already buffered whether or not the next one ends the
                    ' cluster, so index moves on in both cases.
                    If isTerminator(terminatorGraph, current, CType(unicodeTypes.Item(index + 1), UnicodeWithType)) Then
                        processing = False
                    Else
                        processing = True
                    End If
                    index += 1
                Else
                    processing = False
                End If
            End If
        Loop Until index > lenght Or processing = False
        Return buffer
    End Function

    ''' <summary>
    ''' Output order is fixed by slot: consonant, then COEUNG with each subscript, shifter, vowel,
    ''' up to two signs, and finally the other slot.
    ''' </summary>
    Private Function reformCombination(ByVal buffer() As UnicodeWithType) As String
        Dim combination As String
        If buffer(CollationBufferInfo.CONSONANT) IsNot Nothing Then
            combination = ChrW(buffer(CollationBufferInfo.CONSONANT).code)
        End If

        If buffer(CollationBufferInfo.SUB_SCRIPT1) IsNot Nothing Then
            combination += ChrW(KhmerCharacterSet.COEUNG)
            combination += ChrW(buffer(CollationBufferInfo.SUB_SCRIPT1).code)
        End If

        If buffer(CollationBufferInfo.SUB_SCRIPT2) IsNot Nothing Then
            combination += ChrW(KhmerCharacterSet.COEUNG)
            combination += ChrW(buffer(CollationBufferInfo.SUB_SCRIPT2).code)
        End If

        If buffer(CollationBufferInfo.CONSONANT_SHIFTER) IsNot Nothing Then
            combination += ChrW(buffer(CollationBufferInfo.CONSONANT_SHIFTER).code)
        End If

        If buffer(CollationBufferInfo.VOWEL) IsNot Nothing Then
            combination += ChrW(buffer(CollationBufferInfo.VOWEL).code)
        End If

        ' VARIOUS_SIGN_2 is checked only inside this block, because fillVariousSign never fills it
        ' while VARIOUS_SIGN_1 is empty.
        If buffer(CollationBufferInfo.VARIOUS_SIGN_1) IsNot Nothing Then
            combination += ChrW(buffer(CollationBufferInfo.VARIOUS_SIGN_1).code)
            If buffer(CollationBufferInfo.VARIOUS_SIGN_2) IsNot Nothing Then
                combination += ChrW(buffer(CollationBufferInfo.VARIOUS_SIGN_2).code)
            End If
        End If

        If buffer(CollationBufferInfo.OTHERS) IsNot Nothing Then
            combination += ChrW(buffer(CollationBufferInfo.OTHERS).code)
        End If

        Return combination
    End Function

    ''' <summary>
    ''' Routes an item to its slot by type; INDEPENDENT_SCRIPT, OTHERS and any code not listed land
    ''' in the OTHERS slot. Returns False when the slot is already taken, which ends the cluster.
    ''' </summary>
    Private Function fillBuffer(ByVal uniType As UnicodeWithType, ByVal buffer() As UnicodeWithType) As Boolean
        Select Case uniType.type
            Case KhmerTypeset.CONSONANT : Return fillConsonant(buffer, uniType)
            Case KhmerTypeset.CONSONANT_SHIFTER : Return fillConsonantShifter(buffer, uniType)
            Case KhmerTypeset.WEST_VOWEL : Return fillVowel(buffer, uniType)
            Case KhmerTypeset.EAST_VOWEL : Return fillVowel(buffer, uniType)
            Case KhmerTypeset.NORTH_VOWEL : Return fillVowel(buffer, uniType)
            Case KhmerTypeset.SOUTH_VOWEL : Return fillVowel(buffer, uniType)
            Case KhmerTypeset.EAST_SUBSCRIPT : Return fillEastSubscript(buffer, uniType)
            Case KhmerTypeset.SOUTH_SUBSCRIPT : Return fillSouthSubscript(buffer, uniType)
            Case KhmerTypeset.WEST_SUBSCRIPT : Return fillWestSubscript(buffer, uniType)
            Case KhmerTypeset.VARIOUS_SIGN : Return fillVariousSign(buffer, uniType)
            Case Else : Return fillOthers(buffer, uniType)
        End Select

    End Function

    ''' <summary>
    ''' INDEPENDENT_SCRIPT and OTHERS map to TERM, which isTerminator treats as a cluster break on
    ''' either side.
    ''' </summary>
    Private Sub initializeTypeMapping()
        typeMapp(KhmerTypeset.CONSONANT) = TerminatorGraphInfo.C
        typeMapp(KhmerTypeset.CONSONANT_SHIFTER) = TerminatorGraphInfo.CS
        typeMapp(KhmerTypeset.EAST_SUBSCRIPT) = TerminatorGraphInfo.ESS
        typeMapp(KhmerTypeset.SOUTH_SUBSCRIPT) = TerminatorGraphInfo.SSS
        typeMapp(KhmerTypeset.WEST_SUBSCRIPT) = TerminatorGraphInfo.WSS
        typeMapp(KhmerTypeset.NORTH_VOWEL) = TerminatorGraphInfo.NV
        typeMapp(KhmerTypeset.SOUTH_VOWEL) = TerminatorGraphInfo.SV
        typeMapp(KhmerTypeset.EAST_VOWEL) = TerminatorGraphInfo.EV
        typeMapp(KhmerTypeset.WEST_VOWEL) = TerminatorGraphInfo.WV
        typeMapp(KhmerTypeset.VARIOUS_SIGN) = TerminatorGraphInfo.VS
        typeMapp(KhmerTypeset.INDEPENDENT_SCRIPT) = TerminatorGraphInfo.TERM
        typeMapp(KhmerTypeset.OTHERS) = TerminatorGraphInfo.TERM
    End Sub

    Private Function typeMapping(ByVal type As Byte) As Byte
        Return typeMapp(type)
    End Function

    ''' <summary>
    ''' A TERM category on either side ends the cluster; otherwise the graph cell (current, next)
    ''' decides, and True means continue.
    ''' </summary>
    Private Function isTerminator(ByVal terminatorGraph(,) As Boolean, ByVal currentState As UnicodeWithType, ByVal nextChar As UnicodeWithType) As Boolean
        Dim i As Byte = typeMapping(currentState.type)
        Dim j As Byte = typeMapping(nextChar.type)

        If (i = TerminatorGraphInfo.TERM) OrElse (j = TerminatorGraphInfo.TERM) Then
            Return True

        Else
            If (terminatorGraph(i, j)) Then
                Return False
            Else
                Return True
            End If
        End If
    End Function

    Private Function fillConsonant(ByRef buffer() As UnicodeWithType, ByVal unitype As UnicodeWithType) As Boolean
        If buffer(CollationBufferInfo.CONSONANT) Is Nothing Then
            buffer(CollationBufferInfo.CONSONANT) = unitype
            Return True
        Else
            Return False
        End If
    End Function

    Private Function fillConsonantShifter(ByRef buffer() As UnicodeWithType, ByVal unitype As UnicodeWithType) As Boolean
        If buffer(CollationBufferInfo.CONSONANT_SHIFTER) Is Nothing Then
            buffer(CollationBufferInfo.CONSONANT_SHIFTER) = unitype
            Return True
        Else
            Return False
        End If
    End Function

    Private Function fillVowel(ByRef buffer() As UnicodeWithType, ByVal unitype As UnicodeWithType) As Boolean
        If buffer(CollationBufferInfo.VOWEL) Is Nothing Then
            buffer(CollationBufferInfo.VOWEL) = unitype
            Return True
        Else
            Return False
        End If
    End Function

    Private Function fillOthers(ByRef buffer() As UnicodeWithType, ByVal unitype As UnicodeWithType) As Boolean
        If buffer(CollationBufferInfo.OTHERS) Is Nothing Then
            buffer(CollationBufferInfo.OTHERS) = unitype
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Takes up to two signs, filling VARIOUS_SIGN_1 before VARIOUS_SIGN_2; a third sign returns
    ''' False and starts a new cluster.
    ''' </summary>
    Private Function fillVariousSign(ByRef buffer() As UnicodeWithType, ByVal unitype As UnicodeWithType) As Boolean
        Dim result As Boolean

        If (buffer(CollationBufferInfo.VARIOUS_SIGN_1) IsNot Nothing And buffer(CollationBufferInfo.VARIOUS_SIGN_2) IsNot Nothing) Then
            result = False
        Else 'there is less than three sign
            If (buffer(CollationBufferInfo.VARIOUS_SIGN_1) Is Nothing) Then
                buffer(CollationBufferInfo.VARIOUS_SIGN_1) = unitype
            Else
                buffer(CollationBufferInfo.VARIOUS_SIGN_2) = unitype
            End If

            result = True
        End If

        Return result
    End Function

    ''' <summary>
    ''' An east subscript may take either subscript slot, trying SUB_SCRIPT1 first; south subscripts
    ''' use only SUB_SCRIPT1 and west ones only SUB_SCRIPT2. So west followed by east still fits:
    ''' the east one goes into SUB_SCRIPT1 and is written before the west one.
    ''' </summary>
    Private Function fillEastSubscript(ByRef buffer() As UnicodeWithType, ByVal unitype As UnicodeWithType) As Boolean
        Dim result As Boolean
        If (buffer(CollationBufferInfo.SUB_SCRIPT1) IsNot Nothing And buffer(CollationBufferInfo.SUB_SCRIPT2) IsNot Nothing) Then
            result = False
        Else 'there is less than three sign
            If (buffer(CollationBufferInfo.SUB_SCRIPT1) Is Nothing) Then
                buffer(CollationBufferInfo.SUB_SCRIPT1) = unitype
            Else
                buffer(CollationBufferInfo.SUB_SCRIPT2) = unitype
            End If

            result = True
        End If

        Return result
    End Function

    Private Function fillSouthSubscript(ByRef buffer() As UnicodeWithType, ByVal unitype As UnicodeWithType) As Boolean
        If (buffer(CollationBufferInfo.SUB_SCRIPT1) Is Nothing) Then
            buffer(CollationBufferInfo.SUB_SCRIPT1) = unitype
            Return True
        End If
        Return False
    End Function

    Private Function fillWestSubscript(ByRef buffer() As UnicodeWithType, ByVal unitype As UnicodeWithType) As Boolean
        If (buffer(CollationBufferInfo.SUB_SCRIPT2) Is Nothing) Then
            buffer(CollationBufferInfo.SUB_SCRIPT2) = unitype
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Reads the graph file, skipping blank lines and lines that start with #. Each other line
    ''' becomes the next row, with its cells taken from characters 0, 2, 4 and so on up to 18 and
    ''' converted by CBool. A row therefore looks like 1 0 1 ..., with one separator between digits.
    ''' </summary>
    Private Sub initialTerminatorGraph(ByVal filename As String)
        Dim builffer As String
        Dim row As Integer = 0
        Dim col As Integer = 0
        Dim reader As IO.StreamReader
        Dim value As Boolean

        Try
            reader = System.IO.File.OpenText(filename)
            builffer = ""
            Do

                builffer = reader.ReadLine
                ' The Nothing returned at end of file compares equal to an empty string, so it is
                ' skipped and the loop condition then stops reading.
                If Trim(builffer) <> "" Then
                    If builffer.Substring(0, 1) = "#" Then
                        'this is comment
                    Else 'not a comment
                        builffer = Trim(builffer)
                        For col = 0 To TerminatorGraphInfo.SIZE - 1
                            value = CBool(builffer.Substring(col * 2, 1))
                            terminatorGraph(row, col) = value
                        Next
                        row += 1
                    End If
                End If
            Loop While (builffer IsNot Nothing)

        Catch e1 As ArgumentException

            ' A data line shorter than 19 characters makes Substring throw an ArgumentException
            ' subclass, which is reported here. Rows read before it stay loaded, and the rest of
            ' the graph stays False.
            MsgBox(e1.ToString, MsgBoxStyle.Information, "Contoso Text Lab...")


        Catch e2 As Exception

            ' Other failures, such as a missing file or a cell CBool cannot convert, are reported
            ' here and likewise leave the remaining cells False.
            MsgBox("Error", MsgBoxStyle.Information, "Contoso Text Lab...")
            MsgBox(e2.ToString, MsgBoxStyle.Information, "Contoso Text Lab...")

        Finally
            If reader IsNot Nothing Then
                reader.Close()
            End If
        End Try
    End Sub

End Class
