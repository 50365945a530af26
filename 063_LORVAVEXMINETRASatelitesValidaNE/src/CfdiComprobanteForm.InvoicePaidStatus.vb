' Changes the paid status of the invoices selected in the Facturas grid and sets up the columns of
' both grids. SetInvoicePaidStatus walks the rows in _gridSelection and reloads each voucher. It
' skips any that is cancelled, paid or scheduled; for the rest it writes the new status to the
' voucher, to its operation record and to a history table, then refreshes the row's Status cell.
' bEnableEvents is shared with the rest of the form as a guard: it is cleared while the update
' runs and restored in Finally, together with the cursor, the wait form and the selection. The
' column helpers add image check editors, hide columns on Gv_FacturasView, build Gv_NCtasView's
' columns from a DataTable and turn off editing on both grids.
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common

Partial Public NotInheritable Class CfdiComprobanteForm
    Inherits eBookGeneralRibbonForm

#Region " VariablesLocales "

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Returns True only when at least one voucher update reports affected rows (result &gt; 0). If
    ''' bEnableEvents is already False, nothing runs and the result is False.
    ''' </summary>
    Private Function SetInvoicePaidStatus(ByVal nombre_estado As String, ByVal estado_pagado As Integer) As Boolean
        Dim bActualizado As Boolean = False

        ' Clearing the flag here keeps event handlers elsewhere in the form that check
        ' bEnableEvents from reacting while the grid rows are being changed.
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim ComprobanteBAL As New Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL

                ' Exit Try still runs the Finally block, so the cursor, the flag and the selection
                ' are reset on this path too.
                If _gridSelection.SelectedCount = 0 Then
                    MessageBox.Show("No hay Comprobantes " & nombre_estado)
                    Exit Try
                End If

                ' Any answer other than Yes leaves before the first write, and the selection is
                ' still cleared in Finally.
                If MessageBox.Show("Establecer Status '" & nombre_estado & "' a los " & _gridSelection.SelectedCount.ToString() & " comprobantes seleccionados?", "ValidaNET", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then Exit Try

                ' The wait form is shown only if it isn't already up, and it is closed in Finally
                ' only if it is visible.
                If Not WaitForm.IsSplashFormVisible Then Me.WaitForm.ShowWaitForm()
                WaitForm.SetWaitFormCaption("Actualizando Comprobantes...")

                For i = 0 To _gridSelection.SelectedCount - 1
                    Dim ComprobanteFiscalBookId As Integer = CInt(CType(_gridSelection.GetSelectedRow(i), System.Data.DataRowView)("ComprobanteFiscalBookId"))
                    Dim ComprobanteFiscalId As Integer = CInt(CType(_gridSelection.GetSelectedRow(i), System.Data.DataRowView)("ComprobanteFiscalId"))

                    Dim serie As String = CType(_gridSelection.GetSelectedRow(i), System.Data.DataRowView)("Serie").ToString()
                    ' A DBNull Folio becomes an empty string. IIf evaluates both branches, which
                    ' is harmless here because neither one throws.
                    Dim folio As String = CStr(IIf(IsDBNull(CType(_gridSelection.GetSelectedRow(i), System.Data.DataRowView)("Folio")), String.Empty, CType(_gridSelection.GetSelectedRow(i), System.Data.DataRowView)("Folio")))

                    Dim Comprobante_New As New Satelites.Facturak.CLS_ComprobanteInfo

                    Dim Comprobante As Satelites.Facturak.CLS_ComprobanteInfo
                    Comprobante_New.Id = ComprobanteFiscalBookId
                    Comprobante_New.ComprobanteBookId = ComprobanteFiscalId

                    ' The voucher is reloaded from storage, so the cancelled, paid and scheduled
                    ' checks use current values rather than what the grid shows.
                    Comprobante = ComprobanteBAL.GetComprobante(Comprobante_New)
                    ' A cancelled voucher only produces a message, and the loop moves on to the
                    ' next selected row.
                    If Comprobante.IsCancelled Then
                        MessageBox.Show("El Comprobante " & Comprobante.FolioSeries & "-" & Comprobante.FolioNumber & " esta Cancelado." & vbNewLine _
                       & "No se puede cambiar a Status 'Pagado'" _
                       , "Validanet", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else


                        ' Paid is tested before scheduled, so a voucher flagged both ways gets the
                        ' paid message. Either way it is skipped.
                        If Comprobante.IsPaid Then
                            MessageBox.Show("El Comprobante " & Comprobante.FolioSeries & "-" & Comprobante.FolioNumber & " esta Pagado." & vbNewLine _
                           & "No se puede cambiar el Status" _
                           , "Validanet", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ElseIf Comprobante.IsProgramado Then
                            MessageBox.Show("El Comprobante " & Comprobante.FolioSeries & "-" & Comprobante.FolioNumber & " esta Programado." & vbNewLine _
                          & "No se puede cambiar el Status" _
                          , "Validanet", MessageBoxButtons.OK, MessageBoxIcon.Information)


                        Else

                            Dim ComprobanteDao As New Satelites.Facturak.CLS_ComprobanteDAO

                            Dim Operacion As New Satelites.Facturak.CLS_OperacionInfo
                            Dim OperacionDao As New Satelites.Facturak.CLS_OperacionDAO

                            Dim SerieInfo As New Satelites.Facturak.CLS_SerieInfo()
                            Dim SerieDao As New Satelites.Facturak.BusinessLayer.CLS_SerieBAL


                            Dim result As Integer

                            'Actualizamos Status
                            Comprobante.EstadoPagado = estado_pagado
                            ' Only this result decides whether the grid cell is refreshed. The
                            ' operation update and the history insert below run whatever the
                            ' result is.
                            result = ComprobanteDao.UpdateStatusPagado2(Comprobante)

                            '----Validanet 1.3.0.11 Actualizar estatus en tabla de operaciones

                            SerieInfo = SerieDao.GetSeriesBySerie(Comprobante.FolioSeries)

                            ' The operation is found through the series record looked up by the
                            ' voucher's FolioSeries, plus the voucher's operation book id and
                            ' operation id.
                            Operacion = OperacionDao.GetOperacionByComprobante(SerieInfo, Comprobante.OperationBookId, Comprobante.OperationId)
                            Operacion.EstadoPagado = estado_pagado

                            OperacionDao.UpdateStatusPagado2(Operacion)


                            '---Historial de Estado pagado
                            Dim BAL As New Satelites.ValidaNET.CLS_HistorialEstatusPagadoBAL
                            Dim Info As New Satelites.ValidaNET.CLS_HistorialEstatusPagadoInfo
                            Dim bal_estatus As New Satelites.Facturak.ClS_EstatusPagadoBAL

                            ' The text returned by GetEstado is stored in the history and also
                            ' becomes the value written to the grid's Status cell.
                            Info.Estatus = bal_estatus.GetEstado(estado_pagado)
                            Info.ComprobanteBookId = ComprobanteFiscalId
                            Info.ComprobanteId = ComprobanteFiscalBookId
                            Info.UUID = Comprobante.UUID

                            BAL.Insert(Info)

                            ' When no row was affected, the grid keeps its old Status and
                            ' bActualizado is left as it was.
                            If result > 0 Then
                                CType(_gridSelection.GetSelectedRow(i), System.Data.DataRowView)("Status") = Info.Estatus
                                bActualizado = True
                            End If
                        End If
                    End If
                    ' Progress is reported for every row, including skipped ones. For example, the
                    ' third of five selected rows shows "3 de 5".
                    WaitForm.SetWaitFormCaption(String.Format("Estableciendo Status '{0}'", nombre_estado))
                    WaitForm.SetWaitFormDescription(String.Format("{0} de {1}", (i + 1), _gridSelection.SelectedCount))
                Next

                If bActualizado Then
                    MessageBox.Show("El Status cambio a " & nombre_estado & "'!", "ValidaNET", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception
                ' An exception stops the remaining rows. Writes already made for earlier rows stay
                ' in place, and the summary message is not shown.
                MessageBox.Show("Error al actualizar el estado de pago" & ex.Message)
            Finally
                If WaitForm.IsSplashFormVisible Then Me.WaitForm.CloseWaitForm()
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
                ' The selection is always cleared at the end, so running the method again needs a
                ' new selection.
                _gridSelection.ClearSelection()
            End Try
        End If

        Return bActualizado
    End Function


    ''' <summary>
    ''' Collects up to six digits while scanning from the end of the string, skipping non-digits
    ''' instead of stopping at them. For "AB12-345C" the scan meets C, 5, 4, 3, -, 2, 1, and the
    ''' result is "12345". For "A1234567" it keeps the last six digits, "234567". Nothing, empty or
    ''' whitespace input gives an empty string.
    ''' </summary>
    Private Function ExtractTrailingDigits(ByVal fi As String) As String
        Dim serie As String = String.Empty
        If Not fi Is Nothing Then
            If Not fi.Trim() = String.Empty Then
                Dim reversed As Char() = fi.ToCharArray()
                ' Reverse the array.
                Array.Reverse(reversed)
                For Each c As Char In reversed
                    ' Once six digits are collected the string stops growing, but the loop still
                    ' visits every remaining character.
                    If serie.Length < 6 Then
                        If Char.IsDigit(c) Then
                            serie = c & serie
                        End If
                    End If
                Next
            End If
        End If

        Return serie
    End Function

    Private Sub ConfigureCheckColumn()
        ' Each call adds another CheckEdit repository item to the grid control.
        Dim itemDosis As RepositoryItemCheckEdit = CType(Gv_FacturasView.GridControl.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)
        With itemDosis
            .ImageOptions.ImageChecked = ImageResources.baseline_done_black_36dp
            .ImageOptions.ImageUnchecked = ImageResources.baseline_uncheck_black_36dp

            ' UserDefined style makes the check editor draw the two images set above instead of a
            ' standard check box.
            .CheckStyle = CheckStyles.UserDefined
        End With

        Dim colCheck As GridColumn

        colCheck = Gv_FacturasView.Columns("_Pagado")
        With colCheck
            .ColumnEdit = itemDosis

            ' Keeps the existing caption and only replaces Nothing with an empty string.
            .Caption = If(colCheck.Caption Is Nothing, String.Empty, colCheck.Caption)
        End With
    End Sub

    ''' <summary>
    ''' Same setup for the Programado column: the checked state shows the unchecked image and the
    ''' unchecked state shows the clock image.
    ''' </summary>
    Private Sub ConfigureCheckColumnAlt()
        Dim itemDosis As RepositoryItemCheckEdit = CType(Gv_FacturasView.GridControl.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)
        With itemDosis
            .ImageOptions.ImageChecked = ImageResources.baseline_uncheck_black_36dp
            .ImageOptions.ImageUnchecked = ImageResources.baseline_access_time_black_36dp

            .CheckStyle = CheckStyles.UserDefined
        End With

        Dim colCheck As GridColumn

        colCheck = Gv_FacturasView.Columns("Programado")
        With colCheck
            .ColumnEdit = itemDosis

            .Caption = If(colCheck.Caption Is Nothing, String.Empty, colCheck.Caption)
        End With

    End Sub

    Private Sub HideConfiguredColumns()
        Dim _cls_Generalconfig_BAL As New Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL
        Dim GeneralConfigInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo
        ' The general configuration is loaded here only for the ComprobanteOrigen decision at the
        ' end.
        GeneralConfigInfo = _cls_Generalconfig_BAL.LoadGeneralConfiguracion()

        ' Columns are looked up by field name, so each of these names must exist in the view's
        ' columns.
        Gv_FacturasView.Columns("ProveedorId").Visible = False
        Gv_FacturasView.Columns("TipoDocFiscalId").Visible = False
        Gv_FacturasView.Columns("FolioSerieId").Visible = False
        Gv_FacturasView.Columns("FechaEmision").Visible = False
        Gv_FacturasView.Columns("ReceptorRFC").Visible = False
        Gv_FacturasView.Columns("Total").Visible = False
        Gv_FacturasView.Columns("Impuestos").Visible = False
        Gv_FacturasView.Columns("ConceptosDescripcion").Visible = False
        Gv_FacturasView.Columns("BancoNombre").Visible = False
        Gv_FacturasView.Columns("OrdenCompra").Visible = False
        Gv_FacturasView.Columns("Divisa").Visible = False
        Gv_FacturasView.Columns("IsAnioActual").Visible = False
        Gv_FacturasView.Columns("Retenciones").Visible = False

        Gv_FacturasView.Columns("ConceptosClaveProdServ").Visible = False
        Gv_FacturasView.Columns("ConceptosClaveUnidad").Visible = False
        Gv_FacturasView.Columns("ConceptosNoIdentificacion").Visible = False


        Gv_FacturasView.Columns("FechaRevision").Visible = False
        Gv_FacturasView.Columns("NumeroRevision").Visible = False
        Gv_FacturasView.Columns("IsEnVistobueno").Visible = False
        Gv_FacturasView.Columns("EstadoPagadoDesc").Visible = False


        Gv_FacturasView.Columns("Uuid").Visible = False
        Gv_FacturasView.Columns("MetodoPagoId").Visible = False
        Gv_FacturasView.Columns("IsSucursal").Visible = False
        Gv_FacturasView.Columns("IsSuspendida").Visible = False
        Gv_FacturasView.Columns("IsFacturaCFDI").Visible = False
        Gv_FacturasView.Columns("ExcludeCount").Visible = False
        Gv_FacturasView.Columns("MAG").Visible = False
        Gv_FacturasView.Columns("DeclaracionJurada").Visible = False
        Gv_FacturasView.Columns("Coincidencia").Visible = False
        Gv_FacturasView.Columns("DiferenciaMonto").Visible = False
        Gv_FacturasView.Columns("EstadoPagado").Visible = False
        Gv_FacturasView.Columns("IsEstadoPagadoModified").Visible = False
        Gv_FacturasView.Columns("Formato").Visible = False

        ' ComprobanteOrigen stays visible only when the IsDigitalizadorValidaNET setting is on.
        If GeneralConfigInfo.IsDigitalizadorValidaNET = False Then
            Gv_FacturasView.Columns("ComprobanteOrigen").Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Adds one visible column to Gv_NCtasView for every DataTable column, in the table's order.
    ''' The renaming below therefore depends on dt containing each field it names.
    ''' </summary>
    Private Sub BindGridColumns(ByVal dt As DataTable)


        For Each Column As DataColumn In dt.Columns
            Dim gridColumn As New GridColumn
            With gridColumn
                .FieldName = Column.ColumnName
                .Visible = True
            End With
            Gv_NCtasView.Columns.Add(gridColumn)
        Next

        ' These hidden columns still receive captions below, which show up only if the columns are
        ' made visible again.
        Gv_NCtasView.Columns("Folio").Visible = False
        Gv_NCtasView.Columns("TipoDocFiscalId").Visible = False
        Gv_NCtasView.Columns("TipoCFDIdesc").Visible = False

        Gv_NCtasView.Columns("ProveedorRFC").Caption = "Folio"
        Gv_NCtasView.Columns("Folio").Caption = "Proveedor RFC"
        Gv_NCtasView.Columns("TipoDocFiscalId").Caption = "Tipo Documento"
        Gv_NCtasView.Columns("MontoSinIva").Caption = "SubTotal"
        Gv_NCtasView.Columns("IvaTrasladado").Caption = "Iva"
        Gv_NCtasView.Columns("TasaIva").Caption = "Tasa I.V.A."

        Gv_NCtasView.Columns("Serie").Caption = "Tipo C"
        Gv_NCtasView.Columns("TipoCFDIdesc").Caption = "ComprobanteFiscalId"

        Gv_NCtasView.Columns("ReceptorNombre").Caption = "Nombre Cliente"

    End Sub

    Private Sub DisableColumnEditing()

        ' Editing is turned off column by column on the Facturas view, looking each column up
        ' again by its FieldName.
        For Each Gc As GridColumn In Gv_FacturasView.Columns
            Gv_FacturasView.Columns(Gc.FieldName).OptionsColumn.AllowEdit = False
        Next

        ' The NCtas view is made read-only as a whole rather than column by column.
        Gv_NCtasView.OptionsBehavior.Editable = False


    End Sub

#End Region

End Class
