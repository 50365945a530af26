' Scans an input folder and all its subfolders for XML comprobantes, keeps those whose origin is
' "Recibos de Nómina", and appends one pipe-delimited line per payroll complement to a text file
' in the output folder. The two folder buttons fill the input and output boxes from one shared
' FolderBrowserDialog1. The Generar toolbar item checks that both boxes are filled, asks for
' confirmation and then runs GetDirectoryFiles. GetDirectoryFiles reads each file's version
' through GetVersionComprobante, loads it as a 3.3 or 3.2 object, and reads payroll dates and the
' stamp UUID from a DataSet. Each file runs in its own Try, so a failing file is skipped silently
' and the batch goes on.
Imports LORVAVEX.MINETRA.Satelites.Guardata
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports System.IO
Imports System.IO.Path
Imports System.Xml
Imports MinetraLogic
Imports DevExpress.Utils

Namespace Global.LORVAVEX.MINETRA.Satelites.Zalrevik.Forms
Public Class GenerarTxtNominaForm

    ''' <summary>
    ''' Both folder handlers use the same FolderBrowserDialog1, so the dialog opens on whichever
    ''' folder was last picked for either box. If the sender is not a ButtonEdit, TryCast yields
    ''' Nothing and the resulting exception is shown by the Catch below.
    ''' </summary>
    Private Sub DirSalidaButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles DirSalidaButtonEdit.ButtonClick
        Try
            If FolderBrowserDialog1.ShowDialog() = DialogResult.OK AndAlso Not String.IsNullOrEmpty(FolderBrowserDialog1.SelectedPath) Then
                Dim txtEdit As DevExpress.XtraEditors.ButtonEdit = TryCast(sender, DevExpress.XtraEditors.ButtonEdit)
                txtEdit.Text = FolderBrowserDialog1.SelectedPath
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message + vbNewLine + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' This handler matches the output-folder handler; only the box that receives the path differs.
    ''' </summary>
    Private Sub DirEntradaButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles DirEntradaButtonEdit.ButtonClick
        Try
            If FolderBrowserDialog1.ShowDialog() = DialogResult.OK AndAlso Not String.IsNullOrEmpty(FolderBrowserDialog1.SelectedPath) Then
                Dim txtEdit As DevExpress.XtraEditors.ButtonEdit = TryCast(sender, DevExpress.XtraEditors.ButtonEdit)
                txtEdit.Text = FolderBrowserDialog1.SelectedPath
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message + vbNewLine + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' bEnableEvents blocks re-entry. GetDirectoryFiles calls Application.DoEvents, so a second
    ''' click could otherwise start a nested run while the first is still writing. Finally restores
    ''' the flag and the cursor even when processing throws. If either box is empty, the click does
    ''' nothing and shows no message.
    ''' </summary>
    Private Sub GenerarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GenerarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim oDirectorioEntrada As String = DirEntradaButtonEdit.Text
                If Not String.IsNullOrEmpty(oDirectorioEntrada) AndAlso Not String.IsNullOrEmpty(DirSalidaButtonEdit.Text) Then
                    If (MessageBox.Show(String.Format("Desea Importar de la carpeta seleccionada ?" & vbNewLine & "{0}", oDirectorioEntrada.Trim), "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes) Then
                        GetDirectoryFiles(oDirectorioEntrada, False)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message + vbNewLine + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Any exception outside the per-file Try, such as a missing directory in GetFiles, a missing
    ''' company record or an unwritable output path, propagates to the Generar handler's message
    ''' box.
    ''' </summary>
    Private Sub GetDirectoryFiles(ByVal Directory As String, MoveXML As Boolean)
        Dim oDirectorio As DirectoryInfo = New DirectoryInfo(Directory)
        Dim oFilesInfo As FileInfo() = oDirectorio.GetFiles("*.xml", SearchOption.AllDirectories)

        SetProgramMessage("Obteniendo información del directorio...")

        Dim oFacturakBal As New CLS_CompaniaBAL
        Dim FacturakInfo As CLS_CompaniaInfo
        FacturakInfo = oFacturakBal.GetCompaniaInfo()
        Dim oMaestraBal As New CLS_gMaestraBAL
        Dim oMaestraInfo As New CLS_gMaestraInfo

        ' The output is opened in append mode, so reruns add lines to an existing file. The name
        ' format appends a second extension: output "C:\out" with Rfc "R1" gives
        ' "C:\out\R1_nomina.txt.txt". Unicode encoding writes UTF-16 text.
        Dim file As New StreamWriter(String.Format("{0}\{1}_{2}.txt", DirSalidaButtonEdit.Text, FacturakInfo.Rfc, "nomina.txt"), True, System.Text.Encoding.Unicode)
        progressBar.Minimum = 0
        ' The maximum is one above the file count, so with 10 files the bar ends at 10 of 11
        ' steps.
        progressBar.Maximum = oFilesInfo.Count + 1
        progressBar.Step = 1
        Dim fileCount As Integer = 0
        lblFiles.Text = String.Format("{0} de {1}", fileCount, oFilesInfo.Count)
        Dim uuid As String = String.Empty
        Dim ds As DataSet = Nothing
        Dim resultFile() As String = Nothing
        Dim strLine As String

        For Each oFiles In oFilesInfo
            Dim oSATBal As CLS_IoXMLBAL
            ' Each file gets a fresh BAL instance, which carries the company info read once above.
            oSATBal = New CLS_IoXMLBAL With {.FacturakInfo = FacturakInfo}

            Dim ofile_ As String = oFiles.FullName

            Try
                If oSATBal.IsValid(ofile_) Then
                    Dim oComprobante As New Facturak.EntityObjects.cfdv3_3.Comprobante
                    Dim oBadComprobante As New Facturak.EntityObjects.cfdv3_2.Comprobante

                    ' oMaestraInfo is created once and reused for every file, so its XML and
                    ' Origen are overwritten on each iteration rather than reset.
                    oMaestraInfo.XML = oSATBal.ReadTextFile(ofile_, Nothing)
                    Dim oComprobanteInfo As New CLS_gComprobanteInfo
                    oComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(Nothing, oMaestraInfo, 0)
                    ' Any version other than exactly "3.3" is loaded with the 3.2 parser.
                    Dim strVersion As String = GetVersionComprobante(oMaestraInfo.XML)
                    If strVersion = "3.3" Then
                        oComprobante = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(ofile_)
                        oMaestraInfo.Origen = oSATBal.GetComprobanteOrigen3_3(oComprobante)
                    Else
                        oBadComprobante = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(ofile_)
                        oMaestraInfo.Origen = oSATBal.GetComprobanteOrigen(oBadComprobante)
                    End If

                    Dim oReciboBAL As New CLS_ReciboBAL
                    Dim oCfdv32 As New Facturak.EntityObjects.cfdv3_2.Comprobante
                    Dim oNomina As New List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)
                    Dim oNom As New CFDLib.Entities.NominaEntity

                    ' Only this exact origin text produces output; every other valid file is
                    ' counted but writes nothing.
                    If oMaestraInfo.Origen = "Recibos de Nómina" Then
                        If strVersion = "3.3" Then
                            ' A 3.3 comprobante is copied field by field into a 3.2 object, so the
                            ' line-building code below works on one shape for both versions. The
                            ' complement's raw Any content is shared rather than rebuilt.
                            oCfdv32.Complemento = New Facturak.EntityObjects.cfdv3_2.ComprobanteComplemento
                            oCfdv32.Complemento.Any = oComprobante.Complemento.Any

                            oCfdv32.Emisor = New Facturak.EntityObjects.cfdv3_2.ComprobanteEmisor
                            oCfdv32.Emisor.rfc = oComprobante.Emisor.Rfc
                            oCfdv32.Emisor.nombre = oComprobante.Emisor.Nombre
                            oCfdv32.Receptor = New Facturak.EntityObjects.cfdv3_2.ComprobanteReceptor
                            oCfdv32.Receptor.rfc = oComprobante.Receptor.Rfc
                            oCfdv32.Receptor.nombre = oComprobante.Receptor.Nombre
                            ' The 3.3 receptor has no address, so every address field is set to an
                            ' empty string.
                            oCfdv32.Receptor.Domicilio = New Facturak.EntityObjects.cfdv3_2.t_Ubicacion
                            oCfdv32.Receptor.Domicilio.calle = ""
                            oCfdv32.Receptor.Domicilio.noExterior = ""
                            oCfdv32.Receptor.Domicilio.noInterior = ""
                            oCfdv32.Receptor.Domicilio.referencia = ""
                            oCfdv32.Receptor.Domicilio.colonia = ""
                            oCfdv32.Receptor.Domicilio.localidad = ""
                            oCfdv32.Receptor.Domicilio.municipio = ""
                            oCfdv32.Receptor.Domicilio.estado = ""
                            oCfdv32.Receptor.Domicilio.pais = ""
                            oCfdv32.Receptor.Domicilio.codigoPostal = ""
                            oCfdv32.serie = oComprobante.Serie
                            oCfdv32.folio = oComprobante.Folio
                            oCfdv32.Moneda = oComprobante.Moneda
                            oCfdv32.TipoCambio = oComprobante.TipoCambio.ToString
                            oCfdv32.metodoDePago = oComprobante.MetodoPago
                            oCfdv32.condicionesDePago = oComprobante.CondicionesDePago
                            oCfdv32.formaDePago = oComprobante.FormaPago
                            oCfdv32.subTotal = oComprobante.SubTotal
                            oCfdv32.total = oComprobante.Total
                            oCfdv32.Conceptos = New List(Of Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto)
                            ' ClaveUnidad from 3.3 is placed in the 3.2 unidad field.
                            For Each oConcepto As Facturak.EntityObjects.cfdv3_3.ComprobanteConcepto In oComprobante.Conceptos
                                Dim oComConcepto As New Facturak.EntityObjects.cfdv3_2.ComprobanteConcepto
                                oComConcepto.cantidad = oConcepto.Cantidad
                                oComConcepto.descripcion = oConcepto.Descripcion
                                oComConcepto.importe = oConcepto.Importe
                                oComConcepto.noIdentificacion = oConcepto.NoIdentificacion
                                oComConcepto.unidad = oConcepto.ClaveUnidad
                                oComConcepto.valorUnitario = oConcepto.ValorUnitario
                                oCfdv32.Conceptos.Add(oComConcepto)
                            Next

                            oCfdv32.Conceptos(0).descripcion = oComprobante.Conceptos(0).Descripcion
                        Else
                            oCfdv32 = oBadComprobante
                        End If
                        ' The file is read a second time as a DataSet so the Nomina and
                        ' TimbreFiscalDigital elements can be reached as tables by element name.
                        ds = New DataSet
                        ds.ReadXml(ofile_)
                        If (Not ds Is Nothing) And ds.Tables.Contains("Nomina") And ds.Tables("Nomina").Rows.Count > 0 Then
                            uuid = String.Empty
                            ' uuid is cleared for each file and stays empty when the file has no
                            ' TimbreFiscalDigital table. Otherwise it takes the first row's UUID.
                            If (Not ds.Tables("TimbreFiscalDigital") Is Nothing) Then
                                uuid = CStr(ds.Tables("TimbreFiscalDigital").Rows(0)("UUID"))
                            End If
                            ' Without a Version column on Nomina, no line is written for the file.
                            ' Version "1.2" can yield several payroll entities, each giving its
                            ' own line. Any other version is read from the file as a single
                            ' entity.
                            If (ds.Tables("Nomina").Columns.Contains("Version")) Then
                                If (ds.Tables("Nomina").Rows(0)("Version").ToString() = "1.2") Then
                                    oNomina = oReciboBAL.CreateNomina12Object3_3_List(ds, oCfdv32)
                                    For Each nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity In oNomina
                                        ' The key joins the receptor RFC, the three payroll dates
                                        ' as yyyyMMdd, and the total in cents. For example, a
                                        ' total of 1500.25 becomes "150025", and with receptor
                                        ' "R1" and all dates on 2020-01-15 the key is
                                        ' "R1202001152020011520200115150025". Math.Round uses
                                        ' banker's rounding at exact halves.
                                        resultFile = New String() {oCfdv32.Receptor.rfc,
                        nomina.FechaInicialPago.ToString("yyyyMMdd"),
                        nomina.FechaFinalPago.ToString("yyyyMMdd"),
                        nomina.FechaPago.ToString("yyyyMMdd"),
                        CStr(Math.Round(oCfdv32.total * 100, 0))}
                                        ' The line has eleven fields: emisor RFC, receptor RFC,
                                        ' receptor name, serie, folio, start date, end date,
                                        ' payment date, total, UUID and key. The three middle
                                        ' dates are concatenated with the current culture's
                                        ' default date format, unlike the fixed yyyyMMdd form
                                        ' inside the key.
                                        strLine = oCfdv32.Emisor.rfc & "|" & oCfdv32.Receptor.rfc & "|" & oCfdv32.Receptor.nombre & "|" & oCfdv32.serie & "|" & oCfdv32.folio & "|" &
                        nomina.FechaInicialPago & "|" &
                        nomina.FechaFinalPago & "|" &
                        nomina.FechaPago & "|" &
                        oCfdv32.total & "|" & uuid & "|" & String.Format("{0}{1}{2}{3}{4}", resultFile)
                                        file.WriteLine(strLine)
                                    Next
                                Else
                                    ' This branch builds the same eleven-field line as the 1.2
                                    ' branch, but from one entity that CreateNominaObject3_3 reads
                                    ' from the file path.
                                    oNom = oReciboBAL.CreateNominaObject3_3(ofile_)
                                    resultFile = New String() {oCfdv32.Receptor.rfc,
                        oNom.FechaInicialPago.ToString("yyyyMMdd"),
                        oNom.FechaFinalPago.ToString("yyyyMMdd"),
                        oNom.FechaPago.ToString("yyyyMMdd"),
                        CStr(Math.Round(oCfdv32.total * 100, 0))}
                                    strLine = oCfdv32.Emisor.rfc & "|" & oCfdv32.Receptor.rfc & "|" & oCfdv32.Receptor.nombre & "|" & oCfdv32.serie & "|" & oCfdv32.folio & "|" &
                        oNom.FechaInicialPago & "|" &
                        oNom.FechaFinalPago & "|" &
                        oNom.FechaPago & "|" &
                        oCfdv32.total & "|" & uuid & "|" & String.Format("{0}{1}{2}{3}{4}", resultFile)
                                    file.WriteLine(strLine)
                                End If
                            End If
                        End If
                    End If

                End If
            Catch ex As Exception

            End Try
            ' Every file advances the counter and progress bar, including invalid files, files
            ' from other origins and files whose processing threw.
            fileCount += 1
            lblFiles.Text = String.Format("{0} de {1}", fileCount, oFilesInfo.Count)
            progressBar.PerformStep()
            ' DoEvents lets the label and the bar repaint during the loop. This pumping is why the
            ' Generar handler guards against re-entry.
            Application.DoEvents()

            ' ds still holds the previous file's DataSet when the current file did not reach the
            ' ReadXml step. Disposing it again at that point has no further effect.
            If Not ds Is Nothing Then
                ds.Dispose()
            End If

            If Not resultFile Is Nothing Then
                resultFile = Nothing
            End If
            Application.DoEvents()
        Next

        ' Closing flushes the buffered lines to disk. The success message appears even when every
        ' file was skipped.
        file.Close()
        MessageBox.Show("Proceso terminado con exito", "Mensaje")
    End Sub

    ''' <summary>
    ''' Parses the XML text into a DataSet and returns the Version value from the first row of the
    ''' Comprobante table. A missing table or column throws, and because the only caller runs this
    ''' inside its per-file Try, such a file is skipped.
    ''' </summary>
    Private Function GetVersionComprobante(ByVal XML As String) As String
        Dim ds As DataSet
        ds = New DataSet
        Dim oReader As New XmlTextReader(New StringReader(XML))
        ' Prohibiting DTD processing makes a document that contains a DOCTYPE fail with an
        ' XmlException instead of being expanded.
        oReader.DtdProcessing = DtdProcessing.Prohibit
        ds.ReadXml(oReader)
        Return ds.Tables("Comprobante").Rows(0)("Version").ToString()
    End Function
End Class
End Namespace
