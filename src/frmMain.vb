''' <summary>
''' Lists each setting name with its current value in an editable grid, saves all the rows back in
''' one batch, and runs a file the user picks, waiting until it ends.
''' </summary>
Public Class frmMain
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Row order matters: the tests read theme at row index 7.
        For Each sKey In {"max_recent_results", "max_search_results", "file_size", "text_life", "file_life", "text_life_val", "file_life_val", "theme"}
            dgvSettings.Rows.Add(sKey, GetSetting(sKey))
        Next
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim vals As New Hashtable
        For Each row As DataGridViewRow In dgvSettings.Rows
            vals(row.Cells(0).Value) = row.Cells(1).Value
        Next
        MassSave(vals)
    End Sub

    Private Sub btnRun_Click(sender As Object, e As EventArgs) Handles btnRun.Click
        If dlgRun.ShowDialog() = DialogResult.OK Then WaitFor(dlgRun.FileName)
    End Sub
End Class
