' Stand-in for a running Microsoft Word (no Office interop is served here): only the members that
' frmMain calls. The document is a UTF-8 text file named by WORD_DOCUMENT, a paragraph a line.
' When its lines hold tabs the document is one table, a row a line, and the selection is all its
' rows; otherwise the selection is all the text; an empty file is an insertion point. Every change
' is written back to the file at once. With no such file no Word runs.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Word

    Public Enum WdSelectionType
        wdSelectionIP = 1
        wdSelectionNormal = 2
        wdSelectionColumn = 4
        wdSelectionRow = 5
    End Enum

    <ProgId("Word.Application")>
    Public Class Application
        Public ReadOnly Property Name As String = "Microsoft Word"
        Public ReadOnly Property CommandBars As New Microsoft.Office.Core.CommandBars
        Public ReadOnly Property ActiveDocument As Document

        Public Sub New()
            Dim path As String = Environment.GetEnvironmentVariable("WORD_DOCUMENT")
            If path Is Nothing OrElse Not File.Exists(path) Then
                Throw New COMException("Cannot create ActiveX component.")
            End If
            ActiveDocument = New Document(path)
        End Sub

        Public ReadOnly Property Selection As Selection
            Get
                Return New Selection(ActiveDocument)
            End Get
        End Property
    End Class

    Public Class Document
        Private ReadOnly path As String
        Friend ReadOnly Lines As New List(Of String)

        Friend Sub New(ByVal fileName As String)
            path = fileName
            Lines.AddRange(File.ReadAllLines(path))
        End Sub

        Friend ReadOnly Property IsTable As Boolean
            Get
                Return Lines.Exists(Function(line) line.Contains(ControlChars.Tab))
            End Get
        End Property

        Friend Sub Save()
            File.WriteAllLines(path, Lines)
        End Sub
    End Class

    Public Class Selection
        Private ReadOnly doc As Document

        Friend Sub New(ByVal document As Document)
            doc = document
        End Sub

        Public ReadOnly Property Type As WdSelectionType
            Get
                If doc.Lines.Count = 0 Then Return WdSelectionType.wdSelectionIP
                If doc.IsTable Then Return WdSelectionType.wdSelectionRow
                Return WdSelectionType.wdSelectionNormal
            End Get
        End Property

        ''' <summary>The selected paragraphs, each ended by its paragraph mark, Chr(13).</summary>
        Public Property Text As String
            Get
                Return String.Concat(doc.Lines.Select(Function(line) line & vbCr))
            End Get
            Set(ByVal value As String)
                doc.Lines.Clear()
                doc.Lines.AddRange(value.TrimEnd(ControlChars.Cr).Split(ControlChars.Cr))
                doc.Save()
            End Set
        End Property

        Public ReadOnly Property Tables(ByVal index As Integer) As Table
            Get
                Return New Table(doc)
            End Get
        End Property

        Public ReadOnly Property Columns As Columns
            Get
                Return Tables(1).Columns
            End Get
        End Property
    End Class

    Public Class Table
        Private ReadOnly doc As Document

        Friend Sub New(ByVal document As Document)
            doc = document
        End Sub

        Public ReadOnly Property Rows As Rows
            Get
                Return New Rows With {.Count = doc.Lines.Count}
            End Get
        End Property

        Public ReadOnly Property Columns As Columns
            Get
                Return New Columns With {.Count = doc.Lines.Max(Function(line) line.Split(ControlChars.Tab).Length)}
            End Get
        End Property

        Public Function Cell(ByVal row As Integer, ByVal column As Integer) As Cell
            Return New Cell With {.Range = New Range(doc, row, column)}
        End Function
    End Class

    Public Class Rows
        Public Property Count As Integer
    End Class

    Public Class Columns
        Public Property Count As Integer
    End Class

    Public Class Cell
        Public Property Range As Range
    End Class

    ''' <summary>A table cell's text.</summary>
    Public Class Range
        Private ReadOnly doc As Document
        Private ReadOnly row, column As Integer

        Friend Sub New(ByVal document As Document, ByVal rowNumber As Integer, ByVal columnNumber As Integer)
            doc = document
            row = rowNumber
            column = columnNumber
        End Sub

        ''' <summary>Read, the cell's text and its end-of-cell mark, Chr(13) and Chr(7).</summary>
        Public Property Text As String
            Get
                Dim cells() As String = doc.Lines(row - 1).Split(ControlChars.Tab)
                Return If(column <= cells.Length, cells(column - 1), "") & vbCr & ChrW(7)
            End Get
            Set(ByVal value As String)
                Dim cells As New List(Of String)(doc.Lines(row - 1).Split(ControlChars.Tab))
                While cells.Count < column
                    cells.Add("")
                End While
                cells(column - 1) = value
                doc.Lines(row - 1) = String.Join(ControlChars.Tab, cells)
                doc.Save()
            End Set
        End Property
    End Class

End Namespace
