''' <summary>
''' Shows the rows of a table in a checked-list dialog and returns a copy of that table holding only
''' the rows the user checked. Each item's label is built from the first matching catalog row and
''' from the row itself. The listedRows list is filled in the same order as the dialog items, so a
''' checked index maps back to its source row. The function returns Nothing if the input is Nothing
''' or if an error is caught, and an empty table with the same columns otherwise.
''' </summary>
Public NotInheritable Class RowSelector

    ''' <summary>
    ''' Muestra los registros en una lista de selección y regresa los marcados
    ''' </summary>
    Public Shared Function PickRows(ByVal rows As DataTable, ByVal catalog As DataTable) As DataTable
        Dim selected As DataTable = Nothing
        Dim row As DataRow
        Dim matches As DataRow()
        Dim result As DataTable = Nothing
        Dim listedRows As New List(Of DataRow)

        Try
            If rows IsNot Nothing Then
                ' Clone copies only the schema, so a cancelled dialog or an empty input still
                ' yields an empty table with matching columns.
                selected = rows.Clone()

                If rows.Rows.Count > 0 Then
                    Using dialog As New LORVAVEX.MINETRA.WinForms.SelectionDialog()
                        With dialog
                            .lblTitle.Text = StringTable.a(-371861865)

                            For Each row In rows.Rows
                                If Not IsDBNull(row(StringTable.a(-371861875))) Then
                                    ' The filter text is formatted from a catalog column name and
                                    ' this row's value, and only current catalog rows are
                                    ' searched.
                                    matches = catalog.Select(String.Format(StringTable.a(-371861855), StringTable.a(-371861801), row(StringTable.a(-371861823))), String.Empty, DataViewRowState.CurrentRows)
                                    If matches IsNot Nothing AndAlso matches.Length > 0 Then
                                        .clbOptions.Items.Add(String.Format(StringTable.a(-371861771), matches(0)(StringTable.a(-371861778)).ToString().Trim(), row(StringTable.a(-371862016)).ToString().Trim()))
                                        ' A row is added here only when it gets a dialog item,
                                        ' which keeps listedRows(i) aligned with item i.
                                        listedRows.Add(row)
                                    End If
                                End If
                            Next

                            If .ShowDialog() = DialogResult.OK Then
                                For Each index As Integer In .clbOptions.CheckedIndices
                                    selected.ImportRow(listedRows(index))
                                Next
                            End If
                        End With
                    End Using
                End If

                result = selected
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(StringTable.a(-371861965), ex.Message))
        End Try

        Return result
    End Function

End Class
