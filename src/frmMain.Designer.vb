<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        Me.dgvSettings = New System.Windows.Forms.DataGridView()
        Me.colSetting = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnRun = New System.Windows.Forms.Button()
        Me.dlgRun = New System.Windows.Forms.OpenFileDialog()
        '
        'dgvSettings
        '
        Me.dgvSettings.AllowUserToAddRows = False
        Me.dgvSettings.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSetting, Me.colValue})
        Me.dgvSettings.Location = New System.Drawing.Point(12, 12)
        Me.dgvSettings.Size = New System.Drawing.Size(360, 220)
        '
        'colSetting
        '
        Me.colSetting.HeaderText = "Setting"
        '
        'colValue
        '
        Me.colValue.HeaderText = "Value"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(12, 240)
        Me.btnSave.Text = "Save"
        '
        'btnRun
        '
        Me.btnRun.Location = New System.Drawing.Point(93, 240)
        Me.btnRun.Text = "Run..."
        '
        'frmMain
        '
        Me.ClientSize = New System.Drawing.Size(384, 275)
        Me.Controls.Add(Me.dgvSettings)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnRun)
    End Sub

    Friend WithEvents dgvSettings As System.Windows.Forms.DataGridView
    Friend WithEvents colSetting As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnRun As System.Windows.Forms.Button
    Friend WithEvents dlgRun As System.Windows.Forms.OpenFileDialog
End Class
