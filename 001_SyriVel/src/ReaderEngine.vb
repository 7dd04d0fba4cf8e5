' Loads the character type table into a DictData and answers type lookups for Engine. Each data
' line holds a four-digit hex code, one separator, then a one-digit hex type. For example, ABCD 3
' stores code 43981 with type 3.
Imports System.Io
Public Class ReaderEngine
    Protected dico As DictData

    Private Const asteriskCode As Integer = 42

    Sub New(ByVal fileName As String)
        Dim dataContainer As String = ""

        dico = New DictData
        Dim modelUnicode As Integer = 0
        Dim reader As StreamReader
        Dim modelType As Byte = 0

        Try
            reader = System.IO.File.OpenText(fileName)
            dataContainer = ""
            Do
                dataContainer = reader.ReadLine
                If (Trim(dataContainer) <> "") Then
                    If dataContainer.Substring(0, 1) = "#" Then
                        'this is comment
                    Else
                        dataContainer = Trim(dataContainer)
                        ' The line is trimmed first, so leading spaces do not shift these fixed
                        ' positions.
                        modelUnicode = CInt("&H" & dataContainer.Substring(0, 4))
                        modelType = CByte("&H" & dataContainer.Substring(5, 1))

                        dico.Add(modelUnicode, modelType)

                    End If
                End If


            Loop While (dataContainer IsNot Nothing)

        Catch e1 As ArgumentException

            ' A repeated code makes DictData.Add throw ArgumentException; reading stops there, and
            ' the entries already added are kept.
            MsgBox("Dublication entry : " & e1.ToString, MsgBoxStyle.Information, "Contoso Text Lab...")
        Catch e2 As Exception

            MsgBox("Error : " & e2.ToString, MsgBoxStyle.Information, "Contoso Text Lab...")
        End Try

        If reader IsNot Nothing Then
            reader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Codes below 6016 and codes missing from the table both come back as KhmerTypeset.OTHERS.
    ''' </summary>
    Public Function getUnicodeType(ByVal index As Integer) As Byte
        Dim key As Integer = 6016
        If index >= key Then
            If Me.dico.Contains(index) Then
                Return Me.dico.Item(index)
            Else
                Return KhmerTypeset.OTHERS
            End If
        Else
            Return KhmerTypeset.OTHERS
        End If

    End Function
End Class
