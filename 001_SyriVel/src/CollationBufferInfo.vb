''' <summary>
''' Slot indexes into the eight-element cluster buffer that NormalizationEngine fills. The buffer is
''' then written out in slot order, so the index order fixes the output order.
''' </summary>
Public Class CollationBufferInfo
    '7 (SHIFTER CONSONANT +SUB_CONSONANT+VOWEL+VARIOUS_SIGN+OTHERS)
    Public Shared SIZE = 7 + 1
    Public Shared CONSONANT As Byte = 0
    Public Shared SUB_SCRIPT1 As Byte = 1
    Public Shared SUB_SCRIPT2 As Byte = 2
    Public Shared CONSONANT_SHIFTER As Byte = 3
    Public Shared VOWEL As Byte = 4 'dependent vowel
    Public Shared VARIOUS_SIGN_1 As Byte = 5
    Public Shared VARIOUS_SIGN_2 As Byte = 6
    Public Shared OTHERS As Byte = 7 'other unicode
End Class
