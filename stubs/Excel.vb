' Stand-in for a running Microsoft Excel (no Office interop is served here): only the members
' that EXCELSORT calls. The workbook is a UTF-8 text file named by EXCEL_WORKBOOK, a sheet row a
' line and its cells separated by tabs; EXCEL_SELECTION holds the selected range's address (such
' as A1:C4). Every change is written back to the file at once. With no such file no Excel runs.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlFindLookIn
        xlFormulas = -4123
        xlValues = -4163
    End Enum

    Public Enum XlSearchDirection
        xlNext = 1
        xlPrevious = 2
    End Enum

    Public Enum XlReferenceStyle
        xlA1 = 1
        xlR1C1 = -4150
    End Enum

    <ProgId("Excel.Application")>
    Public Class Application
        Public ReadOnly Property Name As String = "Microsoft Excel"
        Public ReadOnly Property CommandBars As New Microsoft.Office.Core.CommandBars
        Private ReadOnly book As Workbook

        Public Sub New()
            Dim path As String = Environment.GetEnvironmentVariable("EXCEL_WORKBOOK")
            If path Is Nothing OrElse Not File.Exists(path) Then
                Throw New COMException("Cannot create ActiveX component.")
            End If
            book = New Workbook(New Worksheet(Me, path))
        End Sub

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return book
            End Get
        End Property

        Public ReadOnly Property Selection As Object
            Get
                Return Range(Environment.GetEnvironmentVariable("EXCEL_SELECTION"))
            End Get
        End Property

        Public Function Range(ByVal address As Object) As Range
            Return book.ActiveSheet.Range(address)
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property ActiveSheet As Worksheet

        Friend Sub New(ByVal sheet As Worksheet)
            ActiveSheet = sheet
        End Sub
    End Class

    Public Class Worksheet
        Friend ReadOnly Application As Application
        Private ReadOnly path As String
        Private ReadOnly rows As New List(Of List(Of String))

        Friend Sub New(ByVal app As Application, ByVal fileName As String)
            Application = app
            path = fileName
            For Each line As String In File.ReadAllLines(path)
                rows.Add(New List(Of String)(line.Split(ControlChars.Tab)))
            Next
        End Sub

        ''' <summary>Every cell of the sheet: 65536 rows of 256 columns.</summary>
        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, 65536, 256)
            End Get
        End Property

        ''' <summary>An address such as "B2", "A1:C4" or "$A$1:$C$4".</summary>
        Public Function Range(ByVal address As Object) As Range
            Dim corners() As String = CStr(address).Replace("$", "").Split(":"c)
            Dim first() As Integer = parseCell(corners(0))
            Dim last() As Integer = parseCell(corners(corners.Length - 1))
            Return New Range(Me, first(0), first(1), last(0) - first(0) + 1, last(1) - first(1) + 1)
        End Function

        Private Shared Function parseCell(ByVal cell As String) As Integer()
            Dim col As Integer = 0, i As Integer = 0
            While Char.IsLetter(cell(i))
                col = col * 26 + (AscW(Char.ToUpper(cell(i))) - AscW("A"c) + 1)
                i += 1
            End While
            Return New Integer() {CInt(cell.Substring(i)), col}
        End Function

        Friend Function GetCell(ByVal row As Integer, ByVal col As Integer) As String
            If row > rows.Count OrElse col > rows(row - 1).Count Then Return ""
            Return rows(row - 1)(col - 1)
        End Function

        Friend Sub SetCell(ByVal row As Integer, ByVal col As Integer, ByVal text As String, Optional ByVal save As Boolean = True)
            If text = "" AndAlso GetCell(row, col) = "" Then Return
            While rows.Count < row
                rows.Add(New List(Of String))
            End While
            While rows(row - 1).Count < col
                rows(row - 1).Add("")
            End While
            rows(row - 1)(col - 1) = text
            If save Then Me.Save()
        End Sub

        Friend Sub Save()
            Dim lines As New List(Of String)
            For Each cells As List(Of String) In rows
                lines.Add(String.Join(ControlChars.Tab, cells).TrimEnd(ControlChars.Tab))
            Next
            While lines.Count > 0 AndAlso lines(lines.Count - 1) = ""
                lines.RemoveAt(lines.Count - 1)
            End While
            File.WriteAllLines(path, lines)
        End Sub
    End Class

    ''' <summary>
    ''' A block of cells. Rows and Columns give the same block, counted by rows or by columns.
    ''' </summary>
    Public Class Range
        Private ReadOnly sheet As Worksheet
        Private ReadOnly firstRow, firstCol, rowCount, colCount As Integer
        Private ReadOnly countBy As Char

        Friend Sub New(ByVal ws As Worksheet, ByVal row As Integer, ByVal col As Integer, ByVal rowsDown As Integer, ByVal colsAcross As Integer, Optional ByVal unit As Char = "c"c)
            sheet = ws
            firstRow = row
            firstCol = col
            rowCount = rowsDown
            colCount = colsAcross
            countBy = unit
        End Sub

        ''' <summary>Cell k of the block, counting across a row, then down.</summary>
        Default Public ReadOnly Property Item(ByVal k As Object) As Range
            Get
                Dim n As Integer = CInt(k) - 1
                ' Item always yields one cell, even on a block taken by Rows or Columns, unlike
                ' Excel, where Rows(2) is the block's whole second row.
                Return New Range(sheet, firstRow + n \ colCount, firstCol + n Mod colCount, 1, 1)
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Areas As Range
            Get
                ' Areas gives the block itself, so Areas(1) is its first cell, unlike Excel, where
                ' Areas(1) is the whole first area.
                Return Me
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return sheet.Application
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(sheet, firstRow, firstCol, rowCount, colCount, "r"c)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(sheet, firstRow, firstCol, rowCount, colCount, "k"c)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                If countBy = "r"c Then Return rowCount
                If countBy = "k"c Then Return colCount
                Return rowCount * colCount
            End Get
        End Property

        ''' <summary>The text of the block's first cell.</summary>
        Public ReadOnly Property Text As String
            Get
                Return sheet.GetCell(firstRow, firstCol)
            End Get
        End Property

        Public Property Value As Object
            Get
                Dim cell As String = Text
                If cell = "" Then Return Nothing
                ' A filled cell always comes back as its String text, unlike Excel, which gives a
                ' numeric cell as a Double.
                Return cell
            End Get
            Set(ByVal newValue As Object)
                sheet.SetCell(firstRow, firstCol, If(newValue Is Nothing, "", CStr(newValue)))
            End Set
        End Property

        Public Sub ClearContents()
            For row As Integer = firstRow To firstRow + rowCount - 1
                For col As Integer = firstCol To firstCol + colCount - 1
                    sheet.SetCell(row, col, "", False)
                Next
            Next
            sheet.Save()
        End Sub

        Public Function Address(Optional ByVal RowAbsolute As Object = Nothing, Optional ByVal ColumnAbsolute As Object = Nothing, Optional ByVal ReferenceStyle As XlReferenceStyle = XlReferenceStyle.xlA1) As String
            ' All three arguments are ignored, so the address is always absolute A1 style
            ' ("$A$1:$C$4"), unlike Excel, which honours them.
            Dim first As String = cellName(firstRow, firstCol)
            If rowCount = 1 AndAlso colCount = 1 Then Return first
            Return first & ":" & cellName(firstRow + rowCount - 1, firstCol + colCount - 1)
        End Function

        Private Shared Function cellName(ByVal row As Integer, ByVal col As Integer) As String
            Dim letters As String = ""
            While col > 0
                letters = ChrW(AscW("A"c) + (col - 1) Mod 26) & letters
                col = (col - 1) \ 26
            End While
            Return "$" & letters & "$" & row
        End Function

        ''' <summary>
        ''' The first cell after After (the block's first cell when none is given), row by row and
        ''' wrapping round, whose text is not empty and is Like What; Nothing when there is none.
        ''' </summary>
        Public Function Find(ByVal What As Object, Optional ByVal After As Object = Nothing, Optional ByVal LookIn As Object = Nothing, Optional ByVal LookAt As Object = Nothing, Optional ByVal SearchOrder As Object = Nothing, Optional ByVal SearchDirection As Object = Nothing, Optional ByVal MatchCase As Object = Nothing, Optional ByVal MatchByte As Object = Nothing, Optional ByVal SearchFormat As Object = Nothing) As Range
            ' Every argument but What and After is ignored, and What is matched with Visual Basic
            ' Like against the whole text, unlike Excel's LookAt, MatchCase and wildcard rules.
            Dim start As Integer = 0
            If After IsNot Nothing Then
                Dim cell As Range = CType(After, Range)
                start = (cell.firstRow - firstRow) * colCount + cell.firstCol - firstCol
            End If
            Dim total As Integer = rowCount * colCount
            For n As Integer = 1 To total
                Dim cell As Range = Item((start + n) Mod total + 1)
                If cell.Text <> "" AndAlso cell.Text Like CStr(What) Then Return cell
            Next
            Return Nothing
        End Function

        Public Function FindNext(Optional ByVal After As Object = Nothing) As Range
            ' FindNext always looks for any non-empty cell, unlike Excel, where it repeats the
            ' last Find's settings.
            Return Find("*", After)
        End Function
    End Class

End Namespace
