Imports LORVAVEX.EVRERA.Data
Imports LORVAVEX.MINETRA.WinForms

''' <summary>
''' The progress window follows the progress table a long task writes to.
''' </summary>
Public Class ProgressWindowTests

    <Fact>
    Public Sub ProgressWindowFollowsTheTasksProgressRow()
        Dim table As New GeneralTables.ProgressTableDataTable()
        Dim row = table.NewProgressTableRow()
        row.Maximum = 11
        row.Message = String.Empty
        table.Rows.Add(row)
        Using window As New xFrmProgress(table)
            window.Show()
            row.Message = "Paso 3 de 14"
            row.Value = 3
            Assert.Equal(11, window.ProgressBarControl1.Properties.Maximum)
            Assert.Equal(3, window.ProgressBarControl1.Position)
            Assert.Equal("Paso 3 de 14", window.Controls("MessageLabel").Text)
            ' A task may count past its maximum; the bar stops at the end.
            row.Value = 40
            Assert.Equal(11, window.ProgressBarControl1.Position)
            window.Close()
        End Using
    End Sub

End Class
