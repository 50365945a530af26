' Shifts the locally numbered keys of each loaded book (a DataTable held in BooksList) by a
' starting value fetched per table, then sends every book to BulkInsG and afterwards to UpdbloqG,
' reporting any failure as a message string. InsertBooksG works in three ordered stages: it
' refreshes the shared Id fields through GetFolioG, rewrites each row's own key and parent key
' with those fields, and only then makes the bulk-insert and update calls. AddGenericRowG builds a
' copy of one row with its iIR_eFacIdRef reset to a 1-based position.
Namespace Data

    Partial Public Class CLS_gMaestraDAL

        ''' <summary>
        ''' AddGenericRowG declares a parameter with the same name, which shadows this field inside
        ''' that method.
        ''' </summary>
        Private i As Integer

#Region "DML"

        ''' <summary>
        ''' Returns a row created by NewRow but not added to dt, so the caller must add it. Row i
        ''' must exist or dt.Rows(i) throws. The iIR_eFacIdRef check runs after that column has been
        ''' copied, so it overwrites the copy with i + 1; for i = 0 it becomes 1.
        ''' </summary>
        Public Function AddGenericRowG(dt As DataTable, i As Integer) As DataRow
            Dim Drt As DataRow = dt.NewRow
            For Each col As DataColumn In dt.Columns
                Drt.Item(col.ColumnName) = dt.Rows(i).Item(col.ColumnName)
                If col.ColumnName = "iIR_eFacIdRef" Then Drt.Item(col.ColumnName) = (i + 1)
            Next
            Return Drt
        End Function

        ''' <summary>
        ''' Returns String.Empty on success or the exception message on failure, so callers must
        ''' test for a non-empty result instead of catching.
        ''' </summary>
        Public Function InsertBooksG() As String
            Dim msgerror As String
            Try

                ' Each Id field is passed its current value and replaced by GetFolioG's result.
                ' All thirteen are set before any loop because the loops below read them as
                ' offsets.
                IdMaestra = GetFolioG("bpa_Maestra", IdMaestra)
                IdComprobante = GetFolioG("bpa_Comprobante", IdComprobante)
                IdImpuestoTras = GetFolioG("bpa_ImpuestoTras", IdImpuestoTras)

                IdImpuestoRet = GetFolioG("bpa_ImpuestoRet", IdImpuestoRet)
                IdPago = GetFolioG("bpa_Pago", IdPago)
                IdPagoDocto = GetFolioG("bpa_PagoDocto", IdPagoDocto)

                IdPagoImpuesto = GetFolioG("bpa_PagoImpuesto", IdPagoImpuesto)
                IdPagoTras = GetFolioG("bpa_PagoTras", IdPagoTras)
                IdPagoRet = GetFolioG("bpa_PagoRet", IdPagoRet)

                IdRecibo = GetFolioG("bpa_Recibo", IdRecibo)
                IdComercioExterior = GetFolioG("bpa_ComercioExterior", IdComercioExterior)
                IdComercioExteriorMercancia = GetFolioG("bpa_ComercioExteriorMercancia", IdComercioExteriorMercancia)
                IdMercanciaDescripcionEspecifica = GetFolioG("bpa_MercanciaDescripcionEspecifica", IdMercanciaDescripcionEspecifica)

                ' Each key is read as text and converted, then offset. With IdMaestra = 500, a row
                ' holding 3 becomes 503. A DBNull value gives an empty string, which
                ' Convert.ToInt32 rejects with a FormatException that the Catch reports.
                For Each row As DataRow In BooksList.Find(Function(d) d.Book = "bpa_Maestra").DataContent.Rows
                    row("iComprobante_eFacIdRef") = IdMaestra + System.Convert.ToInt32(row.Item("iComprobante_eFacIdRef").ToString())
                Next

                ' The row's own key and its parent key are shifted by the same fields used for
                ' their tables. With IdMaestra = 500, a parent reference of 3 becomes 503,
                ' matching the Maestra row shifted from 3 above.
                For Each row As DataRow In BooksList.Find(Function(d) d.Book = "bpa_Comprobante").DataContent.Rows
                    row("iComprobante_eFacIdRef") = IdComprobante + System.Convert.ToInt32(row.Item("iComprobante_eFacIdRef").ToString())
                    row("iMaestra_eFacIdRef") = IdMaestra + System.Convert.ToInt32(row.Item("iMaestra_eFacIdRef").ToString())
                Next

                ' bpa_Concepto has no folio of its own, so only its iIR_eFacIdRef is shifted,
                ' using IdComprobante.
                For Each row As DataRow In BooksList.Find(Function(d) d.Book = "bpa_Concepto").DataContent.Rows
                    row("iIR_eFacIdRef") = IdComprobante + System.Convert.ToInt32(row.Item("iIR_eFacIdRef").ToString())
                Next

                ' Both tax books shift their own key with their own folio and shift
                ' iImpuesto_eFacIdRef with IdMaestra.
                For Each row As DataRow In BooksList.Find(Function(d) d.Book = "bpa_ImpuestoTras").DataContent.Rows
                    row("iIR_eFacIdRef") = IdImpuestoTras + System.Convert.ToInt32(row.Item("iIR_eFacIdRef").ToString())
                    row("iImpuesto_eFacIdRef") = IdMaestra + System.Convert.ToInt32(row.Item("iImpuesto_eFacIdRef").ToString())
                Next

                For Each row As DataRow In BooksList.Find(Function(d) d.Book = "bpa_ImpuestoRet").DataContent.Rows
                    row("iIR_eFacIdRef") = IdImpuestoRet + System.Convert.ToInt32(row.Item("iIR_eFacIdRef").ToString())
                    row("iImpuesto_eFacIdRef") = IdMaestra + System.Convert.ToInt32(row.Item("iImpuesto_eFacIdRef").ToString())
                Next

                ' Payment rows form a chain: Pago refers to Maestra, PagoDocto and PagoImpuesto
                ' refer to Pago, and PagoTras and PagoRet refer to PagoImpuesto. Each parent
                ' column is shifted by the parent book's field.
                For Each row As DataRow In BooksList.Find(Function(d) d.Book = "bpa_Pago").DataContent.Rows
                    row("iIR_eFacIdRef") = IdPago + System.Convert.ToInt32(row.Item("iIR_eFacIdRef").ToString())
                    row("iPago_eFacIdRef") = IdMaestra + System.Convert.ToInt32(row.Item("iPago_eFacIdRef").ToString())
                Next

                For Each row As DataRow In BooksList.Find(Function(d) d.Book = "bpa_PagoDocto").DataContent.Rows
                    row("iIR_eFacIdRef") = IdPagoDocto + System.Convert.ToInt32(row.Item("iIR_eFacIdRef").ToString())
                    row("iPago_eFacIdRef") = IdPago + System.Convert.ToInt32(row.Item("iPago_eFacIdRef").ToString())
                Next

                For Each row As DataRow In BooksList.Find(Function(d) d.Book = "bpa_PagoImpuesto").DataContent.Rows
                    row("iIR_eFacIdRef") = IdPagoImpuesto + System.Convert.ToInt32(row.Item("iIR_eFacIdRef").ToString())
                    row("iPago_eFacIdRef") = IdPago + System.Convert.ToInt32(row.Item("iPago_eFacIdRef").ToString())
                Next

                ' The parent offset here is IdPagoImpuesto, not IdPago.
                For Each row As DataRow In BooksList.Find(Function(d) d.Book = "bpa_PagoTras").DataContent.Rows
                    row("iIR_eFacIdRef") = IdPagoTras + System.Convert.ToInt32(row.Item("iIR_eFacIdRef").ToString())
                    row("iPago_eFacIdRef") = IdPagoImpuesto + System.Convert.ToInt32(row.Item("iPago_eFacIdRef").ToString())
                Next

                For Each row As DataRow In BooksList.Find(Function(d) d.Book = "bpa_PagoRet").DataContent.Rows
                    row("iIR_eFacIdRef") = IdPagoRet + System.Convert.ToInt32(row.Item("iIR_eFacIdRef").ToString())
                    row("iPago_eFacIdRef") = IdPagoImpuesto + System.Convert.ToInt32(row.Item("iPago_eFacIdRef").ToString())
                Next

                ' iTimbrado_eFacIdRef is shifted by IdComprobante.
                For Each row As DataRow In BooksList.Find(Function(d) d.Book = "bpa_Recibo").DataContent.Rows
                    row("iIR_eFacIdRef") = IdRecibo + System.Convert.ToInt32(row.Item("iIR_eFacIdRef").ToString())
                    row("iTimbrado_eFacIdRef") = IdComprobante + System.Convert.ToInt32(row.Item("iTimbrado_eFacIdRef").ToString())
                Next

                ' The foreign-trade books chain the same way through iPago_eFacIdRef:
                ' ComercioExterior to Maestra, ComercioExteriorMercancia to ComercioExterior, and
                ' MercanciaDescripcionEspecifica to ComercioExteriorMercancia.
                For Each row As DataRow In BooksList.Find(Function(d) d.Book = "bpa_ComercioExterior").DataContent.Rows
                    row("iIR_eFacIdRef") = IdComercioExterior + System.Convert.ToInt32(row.Item("iIR_eFacIdRef").ToString())
                    row("iPago_eFacIdRef") = IdMaestra + System.Convert.ToInt32(row.Item("iPago_eFacIdRef").ToString())
                Next

                For Each row As DataRow In BooksList.Find(Function(d) d.Book = "bpa_ComercioExteriorMercancia").DataContent.Rows
                    row("iIR_eFacIdRef") = IdComercioExteriorMercancia + System.Convert.ToInt32(row.Item("iIR_eFacIdRef").ToString())
                    row("iPago_eFacIdRef") = IdComercioExterior + System.Convert.ToInt32(row.Item("iPago_eFacIdRef").ToString())
                Next

                For Each row As DataRow In BooksList.Find(Function(d) d.Book = "bpa_MercanciaDescripcionEspecifica").DataContent.Rows
                    ' Each column is shifted from its own loaded value, so the order of these
                    ' two lines does not change the value used for iIR_eFacIdRef.
                    row("iIR_eFacIdRef") = IdMercanciaDescripcionEspecifica + System.Convert.ToInt32(row.Item("iIR_eFacIdRef").ToString())
                    row("iPago_eFacIdRef") = IdComercioExteriorMercancia + System.Convert.ToInt32(row.Item("iPago_eFacIdRef").ToString())
                Next

                ' These calls run only after every book has been shifted. Each passes a book name,
                ' a target string and that book's DataContent. The bpa_Concepto table is paired
                ' with the name "bpa_Comprobante".
                BulkInsG("bpa_Maestra", "dbo.bpa_Maestra", BooksList.Find(Function(d) d.Book = "bpa_Maestra").DataContent)
                BulkInsG("bpa_Comprobante", "dbo.bpa_Maestra", BooksList.Find(Function(d) d.Book = "bpa_Comprobante").DataContent)
                BulkInsG("bpa_Comprobante", "dbo.bpa_Concepto", BooksList.Find(Function(d) d.Book = "bpa_Concepto").DataContent)
                BulkInsG("bpa_ImpuestoTras", "dbo.bpa_Maestra", BooksList.Find(Function(d) d.Book = "bpa_ImpuestoTras").DataContent)
                BulkInsG("bpa_ImpuestoRet", "dbo.bpa_Maestra", BooksList.Find(Function(d) d.Book = "bpa_ImpuestoRet").DataContent)
                BulkInsG("bpa_Pago", "dbo.bpa_Maestra", BooksList.Find(Function(d) d.Book = "bpa_Pago").DataContent)
                BulkInsG("bpa_PagoDocto", "dbo.bpa_Maestra", BooksList.Find(Function(d) d.Book = "bpa_PagoDocto").DataContent)
                BulkInsG("bpa_PagoImpuesto", "dbo.bpa_Maestra", BooksList.Find(Function(d) d.Book = "bpa_PagoImpuesto").DataContent)
                BulkInsG("bpa_PagoTras", "dbo.bpa_Maestra", BooksList.Find(Function(d) d.Book = "bpa_PagoTras").DataContent)
                BulkInsG("bpa_PagoRet", "dbo.bpa_Maestra", BooksList.Find(Function(d) d.Book = "bpa_PagoRet").DataContent)
                BulkInsG("bpa_Recibo", "dbo.bpa_Maestra", BooksList.Find(Function(d) d.Book = "bpa_Recibo").DataContent)
                BulkInsG("bpa_ComercioExterior", "dbo.bpa_Maestra", BooksList.Find(Function(d) d.Book = "bpa_ComercioExterior").DataContent)
                BulkInsG("bpa_ComercioExteriorMercancia", "dbo.bpa_Maestra", BooksList.Find(Function(d) d.Book = "bpa_ComercioExteriorMercancia").DataContent)
                BulkInsG("bpa_MercanciaDescripcionEspecifica", "dbo.bpa_Maestra", BooksList.Find(Function(d) d.Book = "bpa_MercanciaDescripcionEspecifica").DataContent)

                ' UpdbloqG takes the same name and target pairs, in the same order. It runs only
                ' after all fourteen BulkInsG calls have returned without an exception.
                UpdbloqG("bpa_Maestra", "dbo.bpa_Maestra")
                UpdbloqG("bpa_Comprobante", "dbo.bpa_Maestra")
                UpdbloqG("bpa_Comprobante", "dbo.bpa_Concepto")
                UpdbloqG("bpa_ImpuestoTras", "dbo.bpa_Maestra")
                UpdbloqG("bpa_ImpuestoRet", "dbo.bpa_Maestra")
                UpdbloqG("bpa_Pago", "dbo.bpa_Maestra")
                UpdbloqG("bpa_PagoDocto", "dbo.bpa_Maestra")
                UpdbloqG("bpa_PagoImpuesto", "dbo.bpa_Maestra")
                UpdbloqG("bpa_PagoTras", "dbo.bpa_Maestra")
                UpdbloqG("bpa_PagoRet", "dbo.bpa_Maestra")
                UpdbloqG("bpa_Recibo", "dbo.bpa_Maestra")
                UpdbloqG("bpa_ComercioExterior", "dbo.bpa_Maestra")
                UpdbloqG("bpa_ComercioExteriorMercancia", "dbo.bpa_Maestra")
                UpdbloqG("bpa_MercanciaDescripcionEspecifica", "dbo.bpa_Maestra")


                ' Set only when every step above has completed.
                msgerror = String.Empty

            Catch ex As Exception
                ' An exception from any stage stops the remaining stages, and its message is
                ' returned. Keys already rewritten stay rewritten in the DataTables, so running
                ' the method again on the same tables would add a new folio to values that were
                ' already shifted.
                msgerror = ex.Message
            End Try
            Return msgerror
        End Function

#End Region


    End Class

End Namespace
