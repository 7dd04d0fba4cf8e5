''' <summary>
''' Contient les valeurs ASCII des cle de la langue khmer
''' </summary>
''' <remarks></remarks>
Public Class KeyConstant

    'Consonant
    Public Shared KA As Integer = &H1780
    ''' <summary>
    ''' The consonants run one code point apart, from KA at U+1780 to QA at U+17A2.
    ''' </summary>
    Public Shared KHA As Integer = &H1781
    Public Shared KO As Integer = &H1782
    Public Shared KHO As Integer = &H1783
    Public Shared NGO As Integer = &H1784
    Public Shared CA As Integer = &H1785
    Public Shared CHA As Integer = &H1786
    Public Shared CO As Integer = &H1787
    Public Shared CHO As Integer = &H1788
    Public Shared NYO As Integer = &H1789
    Public Shared DA As Integer = &H178A
    Public Shared TTHA As Integer = &H178B
    Public Shared DO_ As Integer = &H178C
    Public Shared TTHO As Integer = &H178D
    Public Shared NNO As Integer = &H178E
    Public Shared TA As Integer = &H178F
    Public Shared THA As Integer = &H1790
    Public Shared TO_ As Integer = &H1791
    Public Shared THO As Integer = &H1792
    Public Shared NO As Integer = &H1793
    Public Shared BA As Integer = &H1794
    Public Shared PHA As Integer = &H1795
    Public Shared PO As Integer = &H1796
    Public Shared PHO As Integer = &H1797
    Public Shared MO As Integer = &H1798
    Public Shared YO As Integer = &H1799
    Public Shared RO As Integer = &H179A
    Public Shared LO As Integer = &H179B
    Public Shared VO_ As Integer = &H179C
    Public Shared SHA As Integer = &H179D
    Public Shared SSO As Integer = &H179E
    Public Shared SA As Integer = &H179F
    Public Shared HA As Integer = &H17A0
    Public Shared LA As Integer = &H17A1
    Public Shared QA As Integer = &H17A2

    'Independent Vowel
    Public Shared QAQ As Integer = &H17A3
    ''' <summary>
    ''' The independent vowels continue the block from U+17A3 to U+17B3.
    ''' </summary>
    Public Shared QAA As Integer = &H17A4      'VIRTUAL VOWEL
    Public Shared QI As Integer = &H17A5       'VIRTUAL VOWEL
    Public Shared QII As Integer = &H17A6      'VIRTUAL VOWEL
    Public Shared QU As Integer = &H17A7       'VIRTUAL VOWEL
    Public Shared QUK As Integer = &H17A8      'VIRTUAL VOWEL
    Public Shared QUU As Integer = &H17A9      'VIRTUAL VOWEL
    Public Shared QUUV As Integer = &H17AA     'VIRTUAL VOWEL
    Public Shared RY As Integer = &H17AB       'VIRTUAL VOWEL
    Public Shared RYY As Integer = &H17AC      'VIRTUAL VOWEL
    Public Shared LY As Integer = &H17AD       'VIRTUAL VOWEL
    Public Shared LYY As Integer = &H17AE      'VIRTUAL VOWEL
    Public Shared QE As Integer = &H17AF       'VIRTUAL VOWEL
    Public Shared QAI As Integer = &H17B0      'VIRTUAL VOWEL
    Public Shared QOO1 As Integer = &H17B1     'VIRTUAL VOWEL
    Public Shared QOO2 As Integer = &H17B2     'VIRTUAL VOWEL
    Public Shared QAU As Integer = &H17B3      'VIRTUAL VOWEL

    ''' <summary>
    ''' LAK lies below ZERO, so NumberCollation rejects it as a non-digit.
    ''' </summary>
    Public Shared LAK As Integer = &H17D8      'Khmer sign
    ''' <summary>
    ''' ZERO to NINE are consecutive, so subtracting ZERO gives the digit value; U+17E7 minus U+17E0
    ''' gives 7. These are Shared and writable, so reassigning one changes digit conversion
    ''' everywhere.
    ''' </summary>
    Public Shared ZERO As Integer = &H17E0     'Khmer digits
    Public Shared ONE As Integer = &H17E1      'Khmer digits
    Public Shared TWO As Integer = &H17E2      'Khmer digits
    Public Shared THREE As Integer = &H17E3    'Khmer digits
    Public Shared FOUR As Integer = &H17E4     'Khmer digits
    Public Shared FIVE As Integer = &H17E5     'Khmer digits
    Public Shared SIX As Integer = &H17E6      'Khmer digits
    Public Shared SEVEN As Integer = &H17E7    'Khmer digits
    Public Shared EIGHT As Integer = &H17E8    'Khmer digits
    Public Shared NINE As Integer = &H17E9     'Khmer digits


End Class
