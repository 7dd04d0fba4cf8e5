''' <summary>
''' Chooses how NumberCollation maps the point and the comma before parsing.
''' </summary>
Public Enum FORMAT As Byte
    METRICSYSTEM = 0
    USSYSTEM = 1
End Enum
Public Class DateCollation

#Region "public function"
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="str1"></param>
    ''' <param name="str2"></param>
    ''' <param name="format"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function collate(ByVal str1 As String, ByVal str2 As String, ByVal format As FORMAT) As Byte

    End Function
#End Region

End Class
