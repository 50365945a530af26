''' <summary>
''' Progress window of a long task. The task reports through the first row of its progress table
''' (Message, Value, Minimum, Maximum); the window follows every change of that row.
''' </summary>
Public Class xFrmProgress
    Inherits DevExpress.XtraEditors.XtraForm

    Public WithEvents ProgressBarControl1 As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents MessageLabel As DevExpress.XtraEditors.LabelControl

    Private WithEvents m_ProgressTable As DataTable

    Public Sub New(ByVal ProgressTable As DataTable)
        MessageLabel = New DevExpress.XtraEditors.LabelControl()
        ProgressBarControl1 = New DevExpress.XtraEditors.ProgressBarControl()
        SuspendLayout()
        MessageLabel.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        MessageLabel.Location = New Point(12, 12)
        MessageLabel.Name = "MessageLabel"
        MessageLabel.Size = New Size(460, 40)
        ProgressBarControl1.Location = New Point(12, 60)
        ProgressBarControl1.Name = "ProgressBarControl1"
        ProgressBarControl1.Properties.ShowTitle = True
        ProgressBarControl1.Size = New Size(460, 22)
        ClientSize = New Size(484, 96)
        ControlBox = False
        Controls.Add(MessageLabel)
        Controls.Add(ProgressBarControl1)
        FormBorderStyle = FormBorderStyle.FixedDialog
        Name = "xFrmProgress"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Procesando"
        ResumeLayout(False)

        m_ProgressTable = ProgressTable
        ShowProgress()
    End Sub

    Private Sub m_ProgressTable_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles m_ProgressTable.ColumnChanged, m_ProgressTable.RowChanged
        ShowProgress()
    End Sub

    Private Sub ShowProgress()
        If m_ProgressTable Is Nothing OrElse m_ProgressTable.Rows.Count = 0 Then Exit Sub
        Dim row As DataRow = m_ProgressTable.Rows(0)
        With ProgressBarControl1.Properties
            If HasValue(row, "Minimum") Then .Minimum = CInt(row("Minimum"))
            If HasValue(row, "Maximum") Then .Maximum = CInt(row("Maximum"))
        End With
        If HasValue(row, "Value") Then
            ProgressBarControl1.Position = Math.Max(ProgressBarControl1.Properties.Minimum, Math.Min(ProgressBarControl1.Properties.Maximum, CInt(row("Value"))))
        End If
        If HasValue(row, "Message") Then MessageLabel.Text = CStr(row("Message"))
        Refresh()
    End Sub

    Private Shared Function HasValue(ByVal row As DataRow, ByVal column As String) As Boolean
        Return row.Table.Columns.Contains(column) AndAlso Not row.IsNull(column)
    End Function

End Class
