''' <summary>
''' The small window shown while the selected data is checked and sorted.
''' </summary>
Public Class Checking
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Dim message As New System.Windows.Forms.Label
        message.Text = "Checking and sorting the data, please wait..."
        message.Dock = System.Windows.Forms.DockStyle.Fill
        message.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Controls.Add(message)
        Me.ClientSize = New System.Drawing.Size(320, 80)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.ControlBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Checking..."
    End Sub
End Class
