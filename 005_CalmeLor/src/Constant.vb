''' <summary>
''' Shared sizes and levels used when parsing and looking up collation keys.
''' </summary>
Public Class Constant

    Public Shared KEY_LENGTH As Byte = 2
    Public Shared NON_KHMER_CHARACTER As Integer = 300

    Public Shared NUMBER_OF_KEY = 38
    Public Shared MAX_ELEMENT As Byte = 4
End Class
