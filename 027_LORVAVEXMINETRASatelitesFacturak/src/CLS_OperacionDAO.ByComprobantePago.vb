' Fetches the single operation record that matches the DAO's current book name and a given
' document number, and maps its columns onto a CLS_OperacionInfo. Null columns are replaced with
' fixed defaults during the mapping. The detail lines are then loaded through GetDetalle, using
' the same connection choice as the header query. Nothing is returned when no row matches.
Imports LORVAVEX.EVRERA.Base
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data.OleDb

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

#Region "Funciones Publicas"

    Public Function GetOperacionByComprobantePago(ByVal Num_Doc As String, Optional ByVal ConnString As String = "") As CLS_OperacionInfo
        Dim datRow As DataRow
        Dim dt As DataTable
        Try
            Dim OperacionInfo As CLS_OperacionInfo = Nothing
            ' A Nothing document number becomes an empty string. Single quotes are doubled so the
            ' value stays inside its quoted literal, so O'Brien becomes O''Brien.
            Dim CadenaSql As String = String.Format("RELACION = '{0}' AND NUM_DOC = '{1}'", BookName, If(Num_Doc, String.Empty).Replace("'", "''"))

            dt = SqlHelper.ExecuteDataTable(CadenaSql, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, ConnectionString))

            If dt IsNot Nothing Then
                ' Only the first matching row is mapped, and any further matches are ignored.
                If dt.Rows.Count > 0 Then
                    datRow = dt.Rows(0)

                    OperacionInfo = New CLS_OperacionInfo
                    ' ID and FECHA_DOC have no DBNull guard, so these columns must hold values for
                    ' the assignment to succeed.
                    OperacionInfo.Id = datRow.Item("ID")
                    OperacionInfo.FechaFactura = datRow.Item("FECHA_DOC")
                    ' A missing payment form defaults to "01".
                    OperacionInfo.FormaPago = IIf(Not IsDBNull(datRow.Item("FORMA_PAGO")), datRow.Item("FORMA_PAGO").ToString, "01")
                    ' DBNull.ToString yields an empty string, so unguarded text columns like this
                    ' one, NUM_CTA_PAGO, N_CONTROL and OBSERVA1–10 map null to "".
                    OperacionInfo.Moneda = datRow.Item("CLAVE_MONEDA").ToString.Trim()
                    OperacionInfo.Paridad = IIf(Not IsDBNull(datRow.Item("PARIDAD")), datRow.Item("PARIDAD"), 0)
                    ' Branch, RFC and name all fall back to the string "1" when null.
                    OperacionInfo.Sucursal.Id = IIf(Not IsDBNull(datRow.Item("SUCURSAL")), datRow.Item("SUCURSAL").ToString, "1")
                    OperacionInfo.Receptor.Rfc = IIf(Not IsDBNull(datRow.Item("RFC_CLIENTE")), datRow.Item("RFC_CLIENTE").ToString, "1")
                    OperacionInfo.Receptor.RazonSocial = IIf(Not IsDBNull(datRow.Item("NOMBRE")), datRow.Item("NOMBRE").ToString, "1")
                    OperacionInfo.NumCtaPago = datRow.Item("NUM_CTA_PAGO").ToString.Trim()
                    ' BookName is taken from the DAO, not the row, so the record carries the book
                    ' it was filtered by.
                    OperacionInfo.BookName = BookName
                    OperacionInfo.NumeroControl = (datRow.Item("N_CONTROL").ToString.Trim())

                    OperacionInfo.Observaciones1 = datRow.Item("OBSERVA1").ToString.Trim()
                    OperacionInfo.Observaciones2 = datRow.Item("OBSERVA2").ToString.Trim()
                    OperacionInfo.Observaciones3 = datRow.Item("OBSERVA3").ToString.Trim()
                    OperacionInfo.Observaciones4 = datRow.Item("OBSERVA4").ToString.Trim()
                    OperacionInfo.Observaciones5 = datRow.Item("OBSERVA5").ToString.Trim()
                    OperacionInfo.Observaciones6 = datRow.Item("OBSERVA6").ToString.Trim()
                    OperacionInfo.Observaciones7 = datRow.Item("OBSERVA7").ToString.Trim()
                    OperacionInfo.Observaciones8 = datRow.Item("OBSERVA8").ToString.Trim()
                    OperacionInfo.Observaciones9 = datRow.Item("OBSERVA9").ToString.Trim()
                    OperacionInfo.Observaciones10 = datRow.Item("OBSERVA10").ToString.Trim()
                    ' IIf evaluates both branches, which is harmless here because reading a DBNull
                    ' item does not throw. Null numeric extras become 0.
                    OperacionInfo.ExtraNumerico1 = IIf(Not IsDBNull(datRow.Item("EXTRNUM1")), datRow.Item("EXTRNUM1"), 0)
                    OperacionInfo.ExtraNumerico2 = IIf(Not IsDBNull(datRow.Item("EXTRNUM2")), datRow.Item("EXTRNUM2"), 0)
                    OperacionInfo.ExtraNumerico3 = IIf(Not IsDBNull(datRow.Item("EXTRNUM3")), datRow.Item("EXTRNUM3"), 0)
                    OperacionInfo.ExtraNumerico4 = IIf(Not IsDBNull(datRow.Item("EXTRNUM4")), datRow.Item("EXTRNUM4"), 0)
                    OperacionInfo.ExtraNumerico5 = IIf(Not IsDBNull(datRow.Item("EXTRNUM5")), datRow.Item("EXTRNUM5"), 0)
                    OperacionInfo.ExtraNumerico6 = IIf(Not IsDBNull(datRow.Item("EXTRNUM6")), datRow.Item("EXTRNUM6"), 0)
                    OperacionInfo.ExtraNumerico7 = IIf(Not IsDBNull(datRow.Item("EXTRNUM7")), datRow.Item("EXTRNUM7"), 0)
                    OperacionInfo.ExtraNumerico8 = IIf(Not IsDBNull(datRow.Item("EXTRNUM8")), datRow.Item("EXTRNUM8"), 0)
                    OperacionInfo.ExtraNumerico9 = IIf(Not IsDBNull(datRow.Item("EXTRNUM9")), datRow.Item("EXTRNUM9"), 0)
                    OperacionInfo.ExtraNumerico10 = IIf(Not IsDBNull(datRow.Item("EXTRNUM10")), datRow.Item("EXTRNUM10"), 0)
                    OperacionInfo.Propina = IIf(Not IsDBNull(datRow.Item("PROPINA")), datRow.Item("PROPINA"), 0)
                    OperacionInfo.GranTotal = IIf(Not IsDBNull(datRow.Item("GLO_NETO")), datRow.Item("GLO_NETO"), 0)
                    ' The related-CFDI type and UUID default to empty strings when null.
                    OperacionInfo.TipoRelacionCFDIRelacionado = IIf(Not IsDBNull(datRow.Item("RELACION_TIPO")), datRow.Item("RELACION_TIPO"), String.Empty)
                    OperacionInfo.UUIDCFDIRelacionado = IIf(Not IsDBNull(datRow.Item("RELACION_FOLIO")), datRow.Item("RELACION_FOLIO"), String.Empty)
                    OperacionInfo.Detalle = GetDetalle(OperacionInfo.Id, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, ConnectionString))
                End If
            End If

            ' Still Nothing if the table was Nothing or had no rows.
            Return OperacionInfo

        Catch ex As Exception
            ' Any query or mapping failure reaches the caller, and no partially filled record is
            ' returned.
            Throw ex
        End Try
    End Function

#End Region

End Class
