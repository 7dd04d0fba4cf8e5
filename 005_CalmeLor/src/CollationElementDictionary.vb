Imports System.IO
''' <summary>
''' Maps a key of one or two characters to the collation elements read from a sequence file.
''' </summary>
Public Class CollationElementDictionary

    Protected collationElements As New Hashtable

    Public Sub New(ByVal filename As String)

        Dim _myLine As String = ""

        Dim _streamReader As System.IO.StreamReader
        Dim key As String
        Dim value As String
        Dim elements() As CollationElement

        'si le fichier n'existe pas : on affiche un message d'erreur
        If (Not System.IO.File.Exists(filename)) Then
            MsgBox("The file <" & filename & "> does not exists." & vbCrLf & " Please recheck the file in the directory of ur application", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Khmer Collation...")
            ' A missing file leaves the table empty, so every character gets the non-Khmer
            ' fallback in getCollationSequences.
            Exit Sub
        End If

        _streamReader = System.IO.File.OpenText(filename)
        Try

            _myLine = ""
            Do
                _myLine = _streamReader.ReadLine
                'Lecture de chaque ligne du fichier
                If (_myLine <> "") Then

                    If (_myLine.Substring(0, 1) <> "#") Then
                        _myLine = Trim(_myLine)
                        ' If the second character is a tab, the key is one character and its value
                        ' starts at index 2. Otherwise the key is two characters and the value
                        ' starts at index 3. "a<tab>1.2" gives key "a"; "ab<tab>1.2" gives key
                        ' "ab". A line shorter than two characters, or an unparsable value, raises
                        ' an exception that ends loading, and the following lines are not read.
                        key = _myLine.Substring(0, Constant.KEY_LENGTH)

                        If (key.Chars(1) <> vbTab) Then
                            value = _myLine.Substring(3, _myLine.Length - 3)
                        Else
                            value = _myLine.Substring(2, _myLine.Length - 2)
                            key = key.Substring(0, Constant.KEY_LENGTH - 1)
                        End If

                        elements = getSequencesFromString(value)
                        ' S, Z and T stand for characters hard to write in the file: a space,
                        ' U+200D (zero width joiner) and three spaces. These use Add without a
                        ' check, so a second S, Z or T line stops loading.
                        If (key = "Z" Or key = "S" Or key = "T") Then
                            If (key = "S") Then
                                collationElements.Add(" ", elements)
                            End If
                            If (key = "Z") Then
                                collationElements.Add(CStr(ChrW(&H200D)), elements)
                            End If
                            If (key = "T") Then
                                collationElements.Add("   ", elements)
                            End If
                        Else
                            ' For all other keys the first definition wins and later ones are
                            ' ignored.
                            If (Not collationElements.ContainsKey(key)) Then
                                collationElements.Add(key, elements)
                            End If
                        End If

                    End If
                End If
                elements = Nothing
            Loop Until _myLine Is Nothing

        Catch exc As ArgumentException
            MsgBox(exc.ToString, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Khmer Collation...")
        Catch exc As Exception
            MsgBox("Error", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Khmer Collation...")

            MsgBox(exc.ToString, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Khmer Collation...")
        End Try
        _streamReader.Close()
    End Sub

#Region "Public functions"

    ''' <summary>
    ''' Retourne la sequence associe a une cle donne (key)
    ''' </summary>
    ''' <param name="key"> la key cherchee dans la 
    ''' table des collations sequences</param>
    ''' <returns> Return the Collation Element of the key
    ''' If the key does not exists in the collation Sequncies table
    ''' then return the character code of the key as collation sequence
    ''' </returns>
    ''' <remarks></remarks>
    Public Function getCollationSequences(ByVal key As String) As CollationElement()
        If (exist(key)) Then
            Dim _ices() As CollationElement = collationElements(key)
            Return _ices
        Else
            ' Create Collation Sequence for Non Khmer character
            Dim _ices(0) As CollationElement
            ' An unlisted character gets level1 NON_KHMER_CHARACTER (300) and its own code as
            ' level2. Such characters therefore sort among themselves by code point. Only the
            ' first character of the key is used.
            _ices(0) = New CollationElement(Constant.NON_KHMER_CHARACTER, AscW(key.Chars(0)))
            Return _ices
        End If
    End Function
    ''' <summary>
    ''' test l'existence d'une cle ds la table des collations sequences
    ''' </summary>
    ''' <param name="key"> La cle cherchee</param>
    ''' <returns>True si la cle "Key" existe ds la table
    ''' False sinon</returns>
    ''' <remarks></remarks>
    Public Function exist(ByVal key As String) As Boolean
        Return collationElements.Contains(key)
    End Function

#End Region

#Region "Private functions"
    ''' <summary>
    ''' Parses "l1.l2;l1.l2" pairs; for example "12.3;0.5" gives (12,3) and (0,5). More than
    ''' MAX_ELEMENT pairs raises an exception.
    ''' </summary>
    Private Function getSequencesFromString(ByVal strValue As String) As CollationElement()


        Dim _l1 As Integer
        Dim _l2 As Integer

        Dim _avFirstPoint As Integer
        Dim _avFirstSemiColumn As Integer
        Dim _beginPos As Integer
        Dim _index As Integer

        _index = 0
        _beginPos = 0
        _l1 = 0
        _l2 = 0
        ReDim getSequencesFromString(Constant.MAX_ELEMENT - 1)

        While (_beginPos < strValue.Length)
            _avFirstPoint = strValue.IndexOf(".", _beginPos)
            _avFirstSemiColumn = strValue.IndexOf(";", _beginPos)
            ' The last pair has no trailing semicolon.
            If (_avFirstSemiColumn = -1) Then _avFirstSemiColumn = strValue.Length

            _l1 = CInt(strValue.Substring(_beginPos, _avFirstPoint - _beginPos))
            _l2 = CInt(strValue.Substring(_avFirstPoint + 1, _avFirstSemiColumn - _avFirstPoint - 1))
            getSequencesFromString.SetValue(New CollationElement(_l1, _l2), _index)
            _index = _index + 1
            _beginPos = _avFirstSemiColumn + 1
        End While

        ' Trims the array to the pairs parsed. An empty value gives a zero-length array.
        ReDim Preserve getSequencesFromString(_index - 1)
    End Function
#End Region

End Class
