Imports System.IO
Imports System.Windows.Forms
Imports Xunit

Public Class EXCELSORTTests
    ''' <summary>
    ''' Opens the workbook text in the Excel stand-in with the given selection, lets EXCELSORT load,
    ''' and for each click sets its controls by name and clicks OK; each click but the last is to show
    ''' the missing rule message. Returns the workbook text after.
    ''' </summary>
    Private Function sortWorkbook(ByVal rows As String, ByVal selection As String, ByVal ParamArray clicks() As Dictionary(Of String, String)) As String
        Dim path As String = IO.Path.GetTempFileName()
        File.WriteAllText(path, rows)
        ' Both variables must be set before form.Show so the Excel object the form reaches finds
        ' this workbook and this selection.
        Environment.SetEnvironmentVariable("EXCEL_WORKBOOK", path)
        Environment.SetEnvironmentVariable("EXCEL_SELECTION", selection)
        ' boxes is created before the form opens, so its timer answers and records every message
        ' box the form shows, from load on.
        Using boxes As New MessageBoxes, form As New Excel_Collation.EXCELSORT
            form.Show()
            For Each choices In clicks
                For Each choice In choices
                    ' Passing True makes Find search nested containers too. Taking element 0
                    ' assumes the name exists; a missing name throws on the empty array.
                    Dim control As Control = form.Controls.Find(choice.Key, True)(0)
                    ' A radio button ignores the dictionary value and is only checked. Any other
                    ' control takes the value as its Text, so an empty cmbRule means no rule is
                    ' chosen.
                    If TypeOf control Is RadioButton Then CType(control, RadioButton).Checked = True Else control.Text = choice.Value
                Next
                CType(form.Controls.Find("cmdOK", True)(0), Button).PerformClick()
            Next
            ' The expected messages are the warning once, then the missing-rule message for every
            ' click but the last. With two clicks, the first two shown must be the warning and one
            ' missing-rule message.
            Assert.Equal({"Please do not click anywhere in Excel document during process. Otherwise, the application will get risk."}.Concat(
                Enumerable.Repeat("Please select the column number and rule before sorting.", clicks.Length - 1)), boxes.Shown.Take(clicks.Length))
            Assert.Equal("Document has Sort Completely!", boxes.Shown.Last())
        End Using
        ' The file is read after Using ends, when the form is already disposed and has no more
        ' chance to write.
        Return File.ReadAllText(path)
    End Function

    <Fact>
    Public Sub PanRuleDescendingSortsTheSelectedRowsWhole()
        Dim after As String = sortWorkbook("ការ" & vbTab & "x" & vbLf & "ក្រុង" & vbTab & "y" & vbLf & "ក" & vbTab & "z" & vbLf & "ខ" & vbTab & "outside" & vbLf, "A1:B3",
            New Dictionary(Of String, String) From {{"cmbRule", "PAN Rule"}, {"optDesc1", ""}})
        ' Row 4 lies outside A1:B3 and must stay last. Descending PAN sorting returns the three
        ' selected rows in their given order. Removing CR and trailing newlines makes the check
        ' independent of line endings.
        Assert.Equal("ការ" & vbTab & "x" & vbLf & "ក្រុង" & vbTab & "y" & vbLf & "ក" & vbTab & "z" & vbLf & "ខ" & vbTab & "outside", after.Replace(vbCr, "").TrimEnd())
        ' The same rows sorted descending by Chounnat Dictionary put the ក្រុង row first, so the
        ' two rules order these words differently.
        after = sortWorkbook(after, "A1:B3", New Dictionary(Of String, String) From {{"cmbRule", "Chounnat Dictionary"}, {"optDesc1", ""}})
        Assert.StartsWith("ក្រុង" & vbTab & "y" & vbLf & "ការ", after.Replace(vbCr, ""))
    End Sub

    <Fact>
    Public Sub NumberSortTiesAreDecidedByTheThenByColumn()
        Dim after As String = sortWorkbook("a	២	៣" & vbLf & "b	១	៩" & vbLf & "c	២	១" & vbLf & "d	១០	០" & vbLf, "A1:C4",
            New Dictionary(Of String, String) From {{"cmbType1", "Number"}, {"cmbSortby", "Column 2"}, {"cmbThenby", "Column 3"}})
        ' Column 2 read as numbers is 2, 1, 2, 10. That puts b first and d last, whereas as text
        ' ១០ would precede ២. The tie between a and c goes to column 3, where c has 1 and a has 3,
        ' so c comes before a.
        Assert.Equal("b	១	៩" & vbLf & "c	២	១" & vbLf & "a	២	៣" & vbLf & "d	១០	០", after.Replace(vbCr, "").TrimEnd())
    End Sub

    <Fact>
    Public Sub OkSortsAfterTheMissingRuleMessage()
        Dim after As String = sortWorkbook("ក" & vbTab & "x" & vbLf & "ខ" & vbTab & "y" & vbLf, "A1:B2",
            New Dictionary(Of String, String) From {{"cmbRule", ""}}, New Dictionary(Of String, String) From {{"cmbRule", "PAN Rule"}, {"optDesc1", ""}})
        ' The first click with an empty rule only raises the missing-rule message. The second
        ' sorts descending, which puts ខ above ក.
        Assert.Equal("ខ" & vbTab & "y" & vbLf & "ក" & vbTab & "x", after.Replace(vbCr, "").TrimEnd())
    End Sub
End Class
