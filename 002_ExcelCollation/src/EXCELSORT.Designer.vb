<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EXCELSORT
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents optDesc2 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmbType2 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbThenby As System.Windows.Forms.ComboBox
    Friend WithEvents optDesc1 As System.Windows.Forms.RadioButton
    Friend WithEvents optAsc1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbType1 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSortby As System.Windows.Forms.ComboBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbRule As System.Windows.Forms.ComboBox
    Friend WithEvents optAsc2 As System.Windows.Forms.RadioButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.optDesc2 = New System.Windows.Forms.RadioButton
        Me.optAsc2 = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmbType2 = New System.Windows.Forms.ComboBox
        Me.cmbThenby = New System.Windows.Forms.ComboBox
        Me.optDesc1 = New System.Windows.Forms.RadioButton
        Me.optAsc1 = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmbType1 = New System.Windows.Forms.ComboBox
        Me.cmbSortby = New System.Windows.Forms.ComboBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbRule = New System.Windows.Forms.ComboBox
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'optDesc2
        '
        Me.optDesc2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optDesc2.Location = New System.Drawing.Point(328, 40)
        Me.optDesc2.Name = "optDesc2"
        Me.optDesc2.Size = New System.Drawing.Size(88, 24)
        Me.optDesc2.TabIndex = 25
        Me.optDesc2.Text = "Descending"
        '
        'optAsc2
        '
        Me.optAsc2.Checked = True
        Me.optAsc2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optAsc2.Location = New System.Drawing.Point(328, 8)
        Me.optAsc2.Name = "optAsc2"
        Me.optAsc2.Size = New System.Drawing.Size(80, 24)
        Me.optAsc2.TabIndex = 24
        Me.optAsc2.TabStop = True
        Me.optAsc2.Text = "Ascending"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.cmbType2)
        Me.GroupBox2.Controls.Add(Me.cmbThenby)
        Me.GroupBox2.Controls.Add(Me.optAsc2)
        Me.GroupBox2.Controls.Add(Me.optDesc2)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 144)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(436, 70)
        Me.GroupBox2.TabIndex = 23
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Then by"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(176, 29)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(40, 16)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Type :"
        '
        'cmbType2
        '
        Me.cmbType2.Items.AddRange(New Object() {"Text", "Number"})
        Me.cmbType2.Location = New System.Drawing.Point(216, 24)
        Me.cmbType2.Name = "cmbType2"
        Me.cmbType2.Size = New System.Drawing.Size(88, 21)
        Me.cmbType2.TabIndex = 9
        '
        'cmbThenby
        '
        Me.cmbThenby.Location = New System.Drawing.Point(16, 27)
        Me.cmbThenby.Name = "cmbThenby"
        Me.cmbThenby.Size = New System.Drawing.Size(152, 21)
        Me.cmbThenby.TabIndex = 6
        '
        'optDesc1
        '
        Me.optDesc1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optDesc1.Location = New System.Drawing.Point(328, 40)
        Me.optDesc1.Name = "optDesc1"
        Me.optDesc1.Size = New System.Drawing.Size(88, 24)
        Me.optDesc1.TabIndex = 22
        Me.optDesc1.Text = "Descending"
        '
        'optAsc1
        '
        Me.optAsc1.Checked = True
        Me.optAsc1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optAsc1.Location = New System.Drawing.Point(328, 8)
        Me.optAsc1.Name = "optAsc1"
        Me.optAsc1.Size = New System.Drawing.Size(80, 24)
        Me.optAsc1.TabIndex = 21
        Me.optAsc1.TabStop = True
        Me.optAsc1.Text = "Ascending"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.cmbType1)
        Me.GroupBox1.Controls.Add(Me.cmbSortby)
        Me.GroupBox1.Controls.Add(Me.optDesc1)
        Me.GroupBox1.Controls.Add(Me.optAsc1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 58)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(436, 70)
        Me.GroupBox1.TabIndex = 20
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Sort by"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(176, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 16)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Type :"
        '
        'cmbType1
        '
        Me.cmbType1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbType1.Items.AddRange(New Object() {"Text", "Number"})
        Me.cmbType1.Location = New System.Drawing.Point(216, 24)
        Me.cmbType1.Name = "cmbType1"
        Me.cmbType1.Size = New System.Drawing.Size(88, 21)
        Me.cmbType1.TabIndex = 9
        '
        'cmbSortby
        '
        Me.cmbSortby.Location = New System.Drawing.Point(16, 24)
        Me.cmbSortby.Name = "cmbSortby"
        Me.cmbSortby.Size = New System.Drawing.Size(152, 21)
        Me.cmbSortby.TabIndex = 6
        '
        'cmdCancel
        '
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(368, 248)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 28)
        Me.cmdCancel.TabIndex = 17
        Me.cmdCancel.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label1.Location = New System.Drawing.Point(48, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(360, 30)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Excel Khmer Unicode Sorting"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdOK
        '
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(280, 248)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(80, 28)
        Me.cmdOK.TabIndex = 15
        Me.cmdOK.Text = "OK"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 240)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 16)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = "Choose Rule :"
        '
        'cmbRule
        '
        Me.cmbRule.Items.AddRange(New Object() {"Chounnat Dictionary", "PAN Rule"})
        Me.cmbRule.Location = New System.Drawing.Point(88, 232)
        Me.cmbRule.Name = "cmbRule"
        Me.cmbRule.Size = New System.Drawing.Size(152, 21)
        Me.cmbRule.TabIndex = 26
        '
        'EXCELSORT
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(458, 296)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbRule)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "EXCELSORT"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ElreRio (PLC)"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
