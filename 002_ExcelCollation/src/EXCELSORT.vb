' Sorts the cells currently selected in a running Excel workbook, using one of two text collation
' rules or a number rule, and writes the result back in place. On load the form attaches to Excel
' and records the selection's address and size. The OK handler reads the selection row by row into
' a Collection of string arrays, orders it with a selection sort whose comparisons come from a
' CollationEngine, and rewrites the cells. A selection of exactly 65536 cells instead gathers the
' non-empty cells of a single column with Find and sorts them with separate rule classes. Shared
' fields (list, cellIndex, i, rng) carry state between methods, so cellIndex must be zero before
' each read or write and list must be emptied between attempts.
Option Strict Off
Option Explicit On
Imports TelviNix
Imports CalmeLor
Imports Microsoft.Office.Interop
Public Class EXCELSORT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' STAThread puts the UI thread in a single-threaded apartment, which WinForms and the Excel
    ''' COM calls need.
    ''' </summary>
    <System.STAThreadAttribute()> _
Public Shared Sub main()
        System.Windows.Forms.Application.EnableVisualStyles()
        System.Windows.Forms.Application.Run(New EXCELSORT)
    End Sub

    ''' <summary>
    ''' Direction for the primary column: sortarray branches on it, and writedatawholecolumn uses it
    ''' alone to decide whether to reverse the array.
    ''' </summary>
    Public Enum SortType As Byte
        Asc = 1
        Desc
    End Enum

    ''' <summary>
    ''' Direction for the secondary column, applied only when rows tie on the primary column and
    ''' independent of the primary direction.
    ''' </summary>
    Public Enum ThenType As Byte
        Asc = 1
        Desc
    End Enum

    ''' <summary>
    ''' Selects which CollationEngine function compare calls for each pair of cells.
    ''' </summary>
    Public Enum Rule As Byte
        chounnat = 1
        PAN
        Number
    End Enum

    Private xlapp As Excel.Application
    Private xlsheet As Excel.Worksheet
    Private rng As Excel.Range
    Private collate As New CollationEngine
    ''' <summary>
    ''' Rows read from the selection, each a String() of stcol cell texts: getinitdatafromExcel
    ''' appends to it, sortarray empties it and cmdOK replaces it.
    ''' </summary>
    Private list As New Collection
    Private temp() As String
    Private stadd As String
    Private wholeColumn As Boolean = False
    ''' <summary>
    ''' Loop counters shared by several methods, plus the selection's total cell count captured on
    ''' load.
    ''' </summary>
    Private j, i, countSelected As Int32
    ''' <summary>
    ''' Position within the selection counted in cells, not rows; reading and writing both advance
    ''' it from zero.
    ''' </summary>
    Private cellIndex As Int32 = 0
    ''' <summary>
    ''' Row and column counts of the selection from load; stcol sizes every row array.
    ''' </summary>
    Private strow, stcol As Int32
    ''' <summary>
    ''' Progress form shown while reading and closed before any final message.
    ''' </summary>
    Private frmcheck As New Checking

    ''' <summary>
    ''' Validates the combo boxes, reads the selection, sorts by the chosen type and rule, writes
    ''' back and closes the form. The selection is read before the rule is checked, which is why the
    ''' state reset at the end matters.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If cmbSortby.Text = "" Then
            MsgBox("Please select the column number and rule before sorting.", MsgBoxStyle.Exclamation, "ElreRio...")
        Else
            If Not cmbType1.Text = "" Then
                Dim temparr As Collection = Me.getinitdatafromExcel
                Dim numSortby, numThenby As Int32
                Dim firsttype, secondtype As Byte
                'sortby
                numSortby = Val(cmbSortby.Text.Substring(7).Trim)
                'thenby
                If cmbThenby.Text = "(none)" Or cmbThenby.Text = "" Or cmbThenby.Text = cmbSortby.Text Then
                    ' This -1 reaches sortarray as -2 after the "- 1" below, and compare consults
                    ' the secondary column only for indexes of 0 or more, so no tie-break happens.
                    ' Picking the primary column again counts as no secondary column.
                    numThenby = -1
                Else
                    numThenby = Val(cmbThenby.Text.Substring(7).Trim)
                End If
                'firsttype
                firsttype = SortType.Desc
                secondtype = ThenType.Desc
                If optAsc1.Checked Then
                    firsttype = SortType.Asc
                End If
                If optAsc2.Checked Then
                    secondtype = ThenType.Asc
                End If

                'sort
                Select Case cmbType1.Text
                    Case "Text"
                        If cmbRule.Text = "" Then
                            MsgBox("Please select the column number and rule before sorting.", MsgBoxStyle.Exclamation, "ElreRio...")
                        Else
                            Select Case cmbRule.Text
                                Case "Chounnat Dictionary"
                                    ' Whole-column data is a flat String() that the rule class
                                    ' sorts in place; the direction is applied afterwards by
                                    ' writedatawholecolumn.
                                    If wholeColumn Then
                                        Dim objchounnat As New ChounnatAndRule
                                        temp = getdatawholecolumn()
                                        objchounnat.sort(temp)
                                        writedatawholecolumn(temp, firsttype)
                                    Else
                                        ' Column numbers are 1-based in the combo but 0-based in
                                        ' each row array.
                                        temparr = sortarray(temparr, numSortby - 1, numThenby - 1, firsttype, secondtype, Rule.chounnat)
                                        writeResult(temparr)
                                    End If
                                Case "PAN Rule"
                                    If wholeColumn Then
                                        Dim objpan As New GeneralRule
                                        temp = getdatawholecolumn()
                                        objpan.sort(temp)
                                        writedatawholecolumn(temp, firsttype)
                                    Else
                                        temparr = sortarray(temparr, numSortby - 1, numThenby - 1, firsttype, secondtype, Rule.PAN)
                                        writeResult(temparr)
                                    End If
                            End Select
                            ' The progress form and this form close only after a sort; the
                            ' validation messages above leave the form open so the user can retry.
                            frmcheck.Close()
                            MsgBox("Document has Sort Completely!", MsgBoxStyle.Information, "ElreRio...")
                            Me.Close()
                        End If
                    Case "Number"
                        If cmbRule.Text = "" Then
                            MsgBox("Please select the column number and rule before sorting.", MsgBoxStyle.Exclamation, "ElreRio...")
                        Else
                            If wholeColumn Then
                                Dim objNumber As New NumberSorting
                                temp = getdatawholecolumn()
                                checkNumber(temp)
                                objNumber.sort(temp)
                                writedatawholecolumn(temp, firsttype)
                            Else
                                ' Sized to the row count so it holds one primary-column value per
                                ' sorted row.
                                Dim arrNumber(strow - 1) As String
                                temparr = sortarray(temparr, numSortby - 1, numThenby - 1, firsttype, secondtype, Rule.Number)

                                Dim getarr() As String
                                For i = 1 To temparr.Count
                                    getarr = temparr.Item(i)
                                    arrNumber(i - 1) = getarr(numSortby - 1)
                                Next
                                ' The digit check runs on the sorted rows' primary values but
                                ' before writeResult clears anything, so invalid data ends the
                                ' program with the sheet unchanged.
                                checkNumber(arrNumber)

                                writeResult(temparr)
                            End If
                            frmcheck.Close()
                            MsgBox("Document has Sort Completely!", MsgBoxStyle.Information, "ElreRio...")
                            Me.Close()
                        End If
                End Select
            Else
                MsgBox("Please select type before sorting process.", MsgBoxStyle.Exclamation, "ElreRio...")
            End If
        End If
        ' getinitdatafromExcel appends to list and advances cellIndex without resetting either, so
        ' without this reset a retry after a validation message would read the selection again on
        ' top of the first read.
        list = New Collection
        cellIndex = 0
    End Sub

    ''' <summary>
    ''' Shows the progress form, then either reads the selection into list as row arrays or, for
    ''' 65536 cells, only sets wholeColumn and leaves list empty. Load has already ended the program
    ''' for more than 65536 cells, so the whole-column branch runs only at exactly 65536.
    ''' </summary>
    Private Function getinitdatafromExcel() As Collection
        frmcheck.Show()
        ' DoEvents lets the progress form paint before the COM read loop blocks the UI thread.
        System.Windows.Forms.Application.DoEvents()

        If countSelected < 65536 Then
            If strow > 1 Then
                i = 0
                While cellIndex < countSelected
                    Dim strarray(stcol - 1) As String
                    For j = 0 To stcol - 1
                        ' Cells(k) on a multi-column range counts across each row before moving
                        ' down. With 3 columns, cells 1 to 3 make row 1 and cell 4 starts row 2.
                        ' cellIndex therefore counts cells, not rows, and each row array gets stcol
                        ' values.
                        rng = xlsheet.Range(stadd).Cells(cellIndex + 1)
                        strarray(j) = rng.Text.Trim
                        cellIndex += 1
                    Next
                    ' The Dim inside the loop allocates a new array for each row, so the rows
                    ' added to list never share storage.
                    list.Add(strarray)
                End While
            Else
                frmcheck.Close()
                MsgBox("Excel collation found no valid records to sort.", MsgBoxStyle.Critical, "ElreRio...")
                xlapp = Nothing
                End
            End If
        Else
            wholeColumn = True
        End If

        'check click in Excel file
        If wholeColumn = False And list.Count = 0 Then
            frmcheck.Close()
            MsgBox("Excel collation found no valid records to sort.", MsgBoxStyle.Critical, "ElreRio...")
            End
        End If

        getinitdatafromExcel = list
    End Function

    ''' <summary>
    ''' Rewrites the selection from row arrays in the same row-major cell order used for reading;
    ''' for two columns and rows r1, r2, r3 the rows fill cells 1–2, 3–4 and 5–6. The For over all
    ''' rows writes col.Count × stcol cells, which equals countSelected for a rectangular selection,
    ''' so the While ends after one pass.
    ''' </summary>
    Public Sub writeResult(ByRef col As Collection)
        cellIndex = 0
        ' ClearContents removes values and formulas from the whole selection but keeps its
        ' formatting.
        xlapp.Range(stadd).ClearContents()

        If col.Count <> 0 Then
            While cellIndex < countSelected
                For i = 1 To col.Count
                    Dim str() As String = CType(col.Item(i), String())
                    For j = 0 To stcol - 1
                        rng = xlsheet.Range(stadd).Cells(cellIndex + 1)
                        rng.Value = str(j)
                        cellIndex += 1
                    Next
                Next
            End While
        End If
        ' Because col is ByRef, the caller's variable (temparr in cmdOK) becomes Nothing as well.
        col = Nothing
    End Sub

    ''' <summary>
    ''' Returns 1 or 2 from the primary column's collation result; only when that result is neither
    ''' does it compare the secondary column, giving 11 or 22, and 0 means no decision. sortarray
    ''' reads 1 and 2 as primary decisions and 11 and 22 as secondary ones.
    ''' </summary>
    Private Function compare(ByVal array1() As String, ByVal array2() As String, ByRef numsortby As Int32, ByRef numthenby As Int32, ByVal ruletype As Rule) As Byte
        Dim comp As Byte
        Select Case ruletype
            Case Rule.chounnat
                If collate.collateChounnatRule(array1(numsortby), array2(numsortby)) = 1 Then
                    comp = 1
                ElseIf collate.collateChounnatRule(array1(numsortby), array2(numsortby)) = 2 Then
                    comp = 2
                Else
                    ' With no secondary column the index is -2, which lands on 0 here, so rows
                    ' that tie on the primary column keep their current order.
                    If numthenby >= 0 Then
                        If collate.collateChounnatRule(array1(numthenby), array2(numthenby)) = 1 Then
                            comp = 11
                        ElseIf collate.collateChounnatRule(array1(numthenby), array2(numthenby)) = 2 Then
                            comp = 22
                        Else
                            comp = 0
                        End If
                    Else
                        comp = 0
                    End If
                End If

            Case Rule.PAN
                If collate.collateGeneralRule(array1(numsortby), array2(numsortby)) = 1 Then
                    comp = 1
                ElseIf collate.collateGeneralRule(array1(numsortby), array2(numsortby)) = 2 Then
                    comp = 2
                Else
                    If numthenby >= 0 Then
                        If collate.collateGeneralRule(array1(numthenby), array2(numthenby)) = 1 Then
                            comp = 11
                        ElseIf collate.collateGeneralRule(array1(numthenby), array2(numthenby)) = 2 Then
                            comp = 22
                        Else
                            comp = 0
                        End If
                    Else
                        comp = 0
                    End If
                End If

            Case Rule.Number 'number
                If collate.collateNumber(array1(numsortby), array2(numsortby), FORMAT.Bit) = 1 Then
                    comp = 1
                ElseIf collate.collateNumber(array1(numsortby), array2(numsortby), FORMAT.Bit) = 2 Then
                    comp = 2
                Else
                    If numthenby >= 0 Then
                        If collate.collateNumber(array1(numthenby), array2(numthenby), FORMAT.Bit) = 1 Then
                            comp = 11
                        ElseIf collate.collateNumber(array1(numthenby), array2(numthenby), FORMAT.Bit) = 2 Then
                            comp = 22
                        Else
                            comp = 0
                        End If
                    Else
                        comp = 0
                    End If
                End If
        End Select
        compare = comp
    End Function

    ''' <summary>
    ''' Selection sort: each pass scans the remaining rows for a candidate, appends it to col and
    ''' removes it from list until list is empty. For example, ascending with no secondary column,
    ''' compare(r1,r2)=1 moves the candidate to r2, and compare(r2,r3)=0 keeps it there, so r2 is
    ''' output first and item 2 removed. list refers to the same Collection as the caller's, so the
    ''' caller's collection ends empty.
    ''' </summary>
    Private Function sortarray(ByVal list As Collection, ByRef numsortby As Int32, ByRef numthenby As Int32, ByVal SortedOption As SortType, ByVal Thenoption As ThenType, ByVal ruletype As Rule) As Collection
        Dim i, index As Int32
        Dim col As New Collection
        'change type
        Dim strarray0() As String
        Dim strarray1() As String
        Select Case SortedOption
            Case EXCELSORT.SortType.Asc
                While list.Count > 0
                    ' Collection indexes are 1-based, so each pass takes item 1 as the candidate
                    ' and compares from item 2.
                    index = 1
                    strarray0 = list.Item(1)
                    For i = 2 To list.Count
                        If compare(strarray0, CType(list.Item(i), String()), numsortby, numthenby, ruletype) = 1 Then
                            strarray0 = list.Item(i)
                            index = i
                        Else
                            ' Reached for any result other than 1, including 2; a 2 never equals
                            ' 11 or 22, so only primary ties let the secondary column decide.
                            Select Case Thenoption
                                Case EXCELSORT.ThenType.Asc
                                    If compare(strarray0, CType(list.Item(i), String()), numsortby, numthenby, ruletype) = 11 Then
                                        strarray0 = list.Item(i)
                                        index = i
                                    End If
                                Case EXCELSORT.ThenType.Desc
                                    If compare(strarray0, CType(list.Item(i), String()), numsortby, numthenby, ruletype) = 22 Then
                                        strarray0 = list.Item(i)
                                        index = i
                                    End If
                            End Select
                        End If
                    Next
                    col.Add(strarray0)
                    ' Removal shifts later items down by one, and the next pass starts again from
                    ' item 1.
                    list.Remove(index)
                End While
            ' The descending pass mirrors the ascending one, except that code 2 replaces the
            ' candidate on the primary column; the secondary direction is handled the same way.
            Case EXCELSORT.SortType.Desc
                While list.Count > 0
                    index = 1
                    strarray1 = list.Item(1)
                    For i = 2 To list.Count
                        If compare(strarray1, CType(list.Item(i), String()), numsortby, numthenby, ruletype) = 2 Then
                            strarray1 = list.Item(i)
                            index = i
                        Else
                            Select Case Thenoption
                                Case EXCELSORT.ThenType.Asc
                                    If compare(strarray1, CType(list.Item(i), String()), numsortby, numthenby, ruletype) = 11 Then
                                        strarray1 = list.Item(i)
                                        index = i
                                    End If
                                Case EXCELSORT.ThenType.Desc
                                    If compare(strarray1, CType(list.Item(i), String()), numsortby, numthenby, ruletype) = 22 Then
                                        strarray1 = list.Item(i)
                                        index = i
                                    End If
                            End Select
                        End If
                    Next
                    col.Add(strarray1)
                    list.Remove(index)
                End While
        End Select
        sortarray = col
    End Function


    ''' <summary>
    ''' Ends the program at the first character whose code matches none of the ten KeyConstant
    ''' values; an empty string has no characters and passes.
    ''' </summary>
    Private Sub checkNumber(ByVal getarray() As String)
        Dim i, j, col As Int32
        For i = 0 To getarray.Length - 1
            For j = 0 To getarray(i).Length - 1
                col = AscW(getarray(i).Chars(j))
                If col <> KeyConstant.ZERO And col <> KeyConstant.ONE And col <> KeyConstant.TWO And col <> KeyConstant.THREE And col <> KeyConstant.FOUR And col <> KeyConstant.FIVE And col <> KeyConstant.SIX And col <> KeyConstant.SEVEN And col <> KeyConstant.EIGHT And col <> KeyConstant.NINE Then
                    frmcheck.Close()
                    MsgBox("Invalid data for sorting number. Please remove it and try again!", MsgBoxStyle.Exclamation, "ElreRio...")
                    xlapp = Nothing
                    End
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Works only for single-column selections: it walks the non-empty cells with Find and FindNext
    ''' and collects their trimmed text into a growing array. Empty cells are skipped, so the array
    ''' can be shorter than the selection.
    ''' </summary>
    Private Function getdatawholecolumn() As String()
        i = 0
        Dim cellTexts() As String
        If stcol = 1 Then
            ' The "*" wildcard matches any cell with content, and xlFormulas searches the cell's
            ' formula or constant, not its displayed value.
            rng = xlsheet.Range(stadd).Find("*", , Excel.XlFindLookIn.xlFormulas, , , Excel.XlSearchDirection.xlNext, , , True)
            If Not rng Is Nothing Then
                Dim firstAddress As String = rng.Address(ReferenceStyle:=Excel.XlReferenceStyle.xlA1) 'remember the address of 1st cell found
                Do
                    If Not rng.Text Is Nothing Then
                        ' ReDim Preserve grows the array by one slot per cell and keeps the
                        ' earlier values.
                        ReDim Preserve cellTexts(i)
                        cellTexts(i) = rng.Text.Trim
                        i = i + 1
                        ' FindNext wraps round to the first match after the last one, so getting
                        ' back to firstAddress marks a full pass.
                        rng = xlsheet.Range(stadd).FindNext(rng)
                    End If
                Loop Until rng.Address(ReferenceStyle:=Excel.XlReferenceStyle.xlA1) = firstAddress Or rng Is Nothing
            End If
        End If
        ' No non-empty cell, or more than one column, leaves cellTexts unset and ends the program.
        If cellTexts Is Nothing Then
            frmcheck.Close()
            MsgBox("Excel collation found no valid records to sort.", MsgBoxStyle.Critical, "ElreRio...")
            End
        End If
        Return cellTexts
    End Function

    ''' <summary>
    ''' Writes the sorted whole-column array from the first cell down, in array order for Asc and
    ''' from the last element for Desc. ClearContents runs in both cases, but values are written
    ''' back only for a single-column selection.
    ''' </summary>
    Private Sub writedatawholecolumn(ByVal getarr() As String, ByVal sort As SortType)
        xlapp.Range(stadd).ClearContents()
        If stcol = 1 Then
            Dim myrng As Excel.Range
            If sort = SortType.Asc Then
                For i = 0 To getarr.Length - 1
                    myrng = xlsheet.Range(stadd).Cells(i + 1)
                    myrng.Value = getarr(i)
                Next
            Else
                ' For example, with the values a, b, c, i starts at 2 and the cells receive c, b,
                ' a.
                i = getarr.Length - 1
                While getarr Is Nothing = False And i >= 0
                    ' cellIndex is still 0 here because the whole-column path never runs the
                    ' row-reading loop. The reversed array is written from the first cell down. In
                    ' both directions the cleared cells past getarr.Length stay empty.
                    myrng = xlsheet.Range(stadd).Cells(cellIndex + 1)
                    myrng.Value = getarr(i)
                    i = i - 1
                    cellIndex += 1
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' Attaches to an Excel instance that is already running instead of starting one, and takes the
    ''' active sheet of the active workbook. If no instance is running, or no workbook is open
    ''' (ActiveWorkbook is then Nothing and reading ActiveSheet throws), the Catch ends the program.
    ''' </summary>
    Private Sub initial()
        Try
            xlapp = GetObject(, "excel.application")
            Dim book As Excel.Workbook = xlapp.ActiveWorkbook
            xlsheet = book.ActiveSheet
        Catch ex As Exception
            xlapp = Nothing
            MsgBox("Microsoft Excel Application not found!", MsgBoxStyle.Critical, "ElreRio...")
            End
        End Try
    End Sub

    ''' <summary>
    ''' Sets the combo defaults, attaches to Excel, then stores the selection's size and address in
    ''' the shared fields every later step uses. The program ends unless the selection has more than
    ''' one cell, more than one row and at most 65536 cells.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cmbType1.Text = "Text"
        cmbType2.Text = "Text"
        cmbRule.Text = "Chounnat Dictionary"
        ' Added before the column names; cmdOK reads "(none)" as no secondary column.
        cmbThenby.Items.Add("(none)")
        initial()
        Try
            ' These calls are late-bound under Option Strict Off, so a selection without Count or
            ' Rows throws and lands in the Catch.
            countSelected = xlsheet.Cells.Areas.Application.Selection.Count
            strow = xlsheet.Cells.Areas.Application.Selection.rows.count
        Catch
            MsgBox("The type of selection is invalid.", MsgBoxStyle.Critical, "ElreRio...")
            xlapp = Nothing
            End
        End Try
        If countSelected > 1 And strow > 1 Then
            If countSelected > 65536 Then
                MsgBox("Excel Khmer unicode Sorting support only 65536 records." & vbNewLine _
                      & "Please process with the number of recommendation.", MsgBoxStyle.Critical, "ElreRio...")
                xlapp = Nothing
                End
            Else
                MsgBox("Please do not click anywhere in Excel document during process. Otherwise, the application will get risk.", MsgBoxStyle.Information, "ElreRio...")
                ' Every later Range(stadd) call reaches these same cells, and Cells(k) indexes are
                ' relative to this address.
                stadd = xlsheet.Cells.Areas.Application.Selection.Address
                stcol = xlsheet.Cells.Areas.Application.Selection.columns.count
                ' A single column has no secondary column, so only "Column 1" is offered and
                ' GroupBox2 is disabled.
                If Not stcol > 1 Then
                    cmbSortby.Items.Add("Column 1")
                    cmbSortby.Text = "Column 1"
                    cmbSortby.Select()
                    GroupBox2.Enabled = False
                Else
                    For i = 1 To stcol
                        cmbSortby.Items.Add("Column " & CStr(i))
                        cmbThenby.Items.Add("Column " & CStr(i))
                    Next
                    cmbSortby.Text = "Column 1"
                End If
            End If
        Else
            MsgBox("Excel Khmer Unicode Sorting found no valid records to sort.", MsgBoxStyle.Information, "ElreRio...")
            xlapp = Nothing
            GC.Collect()
            End
        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation: Yes ends the process at once, No leaves the form open.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Dim i As Microsoft.VisualBasic.MsgBoxResult = vbYes
        Dim str As String
        str = "Are you sure you want to quit program without sorting?"
        i = MsgBox(str, vbYesNo, "ElreRio...")
        If i = vbYes Then
            End
        End If
    End Sub

End Class
