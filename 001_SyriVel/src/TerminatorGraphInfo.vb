''' <summary>
''' Row and column indexes of the 10 by 10 terminator graph in NormalizationEngine.
''' </summary>
Public Class TerminatorGraphInfo
    Public Shared SIZE As Byte = 10

    Public Shared C As Byte = 0 'Consonnent
    Public Shared CS As Byte = 1 'Consonnent shifter
    Public Shared WV As Byte = 2 'Dependent west vowel
    Public Shared NV As Byte = 3 'Dependent north vowel
    Public Shared SV As Byte = 4 'Dependent south vowel
    Public Shared EV As Byte = 5  'Dependent east vowel
    Public Shared WSS As Byte = 6 'West subscript
    Public Shared ESS As Byte = 7 'East subscript
    Public Shared SSS As Byte = 8 'South subscript
    Public Shared VS As Byte = 9 'Various sign
    ''' <summary>
    ''' TERM equals SIZE and so lies outside the graph, which is why isTerminator tests it before
    ''' indexing.
    ''' </summary>
    Public Shared TERM As Byte = 10
End Class
