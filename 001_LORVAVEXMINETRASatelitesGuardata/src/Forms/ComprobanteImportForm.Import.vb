' Imports one row of the file validation grid into the database and writes the outcome back into
' that same row and into a log entry. A row whose trimmed UUID already exists is marked as a
' duplicate. A row whose IsValid is 1 has its XML file read according to Version. For 2.2 and 3.2
' the code saves a master record, then a comprobante record keyed on the returned id, then
' withheld and transferred taxes. For 3.2 it also saves payroll data and the foreign trade
' complement, and version 3.3 is handed to importar_comprobante3_3. Afterwards the SAT status
' check and the additional books run as the form's check boxes and the Origen column allow. The
' log entry is saved in the Finally block whatever happened.
Imports Minetra.App
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports DevExpress.Data
Imports SpreadsheetGear
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_2
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Guardata.Forms
Imports Minetra.definition

Namespace Forms
    Partial Public Class ComprobanteImportForm
        Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Nomina12"
        ''' <summary>
        ''' Row is both input and output: the columns UUID, IsValid, Version, FullFileName, Serie,
        ''' Folio and Origen are read, and ResultMessage, IsValid and IdgMaestra are written.
        ''' BitacoraInfo gets the new master id and the final message, and it is saved at the end
        ''' whether the import succeeded, failed or was skipped.
        ''' </summary>
        Private Sub Import(ByVal Row As DataRow, _
                          ByVal BitacoraInfo As CLS_BitacoraInfo)
            Dim BalgMaestra As New CLS_gMaestraBAL
            Dim BalgComprobante As New CLS_gComprobanteBAL
            Dim BalBitacora As New CLS_BitacoraBAL
            Dim BalgTraslados As New CLS_gTrasladosBAL
            Dim BalgRetenciones As New CLS_gRetencionesBAL
            Dim BalIoXML As New CLS_IoXMLBAL

            Try
                ' Lets the form process pending messages so the grid repaints between rows during
                ' a long batch; other UI events can also run at this point.
                Application.DoEvents()
                ' The duplicate test only looks at the UUID, with surrounding spaces removed; an
                ' existing UUID sends the row to the Else branch near the end, which marks it
                ' invalid.
                If Not BalgMaestra.ExistComprobante(Row.Item("UUID").ToString().Trim()) Then
                    ' A null IsValid, or any value other than 1, imports nothing and sets no
                    ' message, yet the additional books block and the log save below still run.
                    If Not IsDBNull(Row.Item("IsValid")) Then
                        If CDbl(Row.Item("IsValid").ToString) = 1 Then
                            Row.Item("ResultMessage") = "Procesando.."
                            ' Version is compared as a number. A version other than 2.2, 3.2 or
                            ' 3.3 matches no branch, imports nothing and still reaches the SAT
                            ' check.
                            If Row.Item("Version") = 2.2 Then
                                ' The master object is built from the grid row, while the tax
                                ' counts below come from the parsed XML; a file that fails to load
                                ' throws before the Nothing check and ends in Catch.
                                Dim oDatagMaestra As CLS_gMaestraInfo = CLS_IoXMLBAL.CreategMaestraObject(Row)
                                Dim Pb_Comprobante As Facturak.EntityObjects.cfdv2_2.Comprobante = Facturak.EntityObjects.cfdv2_2.Comprobante.LoadFromFile(Row.Item("FullFileName"))
                                If oDatagMaestra Is Nothing Then
                                    Throw New Exception("No he podido crear el objeto gMaestraInfo")
                                Else
                                    Dim iRecibo12 As New CLS_ReciboBAL
                                    ' Payroll handling runs only when Origen equals this exact
                                    ' text; the value returned by Save is kept as ClaveNomina on
                                    ' the master record.
                                    If oDatagMaestra.Origen = "Recibos de Nómina" Then
                                        Dim version As String = ""
                                        oDatagMaestra.ClaveNomina = iRecibo12.Save(Row.Item("FullFileName"), Pb_Comprobante, version, oDatagMaestra.uuid)
                                        ' The payroll type is the first concept's description, so
                                        ' a comprobante with no concepts throws here and the row
                                        ' is marked invalid.
                                        oDatagMaestra.TipoNomina = Pb_Comprobante.Conceptos(0).descripcion
                                        iRecibo12.FillgMaestraObjectWithRecibo(oDatagMaestra, Row.Item("FullFileName"))
                                    End If

                                    ' Children below are keyed on this id. When it is 0 or less,
                                    ' nothing else is saved and an exception is raised.
                                    Dim IdgMaestra As Integer = BalgMaestra.Save(oDatagMaestra, Row.Item("FullFileName"), Nothing)
                                    'SI SE GUARDO gMaestraInfo, INSERTO EL PADRE gComprobanteInfo
                                    If IdgMaestra > 0 Then
                                        ' Progress text shown in the grid while the child records
                                        ' are written.
                                        Row.Item("ResultMessage") = "Creando detalle.."
                                        Dim Data_gComprobante As CLS_gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(Row, IdgMaestra, "2.2", "")
                                        If Data_gComprobante Is Nothing Then
                                            Throw New Exception("Se ha producido un error por lo que no he podido guardar la informacion del comprobante.")
                                        Else
                                            ' The return value is ignored, so the tax records
                                            ' below are saved whatever this call reports.
                                            BalgComprobante.Save(Data_gComprobante)

                                            ' The count in the parsed XML only decides whether to
                                            ' call the helper; the list that is saved is rebuilt
                                            ' from the row and the new master id.
                                            If Pb_Comprobante.Impuestos.Retenciones.Count > 0 Then
                                                Dim ICompRetencion As List(Of CLS_gRetencionesInfo)
                                                ICompRetencion = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(Row, IdgMaestra, "2.2")
                                                For Each objRetInfo As CLS_gRetencionesInfo In ICompRetencion
                                                    BalgRetenciones.Save(objRetInfo)
                                                Next
                                            End If

                                            'SI EL COMPROBANTE (CFDI) CONTIENE INFORMACION SOBRE IMPUESTOS TRASLADADOS LOS GUARDO EN gTrasladosInfo
                                            If Pb_Comprobante.Impuestos.Traslados.Count > 0 Then
                                                Dim ICompTraslados As List(Of CLS_gTrasladosInfo)
                                                ICompTraslados = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(Row, IdgMaestra, "2.2")
                                                For Each objTraInfo As CLS_gTrasladosInfo In ICompTraslados
                                                    BalgTraslados.Save(objTraInfo)
                                                Next
                                            End If
                                            ' Success path: the id goes into both the grid row and
                                            ' the log entry, and the log message copies the row
                                            ' message.
                                            Row.Item("ResultMessage") = "Importado ok"
                                            BitacoraInfo.IdgMaestra = IdgMaestra
                                            Row.Item("IdgMaestra") = IdgMaestra
                                            BitacoraInfo.Message = Row.Item("ResultMessage")
                                        End If
                                    Else
                                        Throw New Exception("No he podido guardar la informacion de gMaestraInfo")
                                    End If
                                End If
                            ElseIf Row.Item("Version") = 3.2 Then
                                Dim oDatagMaestra As CLS_gMaestraInfo = CLS_IoXMLBAL.CreategMaestraObject(Row)
                                Dim Pb_Comprobante As Facturak.EntityObjects.cfdv3_2.Comprobante = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(Row.Item("FullFileName"))
                                If oDatagMaestra Is Nothing Then
                                    Throw New Exception("No he podido crear el objeto gMaestraInfo")
                                Else
                                    ' The discount is computed from the 3.2 document and stored
                                    ' before the master record is saved; the 2.2 branch does not
                                    ' set it.
                                    oDatagMaestra.Descuento = Convert.ToDouble(GetDescuento32(Pb_Comprobante))
                                    Dim iRecibo12 As New CLS_ReciboBAL
                                    If oDatagMaestra.Origen = "Recibos de Nómina" Then
                                        Dim version As String = ""
                                        oDatagMaestra.ClaveNomina = iRecibo12.Save(Row.Item("FullFileName"), Pb_Comprobante, version, oDatagMaestra.uuid)
                                        oDatagMaestra.TipoNomina = Pb_Comprobante.Conceptos(0).descripcion


                                        ' version starts empty, so unless Save leaves "1.2" in it,
                                        ' the older fill method on the next branch is used.
                                        If version = "1.2" Then
                                            iRecibo12.FillgMaestraObjectWithRecibo12(oDatagMaestra, Row.Item("FullFileName"))
                                        Else
                                            iRecibo12.FillgMaestraObjectWithRecibo(oDatagMaestra, Row.Item("FullFileName"))
                                        End If

                                    End If

                                    Dim IdgMaestra As Integer = BalgMaestra.Save(oDatagMaestra, Row.Item("FullFileName"), Nothing)
                                    'SI SE GUARDO gMaestraInfo, INSERTO EL PADRE gComprobanteInfo
                                    If IdgMaestra > 0 Then
                                        Row.Item("ResultMessage") = "Creando detalle.."
                                        Dim Data_gComprobante As CLS_gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(Row, IdgMaestra, "3.2", "")
                                        If Data_gComprobante Is Nothing Then
                                            Throw New Exception("Se ha producido un error por lo que no he podido guardar la informacion del comprobante.")
                                        Else
                                            BalgComprobante.Save(Data_gComprobante)

                                            If Pb_Comprobante.Impuestos.Retenciones.Count > 0 Then
                                                Dim ICompRetencion As List(Of CLS_gRetencionesInfo)
                                                ICompRetencion = CLS_IoXMLBAL.ImpuestosRetencionesComprobante(Row, IdgMaestra, "3.2")
                                                For Each objRetInfo As CLS_gRetencionesInfo In ICompRetencion
                                                    BalgRetenciones.Save(objRetInfo)
                                                Next
                                            End If

                                            'SI EL COMPROBANTE (CFDI) CONTIENE INFORMACION SOBRE IMPUESTOS TRASLADADOS LOS GUARDO EN gTrasladosInfo
                                            If Pb_Comprobante.Impuestos.Traslados.Count > 0 Then
                                                Dim ICompTraslados As List(Of CLS_gTrasladosInfo)
                                                ICompTraslados = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(Row, IdgMaestra, "3.2")
                                                For Each objTraInfo As CLS_gTrasladosInfo In ICompTraslados
                                                    BalgTraslados.Save(objTraInfo)
                                                Next
                                            End If

                                            'ACTUALIZO EL COMPROBANTE PARA QUE SE ASIGNE EL COMPROBANTEID
                                            iRecibo12.ActualizarComprobanteIdXUUID(oDatagMaestra.ClaveNomina, oDatagMaestra.uuid)

                                            ' ComplementoComercioExterior is a form member that
                                            ' this method reads but does not fill, and only its
                                            ' first element is stored. Each level first deletes
                                            ' the rows already stored under its parent id and then
                                            ' saves the new ones, so importing the same
                                            ' comprobante again replaces these rows instead of
                                            ' adding more.
                                            If Not ComplementoComercioExterior Is Nothing Then
                                                If ComplementoComercioExterior.Count > 0 Then
                                                    Dim iComercioExterior As New CLS_gComercioExteriorBAL
                                                    ' The complement is tied to the master record; its
                                                    ' own saved id then becomes the parent of each
                                                    ' Mercancia.
                                                    ComplementoComercioExterior(0).OperacionId = IdgMaestra
                                                    iComercioExterior.DeleteComercioExterior("ComercioExterior", IdgMaestra) 'Eliminamos los registros anteriores

                                                    'Guardamos el nodo Comerio Exterior en BD
                                                    Dim comercioExteriorIdgMaestra As Integer = iComercioExterior.Save_ComercioExterior(ComplementoComercioExterior(0), IdgMaestra)
                                                    ' A returned id of 0 or less skips all goods
                                                    ' silently; unlike the master save, no exception is
                                                    ' raised, so the row still ends as "Importado ok".
                                                    If comercioExteriorIdgMaestra > 0 Then
                                                        If ComplementoComercioExterior(0).Mercancias.Count > 0 Then
                                                            iComercioExterior.DeleteComercioExterior("Mercancia", comercioExteriorIdgMaestra) 'Eliminamos los registros anteriores

                                                            'Recorremos los nodos de Mercancia
                                                            For Each MercanciaItem As CLS_Mercancia In ComplementoComercioExterior(0).Mercancias

                                                                'Asignamos el ID del comercio Exterior y guardamos en BD
                                                                MercanciaItem.OperacionId = comercioExteriorIdgMaestra
                                                                ' Each good's id is checked separately, so one
                                                                ' failed good skips only its own specific
                                                                ' descriptions.
                                                                Dim MercanciaIdgMaestra As Integer = iComercioExterior.Save_Mercancia(MercanciaItem, comercioExteriorIdgMaestra)

                                                                'Si el nodo mercancia contiene nodos de DescripcionEspecifica los guarda en BD
                                                                If MercanciaIdgMaestra > 0 Then
                                                                    If MercanciaItem.DescripcionesEspecificas.Count > 0 Then
                                                                        iComercioExterior.DeleteComercioExterior("DescripcionEspecifica", MercanciaIdgMaestra) 'Eliminemos los registros anteriores

                                                                        'Recorremos los nodos  Y Guardamos los nodos de DescripcionEspecifica
                                                                        For Each DescripcionEspecifica As CLS_DescripcionEspecifica In MercanciaItem.DescripcionesEspecificas
                                                                            ' Each specific description is linked to the good
                                                                            ' that was just saved, through both its OperacionId
                                                                            ' and the parent id passed to the save call.
                                                                            DescripcionEspecifica.OperacionId = MercanciaIdgMaestra
                                                                            iComercioExterior.Save_DescripcionEspecifica(DescripcionEspecifica, MercanciaIdgMaestra)
                                                                        Next
                                                                    End If
                                                                End If
                                                            Next
                                                        End If
                                                    End If

                                                End If
                                            End If

                                            Row.Item("ResultMessage") = "Importado ok"
                                            BitacoraInfo.IdgMaestra = IdgMaestra
                                            Row.Item("IdgMaestra") = IdgMaestra
                                            BitacoraInfo.Message = Row.Item("ResultMessage")
                                        End If
                                    Else
                                        Throw New Exception("No he podido guardar la informacion de gMaestraInfo")
                                    End If
                                End If
                            ElseIf Row.Item("Version") = 3.3 Then
                                ' Version 3.3 writes its own messages and records through this
                                ' call; only an exception from it reaches the Catch below.
                                importar_comprobante3_3(Row, BitacoraInfo)
                            End If

                            ' SI LA IMPORTACION DEL COMPROBANTE FUE CORRECTA LO VALIDO CON EL SAT
                            If Me.ChkEValidaEstatusSAT.Checked Then
                                ' Reached only when no exception was thrown above, including rows
                                ' whose version matched no branch.
                                ValidarDocumento(Row)
                            End If

                        End If
                    End If
                Else
                    ' Duplicates are identified in the message by Serie and Folio rather than by
                    ' the UUID that was actually tested.
                    Row.Item("ResultMessage") = String.Format("Ya existe el comprobante {0}-{1}", Row.Item("Serie"), Row.Item("Folio"))
                    ' The value 2 is the same one the Catch block sets, so duplicates and failures
                    ' look alike in IsValid.
                    Row.Item("IsValid") = 2
                    BitacoraInfo.Message = Row.Item("ResultMessage")
                End If

                ' GUARDAR LIBROS ADICIONALES
                If Not IsDBNull(Row.Item("Origen")) Then
                    If Not String.IsNullOrEmpty(Row.Item("Origen")) Then

                        ' The list is positional, in the order client, supplier, worker, product,
                        ' supplier product, worker product; reordering these lines changes which
                        ' flag sits at each index.
                        Dim listadechk As New List(Of Boolean)
                        listadechk.Add(Me.ClienteCheckEdit.Checked)
                        listadechk.Add(Me.ProveedorCheckEdit.Checked)
                        listadechk.Add(Me.TrabajadorCheckEdit.Checked)
                        listadechk.Add(Me.ProductoCheckEdit.Checked)
                        listadechk.Add(Me.ProdProveedorCheckEdit.Checked)
                        listadechk.Add(Me.ProdTrabajadorCheckEdit.Checked)

                        Dim datosadicionales As New CLS_AdditionalComponentsBAL
                        ' Receives the origin text, the XML path and the six flags, and is called
                        ' once per row that has a non-empty Origen.
                        datosadicionales.FillAdditionalBooks(Row.Item("Origen"), Row.Item("FullFileName"), listadechk)

                    End If
                End If

            Catch ex As Exception
                ' Any exception from any step ends here: the row shows the raw message and is
                ' marked with 2. Records already saved earlier in this call are not removed by
                ' this method.
                Row.Item("ResultMessage") = ex.Message
                Row.Item("IsValid") = 2
                BitacoraInfo.Message = Row.Item("ResultMessage")
                ' The log line carries the method name and the exception message only, with no row
                ' identifier.
                saveLog(String.Format("Import: Mensaje: {0}", ex.Message), "ERROR")
            Finally
                Application.DoEvents()
                ' Moves the grid focus to the last row after each import.
                ValidateFiles1GridView.FocusedRowHandle = ValidateFiles1GridView.RowCount - 1
                ' Saved in Finally so every processed row leaves a log entry; for a skipped row
                ' the message is whatever BitacoraInfo held when it came in.
                BalBitacora.Save(BitacoraInfo)
            End Try

        End Sub
#End Region

    End Class
End Namespace
