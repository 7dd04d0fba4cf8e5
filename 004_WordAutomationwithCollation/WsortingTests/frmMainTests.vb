Imports System.IO
Imports System.Windows.Forms
Imports Xunit

Public Class frmMainTests
    ''' <summary>
    ''' Opens the document lines in the Word stand-in, lets frmMain load, sets its controls by name
    ''' and clicks OK; returns the document lines after and the last message shown.
    ''' </summary>
    Private Function sortDocument(ByVal lines() As String, ByVal ParamArray choices() As String) As Tuple(Of String(), String)
        Dim path As String = IO.Path.GetTempFileName()
        File.WriteAllLines(path, lines)
        Environment.SetEnvironmentVariable("WORD_DOCUMENT", path)
        Using boxes As New MessageBoxes, form As New Word_Automation_with_Collation.frmMain
            form.Show()
            For Each choice As String In choices
                ' A choice is either "Name=Text" or a bare name. "cmbType=Number" splits into
                ' {"cmbType","Number"}, while "rbDescending" stays one part and is checked as a
                ' radio button. A Text containing '=' would be cut at that sign.
                Dim nameAndText() As String = choice.Split("="c)
                Dim control As Control = form.Controls.Find(nameAndText(0), True)(0)
                If nameAndText.Length = 1 Then CType(control, RadioButton).Checked = True Else control.Text = nameAndText(1)
            Next
            CType(form.Controls.Find("bntOK", True)(0), Button).PerformClick()
            ' The file is read while the form is still open; leaving Using then disposes both.
            ' Last throws when no message was shown, so every call relies on the form showing at
            ' least one.
            Return Tuple.Create(File.ReadAllLines(path), boxes.Shown.Last())
        End Using
    End Function

    <Fact>
    Public Sub ParagraphsSortDescendingUnderTheirHeaderRow()
        Dim after = sortDocument({"ពាក្យ", "ការ", "ខ្មែរ", "ក្រុង"}, "rbHeaderRow", "rbDescending", "cmbChooseRule=PAN Rule")
        ' With rbHeaderRow the first paragraph stays on top, and only the other three are sorted
        ' descending.
        Assert.Equal({"ពាក្យ", "ខ្មែរ", "ការ", "ក្រុង"}, after.Item1)
    End Sub

    <Fact>
    Public Sub NumberParagraphsRefuseANonNumberInTheLastParagraph()
        Dim after = sortDocument({"១០", "២", "ក"}, "cmbType=Number")
        Assert.Equal("Some data given is not number.", after.Item2)
        ' The refusal must leave every paragraph as it was, including the numbers before the
        ' letter.
        Assert.Equal({"១០", "២", "ក"}, after.Item1)
    End Sub

    <Fact>
    Public Sub TableRowsSortWholeByTheChosenColumn()
        Dim after = sortDocument({"ខ្មែរ" & vbTab & "១០", "ការ" & vbTab & "២", "ក្រុង" & vbTab & "១"}, "cmbSortBy=Column 2", "cmbType=Number", "rbDescending")
        ' Column 2 read as numbers descending is 10, 2, 1, which is already the given order. Each
        ' row keeps its first cell with it.
        Assert.Equal({"ខ្មែរ" & vbTab & "១០", "ការ" & vbTab & "២", "ក្រុង" & vbTab & "១"}, after.Item1)
        ' Sorting that result by column 1, with every other choice left at the form's defaults,
        ' reorders rows by their words, and the numbers move with them.
        after = sortDocument(after.Item1, "cmbSortBy=Column 1")
        Assert.Equal({"ការ" & vbTab & "២", "ក្រុង" & vbTab & "១", "ខ្មែរ" & vbTab & "១០"}, after.Item1)
    End Sub

    <Fact>
    Public Sub TableSortRefusesAColumnOutsideTheTableOrNotANumber()
        Dim table() As String = {"ខ្មែរ" & vbTab & "១០", "ការ" & vbTab & "២"}
        ' Column 3 does not exist in a two-column table, and "Column x" has no number. Each
        ' String() fills the ParamArray whole, and both must give the same message and leave the
        ' table unchanged.
        For Each choices In {({"cmbSortBy=Column 3", "cmbType=Number"}), ({"cmbSortBy=Column x", "cmbType=Text"})}
            Dim after = sortDocument(table, choices)
            Assert.Equal("Please check the column number and try again!", after.Item2)
            Assert.Equal(table, after.Item1)
        Next
    End Sub
End Class
