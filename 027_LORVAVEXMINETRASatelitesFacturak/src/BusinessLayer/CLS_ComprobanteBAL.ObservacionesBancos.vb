' Replaces the observations value of the first voucher row with a dash-joined list of bank names
' found by the comma-separated ids that value held. The code gets a table name from CLS_MAESTRA
' for FD_Maestra, queries it with an OR filter built from the ids, and writes back only when names
' come back; any exception returns the data set as it stands.
Imports LORVAVEX.MINETRA.CoreFoundation.BusinessEntityLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.Dian.DataLayer
Imports LORVAVEX.Dian.Entities
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.LibreriaBasicaV10Interop


Namespace BusinessLayer
    Partial Public Class CLS_ComprobanteBAL

        Private Function ReplaceObservacionesWithBankNames(ByVal dts As DataSet) As DataSet
            Try


                Dim obj_data As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim tbl As String = obj_data.GetHeaderTableName(FD_Maestra)

                If Not IsNothing(tbl) Then
                    If Not dts.Tables(NameTables.Item_Comprobante.ClaseDatos) Is Nothing AndAlso dts.Tables(NameTables.Item_Comprobante.ClaseDatos).Rows.Count > 0 Then
                        ' Only row 0 is read, and the ids are not trimmed, so "3,7" gives "3" and
                        ' "7" but "3, 7" gives " 7".
                        Dim Ids() As String = dts.Tables(NameTables.Item_Comprobante.ClaseDatos)(0)(FD_Comprobante_Observaciones).ToString.Split(","c)


                        Dim qry_inner As String = String.Empty
                        For iCount As Integer = 0 To Ids.Length - 1
                            Dim Id As String = Ids(iCount)
                            ' For ids "3" and "7" this builds "column='3' OR column='7'", with any
                            ' single quote in an id doubled for the SQL literal.
                            qry_inner = String.Format("{0} {1} " & Item_Section.Id.GetDescription & "='{2}'", qry_inner, If(qry_inner = String.Empty, String.Empty, "OR"), Id.Replace("'", "''"))
                        Next

                        Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select " & Item_Bank.NameBank & "   FROM {0} WHERE {1} ", tbl, qry_inner), ConnectionString)
                        If Not IsDBNull(dt) Then
                            Dim dato As String = String.Empty
                            For Each m As DataRow In dt.Rows
                                ' Names join in the row order the query returns, e.g. "A-B".
                                dato = String.Format("{0}{1}{2}", dato, If(dato = String.Empty, String.Empty, "-"), m(Item_Bank.NameBank))
                            Next
                            ' When no row matches, the field keeps its original ids.
                            If dato <> String.Empty Then
                                dts.Tables(NameTables.Item_Comprobante.ClaseDatos)(0).Item(FD_Comprobante_Observaciones) = dato
                            End If

                        End If

                    End If
                End If

                Return dts
            Catch ex As Exception
                ' Any failure, including a missing column, leaves the data set returned without
                ' the replacement.
                Return dts
            End Try

        End Function
    End Class
End Namespace
