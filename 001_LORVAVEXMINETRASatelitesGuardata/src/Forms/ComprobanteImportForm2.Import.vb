' Imports one grid row describing a parsed invoice XML file into the database and writes the
' outcome back into that row and into the log object. A row whose trimmed UUID already exists is
' marked as duplicate. Otherwise, a row flagged valid is routed by Version: 2.2 and 3.2 reload the
' XML, save a master record, then save the detail, withholding and transferred-tax records keyed
' to the new master id, while 3.3 goes to importar_comprobante3_3. Any exception is written to the
' row and the log, and the source file is placed under ErrorPath.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Classes
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL


Namespace Forms
Partial Public Class ComprobanteImportForm2
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' The row must carry UUID, IsValid, Version, FullFileName, ResultMessage, Serie, Folio,
    ''' IdgMaestra and Origen columns. Counter and ProcessedPath are only passed on to
    ''' importar_comprobante3_3 here.
    ''' </summary>
    Private Sub Import(ByVal Row As DataRow, ByVal Counter As Integer, ByVal BitacoraInfo As CLS_BitacoraInfo, ByVal ProcessedPath As String, ByVal ErrorPath As String)
        ' This must run before the business objects below are built, because each one reads
        ' CONFIG.SystemConnectionString when it is constructed.
        If SelectedConnectionString <> CONFIG.SystemConnectionString Then
            CONFIG.SystemConnectionString = SelectedConnectionString
        End If

        Dim BAL As New BusinessLayer.CLS_gMaestraBAL With {.ConnectionString = CONFIG.SystemConnectionString}
        Dim gComprobanteBAL As New BusinessLayer.CLS_gComprobanteBAL With {.ConnectionString = CONFIG.SystemConnectionString}
        Dim gTrasladosBAL As New CLS_gTrasladosBAL With {.ConnectionString = CONFIG.SystemConnectionString}
        Dim gRetencionesBAL As New CLS_gRetencionesBAL With {.ConnectionString = CONFIG.SystemConnectionString}
        Dim IoXMLBAL As New BusinessLayer.CLS_IoXMLBAL With {.ConnectionString = CONFIG.SystemConnectionString}

        Try
            ' Lets the form repaint between rows, so the grid shows progress during a batch.
            System.Windows.Forms.Application.DoEvents()

            ' The duplicate test uses the trimmed UUID. An existing UUID skips everything and
            ' takes the Else branch at the end.
            If Not BAL.ExistComprobante(Row("UUID").ToString.Trim) Then

                ' Only rows whose IsValid is 1 are imported. A DBNull or any other value falls
                ' through with ResultMessage left as it was.
                If Not IsDBNull(Row("IsValid")) AndAlso Row("IsValid").ToString = 1 Then

                    'Si el detalle es valido lo importamos

                    Row("ResultMessage") = "Procesando.."
                    ' Version is compared as a number. A version other than 2.2, 3.2 or 3.3 saves
                    ' nothing, but the SAT check below can still run.
                    If Row("Version") = 2.2 Then
                        ' The master object is built from the row, while the file is parsed again
                        ' so that its tax collections can be read directly.
                        Dim gMaestraInfo As Facturak.Entity.CLS_gMaestraInfo = Core.BusinessLayer.CLS_IoXMLBAL.CreategMaestraObject(Row, CONFIG.SystemConnectionString)
                        Dim Comprobante As Facturak.EntityObjects.cfdv2_2.Comprobante = Facturak.EntityObjects.cfdv2_2.Comprobante.LoadFromFile(Row("FullFileName"))

                        If gMaestraInfo Is Nothing Then Throw New Exception("No he podido crear el objeto gMaestraInfo")

                        Dim ReciboBAL = New CLS_ReciboBAL With {.ConnectionString = CONFIG.SystemConnectionString}
                        ' For payroll receipts, the receipt is saved first and its returned key is
                        ' stored in ClaveNomina. TipoNomina takes the description of the first
                        ' concept, so the XML is expected to hold at least one concept.
                        If gMaestraInfo.Origen = "Recibos de Nómina" Then
                            Dim msg As String = ""
                            gMaestraInfo.ClaveNomina = ReciboBAL.Save(Row("FullFileName"), Comprobante, msg, gMaestraInfo.uuid)
                            gMaestraInfo.TipoNomina = Comprobante.Conceptos(0).descripcion

                            ReciboBAL.FillgMaestraObjectWithRecibo(gMaestraInfo, Row("FullFileName"))
                        End If

                        ' The returned id links every child record. When it is not positive, no
                        ' detail is saved and the row keeps "Procesando..".
                        Dim IdgMaestra As Integer = BAL.save(gMaestraInfo, Row("FullFileName"))

                        If IdgMaestra > 0 Then
                            Row("ResultMessage") = "Creando detalle.."
                            Dim Info As Facturak.Entity.CLS_gComprobanteInfo = _
                                Core.BusinessLayer.CLS_IoXMLBAL.CreategComprobanteObject(Row, IdgMaestra, "2.2")

                            If Info Is Nothing Then Throw New Exception("Se ha producido un error por lo que no he podido guardar la informacion del comprobante.")

                            gComprobanteBAL.Save(Info)

                            ' The XML count only decides whether to save withholdings; the records
                            ' themselves are built from the row and the master id.
                            If Comprobante.Impuestos.Retenciones.Count > 0 Then
                                Dim gRetencionesInfoList As List(Of Facturak.Entity.CLS_gRetencionesInfo) = Core.BusinessLayer.CLS_IoXMLBAL.ImpuestosRetencionesComprobante(Row, IdgMaestra, "2.2")

                                For Each gRetencionesInfo In gRetencionesInfoList
                                    gRetencionesBAL.Save(gRetencionesInfo)
                                Next
                            End If

                            If Comprobante.Impuestos.Traslados.Count > 0 Then
                                Dim gTrasladosInfoList As List(Of Facturak.Entity.CLS_gTrasladosInfo) = Core.BusinessLayer.CLS_IoXMLBAL.ImpuestosTrasladosComprobante(Row, IdgMaestra, "2.2")

                                For Each gTrasladosInfo In gTrasladosInfoList
                                    gTrasladosBAL.Save(gTrasladosInfo)
                                Next
                            End If

                            Row("ResultMessage") = "Importado ok"

                            ' The log entry is tied to the new master id and copies the row's
                            ' final message.
                            BitacoraInfo.IdgMaestra = IdgMaestra
                            Row("IdgMaestra") = IdgMaestra
                            BitacoraInfo.Message = Row("ResultMessage")
                        End If

                    ElseIf Row("Version") = 3.2 Then
                        Dim gMaestraInfo As Facturak.Entity.CLS_gMaestraInfo = Core.BusinessLayer.CLS_IoXMLBAL.CreategMaestraObject(Row, CONFIG.SystemConnectionString)
                        Dim Comprobante As Facturak.EntityObjects.cfdv3_2.Comprobante = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(Row("FullFileName"))

                        If gMaestraInfo Is Nothing Then Throw New Exception("No he podido crear el objeto gMaestraInfo")

                        ' Unlike 2.2, version 3.2 also sets the discount and the ISH tax on the
                        ' master object before it is saved.
                        gMaestraInfo.Descuento = GetDescuento32(Comprobante)
                        Dim ReciboBAL = New CLS_ReciboBAL With {.ConnectionString = CONFIG.SystemConnectionString}


                        IoXMLBAL.SetImpuestoISH(gMaestraInfo, Comprobante)

                        If gMaestraInfo.Origen = "Recibos de Nómina" Then
                            Dim msg As String = ""
                            gMaestraInfo.ClaveNomina = ReciboBAL.Save(Row("FullFileName"), Comprobante, msg, gMaestraInfo.uuid)
                            gMaestraInfo.TipoNomina = Comprobante.Conceptos(0).descripcion

                            ' ReciboBAL.Save reports the payroll complement version through msg. A
                            ' value of "1.2" selects the 1.2 filler, and any other value uses the
                            ' older one.
                            If msg = "1.2" Then
                                ReciboBAL.FillgMaestraObjectWithRecibo12(gMaestraInfo, Row("FullFileName"))
                            Else
                                ReciboBAL.FillgMaestraObjectWithRecibo(gMaestraInfo, Row("FullFileName"))
                            End If

                        End If

                        Dim IdgMaestra As Integer = BAL.save(gMaestraInfo, Row("FullFileName"))

                        If IdgMaestra > 0 Then
                            Row("ResultMessage") = "Creando detalle.."
                            Dim Info As Facturak.Entity.CLS_gComprobanteInfo = _
                                Core.BusinessLayer.CLS_IoXMLBAL.CreategComprobanteObject(Row, IdgMaestra, "3.2")

                            If Info Is Nothing Then Throw New Exception("Se ha producido un error por lo que no he podido guardar la informacion del comprobante.")

                            gComprobanteBAL.Save(Info)

                            If Comprobante.Impuestos.Retenciones.Count > 0 Then
                                Dim gRetencionesInfoList As List(Of Facturak.Entity.CLS_gRetencionesInfo) = Core.BusinessLayer.CLS_IoXMLBAL.ImpuestosRetencionesComprobante(Row, IdgMaestra, "3.2")

                                For Each gRetencionesInfo In gRetencionesInfoList
                                    gRetencionesBAL.Save(gRetencionesInfo)
                                Next
                            End If

                            If Comprobante.Impuestos.Traslados.Count > 0 Then
                                ' Local transfers read from the XML are appended to the row-based
                                ' list, so both kinds are saved in the single loop below.
                                Dim ListaTraslados = IoXMLBAL.GetTrasladosLocales32(IdgMaestra, Comprobante)

                                Dim gTrasladosInfoList As List(Of Facturak.Entity.CLS_gTrasladosInfo) = Core.BusinessLayer.CLS_IoXMLBAL.ImpuestosTrasladosComprobante(Row, IdgMaestra, "3.2")

                                gTrasladosInfoList.AddRange(ListaTraslados)

                                For Each gTrasladosInfo In gTrasladosInfoList
                                    gTrasladosBAL.Save(gTrasladosInfo)
                                Next
                            End If


                            ' This runs for every 3.2 import, after the master exists, whether or
                            ' not the receipt branch set ClaveNomina.
                            ReciboBAL.ActualizarComprobanteIdXUUID(gMaestraInfo.ClaveNomina, gMaestraInfo.uuid)

                            ' ComplementoComercioExterior is form-level state, not read from this
                            ' row, and only its first element is saved. Each level is deleted
                            ' before it is saved, so re-importing replaces earlier children. For
                            ' example, 2 goods with 3 descriptions each give 1 + 2 + 6 saves.
                            If ComplementoComercioExterior IsNot Nothing Then
                                If ComplementoComercioExterior.Count > 0 Then
                                    'Guardar tambien en gMaestra el de comercio exterior
                                    Dim ComercioExteriorBAL = New CLS_gComercioExteriorBAL With {.ConnectionString = CONFIG.SystemConnectionString}
                                    ComplementoComercioExterior(0).OperacionId = IdgMaestra
                                    ComercioExteriorBAL.DeleteComercioExterior("ComercioExterior", IdgMaestra)
                                    Dim ComercioExteriorId = ComercioExteriorBAL.Save_ComercioExterior(ComplementoComercioExterior(0), IdgMaestra)
                                    'agregar mercancias y descripcion especificas
                                    If ComercioExteriorId > 0 Then
                                        ' Goods are saved only when the foreign-trade record got a
                                        ' positive id. Descriptions are saved only for goods that
                                        ' got a positive id.
                                        If ComplementoComercioExterior(0).Mercancias.Count > 0 Then
                                            ComercioExteriorBAL.DeleteComercioExterior("Mercancia", ComercioExteriorId)
                                            For Each Mercancia In ComplementoComercioExterior(0).Mercancias
                                                Mercancia.OperacionId = ComercioExteriorId
                                                Dim MercanciaId = ComercioExteriorBAL.Save_Mercancia(Mercancia, ComercioExteriorId)

                                                If MercanciaId > 0 AndAlso Mercancia.DescripcionesEspecificas.Count > 0 Then
                                                    ComercioExteriorBAL.DeleteComercioExterior("DescripcionEspecifica", MercanciaId)
                                                    For Each Descripcion In Mercancia.DescripcionesEspecificas
                                                        Descripcion.OperacionId = MercanciaId
                                                        ComercioExteriorBAL.Save_DescripcionEspecifica(Descripcion, MercanciaId)
                                                    Next
                                                End If
                                            Next
                                        End If
                                    End If

                                End If
                            End If

                            Row("ResultMessage") = "Importado ok"

                            BitacoraInfo.IdgMaestra = IdgMaestra
                            Row("IdgMaestra") = IdgMaestra
                            BitacoraInfo.Message = Row("ResultMessage")

                            ' And, not AndAlso, joins the two tests, but each side checks its own
                            ' DBNull first. Inside this branch Version is 3.2, so only the Origen
                            ' test can fail.
                            If (Not IsDBNull(Row("Origen")) AndAlso Not String.IsNullOrEmpty(Row("Origen"))) And (Not IsDBNull(Row("Version")) AndAlso Row("Version") <> 3.3) Then
                                ' The checkbox states are added in a fixed order (client,
                                ' supplier, worker, product, supplier product, worker product),
                                ' and FillAdditionalBooks receives them as a positional list.
                                Dim FieldsList As New List(Of Boolean)
                                FieldsList.Add(ClienteCheckEdit.Checked)
                                FieldsList.Add(ProveedorCheckEdit.Checked)
                                FieldsList.Add(TrabajadorCheckEdit.Checked)
                                FieldsList.Add(ProductoCheckEdit.Checked)
                                FieldsList.Add(ProdProveedorCheckEdit.Checked)
                                FieldsList.Add(ProdTrabajadorCheckEdit.Checked)

                                Dim AddBAL As New BusinessLayer.CLS_AdditionalComponentsBAL With {.ConnectionString = CONFIG.SystemConnectionString}
                                AddBAL.FillAdditionalBooks(Row("Origen"), Row("FullFileName"), FieldsList)
                            End If

                        End If
                    ElseIf Row("Version") = 3.3 Then
                        importar_comprobante3_3(Row, Counter, BitacoraInfo, ProcessedPath, ErrorPath)
                    End If


                    ' The SAT status check runs for every valid row that is not a duplicate. That
                    ' includes 3.3 rows, unknown versions and rows whose master save returned no
                    ' id.
                    If ChkEValidaEstatusSAT.Checked Then
                        ValidarDocumento(Row)
                    End If

                End If
            Else
                ' The duplicate message uses Serie and Folio; for example, Serie A and Folio 125
                ' give "Ya existe el comprobante A-125". IsValid 2 marks the row the same way a
                ' failure does.
                Row("ResultMessage") = String.Format("Ya existe el comprobante {0}-{1}", Row("Serie"), Row("Folio"))
                Row("IsValid") = 2
                BitacoraInfo.Message = Row("ResultMessage")
            End If

        Catch ex As Exception
            ' Every exception, including the explicit ones thrown above, ends here. Records
            ' already saved before the failure are not removed by this handler.
            Row("ResultMessage") = ex.Message
            Row("IsValid") = 2

            BitacoraInfo.Message = Row("ResultMessage")

            ' The error folder keeps the name of the file's immediate parent folder. For example,
            ' C:\entrada\Enero\f.xml with ErrorPath D:\err goes to D:\err\Enero under the name
            ' f.xml.
            Dim ErrorDirectoryPath As String = Path.Combine(ErrorPath, _
                                                        New IO.DirectoryInfo(IO.Path.GetDirectoryName(Row("FullFileName"))).Name)

            OrganizeFiles.CopyToDirectory(Row("FullFileName"), ErrorDirectoryPath, Path.GetFileName(Row("FullFileName")), True)
        Finally
            ' Runs after both success and failure, so the UI is refreshed before the next row.
            System.Windows.Forms.Application.DoEvents()
        End Try
    End Sub

End Class
End Namespace
