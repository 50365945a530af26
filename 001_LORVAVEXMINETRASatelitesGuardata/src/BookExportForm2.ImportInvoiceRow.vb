' Imports invoice rows from the export grid into company databases. ComputeDiscount reads the
' company list, picks the connection strings whose RFC matches the row's sender or receiver,
' points the shared CONFIG.SystemConnectionString at each in turn, calls ImportInvoiceRow, and
' then restores the original string. ImportInvoiceRow skips rows whose internal folio already
' exists. Otherwise it loads the XML according to the version column and saves the master record,
' the comprobante header, withholdings and transfers, plus payroll and foreign-trade detail for
' version 3.2, while version 3.3 goes to ImportComprobante. Results are written back into the
' row's message and enabled columns, and the bitacora object carries the message and saved master
' id to the log save that closes each import.
Imports DevExpress.Utils.Diagnostics
Imports LORVAVEX.EVRERA.EXCEPTIONS
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv2_2
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports System.Xml.Serialization
Imports CFDLib.Structures
Imports CFDLib
Imports CFDLib.Tools
Imports CFDLib.XMLCrypto

Partial Public NotInheritable Class BookExportForm2
    Inherits eBookGeneralRibbonForm

    ''' <summary>
    ''' Despite its name, this routes one row to the company databases whose RFC matches the sender
    ''' or the receiver. It temporarily swaps the global CONFIG.SystemConnectionString and imports
    ''' the row once per match. If both RFCs match different databases, the row is imported twice,
    ''' once into each database, and bitacora is saved once per import.
    ''' </summary>
    Private Sub ComputeDiscount(ByVal dataRow As DataRow, bitacora As CLS_BitacoraInfo)

        ' Kept so the shared connection string can be restored after the per-company imports below
        ' change it.
        Dim conString As String = CONFIG.SystemConnectionString
        Dim comConBal As New CLS_ComConBAL
        Dim ListComCon = New List(Of CLS_CompConInfo)

        ' Empty means no company matched, and the checks after the loop compare against
        ' String.Empty to decide which imports run.
        Dim CompConOrigen As String = String.Empty
        Dim CompConDestino As String = String.Empty

        ' Any failure while reading the company list marks the row as failed, and the row is not
        ' imported.
        Try
            ListComCon = comConBal.GetEntityObjects

            ' Each match overwrites the variable, so if several companies share an RFC the last
            ' one in the list wins. For example, with list A (RFC X) and B (RFC Y), a row sent by
            ' X to Y gives Origen = A.Conn and Destino = B.Conn.
            For Each ComCon In ListComCon
                If ComCon.RFC = dataRow(g_curRow.NAME_COLUMN_RFCENVIA) Then
                    CompConOrigen = ComCon.Conn
                End If
                If ComCon.RFC = dataRow(g_curRow.NAME_COLUMN_RFCRECIBE) Then
                    CompConDestino = ComCon.Conn
                End If
            Next

        Catch ex As Exception
            dataRow(NAME_COLUMN_MENSAJE_EXPORTACION) = ex.Message
            ' 2 is the value the code writes for a failed or skipped row, and ImportInvoiceRow
            ' only saves rows whose enabled column is 1.
            dataRow(NAME_COLUMN_HABILITADO) = 2
            bitacora.Message = dataRow(NAME_COLUMN_MENSAJE_EXPORTACION)
            WriteLog(String.Format(EXCEPCION_FEExportComprobante, ex.Message), TITULO_ADVERTENCIA_EXPORTACION)
            Dim bitacoraBAL As New CLS_BitacoraBAL
            ' Saved here because ImportInvoiceRow, which otherwise writes the log, is not reached
            ' on this path.
            bitacoraBAL.Save(bitacora)
            Return
        End Try

        ' With no match, the row is imported into whatever database the current connection string
        ' already points at.
        If CompConOrigen = String.Empty AndAlso CompConDestino = String.Empty Then
            ImportInvoiceRow(dataRow, bitacora)
        End If

        If CompConOrigen <> String.Empty Then
            CONFIG.SystemConnectionString = CompConOrigen
            ImportInvoiceRow(dataRow, bitacora)
        End If

        ' Skipped when both RFCs resolve to the same connection, so the row is imported once. For
        ' example, if both map to connection C, then Origen = C and Destino = C, and only the
        ' first import runs.
        If CompConDestino <> String.Empty AndAlso CompConDestino <> CompConOrigen Then
            CONFIG.SystemConnectionString = CompConDestino
            ImportInvoiceRow(dataRow, bitacora)
        End If

        ' Puts the original connection back so later code does not keep writing to the last
        ' company database; failures caught inside ImportInvoiceRow do not skip this line.
        CONFIG.SystemConnectionString = conString

    End Sub

    ''' <summary>
    ''' Imports one row into the database the shared connection string currently points at. Nothing
    ''' is saved unless the row's enabled column is 1, and the version column selects the XML
    ''' schema. Exceptions are caught and written into the row as its message with the enabled
    ''' column set to 2, and the Finally block saves the bitacora and focuses the last grid row.
    ''' </summary>
    Private Sub ImportInvoiceRow(ByVal dataRow As DataRow, bitacora As CLS_BitacoraInfo)

        Dim gMaestraBAL As New CLS_gMaestraBAL
        Dim gComprobanteBAL As New CLS_gComprobanteBAL
        Dim bitacoraBAL As New CLS_BitacoraBAL
        Dim gTrasladosBAL As New CLS_gTrasladosBAL
        Dim gRetencionesBAL As New CLS_gRetencionesBAL
        Dim ioXMLBAL As New CLS_IoXMLBAL

        Try

            ' Lets the grid repaint and the form respond between rows of a long export.
            Application.DoEvents()

            'Verifica si el comprobante ya esta en la Base de Datos
            If Not gMaestraBAL.ExistComprobante(dataRow(NAME_COLUMN_FOLIO_INTERNO_EXPORTACION).ToString.Trim()) Then

                '%%%%%%%%%%%%%%%%%%%%%%%%
                'GUARDAR COMPROBANTE
                '%%%%%%%%%%%%%%%%%%%%%%%%

                If Not IsDBNull(dataRow(NAME_COLUMN_HABILITADO)) AndAlso dataRow(NAME_COLUMN_HABILITADO).ToString = 1 Then

                    ' Set first; later steps overwrite it, and the catch replaces it with the
                    ' exception text on failure.
                    dataRow(NAME_COLUMN_MENSAJE_EXPORTACION) = EXPORTADO_EXITOSAMENTE

                    ' Versions other than 2.2, 3.2 and 3.3 match no case, so nothing is saved for
                    ' them, though the payment-status update and additional books still run.
                    Select Case dataRow(NAME_COLUMN_VERSION)

                        Case 2.2

                            ' A Nothing result means the file was not recognised and fails the row
                            ' through the catch below.
                            Dim gMaestra As CLS_gMaestraInfo = CLS_IoXMLBAL.CreategMaestraObject(dataRow)
                            Dim cfdComprobante As cfdv2_2.Comprobante = cfdv2_2.Comprobante.LoadFromFile(dataRow(NAME_COLUMN_XMLPATH))
                            If gMaestra Is Nothing Then
                                Throw New Exception(EXCEPCION_ARCHIVO_DESCONOCIDO)
                            End If

                            Dim reciboBal As New CLS_ReciboBAL

                            If gMaestra.Origen = ORIGEN_DE_NOMINA Then
                                Dim version As String = String.Empty
                                ' For payroll documents the receipt is saved first and its key
                                ' stored on the master object, so the master save below carries
                                ' it.
                                gMaestra.ClaveNomina = reciboBal.Save(dataRow(NAME_COLUMN_XMLPATH), cfdComprobante, version, gMaestra.uuid)
                                ' The payroll type comes from the first concept's description; a
                                ' comprobante with no concepts throws here and fails the row.
                                gMaestra.TipoNomina = cfdComprobante.Conceptos(0).descripcion

                                reciboBal.FillgMaestraObjectWithRecibo(gMaestra, dataRow(NAME_COLUMN_XMLPATH))
                            End If

                            ' A returned id of zero or less is treated as a failed save and raises
                            ' the exception in the Else branch.
                            Dim idGMaestra As Integer = gMaestraBAL.Save(gMaestra, dataRow(NAME_COLUMN_XMLPATH))
                            If idGMaestra > 0 Then

                                dataRow(NAME_COLUMN_MENSAJE_EXPORTACION) = GUARDANDO_COMPROBANTE_HEADER

                                'Guarda gcomprobante
                                Dim gComprobante As CLS_gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(dataRow, idGMaestra, COMPROBANTE_EMITIDO)
                                If gComprobante Is Nothing Then
                                    Throw New Exception(EXCEPCION_COMPROBANTE_DESCONOCIDO)
                                End If
                                ' Saved after the master so it can reference idGMaestra; the 3.2
                                ' branch passes COMPROBANTE_EMITIDO_32 here instead.
                                gComprobanteBAL.Save(gComprobante)

                                'Inserciones de Impuestos, Traslados y Retenciones
                                If cfdComprobante.Impuestos.Retenciones.Count > 0 Then

                                    ' The counts on the loaded XML decide whether to save, but the
                                    ' records themselves are built from the row and idGMaestra.
                                    Dim list As List(Of CLS_gRetencionesInfo) = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(dataRow, idGMaestra, COMPROBANTE_EMITIDO)

                                    For Each itm As CLS_gRetencionesInfo In list
                                        gRetencionesBAL.Save(itm)
                                    Next

                                End If

                                If cfdComprobante.Impuestos.Traslados.Count > 0 Then

                                    Dim list As List(Of CLS_gTrasladosInfo) = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(dataRow, idGMaestra, COMPROBANTE_EMITIDO)

                                    For Each itm As CLS_gTrasladosInfo In list
                                        gTrasladosBAL.Save(itm)
                                    Next

                                End If

                                dataRow(NAME_COLUMN_MENSAJE_EXPORTACION) = GUARDADO_COMPROBANTE_HEADER
                                ' The id is stored both in the log entry and in the row, so the
                                ' saved master can be traced from the grid.
                                bitacora.IdgMaestra = idGMaestra
                                dataRow(NAME_COLUMN_ID_GMAESTRA) = idGMaestra
                                bitacora.Message = dataRow(NAME_COLUMN_MENSAJE_EXPORTACION)

                            Else
                                Throw New Exception("No he podido guardar la informacion de gMaestraInfo")
                            End If

                        Case 3.2

                            Dim gMaestra As CLS_gMaestraInfo = CLS_IoXMLBAL.CreategMaestraObject(dataRow)
                            Dim cfdComprobante As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(dataRow(NAME_COLUMN_XMLPATH))

                            If gMaestra Is Nothing Then
                                Throw New Exception(EXCEPCION_ARCHIVO_DESCONOCIDO)
                            End If

                            ' Only the 3.2 branch sets the discount, converting GetDiscount's
                            ' result to Double.
                            gMaestra.Descuento = Convert.ToDouble(GetDiscount(cfdComprobante))

                            Dim reciboBal As New CLS_ReciboBAL

                            If gMaestra.Origen = ORIGEN_DE_NOMINA Then
                                Dim version As String = String.Empty
                                gMaestra.ClaveNomina = reciboBal.Save(dataRow(NAME_COLUMN_XMLPATH), cfdComprobante, version, gMaestra.uuid)
                                gMaestra.TipoNomina = cfdComprobante.Conceptos(0).descripcion

                                ' version starts empty and is compared after being passed to
                                ' reciboBal.Save. Receipts matching NOMINA_VERSION_12 use the
                                ' Recibo12 filler, and any other value uses the older one.
                                If version = NOMINA_VERSION_12 Then
                                    reciboBal.FillgMaestraObjectWithRecibo12(gMaestra, dataRow(NAME_COLUMN_XMLPATH))
                                Else
                                    reciboBal.FillgMaestraObjectWithRecibo(gMaestra, dataRow(NAME_COLUMN_XMLPATH))
                                End If


                            End If

                            Dim idGMaestra As Integer = gMaestraBAL.Save(gMaestra, dataRow(NAME_COLUMN_XMLPATH))

                            If idGMaestra > 0 Then

                                dataRow(NAME_COLUMN_MENSAJE_EXPORTACION) = GUARDANDO_COMPROBANTE_HEADER

                                'Guarda gcomprobante
                                Dim gComprobante As CLS_gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(dataRow, idGMaestra, COMPROBANTE_EMITIDO_32)
                                If gComprobante Is Nothing Then
                                    Throw New Exception(EXCEPCION_COMPROBANTE_DESCONOCIDO)
                                End If
                                gComprobanteBAL.Save(gComprobante)

                                'Inserciones de Impuestos, Traslados y Retenciones
                                If cfdComprobante.Impuestos.Retenciones.Count > 0 Then

                                    Dim lista As List(Of CLS_gRetencionesInfo) = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(dataRow, idGMaestra, COMPROBANTE_EMITIDO_32)

                                    For Each itm As CLS_gRetencionesInfo In lista
                                        gRetencionesBAL.Save(itm)
                                    Next

                                End If

                                If cfdComprobante.Impuestos.Traslados.Count > 0 Then

                                    Dim lista As List(Of CLS_gTrasladosInfo) = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(dataRow, idGMaestra, COMPROBANTE_EMITIDO_32)

                                    For Each itm As CLS_gTrasladosInfo In lista
                                        gTrasladosBAL.Save(itm)
                                    Next

                                End If
                                'Update ComprobanteId en Recibos CFDI
                                reciboBal.ActualizarComprobanteIdXUUID(gMaestra.ClaveNomina, gMaestra.uuid)

                                'Sección Comercio Exterior
                                If _foreignTradeInfos IsNot Nothing AndAlso _foreignTradeInfos.Count > 0 Then

                                    ' Foreign-trade data comes from the form's _foreignTradeInfos
                                    ' field, not from this row, and only its first entry is saved.
                                    Dim cEBAL As New CLS_gComercioExteriorBAL

                                    _foreignTradeInfos(0).OperacionId = idGMaestra

                                    ' Existing foreign-trade records for this master id are
                                    ' deleted before saving, so re-importing replaces them rather
                                    ' than adding duplicates. The same delete-then-save pattern
                                    ' repeats for goods and their specific descriptions.
                                    cEBAL.DeleteComercioExterior(OrigenOperacion_gMaestra, idGMaestra)

                                    Dim id_ComercioEx As Integer = cEBAL.Save_ComercioExterior(_foreignTradeInfos(0), idGMaestra)

                                    'Mercancias
                                    If id_ComercioEx > 0 AndAlso _foreignTradeInfos(0).Mercancias.Count > 0 Then

                                        cEBAL.DeleteComercioExterior(OrigenOperacion_gComercioExterior, id_ComercioEx)

                                        For Each mercancia As CLS_Mercancia In _foreignTradeInfos(0).Mercancias

                                            ' Each child is linked to the id returned by its
                                            ' parent's save, and a non-positive id skips that
                                            ' parent's children.
                                            mercancia.OperacionId = id_ComercioEx

                                            Dim id_Mercancia As Integer = cEBAL.Save_Mercancia(mercancia, id_ComercioEx)

                                            'DescripcionesEspecificas
                                            If id_Mercancia > 0 AndAlso mercancia.DescripcionesEspecificas.Count > 0 Then

                                                cEBAL.DeleteComercioExterior(OrigenOperacion_gMercancia, id_Mercancia)

                                                For Each descEspec As CLS_DescripcionEspecifica In mercancia.DescripcionesEspecificas

                                                    descEspec.OperacionId = id_Mercancia
                                                    cEBAL.Save_DescripcionEspecifica(descEspec, id_Mercancia)

                                                Next

                                            End If
                                        Next


                                    End If
                                End If

                                dataRow(NAME_COLUMN_MENSAJE_EXPORTACION) = GUARDADO_COMPROBANTE_HEADER
                                bitacora.IdgMaestra = idGMaestra
                                dataRow(NAME_COLUMN_ID_GMAESTRA) = idGMaestra
                                bitacora.Message = dataRow(NAME_COLUMN_MENSAJE_EXPORTACION)

                            Else
                                Throw New Exception("No he podido guardar la informacion de gMaestraInfo")
                            End If

                        Case 3.3
                            ' None of the save steps above run for 3.3 here; the whole row goes to
                            ' ImportComprobante.
                            ImportComprobante(dataRow, bitacora)

                    End Select

                    ' Only reached for rows whose enabled column was 1, after the version-specific
                    ' save.
                    If chk_RegPago.Checked Then
                        UpdateCancelStatus(dataRow)
                    End If

                End If

            Else

                ' Duplicate detection uses the trimmed internal folio, but the message shows the
                ' series and folio taken through g_curRow's column names.
                dataRow(NAME_COLUMN_MENSAJE_EXPORTACION) = String.Format(EXCEPCION_COMPROBANTE_YA_EXISTE, dataRow(g_curRow.NAME_COLUMN_SERIE), dataRow(g_curRow.NAME_COLUMN_FOLIO))
                dataRow(NAME_COLUMN_HABILITADO) = 2

                bitacora.Message = dataRow(NAME_COLUMN_MENSAJE_EXPORTACION)
            End If

            ' Sits outside the existence check, so it also runs for duplicates and disabled rows;
            ' it is skipped only when the additional-books path is null or empty.
            If Not IsDBNull(dataRow(NAME_COLUMN_ADDITIONAL_BOOKS_PATH)) AndAlso Not String.IsNullOrEmpty(CStr(dataRow(NAME_COLUMN_ADDITIONAL_BOOKS_PATH))) Then

                Dim accounts As List(Of Boolean) = New List(Of Boolean)

                ' The six checkbox states are passed in order, so index 0 is chkAccount1 and index
                ' 5 is chkAccount6.
                accounts.Add(chkAccount1.Checked)
                accounts.Add(chkAccount2.Checked)
                accounts.Add(chkAccount3.Checked)
                accounts.Add(chkAccount4.Checked)
                accounts.Add(chkAccount5.Checked)
                accounts.Add(chkAccount6.Checked)

                Dim bal As New CLS_AdditionalComponentsBAL
                bal.FillAdditionalBooks(dataRow(NAME_COLUMN_ADDITIONAL_BOOKS_PATH), dataRow(NAME_COLUMN_XMLPATH), accounts)

            End If

        Catch exception As Exception

            dataRow(NAME_COLUMN_MENSAJE_EXPORTACION) = exception.Message
            ' Any failure, including one after the master record was saved, marks the row as 2.
            dataRow(NAME_COLUMN_HABILITADO) = 2

            bitacora.Message = dataRow(NAME_COLUMN_MENSAJE_EXPORTACION)

            WriteLog(String.Format(EXCEPCION_FEExportComprobante, exception.Message), TITULO_ADVERTENCIA_EXPORTACION)

        Finally
            Call Application.DoEvents()

            ' Keeps the last grid row in view as rows are processed.
            CType(gridViewExport, DevExpress.XtraGrid.Views.Grid.GridView).FocusedRowHandle = gridViewExport.RowCount - 1
            ' Saved in Finally so a log entry is written for imported, duplicate and failed rows
            ' alike.
            bitacoraBAL.Save(bitacora)

        End Try

    End Sub

End Class
