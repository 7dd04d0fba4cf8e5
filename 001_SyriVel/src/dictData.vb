' Maps Integer character codes to Byte type codes, built on DictionaryBase's inner table. Add
' rejects a key that is already present with an ArgumentException, which ReaderEngine catches to
' report repeats. Item's getter returns the stored Byte through an Integer conversion.
Imports System.Collections
Public Class DictData
    Inherits System.Collections.DictionaryBase
    'minimum khmer code
    Const MINCODE As Integer = 6016

    Default Public Property Item(ByVal key As Integer) As Byte
        Get
            Return CType(Dictionary(key), Integer)
        End Get
        Set(ByVal Value As Byte)
            Dictionary(key) = Value
        End Set
    End Property

    ReadOnly Property Keys() As ICollection
        Get
            Return (Dictionary.Keys)
        End Get
    End Property

    ReadOnly Property Values() As ICollection
        Get
            Return (Dictionary.Values)
        End Get
    End Property

    Sub Add(ByVal key As Integer, ByVal value As Byte)
        Dictionary.Add(key, value)
    End Sub

    Function Contains(ByVal key As Integer) As Boolean
        Return (Dictionary.Contains(key))
    End Function

    Sub Remove(ByVal key As Integer)
        Dictionary.Remove(key)
    End Sub

End Class
