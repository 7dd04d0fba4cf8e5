' Sorts the user's current selection in a running Word instance and writes the result back into
' the document. The form attaches to Word on load through initial, which fills the shared wapp,
' wdoc and wsel fields; every later step reads the selection through wsel, so initial must run
' first. A selection of table rows or columns goes through tableSorting, and any other selection
' goes through normalSorting. Both paths use the Type and rule combo boxes to pick one of the
' sorter objects, and both write back only when sorting succeeded. The OK handler chooses the
' path, and the form closes afterwards either way.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports TelviNix
Partial Public Class frmMain

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Forms Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' These are set once in initial. Table and paragraph sorting both read and write the document
    ''' only through wsel.
    ''' </summary>
    Dim wapp As Word.Application
    Dim wdoc As Word.Document
    Dim wsel As Word.Selection
    ''' <summary>
    ''' One sorter is kept per choice in the combo boxes. After each call, the code reads the sorted
    ''' result back from the same array variable it passed in.
    ''' </summary>
    Dim numberSort As New NumberSorting
    Dim generalSort As New GeneralRule
    Dim chounnatRuleSort As New chounnatRule
    Dim chounnatWordlistSort As New ChounnatAndRule
    ''' <summary>
    ''' Word ends the text of every table cell with Chr(13) followed by Chr(7), and Chr(13) alone is
    ''' its paragraph mark.
    ''' </summary>
    Const COLUMN_BREAK As String = Chr(13) + Chr(7)
    Const ROW_BREAK As String = Chr(13) + Chr(7) + Chr(13) + Chr(7)
    Const ENTER_BREAK As Char = Chr(13)

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment, and so does COM access to Word.
    ''' </summary>
    <STAThread()> Shared Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New frmMain())
    End Sub

#Region "Sorting"

    '# Sort Normal Paragraph
    Private Function normalSorting() As Boolean
        Dim arrayOfString() As String
        Dim orgiParagraph As String
        ' orgiParagraph is filled here with the raw selection text. showResult needs it later to
        ' restore the header and the trailing paragraph marks.
        arrayOfString = Me.getStringArray(orgiParagraph)
        If sortArray(arrayOfString) Then
            showResult(arrayOfString, orgiParagraph)
            Return True
        End If
        Return False
    End Function

    '# Read the selected paragraphs, leaving out the first when the list has a header row
    Private Function getStringArray(ByRef orgiParagraph As String) As String()
        orgiParagraph = wsel.Text
        ' The trailing marks are trimmed first so that Split does not produce empty last entries.
        ' For example, "b" CR "a" CR splits to {"b", "a"}.
        Dim paragraphs() As String = orgiParagraph.TrimEnd(ENTER_BREAK).Split(ENTER_BREAK)
        If rbHeaderRow.Checked Then
            ' The declared upper bound gives one element fewer than paragraphs. A header plus one
            ' paragraph gives a one-element array, which is then sorted alone.
            Dim withoutHeader(paragraphs.Length - 2) As String
            Array.Copy(paragraphs, 1, withoutHeader, 0, withoutHeader.Length)
            Return withoutHeader
        End If
        Return paragraphs
    End Function

    '# Write the sorted paragraphs back over the selection, the header first and the paragraph marks as they were
    Private Sub showResult(ByVal strArray() As String, ByVal orgiParagraph As String)
        Dim paragraphs As String = orgiParagraph.TrimEnd(ENTER_BREAK)
        Dim result As String = ""
        If rbHeaderRow.Checked Then
            ' The header is taken from the unsorted text, so it stays on top in both orders.
            result = paragraphs.Split(ENTER_BREAK)(0) & ENTER_BREAK
        End If
        If rbDescending.Checked Then
            ' The sorters only produce ascending order, so descending order is the ascending
            ' result reversed.
            Array.Reverse(strArray)
        End If
        wsel.Text = result & String.Join(ENTER_BREAK, strArray) & orgiParagraph.Substring(paragraphs.Length)
    End Sub

    '#Check if the string array contains all numbers
    Private Function areNumbers(ByRef strArray() As String) As Boolean
        Dim i As Integer = 0
        Dim con As Boolean = True
        ' The loop returns False at the first character that is not one of the ten KeyConstant
        ' digits. An empty array, or empty strings, yield True.
        While i < strArray.Length And con

            Dim j As Integer = 0
            While j < strArray(i).Length() And con

                If (strArray(i)(j) <> ChrW(KeyConstant.ZERO) AndAlso strArray(i)(j) <> ChrW(KeyConstant.ONE) AndAlso strArray(i)(j) <> ChrW(KeyConstant.TWO) AndAlso strArray(i)(j) <> ChrW(KeyConstant.THREE) AndAlso strArray(i)(j) <> ChrW(KeyConstant.FOUR) AndAlso strArray(i)(j) <> ChrW(KeyConstant.FIVE) AndAlso strArray(i)(j) <> ChrW(KeyConstant.SIX) AndAlso strArray(i)(j) <> ChrW(KeyConstant.SEVEN) AndAlso strArray(i)(j) <> ChrW(KeyConstant.EIGHT) AndAlso strArray(i)(j) <> ChrW(KeyConstant.NINE)) Then
                    con = False
                    Return False

                End If

                j += 1
            End While
            i += 1

        End While

        Return con
    End Function

    '# Sort String Array
    Private Function sortArray(ByRef strArray() As String) As Boolean
        Dim strRules As String
        Dim strTypes As String = cmbType.Text()

        ' These Case strings must match the items that Form1_Load adds to the combo boxes exactly,
        ' or the Case Else message appears. The checkbox picks the normalised-output variant of
        ' each rule.
        Select Case strTypes
            Case "Text"
                strRules = cmbChooseRule.Text()
                Select Case strRules
                    Case "Chounnat Dictionary"
                        If (chbNormalizedOutput.Checked) Then
                            chounnatWordlistSort.sortWithNormalisedOutput(strArray)

                        Else
                            chounnatWordlistSort.sort(strArray)
                        End If

                    Case "PAN Rule"
                        If (chbNormalizedOutput.Checked) Then
                            generalSort.sortWithNormalisedOutput(strArray)

                        Else
                            generalSort.sort(strArray)
                        End If
                    Case Else
                        MsgBox("The rule selected is not available", MsgBoxStyle.Exclamation, "Khmer Sort Utility...")
                        Return False

                End Select

            Case "Number"
                ' Number sorting runs only after every element passes the digit check. On failure,
                ' False stops normalSorting from writing anything back.
                If (Me.areNumbers(strArray)) Then
                    numberSort.sort(strArray)

                Else
                    MsgBox("Some data given is not number.", MsgBoxStyle.Exclamation, "Khmer Sort Utility...")
                    Return False
                End If
            Case Else
                MsgBox("The type selected is not available", MsgBoxStyle.Exclamation, "Khmer Sort Utility...")
                Return False
        End Select
        Return True
    End Function

    '# Sorting Table
    Private Function tableSorting() As Boolean

        Dim tbl As Word.Table
        Dim intColNum As Integer
        Dim arrString(,) As String

        ' Only the first table in the selection is sorted, and every one of its rows is sorted.
        ' The header-row option does not apply here.
        tbl = wsel.Tables(1)
        ' The bounds are zero-based, so the array holds exactly Rows.Count by Columns.Count cells.
        ReDim arrString(tbl.Rows.Count() - 1, tbl.Columns.Count() - 1)
        '-- if array initialized with number type and there is some string(not number) in the array
        If initializeArray(arrString, tbl) Then
            ' The chosen column is converted from one-based to zero-based for the sorters. If
            ' getColunmNumber returns -1, the result becomes -2 and the form closes without
            ' sorting.
            intColNum = Me.getColunmNumber() - 1

            If intColNum < 0 Then
                Me.Close()
                Return False

            Else
                If Not sortTable(arrString, intColNum, tbl.Rows.Count(), tbl.Columns.Count()) Then Return False

                ' The rows of arrString are already in ascending order. The descending writer only
                ' changes which row goes into which table row.
                If rbAscending.Checked Then
                    showTableAscending(arrString, tbl)

                Else
                    showTableDescending(arrString, tbl)
                End If

            End If
            Return True

        Else
            MsgBox("Some data is not in number format!", MsgBoxStyle.Exclamation, "Khmer Sort Utility...")
            Return False
        End If

    End Function

    '# Check if the String contains all numbers
    Private Function isNumber(ByVal str As String) As Boolean
        Dim i As Integer = 0
        Dim con As Boolean = True
        While i < str.Length() And con


            ' Every character must be one of the ten Khmer digits. An empty string has no
            ' character that can fail, so it counts as a number.
            If (str.Chars(i) <> ChrW(KeyConstant.ZERO) AndAlso str.Chars(i) <> ChrW(KeyConstant.ONE) AndAlso str.Chars(i) <> ChrW(KeyConstant.TWO) AndAlso str.Chars(i) <> ChrW(KeyConstant.THREE) AndAlso str.Chars(i) <> ChrW(KeyConstant.FOUR) AndAlso str.Chars(i) <> ChrW(KeyConstant.FIVE) AndAlso str.Chars(i) <> ChrW(KeyConstant.SIX) AndAlso str.Chars(i) <> ChrW(KeyConstant.SEVEN) AndAlso str.Chars(i) <> ChrW(KeyConstant.EIGHT) AndAlso str.Chars(i) <> ChrW(KeyConstant.NINE)) Then

                con = False
                Return False

            End If

            i += 1

        End While
        Return con
    End Function

    '# Initialize two dimension Array
    Private Function initializeArray(ByRef strArray(,) As String, ByRef tbl As Word.Table) As Boolean
        Dim intColNum As Integer
        intColNum = Me.getColunmNumber()

        ' Only the cells of the sort column are digit-checked, and only for type Number with a
        ' valid column. A failing row ends the copy there, and the caller then does not use the
        ' array.
        For i As Integer = 1 To tbl.Rows.Count()

            If cmbType.Text = "Number" AndAlso intColNum <> -1 AndAlso Not isNumber(tbl.Cell(i, intColNum).Range.Text().Remove(tbl.Cell(i, intColNum).Range.Text().Length() - 2, 2)) Then
                Return False
            End If

            For j As Integer = 1 To tbl.Columns.Count()
                ' Remove drops the two-character end-of-cell marker, so the array holds only the
                ' visible text of each cell.
                strArray(i - 1, j - 1) = tbl.Cell(i, j).Range.Text().Remove(tbl.Cell(i, j).Range.Text().Length() - 2, 2)

            Next
        Next

        Return True
    End Function

    '# Get Column Number
    Private Function getColunmNumber() As Integer
        Dim intI As Integer
        Dim str As String

        str = cmbSortBy.Text()
        ' Takes the text after the first space, so "Column 3" gives 3. Without a space, IndexOf
        ' returns -1 and the whole text is parsed. Text that is no whole number gives 0.
        str = str.Substring(str.IndexOf(" ") + 1)
        Integer.TryParse(str, intI)
        ' The upper limit is the column count of the selection, not of the table. Returning -1
        ' after the message tells callers that no valid column was chosen.
        If intI < 1 OrElse intI > wsel.Columns.Count() Then

            MsgBox("Please check the column number and try again!", MsgBoxStyle.Exclamation, "Khmer Sort Utility...")
            Return -1

        Else
            Return intI
        End If
    End Function

    '# Sort 2 dimesion Array
    Private Function sortTable(ByVal strArray(,) As String, ByVal colNum As Integer, ByVal rowSize As Integer, ByVal colSize As Integer) As Boolean
        Dim strRules As String

        Dim strType As String = cmbType.Text()

        Select Case strType
            Case "Text"
                strRules = cmbChooseRule.Text()
                Select Case strRules
                    Case "Chounnat Dictionary"
                        If (chbNormalizedOutput.Checked) Then
                            chounnatWordlistSort.sortMultiDimensionArrayWithNormalizedOutput(strArray, colNum, rowSize, colSize)
                        Else
                            chounnatWordlistSort.sortMultiDimensionArray(strArray, colNum, rowSize, colSize)
                        End If

                    Case "PAN Rule"
                        If (chbNormalizedOutput.Checked) Then
                            generalSort.sortMultiDimensionArrayWithNormalizedOutput(strArray, colNum, rowSize, colSize)
                        Else
                            generalSort.sortMultiDimensionArray(strArray, colNum, rowSize, colSize)
                        End If
                    Case Else
                        MsgBox("The rule selected is not available", MsgBoxStyle.Information, "Khmer Sort Utility...")
                        Return False

                End Select

            Case "Number"

                ' There is no digit check here, because initializeArray has already checked the
                ' sort column for type Number.
                numberSort.sortMultiDimensionArray(strArray, colNum, rowSize, colSize)

            Case Else
                MsgBox("The type selected is not available", MsgBoxStyle.Information, "Khmer Sort Utility...")
                Return False
        End Select
        Return True
    End Function

    '# Show result of Table sorting Ascending order
    Private Sub showTableAscending(ByRef strArray(,) As String, ByRef tbl As Word.Table)
        Dim i As Integer
        Dim j As Integer

        For i = 1 To tbl.Rows.Count()
            For j = 1 To tbl.Columns.Count()

                tbl.Cell(i, j).Range.Text = strArray(i - 1, j - 1)
            Next
        Next
    End Sub

    '# Show result of Table sorting Descending order
    Private Sub showTableDescending(ByRef strArray(,) As String, ByRef tbl As Word.Table)
        Dim i As Integer
        Dim j As Integer

        For i = 1 To tbl.Rows.Count()
            For j = 1 To tbl.Columns.Count()

                ' Table row i receives sorted row Rows.Count - i. With three rows, table row 1
                ' gets index 2 and table row 3 gets index 0, which reverses the order.
                tbl.Cell(i, j).Range.Text = strArray(tbl.Rows.Count() - i, j - 1)
            Next
        Next
    End Sub

#End Region

#Region "Operation"

    '#Initial
    Public Sub initial()
        Try

            ' GetObject with no path attaches to an already running Word. If none is running, the
            ' Catch block shows the message and End terminates the whole program.
            wapp = CType(GetObject(, "word.application"), Word.Application)
            wdoc = wapp.ActiveDocument()
            wsel = wapp.Selection()
        Catch
            wapp = Nothing
            MsgBox("Microsoft Word Application not found!", MsgBoxStyle.Critical, "Khmer Sort Utility...")
            End

        End Try
    End Sub

    '#Check that there is a selection to sort
    Private Function isSelectCorrect(ByVal sel As Word.Selection) As Boolean
        ' An insertion point means nothing is selected, so there is nothing to sort.
        If sel.Type = Word.WdSelectionType.wdSelectionIP Then
            MsgBox("Please select the paragraphs or the table rows to sort.", MsgBoxStyle.Exclamation, "Khmer Sort Utility...")
            Return False
        End If
        Return True
    End Function

    '#Load form
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' initial has to run before isSelectCorrect, because that check dereferences wsel.
        Me.initial()
        cmbType.Items.Add("Text")
        cmbType.Items.Add("Number")
        cmbChooseRule.Items.Add("Chounnat Dictionary")
        cmbChooseRule.Items.Add("PAN Rule")
        If isSelectCorrect(wsel) Then
            ' Row or column selections mean table mode. The column list is built from the first
            ' table, and the header-row group is disabled because the table path does not use it.
            If wsel.Type = Word.WdSelectionType.wdSelectionColumn OrElse wsel.Type = Word.WdSelectionType.wdSelectionRow Then
                Me.cmbSortBy.Text = "Column 1"
                For i As Integer = 1 To wsel.Tables(1).Columns.Count
                    Me.cmbSortBy.Items.Add("Column " & CStr(i))
                Next
                Me.groupBoxMyListHas.Enabled = False
            End If
        Else
            Close()
        End If

    End Sub

    '#Handle when user click OK
    Private Sub bntOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntOK.Click
        Dim myForm As New Checking
        ' The form is hidden and the Checking form is shown before sorting. DoEvents lets that
        ' form paint before the sort runs.
        Me.Visible = False
        myForm.Show()
        Application.DoEvents()
        ' The Type tests here are the ones Form1_Load used, so the sorting path matches the
        ' options the form showed.
        If wsel.Type() = Word.WdSelectionType.wdSelectionColumn Or wsel.Type() = Word.WdSelectionType.wdSelectionRow Then

            If Me.tableSorting() Then

                myForm.Close()
                MsgBox("The document has been sorted!", MsgBoxStyle.Information, "Khmer Sort Utility...")

            End If

        Else
            If Me.normalSorting() Then

                myForm.Close()
                MsgBox("The document has been sorted!", MsgBoxStyle.Information, "Khmer Sort Utility...")

            End If
        End If
        ' The form closes whether sorting succeeded or not.
        Me.Close()

    End Sub

#End Region

    Private Sub bntCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntCancel.Click
        Me.Close()
        ' A garbage collection runs right after the form closes.
        System.GC.Collect()

    End Sub


End Class
