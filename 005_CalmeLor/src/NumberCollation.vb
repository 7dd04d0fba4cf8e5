''' <summary>
''' Byte results of the collations besides 0, 1 and 2.
''' </summary>
Public Enum ERROR_RETURN As Byte
    ''' <summary>
    ''' Returned when either input does not convert to a number; DateCollation returns it too.
    ''' </summary>
    Not_Number = 4
End Enum
Public Class NumberCollation
    ''' <summary>
    ''' Indexed by a Khmer digit's offset from ZERO, so Khmer digit n becomes ASCII digit n.
    ''' </summary>
    Private numberSet() As Char = {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c}

    Private Const POINT As Char = "."c
    Private Const VIRGULE As Char = ","c
    Private Const SUBSTRACT As Char = "-"c
    Private Const ADDITION As Char = "+"c

#Region "Private Function"

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getNumberString(ByVal str As String, ByVal format As FORMAT) As String

        Dim i, digit As Integer
        Dim tmp As String = ""
        For i = 0 To str.Length - 1
            ' METRICSYSTEM swaps point and comma, so "1.234,5" becomes "1,234.5"; other formats
            ' keep both marks as written.
            Select Case str(i)
                Case POINT
                    If (format = FORMAT.METRICSYSTEM) Then
                        tmp = tmp + VIRGULE
                    Else
                        tmp = tmp + POINT
                    End If
                Case VIRGULE
                    If (format = FORMAT.METRICSYSTEM) Then
                        tmp = tmp + POINT
                    Else
                        tmp = tmp + VIRGULE
                    End If
                Case SUBSTRACT
                    tmp = tmp + SUBSTRACT
                Case ADDITION
                    tmp = tmp + ADDITION
                Case Else
                    ' Any character outside the Khmer digits, ASCII digits included, makes the
                    ' whole result empty, which the caller reports as Not_Number; an empty input
                    ' also gives an empty result.
                    digit = AscW(str(i)) - KeyConstant.ZERO
                    If (digit >= 0) And (digit <= (KeyConstant.NINE - KeyConstant.ZERO)) Then
                        tmp = tmp + numberSet(digit)
                    Else
                        Return ""
                    End If
            End Select
        Next
        Return tmp
    End Function

#End Region

#Region "PUblic Function"
    Public Function collate(ByVal str1 As String, ByVal str2 As String, ByVal format As FORMAT) As Byte

        Dim tmp1, tmp2 As String
        tmp1 = getNumberString(str1, format)

        ' The first string is converted and checked before the second is looked at.
        If (tmp1 = "") Then
            Return ERROR_RETURN.Not_Number
        End If
        tmp2 = getNumberString(str2, format)

        If (tmp2 = "") Then
            Return ERROR_RETURN.Not_Number
        End If
        ' A sign alone or two decimal points is no number either. CDbl parses with the current
        ' culture, so how "1,5" is read depends on its decimal separator.
        If Not IsNumeric(tmp1) Or Not IsNumeric(tmp2) Then
            Return ERROR_RETURN.Not_Number
        End If
        Dim dtmp1 As Double = CDbl(tmp1)
        Dim dtmp2 As Double = CDbl(tmp2)
        ' Comparison is on the parsed Double values, so "၀၁" and "၁" compare as equal.
        If (dtmp1 = dtmp2) Then Return 0
        If (dtmp1 > dtmp2) Then Return 1
        If (dtmp1 < dtmp2) Then Return 2

    End Function
#End Region

End Class
