''' <summary>
''' Chooses how NumberCollation maps the point and the comma before parsing.
''' </summary>
Public Enum FORMAT As Byte
    METRICSYSTEM = 0
    USSYSTEM = 1
    INUMBER = 2
    Bit = 3
End Enum
Public Class DateCollation

#Region "public function"
    ''' <summary>
    ''' Compares two dates written in Khmer digits with '/', '-' or '.' between the parts: day,
    ''' month, year for METRICSYSTEM and month, day, year for USSYSTEM.
    ''' </summary>
    ''' <returns>0, 1 or 2 as NumberCollation answers, 4 when either string is not such a date</returns>
    Public Function collate(ByVal str1 As String, ByVal str2 As String, ByVal format As FORMAT) As Byte
        Dim date1() As Integer = getYearMonthDay(str1, format)
        Dim date2() As Integer = getYearMonthDay(str2, format)
        If (date1 Is Nothing Or date2 Is Nothing) Then Return ERROR_RETURN.Not_Number
        For i As Integer = 0 To 2
            If (date1(i) > date2(i)) Then Return 1
            If (date1(i) < date2(i)) Then Return 2
        Next
        Return 0
    End Function
#End Region

#Region "Private Function"
    ''' <summary>
    ''' Returns year, month and day, or Nothing when str is not three groups of Khmer digits with a
    ''' month from 1 to 12 and a day from 1 to 31.
    ''' </summary>
    Private Function getYearMonthDay(ByVal str As String, ByVal format As FORMAT) As Integer()
        If (str Is Nothing) Then Return Nothing
        Dim parts() As String = str.Split("/"c, "-"c, "."c)
        If (parts.Length <> 3) Then Return Nothing
        Dim values(2) As Integer
        For i As Integer = 0 To 2
            If (parts(i) = "" Or parts(i).Length > 4) Then Return Nothing
            For Each c As Char In parts(i)
                Dim digit As Integer = AscW(c) - KeyConstant.ZERO
                If (digit < 0 Or digit > 9) Then Return Nothing
                values(i) = values(i) * 10 + digit
            Next
        Next
        Dim day As Integer = values(0)
        Dim month As Integer = values(1)
        If (format = FORMAT.USSYSTEM) Then
            day = values(1)
            month = values(0)
        End If
        If (month < 1 Or month > 12 Or day < 1 Or day > 31) Then Return Nothing
        Return New Integer() {values(2), month, day}
    End Function
#End Region

End Class
