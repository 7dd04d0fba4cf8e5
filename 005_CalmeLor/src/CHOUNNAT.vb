''' <summary>
''' Maps each word of the word list file to its integer id. collate ranks two words by comparing
''' those ids.
''' </summary>
Public Class CHOUNNAT
    Protected wordList As New Hashtable
    ''' <summary>
    ''' The word list in the current directory at construction time.
    ''' </summary>
    Private filename As String = System.Environment.CurrentDirectory & "\chounnatfiles\chounnatwordlist.dat"
#Region "Constructor"

    Public Sub New()


        Dim _streamReader As System.IO.StreamReader
        Dim _myLine As String = ""

        Dim _pos1 As Integer
        Dim _pos2 As Integer
        Dim _name As String = ""
        Dim _idName As Integer

        ' When the file is missing the list stays empty. collate then returns 3 for every pair,
        ' and callers fall back to the rule tables.
        If Not System.IO.File.Exists(filename) Then
            MsgBox("The file <" & filename & "> does not exists." & vbCrLf & " Please recheck the file in the directory of ur application", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Khmer Collation...")
            Exit Sub
        End If
        Try
            _streamReader = System.IO.File.OpenText(filename)
            _myLine = ""
            Do
                _myLine = _streamReader.ReadLine
                If Trim(_myLine) <> "" Then
                    ' Empty lines and lines starting with # are skipped.
                    If _myLine.Substring(0, 1) <> "#" Then
                        _myLine = Trim(_myLine)
                        ' Line format is id, tab, word, then optional tab-separated fields that
                        ' are ignored. For example "12<tab>w<tab>x" gives id 12 for word "w".
                        _pos1 = _myLine.IndexOf(vbTab, 0)
                        _idName = CInt(_myLine.Substring(0, _pos1))

                        _pos1 = _pos1 + 1
                        _pos2 = _myLine.IndexOf(vbTab, _pos1)
                        If _pos2 = -1 Then _pos2 = _myLine.Length
                        _name = _myLine.Substring(_pos1, _pos2 - _pos1)

                        ' The first line for a word keeps its id. Later duplicates are reported
                        ' and ignored.
                        If Not wordList.ContainsKey(_name) Then
                            wordList.Add(_name, _idName)
                        Else
                            MsgBox("Key collision " & wordList(_name) & "\\" & _idName, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Khmer Collation...")
                        End If

                    End If
                End If
            Loop Until _myLine Is Nothing

        Catch exc As ArgumentException
            MsgBox(exc.ToString, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Khmer Collation...")
        Catch exc As Exception
            MsgBox("Error", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Khmer Collation...")

            MsgBox(exc.ToString, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Khmer Collation...")
        End Try
        If _streamReader IsNot Nothing Then
            _streamReader.Close()
        End If

    End Sub
#End Region

#Region "Public function "
    ''' <summary>
    ''' Simple collation based on Chounnat table
    ''' </summary>
    ''' <returns>
    '''  0 : if the two string are equals
    '''  1 : if string 1 is greater than string 2 
    '''  2 : if string 1 is less than string 2 
    '''  3 : if one of the string does not exists in the list</returns>
    ''' <remarks></remarks>
    Public Function collate(ByVal nStr1 As String, ByVal nStr2 As String) As Byte
        'Get idName in array instead of looping throught the array
        'less number of comparison!
        If (Not wordList.ContainsKey(nStr1) Or Not wordList.ContainsKey(nStr2)) Then Return 3

        ' A lower id sorts first, so 2 means nStr1 comes before nStr2.
        Dim num1 As Integer = wordList(nStr1)
        Dim num2 As Integer = wordList(nStr2)
        If (num1 = num2) Then
            Return 0
        ElseIf (num1 > num2) Then
            Return 1
        ElseIf (num1 < num2) Then
            Return 2
        End If

    End Function

#End Region

End Class
