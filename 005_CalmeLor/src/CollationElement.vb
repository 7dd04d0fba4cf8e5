''' <summary>
''' A two-level weight. level2 only breaks ties between equal level1 values.
''' </summary>
Public Class CollationElement

    Public level1 As Integer
    Public level2 As Integer

    Public Sub New(ByVal l1 As Integer, ByVal l2 As Integer)
        level1 = l1
        level2 = l2
    End Sub

#Region "Public funcitions"
    ''' <summary>
    ''' compare this object to another
    ''' </summary>
    ''' <param name="ele"></param>
    ''' <returns>0: egals,
    ''' 1 : greater than "ele" object
    ''' 2 : less than "ele" object</returns>
    ''' <remarks></remarks>
    Public Function compare(ByVal ele As CollationElement) As Byte

        'COMPARE LEVEL 1
        If (level1 > ele.level1) Then
            Return 1
        ElseIf (level1 < ele.level1) Then
            Return 2
        End If

        'COMPARE LEVEL 2

        If (level2 > ele.level2) Then
            ' This is reached only when both level1 values are equal.
            Return 1

        ElseIf (level2 < ele.level2) Then
            Return 2

        Else
            Return 0
        End If
    End Function
#End Region

End Class
