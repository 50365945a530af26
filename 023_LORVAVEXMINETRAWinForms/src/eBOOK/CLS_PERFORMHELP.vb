Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBOOK

    ''' <summary>
    ''' Help lookup of a field: shows the rows of a help definition (its table and up to six
    ''' fields), filtered by the text typed and by an extra condition, and hands back the row the
    ''' user picks. PerformHelp writes the first column of that row into the field's control.
    ''' </summary>
    Public Class CLS_PERFORMHELP

        Private ReadOnly m_Control As Control
        Private ReadOnly m_Help As CLS_TabEstInfo
        Private ReadOnly m_Multiple As Boolean
        Private ReadOnly m_AdditionalWhere As String

        Public Sub New(ByVal ControlTextBox As Object, ByVal HelpInfo As CLS_TabEstInfo, Optional ByVal Multiple As Boolean = False, Optional ByVal AdditionalWhere As String = "", Optional ByVal DetailRow As Integer = 0)
            m_Control = ControlTextBox
            m_Help = HelpInfo
            m_Multiple = Multiple
            m_AdditionalWhere = AdditionalWhere
        End Sub

        ''' <summary>
        ''' Opens the help filtered by the text of the field's control and writes the chosen value
        ''' back into it. With Multiple, every chosen value is written, separated by commas.
        ''' </summary>
        Public Sub PerformHelp()
            Dim filter As String = If(m_Control Is Nothing, String.Empty, m_Control.Text.Trim())
            Dim rows As List(Of DataRowView) = SelectRows(m_Help, filter)
            If rows.Count > 0 AndAlso m_Control IsNot Nothing Then
                m_Control.Text = String.Join(",", rows.Select(Function(r) r(0).ToString().Trim()))
            End If
        End Sub

        ''' <summary>
        ''' Opens the help and returns the row picked, or Nothing when the user cancels.
        ''' </summary>
        Public Function SelectFromHelp(ByVal HelpInfo As CLS_TabEstInfo, ByVal Filter As String) As DataRowView
            Return SelectRows(HelpInfo, Filter).FirstOrDefault()
        End Function

        Private Function SelectRows(ByVal HelpInfo As CLS_TabEstInfo, ByVal Filter As String) As List(Of DataRowView)
            Dim result As New List(Of DataRowView)
            If HelpInfo Is Nothing Then Return result
            Dim table As DataTable = New CLS_HELP().GetHelpTable(HelpInfo, Filter)
            If table Is Nothing Then Return result
            Dim view As New DataView(table)
            If Not String.IsNullOrWhiteSpace(m_AdditionalWhere) Then view.RowFilter = m_AdditionalWhere

            Using dialog As New Form()
                Dim grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = m_Multiple, .DataSource = view, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
                Dim accept As New Button With {.Text = "Aceptar", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
                AddHandler grid.CellDoubleClick, Sub(s, e) dialog.DialogResult = DialogResult.OK
                dialog.Text = If(String.IsNullOrEmpty(HelpInfo.Description), "Ayuda", HelpInfo.Description)
                dialog.StartPosition = FormStartPosition.CenterParent
                dialog.Size = New Size(600, 400)
                dialog.AcceptButton = accept
                dialog.Controls.Add(grid)
                dialog.Controls.Add(accept)
                If dialog.ShowDialog() = DialogResult.OK Then
                    For Each row As DataGridViewRow In grid.SelectedRows
                        result.Add(CType(row.DataBoundItem, DataRowView))
                    Next
                End If
            End Using
            Return result
        End Function

    End Class

End Namespace
