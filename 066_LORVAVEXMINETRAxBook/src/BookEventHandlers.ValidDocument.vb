' Validates a book document on the form before it is generated, using two shared functions that
' take the form late-bound and return True to let the operation go on, or False after showing the
' user a message. The inventory check compares the form's document number with document 1 of book
' "F0". On a match it looks up the "EN" document whose header carries the same NroNaturaleza,
' recomputes that document's pending CantidadDev per product from the grid's quantities, saves it
' as Temporal or Cerrado, and drops grid rows left with no quantity. When that path does not
' return, it checks output units and that each row has a quantity. The purchase check compares the
' form's number with three header fields of document 1 of book "EN" and, depending on which ones
' match, checks quantities, discount ceilings and exchange-factor rows.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.wServices
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Linq

Partial Public Class BookEventHandlers

    ''' <summary>
    ''' eBookForm is late-bound, so GetDocumentDetail and grfDocument are resolved at run time, and
    ''' a missing member or failed conversion ends in the Catch, which yields False. True comes only
    ''' from a reconciliation branch or after every current detail row passes the unit and quantity
    ''' checks.
    ''' </summary>
    Public Shared Function InventValidDocument(ByVal eBookForm As Object) As Boolean
        Dim dgwDocumentDetail As DataGridView
        Dim domOrigin As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document

        Try
            dgwDocumentDetail = eBookForm.GetDocumentDetail

            'if no se registran datos no se efectua la salida:
            If dgwDocumentDetail.RowCount <= 1 Then
                ' Reached when the grid has zero rows or exactly one row, so a grid holding a
                ' single row is rejected whether or not that row is filled.
                MessageBox.Show("Debe registrar al menos un producto para generar la salida")
                Return False
            End If

            ' An empty NroNaturaleza skips the header lookup further down, even when the F0
            ' document matches.
            Dim lngNumNatural As String = eBookForm.grfDocument.Rows(0).Cells("NroNaturaleza").Value.ToString.Trim
            ' Book "F0" positioned on document 1 supplies the reference header that decides
            ' whether reconciliation is attempted at all.
            domOrigin = New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook("F0"))
            domOrigin.SetNumDocto(1)
            ' CInt on the trimmed NroDocto text throws on an empty or non-numeric value, so the
            ' form must carry a number to get past this point.
            Dim numDocto = CInt(eBookForm.grfDocument.Rows(0).Cells("NroDocto").Value.ToString.Trim)
            ' Reconciliation runs only when F0's first header row has NumDcto or NumDctoRef equal
            ' to the form's number; otherwise control goes straight to the row checks at the end.
            If (domOrigin.dtEnc IsNot Nothing AndAlso domOrigin.dtEnc.Rows.Count > 0 AndAlso (
                numDocto.ToString = domOrigin.dtEnc.Rows(0)(ConstantsConceptos.ConstantsEncabezado.NumDcto) OrElse numDocto.ToString = domOrigin.dtEnc.Rows(0)(ConstantsConceptos.ConstantsEncabezado.NumDctoRef))) Then
                'Busco si existe un documento con el mismo numero de naturaleza:
                Dim headerTableName As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("EN")
                If (lngNumNatural.Length > 0 AndAlso Not String.IsNullOrEmpty(headerTableName)) Then
                    ' Single quotes in the naturaleza number are doubled so the value stays inside
                    ' its SQL literal.
                    Dim domNaturaleza As New BusinessLayer.CLS_BookDataset("EN", "SELECT * FROM [" + headerTableName + "] WHERE NroNaturaleza = '" + lngNumNatural.Replace("'", "''") + "'")
                    ' domEnc is loaded from book "EN" here but positioned only after a header
                    ' match; its dtDet rows are the order lines whose CantidadDev is recalculated
                    ' and saved.
                    Dim domEnc As New BusinessLayer.CLS_Book_Document(New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook("EN"))

                    If (domNaturaleza.HeaderTable IsNot Nothing AndAlso domNaturaleza.HeaderTable.Rows.Count > 0) Then
                        ' If several headers share the NroNaturaleza, domEnc is positioned on the
                        ' NumDcto of the first one returned.
                        domEnc.SetNumDocto(CInt(domNaturaleza.HeaderTable.Rows(0)(ConstantsConceptos.ConstantsEncabezado.NumDcto)))
                        'Verifico si el documento actual existe en la naturaleza:
                        Dim numDoctoNatural As Integer
                        ' numDoctoNatural stays 0 when the NroDocto cell is empty, and 0 selects
                        ' the branches that skip the SalidasDetalle lookup.
                        If (eBookForm.grfDocument.Rows(0).Cells("NroDocto").Value <> String.Empty) Then
                            numDoctoNatural = Convert.ToInt32(eBookForm.grfDocument.Rows(0).Cells("NroDocto").Value)
                        End If

                        ' A positive count means the document is already recorded in Salidas
                        ' against this naturaleza. A zero count leads to the Else branch, which
                        ' reconciles only when numDoctoNatural is 0.
                        If (CInt(SqlHelper.ExecuteScalar(String.Format("SELECT COUNT(NumNatural) FROM Evrera.dbo.[Salidas] WHERE NumNatural = '{0}' AND NumDcto = " + numDoctoNatural.ToString(), lngNumNatural.Replace("'", "''")), CONFIG.SystemConnectionString)) > 0) Then

                            Dim strSQL As String = String.Format("SELECT * FROM Evrera.dbo.[Salidas] WHERE NumNatural = '{0}' AND NumDcto = " + numDoctoNatural.ToString(), lngNumNatural.Replace("'", "''"))
                            Dim tblDatosNaturaleza As New DataTable
                            tblDatosNaturaleza = SqlHelper.ExecuteDatatable(strSQL, CONFIG.SystemConnectionString)

                            Dim blnExiste As Boolean = False
                            For Each drNaturaleza As DataRow In tblDatosNaturaleza.Rows
                                ' Set when any loaded row carries the form's document number; its
                                ' only effect is on the Cerrado check below.
                                If (drNaturaleza(ConstantsConceptos.ConstantsEncabezado.NumDcto) = numDoctoNatural) Then
                                    blnExiste = True
                                    Dim numDctoExiste As Integer = CInt(drNaturaleza(ConstantsConceptos.ConstantsEncabezado.NumDcto))
                                End If
                            Next

                            ' A naturaleza header already Cerrado blocks the change unless the
                            ' document was found among its Salidas rows.
                            If (domNaturaleza.HeaderTable.Rows(0)(ConstantsConceptos.ConstantsEncabezado.Estado) = ConstantsConceptos.ConstantsStatusDocumento.Cerrado AndAlso Not blnExiste) Then
                                MsgBox("No se puede modificar el documento porque tiene una naturaleza pre-establecida (Documento origen Nº " + lngNumNatural + ")", , Nothing)
                                Return False
                            End If
                            ' Only Anulado or Temporal headers are reconciled. Any other status
                            ' falls through the enclosing If blocks to the unit and quantity
                            ' checks.
                            If (domNaturaleza.HeaderTable.Rows(0)(ConstantsConceptos.ConstantsEncabezado.Estado) = ConstantsConceptos.ConstantsStatusDocumento.Anulado OrElse domNaturaleza.HeaderTable.Rows(0)(ConstantsConceptos.ConstantsEncabezado.Estado) = ConstantsConceptos.ConstantsStatusDocumento.Temporal) Then
                                'Calculo la cantidad debido en el pedido en base a lo que se entrego menos lo que se ha facturado, y luego lo que entrego aqui:
                                Dim dtPlantilla As DataTable = New DataTable
                                ' Columns.Add with only a name creates String columns, so
                                ' dtPlantilla stores every value as text, and quantities are read
                                ' back with ToString and CDbl.
                                dtPlantilla.Columns.Add(ConstantsConceptos.ConstantsDetalle.CodProducto)
                                dtPlantilla.Columns.Add(ConstantsConceptos.ConstantsDetalle.Cantidad)
                                dtPlantilla.Columns.Add(ConstantsConceptos.ConstantsDetalle.CantidadSoli)
                                dtPlantilla.Columns.Add(ConstantsConceptos.ConstantsDetalleDev.Precio)
                                dtPlantilla.Columns.Add(ConstantsConceptos.ConstantsDetalle.PrdReservado)
                                dtPlantilla.Columns.Add(ConstantsConceptos.ConstantsDetalle.Disponible)
                                dtPlantilla.Columns.Add(ConstantsConceptos.ConstantsDetalleDev.AplicaIVA)
                                dtPlantilla.Columns.Add(ConstantsConceptos.ConstantsDetalle.AplicaSerial)
                                dtPlantilla.Columns.Add(ConstantsConceptos.ConstantsDetalleDev.PorcentajeIVA)
                                For i As Integer = 0 To dgwDocumentDetail.Rows.Count - 1
                                    ' Values are added by position, so the n-th argument fills the
                                    ' n-th column added above. The loop covers every grid row up
                                    ' to Rows.Count - 1.
                                    dtPlantilla.Rows.Add(dgwDocumentDetail.Rows(i).Cells(ConstantsConceptos.ConstantsDetalle.CodProducto).Value, dgwDocumentDetail.Rows(i).Cells(ConstantsConceptos.ConstantsDetalle.Cantidad).Value, 0, dgwDocumentDetail.Rows(i).Cells("Cantidad").Value, dgwDocumentDetail.Rows(i).Cells(ConstantsConceptos.ConstantsDetalle.PrdReservado).Value, dgwDocumentDetail.Rows(i).Cells(ConstantsConceptos.ConstantsDetalleDev.UdEntradaSalida).Value, dgwDocumentDetail.Rows(i).Cells(ConstantsConceptos.ConstantsDetalle.PrdDisponible).Value, dgwDocumentDetail.Rows(i).Cells(ConstantsConceptos.ConstantsDetalle.AplicaSerial).Value, dgwDocumentDetail.Rows(i).Cells("grcPorcentajeIva").Value)
                                Next

                                'Ajuste de cantidades historicas:
                                For Each drDevolucion As DataRow In dtPlantilla.Rows
                                    ' Each template line is compared with every order line. When
                                    ' several order lines share a product code, the next match
                                    ' sees the template Cantidad already reduced by the earlier
                                    ' one.
                                    For Each drPedido As DataRow In domEnc.dtDet.Rows
                                        If (drPedido(ConstantsConceptos.ConstantsDetalle.CodProducto) = drDevolucion(ConstantsConceptos.ConstantsDetalle.CodProducto).ToString()) Then
                                            ' An order line with pending CantidadDev is reduced by
                                            ' the grid quantity. A line with none has its pending
                                            ' quantity rebuilt from its ordered Cantidad in the
                                            ' Else branch.
                                            If (drPedido(ConstantsConceptos.ConstantsDetalleDev.CantidadDev) > 0) Then
                                                Dim sql As String

                                                'Obtengo las cantidades facturadas:
                                                If (numDoctoNatural <> 0) Then
                                                    ' Sums the CantidadDev that other documents (NumDcto
                                                    ' different from this one) have recorded for this
                                                    ' naturaleza and product, so this document's own
                                                    ' earlier lines are left out.
                                                    sql = String.Format("SELECT SUM(CantidadDev) FROM Evrera.dbo.[SalidasDetalle] WHERE NumDcto <> {0} AND NumNatural = '{1}' AND [{2}] = '{3}'", numDoctoNatural, lngNumNatural.Replace("'", "''"), ConstantsConceptos.ConstantsDetalle.CodProducto, drPedido(ConstantsConceptos.ConstantsDetalle.CodProducto).ToString().Replace("'", "''"))
                                                    Dim numCantFacturada As Double = 0
                                                    Dim objCantFacturada As Object = SqlHelper.ExecuteScalar(sql, CONFIG.SystemConnectionString)
                                                    ' A missing or NULL sum counts as 0.
                                                    If objCantFacturada IsNot Nothing AndAlso Not IsDBNull(objCantFacturada) Then
                                                        numCantFacturada = CDbl(objCantFacturada)
                                                    End If
                                                    ' Example: CantidadDev 10, facturada 3 and grid
                                                    ' Cantidad 5 give 10 + 3 - 5 = 8.
                                                    drPedido(ConstantsConceptos.ConstantsDetalleDev.CantidadDev) = drPedido(ConstantsConceptos.ConstantsDetalleDev.CantidadDev) + numCantFacturada - CDbl(drDevolucion(ConstantsConceptos.ConstantsDetalle.Cantidad).ToString())
                                                Else
                                                    drPedido(ConstantsConceptos.ConstantsDetalleDev.CantidadDev) = drPedido(ConstantsConceptos.ConstantsDetalleDev.CantidadDev) - CDbl(drDevolucion(ConstantsConceptos.ConstantsDetalle.Cantidad).ToString())
                                                End If

                                                'Actualizo las cantidades:
                                                If (drPedido(ConstantsConceptos.ConstantsDetalleDev.CantidadDev) < 0) Then
                                                    ' Pending quantity never goes below zero:
                                                    ' CantidadDev 3 with grid Cantidad 5 gives -2, which
                                                    ' is stored as 0.
                                                    drPedido(ConstantsConceptos.ConstantsDetalleDev.CantidadDev) = 0
                                                End If
                                                ' The template line keeps the grid quantity minus
                                                ' the new pending quantity: Cantidad 5 with
                                                ' CantidadDev clamped to 0 gives 5, and with
                                                ' CantidadDev 8 gives 5 - 8 = -3.
                                                drDevolucion(ConstantsConceptos.ConstantsDetalle.Cantidad) = CDbl(drDevolucion(ConstantsConceptos.ConstantsDetalle.Cantidad).ToString()) - drPedido(ConstantsConceptos.ConstantsDetalleDev.CantidadDev)
                                            Else
                                                ' Example: ordered Cantidad 10 and grid Cantidad 4
                                                ' give CantidadDev 6. The template line below then
                                                ' becomes 4 - 10 = -6.
                                                drPedido(ConstantsConceptos.ConstantsDetalleDev.CantidadDev) = drPedido(ConstantsConceptos.ConstantsDetalle.Cantidad) - CDbl(drDevolucion(ConstantsConceptos.ConstantsDetalle.Cantidad).ToString())


                                                If (drPedido(ConstantsConceptos.ConstantsDetalleDev.CantidadDev) < 0) Then
                                                    drPedido(ConstantsConceptos.ConstantsDetalleDev.CantidadDev) = 0
                                                End If
                                                drDevolucion(ConstantsConceptos.ConstantsDetalle.Cantidad) = CDbl(drDevolucion(ConstantsConceptos.ConstantsDetalle.Cantidad).ToString()) - drPedido(ConstantsConceptos.ConstantsDetalle.Cantidad)
                                            End If
                                        End If
                                    Next
                                Next

                                'Si no se pudo ajustar el pedido, entonces cerramos el documento:
                                Dim blnProductoEnPedido As Boolean = False
                                ' The order stays open while any line still has CantidadDev above
                                ' 0.
                                For Each drPedido As DataRow In domEnc.dtDet.Rows
                                    If (drPedido(ConstantsConceptos.ConstantsDetalleDev.CantidadDev) > 0) Then
                                        blnProductoEnPedido = True
                                    End If
                                Next
                                If (blnProductoEnPedido) Then
                                    ' Stays Temporal and is stamped with the current user. The
                                    ' Cerrado branch saves without touching CodigoUsuario.
                                    domEnc.dtEnc.Rows(0)(ConstantsConceptos.ConstantsEncabezado.Estado) = ConstantsConceptos.ConstantsStatusDocumento.Temporal
                                    domEnc.dtEnc.Rows(0)(ConstantsConceptos.ConstantsEncabezado.CodigoUsuario) = CONFIG.Username
                                    domEnc.Save()
                                Else
                                    domEnc.dtEnc.Rows(0)(ConstantsConceptos.ConstantsEncabezado.Estado) = ConstantsConceptos.ConstantsStatusDocumento.Cerrado
                                    domEnc.Save()
                                End If

                                ' Select with an empty filter and sort and CurrentRows returns a
                                ' snapshot array of the non-deleted rows, so calling Delete inside
                                ' the loop does not disturb the enumeration. The grid's DataSource
                                ' must be a DataTable or CType throws into the Catch.
                                Dim SelectedRows As DataRow() = CType(dgwDocumentDetail.DataSource, DataTable).Select(String.Empty, String.Empty, DataViewRowState.CurrentRows)

                                If SelectedRows IsNot Nothing AndAlso SelectedRows.Length > 0 Then
                                    For Each RowDetToDelete As DataRow In SelectedRows
                                        ' The test reads Cantidad from the grid's own DataTable,
                                        ' not from dtPlantilla. Rows at 0 or below are marked
                                        ' deleted there.
                                        If RowDetToDelete(ConstantsConceptos.ConstantsDetalle.Cantidad) <= 0 Then
                                            RowDetToDelete.Delete()
                                        End If
                                    Next
                                End If

                                'Si todo se efectuo entonces retorno verdadero:
                                Return True
                            End If
                        Else
                            'Si el numDcto es igual a 0:
                            If (numDoctoNatural = 0) Then
                                ' Reached when the document has no Salidas record and no number.
                                ' Pending quantities are then reduced only by the grid quantities,
                                ' with no SalidasDetalle sum added back.
                                Dim dtPlantilla As DataTable = New DataTable

                                dtPlantilla.Columns.Add(ConstantsConceptos.ConstantsDetalle.CodProducto)
                                dtPlantilla.Columns.Add(ConstantsConceptos.ConstantsDetalle.Cantidad)
                                dtPlantilla.Columns.Add(ConstantsConceptos.ConstantsDetalle.CantidadSoli)
                                dtPlantilla.Columns.Add(ConstantsConceptos.ConstantsDetalleDev.Precio)
                                dtPlantilla.Columns.Add(ConstantsConceptos.ConstantsDetalle.PrdReservado)
                                dtPlantilla.Columns.Add(ConstantsConceptos.ConstantsDetalle.Disponible)
                                dtPlantilla.Columns.Add(ConstantsConceptos.ConstantsDetalleDev.AplicaIVA)
                                dtPlantilla.Columns.Add(ConstantsConceptos.ConstantsDetalle.AplicaSerial)
                                dtPlantilla.Columns.Add(ConstantsConceptos.ConstantsDetalleDev.PorcentajeIVA)
                                For i As Integer = 0 To dgwDocumentDetail.Rows.Count - 1
                                    dtPlantilla.Rows.Add(dgwDocumentDetail.Rows(i).Cells(ConstantsConceptos.ConstantsDetalle.CodProducto).Value, dgwDocumentDetail.Rows(i).Cells(ConstantsConceptos.ConstantsDetalle.Cantidad).Value, 0, dgwDocumentDetail.Rows(i).Cells("Cantidad").Value, dgwDocumentDetail.Rows(i).Cells(ConstantsConceptos.ConstantsDetalle.PrdReservado).Value, dgwDocumentDetail.Rows(i).Cells(ConstantsConceptos.ConstantsDetalleDev.UdEntradaSalida).Value, dgwDocumentDetail.Rows(i).Cells(ConstantsConceptos.ConstantsDetalle.PrdDisponible).Value, dgwDocumentDetail.Rows(i).Cells(ConstantsConceptos.ConstantsDetalle.AplicaSerial).Value, dgwDocumentDetail.Rows(i).Cells("grcPorcentajeIva").Value)
                                Next

                                'Ajuste de cantidades historicas:
                                For Each drDevolucion As DataRow In dtPlantilla.Rows
                                    For Each drPedido As DataRow In domEnc.dtDet.Rows
                                        If (drPedido(ConstantsConceptos.ConstantsDetalle.CodProducto) = drDevolucion(ConstantsConceptos.ConstantsDetalle.CodProducto).ToString()) Then
                                            If (drPedido(ConstantsConceptos.ConstantsDetalleDev.CantidadDev) > 0) Then
                                                ' Example: CantidadDev 10 and grid Cantidad 4 give
                                                ' 6, and the template line becomes 4 - 6 = -2.
                                                drPedido(ConstantsConceptos.ConstantsDetalleDev.CantidadDev) = drPedido(ConstantsConceptos.ConstantsDetalleDev.CantidadDev) - CDbl(drDevolucion(ConstantsConceptos.ConstantsDetalle.Cantidad).ToString())
                                                If (drPedido(ConstantsConceptos.ConstantsDetalleDev.CantidadDev) < 0) Then
                                                    drPedido(ConstantsConceptos.ConstantsDetalleDev.CantidadDev) = 0
                                                End If
                                                drDevolucion(ConstantsConceptos.ConstantsDetalle.Cantidad) = CDbl(drDevolucion(ConstantsConceptos.ConstantsDetalle.Cantidad).ToString()) - drPedido(ConstantsConceptos.ConstantsDetalleDev.CantidadDev)
                                            Else
                                                ' Rebuilt from the ordered Cantidad and clamped at
                                                ' zero, the same way as in the Anulado/Temporal
                                                ' branch.
                                                drPedido(ConstantsConceptos.ConstantsDetalleDev.CantidadDev) = drPedido(ConstantsConceptos.ConstantsDetalle.Cantidad) - CDbl(drDevolucion(ConstantsConceptos.ConstantsDetalle.Cantidad).ToString())
                                                If (drPedido(ConstantsConceptos.ConstantsDetalleDev.CantidadDev) < 0) Then
                                                    drPedido(ConstantsConceptos.ConstantsDetalleDev.CantidadDev) = 0
                                                End If
                                                drDevolucion(ConstantsConceptos.ConstantsDetalle.Cantidad) = CDbl(drDevolucion(ConstantsConceptos.ConstantsDetalle.Cantidad).ToString()) - drPedido(ConstantsConceptos.ConstantsDetalle.Cantidad)
                                            End If
                                        End If
                                    Next
                                Next

                                'Si no se pudo ajustar el pedido, entonces cerramos el documento:
                                Dim blnProductoEnPedido As Boolean = False
                                For Each drPedido As DataRow In domEnc.dtDet.Rows
                                    If (drPedido(ConstantsConceptos.ConstantsDetalleDev.CantidadDev) > 0) Then
                                        blnProductoEnPedido = True
                                    End If
                                Next
                                ' Same outcome rule as before: Temporal with the current user
                                ' while anything remains pending, Cerrado otherwise.
                                If (blnProductoEnPedido) Then
                                    domEnc.dtEnc.Rows(0)(ConstantsConceptos.ConstantsEncabezado.Estado) = ConstantsConceptos.ConstantsStatusDocumento.Temporal
                                    domEnc.dtEnc.Rows(0)(ConstantsConceptos.ConstantsEncabezado.CodigoUsuario) = CONFIG.Username
                                    domEnc.Save()
                                Else
                                    domEnc.dtEnc.Rows(0)(ConstantsConceptos.ConstantsEncabezado.Estado) = ConstantsConceptos.ConstantsStatusDocumento.Cerrado
                                    domEnc.Save()
                                End If

                                ' Rows left at Cantidad 0 or below in the grid's DataTable are
                                ' marked deleted before returning True.
                                Dim SelectedRows As DataRow() = CType(dgwDocumentDetail.DataSource, DataTable).Select(String.Empty, String.Empty, DataViewRowState.CurrentRows)

                                If SelectedRows IsNot Nothing AndAlso SelectedRows.Length > 0 Then
                                    For Each RowDetToDelete As DataRow In SelectedRows
                                        If RowDetToDelete(ConstantsConceptos.ConstantsDetalle.Cantidad) <= 0 Then
                                            RowDetToDelete.Delete()
                                        End If
                                    Next
                                End If

                                'Si todo se efectuo entonces retorno verdadero:
                                Return True
                            End If
                        End If
                    End If
                End If
            End If

            ' Reached whenever no reconciliation branch returned, whether the F0 document failed
            ' to match, the header lookup found nothing, or the header status was neither Anulado
            ' nor Temporal.
            Dim SelectedRowsBase As DataRow() = CType(dgwDocumentDetail.DataSource, DataTable).Select(String.Empty, String.Empty, DataViewRowState.CurrentRows)
            If SelectedRowsBase IsNot Nothing AndAlso SelectedRowsBase.Length > 0 Then
                For Each RowDet As DataRow In SelectedRowsBase
                    ' The unit check receives the whole grid and runs once per current row. The
                    ' first False aborts validation.
                    If Not xBook.Inventarios_ValidaUnidadSalida(eBookForm, dgwDocumentDetail) Then
                        Return False
                    End If

                    Dim strKardex As String = RowDet(ConstantsConceptos.ConstantsDetalle.CodProducto).ToString
                    Dim dblCantNeed As Double
                    ' A DBNull or non-numeric Cantidad throws on conversion and is treated as 0,
                    ' which is rejected below.
                    Try
                        dblCantNeed = RowDet("Cantidad")
                    Catch
                        dblCantNeed = 0
                    End Try

                    If dblCantNeed = 0 Then
                        MessageBox.Show(String.Format("Debe indicar la cantidad solicitada para el producto: {0}", strKardex))
                        Return False
                    End If
                Next
            End If
            ' Also reached when the DataTable has no current rows, so an all-deleted detail passes
            ' this stage.
            Return True
        Catch ex As Exception
            ' No Return follows the message, so the function yields False, the Boolean default.
            MessageBox.Show(String.Format("Ocurrio un error al validar informacion. {0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Returns True unless one of three checks rejects a row. Each check is tied to one header
    ''' field of document 1 of book "EN" and is skipped entirely when that field does not equal the
    ''' form's document number.
    ''' </summary>
    Public Shared Function ComprasValidDocument(ByVal eBookForm As Object) As Boolean
        Dim dgwDocumentDetail As DataGridView
        Dim domOrigin As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document

        Try

            dgwDocumentDetail = eBookForm.GetDocumentDetail

            'if no se registran datos no se efectua la salida:
            If dgwDocumentDetail.RowCount <= 1 Then
                ' A single row passes only when its product code differs from the empty string.
                ' The nested Trim test takes no action, so a code made of spaces also passes. Zero
                ' rows are rejected.
                If dgwDocumentDetail.RowCount = 1 Then
                    If dgwDocumentDetail.Rows(0).Cells(ConstantsConceptos.ConstantsDetalle.CodProducto).Value <> String.Empty Then
                        If dgwDocumentDetail.Rows(0).Cells(ConstantsConceptos.ConstantsDetalle.CodProducto).Value.ToString.Trim = String.Empty Then
                            'ok, puede continuar...
                        End If
                    Else
                        MessageBox.Show("Debe registrar al menos un producto para generar la salida")
                        Return False
                    End If
                Else
                    MessageBox.Show("Debe registrar al menos un producto para generar la salida")
                    Return False
                End If
            End If

            ' The same form number can equal more than one of NumDctoRef, NumDcto and
            ' TipoDocumento, in which case several of the checks below run in turn.
            domOrigin = New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook("EN"))
            domOrigin.SetNumDocto(1)
            ' CInt throws on an empty NroDocto and ends in the Catch. estadoDoc is used only by
            ' the exchange-factor check.
            Dim numDocto = CInt(eBookForm.grfDocument.Rows(0).Cells("NroDocto").Value.ToString.Trim)
            Dim estadoDoc As String = eBookForm.grfDocument.Rows(0).Cells("Estado").Value.ToString.Trim

            ' When NumDctoRef matches, every current row needs a non-zero Cantidad. A DBNull or
            ' unparsable value counts as 0 and is rejected.
            If domOrigin.dtEnc IsNot Nothing AndAlso domOrigin.dtEnc.Rows.Count > 0 AndAlso numDocto.ToString = domOrigin.dtEnc.Rows(0)(ConstantsConceptos.ConstantsEncabezado.NumDctoRef) Then

                Dim rowsBase() As DataRow
                rowsBase = CType(dgwDocumentDetail.DataSource, DataTable).Select(String.Empty, String.Empty, DataViewRowState.CurrentRows)

                If rowsBase IsNot Nothing AndAlso rowsBase.Length > 0 Then
                    For Each rowDet As DataRow In rowsBase
                        Dim intCodProducto As String = rowDet(ConstantsConceptos.ConstantsDetalle.CodProducto).ToString()
                        Dim intCantidad As Double
                        Try
                            intCantidad = CType(rowDet("Cantidad"), Double)
                        Catch
                            intCantidad = 0
                        End Try

                        If intCantidad = 0 Then
                            MessageBox.Show(String.Format("Debe indicar la cantidad solicitada para el producto: {0}", intCodProducto))
                            Return False
                        End If
                    Next
                End If
            End If

            If domOrigin.dtEnc IsNot Nothing AndAlso domOrigin.dtEnc.Rows.Count > 0 AndAlso numDocto.ToString = domOrigin.dtEnc.Rows(0)(ConstantsConceptos.ConstantsEncabezado.NumDcto) Then

                ' Discounts are checked only while the ValorDescuento column is visible in the
                ' grid.
                If dgwDocumentDetail.Columns("ValorDescuento").Visible Then

                    Dim RowsDescuento() As DataRow
                    RowsDescuento = CType(dgwDocumentDetail.DataSource, DataTable).Select(String.Empty, String.Empty, DataViewRowState.CurrentRows)
                    If RowsDescuento IsNot Nothing AndAlso RowsDescuento.Length > 0 Then
                        For Each rowDet As DataRow In RowsDescuento
                            Dim intPrecio As String = rowDet(ConstantsConceptos.ConstantsDetalle.CodProducto).ToString()
                            Dim ValorDesc As Double
                            ' CostoUnidad, ValorDescuento and DescuentoMax are converted
                            ' implicitly, so a DBNull in any of them throws and is reported by the
                            ' Catch.
                            Dim Total As Double = rowDet("CostoUnidad")
                            ValorDesc = rowDet("ValorDescuento")
                            Dim PorcMaximoDesc As Double = rowDet("DescuentoMax")
                            ' Rows are written before the ceiling test, so rows handled before a
                            ' rejected one keep their new values. Example: CostoUnidad 100 and
                            ' ValorDescuento 15 store 85; with DescuentoMax 10 the row is then
                            ' rejected.
                            rowDet("PrecioSinDecuento") = Total - ValorDesc
                            ' TotalU receives a copy of the line total, and Total keeps its value,
                            ' so running this check again gives the same result.
                            rowDet("TotalU") = rowDet("Total")


                            ' The test is strict: a ValorDescuento equal to DescuentoMax passes.
                            If ValorDesc > PorcMaximoDesc Then
                                MsgBox("El producto con codigo: " + intPrecio + ", supera el porcentaje de desceunto permitido.", Nothing, Nothing)
                                Return False
                            End If

                        Next
                    End If
                End If
            End If

            ' Exchange-factor rows are checked only when TipoDocumento equals the form's number
            ' and the FactorCambio column is visible.
            If domOrigin.dtEnc IsNot Nothing AndAlso domOrigin.dtEnc.Rows.Count > 0 AndAlso numDocto.ToString = domOrigin.dtEnc.Rows(0)(ConstantsConceptos.ConstantsEncabezado.TipoDocumento) Then

                If dgwDocumentDetail.Columns("FactorCambio").Visible Then
                    Dim RowsFactorCambio() As DataRow
                    RowsFactorCambio = CType(dgwDocumentDetail.DataSource, DataTable).Select(String.Empty, String.Empty, DataViewRowState.CurrentRows)
                    ' These values are declared outside the loop, so a row with DBNull in one of
                    ' the fields keeps the previous row's value for that field.
                    Dim intCantSolicitada As Integer = 0
                    Dim dblValorTotal As Double = 0
                    Dim dblValorCantSol As Double = 0
                    If RowsFactorCambio IsNot Nothing AndAlso RowsFactorCambio.Length > 0 Then
                        For Each rowDetfac As DataRow In RowsFactorCambio
                            ' In the Edicion state each row's CostoUnidad is overwritten with its
                            ' FactorCambio before the quantity test, including rows that pass it.
                            If estadoDoc = "Edicion" Then
                                rowDetfac.Item("CostoUnidad") = rowDetfac.Item("FactorCambio")
                            End If
                            Dim itemFac As String = rowDetfac(ConstantsConceptos.ConstantsDetalle.CodProducto).ToString()
                            If Not IsDBNull(rowDetfac(ConstantsConceptos.ConstantsDetalle.CantidadSoli)) Then
                                ' The CantidadSoli text is converted to Integer implicitly, so a
                                ' fractional text is rounded and a non-numeric one throws into the
                                ' Catch.
                                intCantSolicitada = rowDetfac(ConstantsConceptos.ConstantsDetalle.CantidadSoli).ToString()
                            End If
                            If Not IsDBNull(rowDetfac.Item("FactorCambio")) Then
                                dblValorTotal = CType(rowDetfac.Item("FactorCambio"), Double)
                            End If
                            If Not IsDBNull(rowDetfac.Item("Cantidad")) Then
                                dblValorCantSol = CType(rowDetfac.Item("Cantidad").ToString(), Double)
                            End If
                            ' A row is rejected when it has a requested quantity but no Cantidad.
                            ' CantidadSoli 5 with Cantidad 0 fails; CantidadSoli 0 with Cantidad 0
                            ' passes.
                            If dblValorCantSol = 0 AndAlso intCantSolicitada > 0 Then
                                MsgBox(String.Format("Es Requerido que indique la cantidad para el producto: {0}, esto evitara errores en el calculo de los costos.", itemFac), Nothing, Nothing)
                                Return False
                            End If
                        Next
                    End If
                End If
            End If

            'end of valid
            Return True
        Catch ex As Exception
            ' No Return follows, so after the message the function yields False.
            MessageBox.Show(String.Format("Ocurrio un error al validar informacion. {0}", ex.Message))
        End Try

    End Function
End Class
