' Reads CFDI invoice XML text, strips Addenda nodes, builds the all-text tables used by the
' importer, and moves invoices identified by uuid into the Guardata master, voucher, tax, payment
' and log records. StartImportation and Save_Pago each open one CLS_SqlCommandWithTransaction per
' document. Each loads the voucher with GetComprobanteInfo and only refreshes the voucher table
' and logs when the document is already stored. Otherwise it saves the master record, writes its
' XML to FacturaPDF.xml in the current directory for the file-based loaders, and saves the derived
' records. GetAddendaNode feeds both RemoveAddendaNode and ValidarDocumento, which detach the node
' it returns from the document it parsed. Errors are wrapped with a method-name prefix and
' rethrown, except in the import loops, where they roll back and go to the log.
Imports System.Xml
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CFDI.v40
Imports LORVAVEX.MINETRA.Contabilidad.Core
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports ThoughtWorks.QRCode.Codec
Imports System.Drawing.Bitmap
Imports System.Drawing.Imaging
Imports System.Xml.Serialization
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Core
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataAccessLayer.Guardata
Imports MinetraData
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.cfdv3_3
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CFDI.v32.v33
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer


Namespace BusinessLayer
    Partial Public Class CLS_IoXMLBAL

#Region "Facturas electronicas"
        ''' <summary>
        ''' Reads FileName as UTF-8 text (code page 65001), collapses runs of spaces and spaces out
        ''' each NumeroPedimento value, so the returned text can differ from the file. Any failure,
        ''' a missing file included, is rethrown as a plain Exception with a
        ''' CLS_FileAccess.ReadTextFile prefix and without the original stack trace.
        ''' </summary>
        Public Function ReadTextFile(ByVal FileName As String,
                                    Optional ByVal Encoding As System.Text.Encoding = Nothing) As String
            Try
                Dim CFile As String = String.Empty
                Using reader As New StreamReader(FileName, System.Text.Encoding.GetEncoding(65001))
                    CFile = reader.ReadToEnd
                End Using
                ' Each Replace pass shortens runs of spaces, so the loop repeats until no two
                ' adjacent spaces remain; five spaces become three, then two, then one. This also
                ' touches attribute values and text nodes.
                While CFile.Contains("  ")
                    CFile = CFile.Replace("  ", " ")
                End While
                ' Index starts at 0, so the first search inside the loop finds the same match as
                ' pos.
                Dim Index, pos As Integer
                pos = CFile.IndexOf("NumeroPedimento=""")
                While pos <> -1
                    ' The pattern NumeroPedimento=" is 17 characters long, so adding 18 points at
                    ' the second character of the attribute value; for a match at position 100 the
                    ' value starts at 117 and Index is 118.
                    Index = (CFile.IndexOf("NumeroPedimento=""", Index)) + 18
                    ' Spaces go in at Index+2, Index+6 and Index+12, each offset counted after the
                    ' earlier insert, so an unspaced value comes out in groups of 3, 3 and 4
                    ' characters followed by the rest.
                    CFile = CFile.Insert(Index + 2, " ")
                    CFile = CFile.Insert(Index + 6, " ")
                    CFile = CFile.Insert(Index + 12, " ")
                    ' Searching from Index, which lies past the current match, moves on to the
                    ' next occurrence and ends the loop when none is left (-1).
                    pos = CFile.IndexOf("NumeroPedimento=""", Index)
                End While

                Return CFile
            Catch ex As Exception
                Dim mensaje As String = String.Format("CLS_FileAccess.ReadTextFile: {0}", ex.Message)
                Throw New Exception(mensaje)
            End Try
        End Function

        ''' <summary>
        ''' remueve el nodo addenda del objeto comprobanteInfo
        ''' </summary>
        ''' <param name="ComprobanteInfo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function RemoveAddendaNode(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
            ' Returns True after rewriting CFDXML without the addenda. When no qualifying Addenda
            ' child is found, the Try falls through and the function returns the Boolean default
            ' False, leaving CFDXML untouched. Errors coming from GetAddendaNode already carry
            ' that method's prefix, so after this Catch they carry two.
            Try
                If ComprobanteInfo IsNot Nothing AndAlso Not String.IsNullOrEmpty(ComprobanteInfo.CFDXML) Then
                    'Contenido
                    Dim addendaNode As XmlNode = GetAddendaNode(ComprobanteInfo.CFDXML)
                    If addendaNode IsNot Nothing Then
                        Dim papa As XmlNode = addendaNode.ParentNode
                        ' The node belongs to the document GetAddendaNode parsed, not to anything
                        ' held by ComprobanteInfo, so the XML written back is that parsed copy,
                        ' which also has every Antigüedad spelled Antiguedad.
                        Dim elpapa As XmlDocument = papa.OwnerDocument
                        papa.RemoveChild(addendaNode)
                        Dim sw As New StringWriter()
                        Dim writer As New XmlTextWriter(sw)
                        ' WriteTo sends the whole modified document, declaration included when
                        ' present, through the XmlTextWriter into the StringWriter that becomes
                        ' the new CFDXML.
                        elpapa.WriteTo(writer)
                        ComprobanteInfo.CFDXML = sw.ToString()
                        Return True
                    End If
                Else
                    Throw New Exception("El comprobante no tiene Contenido.")
                End If
            Catch ex As Exception
                Dim preMessage As String = String.Format("CLS_AddendaBAL.DeleteAddendaNodeFromCFD: {0}", ex.Message)
                Console.WriteLine(preMessage)
                Throw New Exception(preMessage)
            End Try
        End Function

        ''' <summary>
        ''' obtiene el nodo de addenda de una cadena xml
        ''' </summary>
        ''' <param name="CFDXML"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetAddendaNode(ByVal CFDXML As String) As XmlNode
            ' Parses CFDXML into a fresh XmlDocument and returns the first direct child of the
            ' root whose name contains Addenda and that has child nodes. The match is
            ' case-sensitive and works on prefixed names such as cfdi:Addenda. An empty Addenda
            ' element is skipped, and Nothing is returned when no child qualifies. The returned
            ' node stays attached to its parsed document, which lets callers detach it through
            ' ParentNode.
            Dim addendaNode As XmlNode = Nothing
            Try
                If Not String.IsNullOrEmpty(CFDXML) Then
                    'Contenido 
                    'Hack para el caso de Antigüedad/Antigüedad
                    CFDXML = CFDXML.Replace("Antigüedad", "Antiguedad")
                    ' Because the replacement ran on the string first, this document, and any XML
                    ' later serialized from it, uses the unaccented spelling everywhere.
                    Dim xDoc As New XmlDocument
                    Try
                        xDoc.LoadXml(CFDXML)
                    Catch ex As Exception
                        ' The parser's own message and position are dropped; callers see only this
                        ' fixed text behind the method prefix.
                        Throw New Exception("GetAddendaNode: Error al intentar cargar el XML...")
                    End Try
                    If xDoc IsNot Nothing AndAlso xDoc.DocumentElement IsNot Nothing Then
                        Dim root As XmlNode = xDoc.DocumentElement
                        ' A root element with no children is rejected as invalid instead of
                        ' yielding Nothing.
                        If root IsNot Nothing AndAlso root.ChildNodes IsNot Nothing AndAlso _
                        root.ChildNodes.Count > 0 Then
                            For Each node As XmlNode In root.ChildNodes
                                If InStr(node.Name, "Addenda", CompareMethod.Binary) > 0 AndAlso node.HasChildNodes Then
                                    addendaNode = node
                                    Exit For
                                End If
                            Next
                        Else
                            Throw New Exception("El XML no es válido.")
                        End If
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                ' Every error, including the ones thrown above, is rewrapped here, so messages
                ' reaching callers begin with CLS_AddendaBAL.GetAddendaNode.
                Dim preMessage As String = String.Format("CLS_AddendaBAL.GetAddendaNode: {0}", ex.Message)
                Console.WriteLine(preMessage)
                Throw New Exception(preMessage)
            End Try
            Return addendaNode
        End Function

        ''' <summary>
        ''' Estandarizaca DataTable del importador
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function CreateSourceTable() As DataTable
            ' Builds an empty table with the 29 columns listed below. No DataType is given, so
            ' every column uses the default String type, and values such as Total or IsValid are
            ' stored as text.
            Dim Dt As New DataTable
            Dim Columns() As String = {"FechaFacturacion",
            "FechaTimbrado",
            "IsValid",
            "Origen",
            "uuid",
            "Serie",
            "RFCEmisor",
            "RFCReceptor",
            "RazonSocialEmisor",
            "RazonSocialReceptor",
            "Subtotal",
            "FullFileName",
            "Iva",
            "Total",
            "XML",
            "Folio",
            "TipoComprobante",
            "ResultMessage",
            "FileName",
            "IdBitacora",
            "Anio",
            "Mes",
            "Moneda",
            "TipoCambio",
            "Sucursal",
            "Version",
            "FormaDePago",
            "MetodoDePago",
            "IdgMaestra"}
            For Each column As String In Columns
                Dim dc As New DataColumn(column)
                Dt.Columns.Add(dc)
            Next
            Return Dt
        End Function
        Private Function CreateSourceTableAndStatus() As DataTable
            ' Same columns in the same order as CreateSourceTable, plus Cancelado and RFCEmpresa
            ' at the end, for 31 in all. Positional access to the first 29 columns therefore works
            ' on either table.
            Dim Dt As New DataTable
            Dim Columns() As String = {"FechaFacturacion",
            "FechaTimbrado",
            "IsValid",
            "Origen",
            "uuid",
            "Serie",
            "RFCEmisor",
            "RFCReceptor",
            "RazonSocialEmisor",
            "RazonSocialReceptor",
            "Subtotal",
            "FullFileName",
            "Iva",
            "Total",
            "XML",
            "Folio",
            "TipoComprobante",
            "ResultMessage",
            "FileName",
            "IdBitacora",
            "Anio",
            "Mes",
            "Moneda",
            "TipoCambio",
            "Sucursal",
            "Version",
            "FormaDePago",
            "MetodoDePago",
            "IdgMaestra",
            "Cancelado",
            "RFCEmpresa"}
            For Each column As String In Columns
                Dim dc As New DataColumn(column)
                Dt.Columns.Add(dc)
            Next
            Return Dt
        End Function
        ''' <summary>
        ''' Takes the header Descuento and, only when it is zero, replaces it with the sum of each
        ''' concept's positive Descuento. A header of 0 with concepts of 10 and 5.5 gives 15.5,
        ''' while a header of 3 is returned as is. The sum is kept as Double and converted to
        ''' Decimal on return.
        ''' </summary>
        Private Function GetDescuento33(ByVal Comprobante As Global.LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante) As Decimal
            Dim Descuento As Double = Comprobante.Descuento
            If (Descuento = 0) Then
                For c As Integer = 0 To Comprobante.Conceptos.Count - 1
                    Descuento += If(Comprobante.Conceptos(c).Descuento > 0, CDbl(Comprobante.Conceptos(c).Descuento), 0)
                Next
            End If
            Return Descuento
        End Function
        ''' <summary>
        ''' Returns only the version 3.2 header descuento, with no fallback to the concept lines.
        ''' </summary>
        Private Function GetDescuento32(ByVal Comprobante As Global.LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante) As Decimal
            Dim Descuento As Double = Comprobante.descuento
            Return Descuento
        End Function
        ''' <summary>
        ''' función para validar el documento
        ''' </summary>
        ''' <param name="Row"></param>
        ''' <remarks></remarks>
        Private Sub ValidarDocumento(ByVal Row As DataRow)
            ' Stops before touching the row unless a company with a nonzero Id is configured.
            Dim bal As New CLS_CompaniaBAL
            Dim compania As CLS_CompaniaInfo = bal.GetCompaniaInfo
            If compania Is Nothing OrElse compania.Id = 0 Then
                Throw New Exception("No tiene una empresa configurada.")
            End If
            Dim dALgMaestra As New CLS_gMaestraBAL
            Dim gMaestra As CLS_gMaestraInfo
            ' A Nothing result from CreategMaestraObject makes the rest of the method a no-op.
            gMaestra = CreategMaestraObject(Row)
            If (gMaestra IsNot Nothing) Then
                ' Row must carry a num_doc column; its value becomes the master ID used when the
                ' status change is saved.
                gMaestra.ID = Row("num_doc")
                Dim Vigente As Boolean = True
                Dim _canceladaNodeTrigger As Boolean = False
                Dim contCanceladas As Integer = 0, contVigentes As Integer = 0, contNoValida As Integer = 0
                Dim clsgMaestraBAL As New CLS_gMaestraBAL
                Dim xml As New XmlDocument
                Dim datos As New DataSet
                xml.LoadXml(gMaestra.XML)

                Dim oReader As XmlNodeReader
                ' This variable holds the Addenda node itself. GetAddendaNode reparses
                ' xml.InnerXml, so the node belongs to a separate copy, and removing it leaves xml
                ' unchanged.
                Dim XMLSinAddenda As XmlNode = GetAddendaNode(xml.InnerXml)
                If XMLSinAddenda IsNot Nothing Then
                    Dim papa As XmlNode = XMLSinAddenda.ParentNode
                    Dim elpapa As XmlDocument = papa.OwnerDocument
                    papa.RemoveChild(XMLSinAddenda)
                    Dim sw As New StringWriter()
                    Dim writer As New XmlTextWriter(sw)
                    elpapa.WriteTo(writer)
                    ' The Addenda's parent is the root element of that copy, so the reader walks
                    ' the comprobante without the addenda; when no addenda exists, the original
                    ' document is read instead.
                    oReader = New XmlNodeReader(papa)
                Else
                    oReader = New XmlNodeReader(xml)
                End If
                ' ReadXml infers tables from the element structure; row 0 of Tables(0) must carry
                ' a total column, or the lookup below throws.
                datos.ReadXml(oReader)
                Dim dtConsulta As New DataTable
                dtConsulta = datos.Tables(0)

                ' The total text converts implicitly to Decimal; a missing column or a non-numeric
                ' value throws straight out of the method, since no Try surrounds it.
                Dim total As Decimal = dtConsulta.Rows(0).Item("total").ToString()

                Dim gComprobanteBAL = New CLS_gComprobanteBAL
                Dim clsGMaestra = New CLS_gMaestraBAL
                Dim estatus As String = ""

                If estatus = "VIGENTE" Or estatus = "CANCELADO" Then
                    _canceladaNodeTrigger = True
                    If estatus = "VIGENTE" Then Vigente = True
                    If estatus = "CANCELADO" Then Vigente = False
                End If
                ' Both status values mark the record valid and differ only in Cancelado and
                ' Informacion; either way the change is persisted through
                ' ActualizarFechaCambioEstatus.
                If _canceladaNodeTrigger Then
                    If Not Vigente Then 'el estatus de cancelado
                        contCanceladas += 1
                        gMaestra.Cancelado = True
                        gMaestra.Informacion = "Cancelado"
                        gMaestra.IsValid = True
                    Else
                        gMaestra.Cancelado = False
                        gMaestra.Informacion = "Documento Válido."
                        gMaestra.IsValid = True
                    End If
                    Dim resultado As Integer = 0
                    resultado = CInt(clsGMaestra.ActualizarFechaCambioEstatus(gMaestra))
                Else
                    'No viene el estatus de cancelado la nueva validación del SAT esta pendiente
                    contNoValida += 1
                End If
                ' Lets the Windows Forms message loop handle pending events, keeping the UI
                ' responsive when this runs once per row.
                Application.DoEvents()
            End If
        End Sub

#End Region

        Partial Public Class CLS_Interface2GuardataCore
#Region "Variables"
            Private ExistBookDataSet As CLS_BookDataset
#End Region


#Region "Métodos"
            ''' <summary>
            ''' Imports each uuid of the semicolon-separated list and returns a Hashtable that maps
            ''' each uuid that failed to its error message, so an empty table means every entry went
            ''' through. A failure outside the per-uuid handling, such as a null ListUUID, makes it
            ''' return Nothing instead.
            ''' </summary>
            Public Function StartImportation(ByVal ListUUID As String, _
                                             ByVal ConnectionString As String, _
                                             ByVal Origen As String) As Hashtable
                Try
                    Dim FacturasRowError As New Hashtable
                    ' Entries are neither trimmed nor filtered, so a trailing semicolon or a space
                    ' after one yields an entry that is processed like any other uuid.
                    Dim VectorUUID() As String = ListUUID.Split(";")
                    Dim bal As New CLS_gMaestraBAL
                    Dim gMaestra As CLS_gMaestraInfo
                    Dim bitBal As New CLS_BitacoraBAL
                    Dim bitacoraInfo As New CLS_BitacoraInfo
                    Dim clsgComprobanteBAL As New CLS_gComprobanteBAL
                    Dim gComprobanteInfo As New CLS_gComprobanteInfo
                    Dim clsgTrasladosBAL As New CLS_gTrasladosBAL
                    Dim clsgRetencionesBAL As New CLS_gRetencionesBAL
                    For Each uuid In VectorUUID
                        Dim ComprobanteInfo As New CLS_ComprobanteInfo
                        bitacoraInfo = New CLS_BitacoraInfo
                        ' A new transaction for each uuid means a failure rolls back only that
                        ' document, while earlier commits stay.
                        Dim sqlTrans As New CLS_SqlCommandWithTransaction(ConnectionString)
                        Try

                            ComprobanteInfo = GetComprobanteInfo(Origen, uuid, sqlTrans)
                            'Comprobante de Formas de Pago
                            Dim FormaDePago = String.Empty
                            Dim MetodoDePago = String.Empty
                            Dim LugarExpedicion = String.Empty
                            ' Payment form, method and place come first from the operation linked
                            ' to the voucher's folio series. Any failure here is swallowed and
                            ' simply leaves the values blank for the fallback below.
                            Try
                                Dim serieInfo = New CLS_SerieBAL().GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                                Dim operacionnInfo = New CLS_OperacionBAL().GetOperacion(serieInfo, ComprobanteInfo.OperationId)
                                If Not IsNothing(operacionnInfo) Then
                                    FormaDePago = operacionnInfo.FormaPago
                                    MetodoDePago = operacionnInfo.MetodoPago
                                    LugarExpedicion = ComprobanteInfo.LugarExpedicion
                                End If
                            Catch ex As Exception

                            End Try
                            ' Only blank values are filled from the deserialized CFDI. Version 3.2
                            ' supplies formaDePago and metodoDePago, and 3.3 supplies FormaPago
                            ' and MetodoPago. Any other version string leaves them as they are.
                            If String.IsNullOrWhiteSpace(FormaDePago) OrElse
                                    String.IsNullOrWhiteSpace(MetodoDePago) OrElse
                                    String.IsNullOrWhiteSpace(LugarExpedicion) Then
                                Select Case ComprobanteInfo.Version.ToString
                                    Case "3.2"
                                        Dim objComprobante32 As New Facturak.EntityObjects.cfdv3_2.Comprobante
                                        objComprobante32 = Facturak.EntityObjects.cfdv3_2.Comprobante.Deserialize(ComprobanteInfo.CFDXML)
                                        If String.IsNullOrWhiteSpace(FormaDePago) Then
                                            FormaDePago = objComprobante32.formaDePago
                                        End If
                                        If String.IsNullOrWhiteSpace(MetodoDePago) Then
                                            MetodoDePago = objComprobante32.metodoDePago
                                        End If
                                        If String.IsNullOrWhiteSpace(LugarExpedicion) Then
                                            LugarExpedicion = objComprobante32.LugarExpedicion
                                        End If
                                    Case "3.3"
                                        Dim objComprobante33 As New Facturak.EntityObjects.cfdv3_3.Comprobante
                                        objComprobante33 = Facturak.EntityObjects.cfdv3_3.Comprobante.Deserialize(ComprobanteInfo.CFDXML)
                                        If String.IsNullOrWhiteSpace(FormaDePago) Then
                                            FormaDePago = objComprobante33.FormaPago
                                        End If
                                        If String.IsNullOrWhiteSpace(MetodoDePago) Then
                                            MetodoDePago = objComprobante33.MetodoPago
                                        End If
                                        If String.IsNullOrWhiteSpace(LugarExpedicion) Then
                                            LugarExpedicion = objComprobante33.LugarExpedicion
                                        End If
                                End Select
                            End If
                            ' A stored master with an ID above zero counts as already imported.
                            ' The voucher table is still refreshed and committed, but no new
                            ' records are written, and the log says the document exists.
                            gMaestra = bal.GetEntityObjectsByUUID(uuid, sqlTrans)

                            If gMaestra IsNot Nothing AndAlso gMaestra.ID > 0 Then
                                bitacoraInfo = FillBitacoraObject(gMaestra)
                                bitacoraInfo.Message = "Ya existe el comprobante"
                                UpdateComprobanteTable(ComprobanteInfo, Origen, sqlTrans)

                                sqlTrans.CommitTransaction()
                                Application.DoEvents()
                            Else
                                UpdateComprobanteTable(ComprobanteInfo, Origen, sqlTrans)
                                gMaestra = FillgMaestraObject(ComprobanteInfo, Origen, ConnectionString)
                                ' The payment form from FillgMaestraObject is kept unless it is
                                ' missing or not above zero; in that case the values found above
                                ' replace both form and method. LugarExpedicion is always
                                ' overwritten.
                                If gMaestra.FormaDePago Is Nothing OrElse
                               CDbl(gMaestra.FormaDePago) <= 0 Then

                                    gMaestra.FormaDePago = FormaDePago
                                    gMaestra.MetodoDePago = MetodoDePago
                                End If
                                gMaestra.LugarExpedicion = LugarExpedicion
                                gMaestra.ID = bal.Save(gMaestra,,, ConnectionString)

                                ' Payment handling runs only after a save that returned a positive
                                ' ID, and only when TipoComprobante reads PAGO in any letter case.
                                If gMaestra.ID > 0 Then
                                    If gMaestra.TipoComprobante.ToUpper = "PAGO" Then
                                        Save_Pago_Guardata(Origen, ConnectionString, gMaestra.ID, ComprobanteInfo.UUID, gMaestra.XML)
                                    End If
                                End If

                                bitacoraInfo = FillBitacoraObject(gMaestra)
                                ' The saved XML is written to FacturaPDF.xml in the current
                                ' directory because the loaders below receive it as a file named
                                ' in a DataRow's FullFileName column; the one-row table exists
                                ' only to supply that row.
                                Dim xmlFrom40 As New XmlDocument
                                xmlFrom40.LoadXml(gMaestra.XML)
                                xmlFrom40.Save(Path.Combine(System.Environment.CurrentDirectory, "FacturaPDF.xml"))

                                Dim row As DataRow
                                Dim xTabla As New DataTable
                                xTabla.Columns.Add("FullFileName")
                                row = xTabla.NewRow
                                row("FullFileName") = Path.Combine(System.Environment.CurrentDirectory, "FacturaPDF.xml")
                                xTabla.Rows.Add(row)

                                'Se tiene que tomar en cuenta la version
                                If ComprobanteInfo.Version = "3.3" Then
                                    gComprobanteInfo = CreategComprobanteObject(row, gMaestra.ID, "3.3", "")
                                Else
                                    gComprobanteInfo = CreategComprobanteObject(row, gMaestra.ID, "3.2", "")
                                End If

                                clsgComprobanteBAL.Save(gComprobanteInfo, sqlTrans)
                                bitacoraInfo = FillBitacoraObject(gMaestra)

                                ' The commit happens before the additional books and taxes are
                                ' processed, and those later saves take ConnectionString rather
                                ' than sqlTrans.
                                sqlTrans.CommitTransaction()

                                '-------------------------------------------
                                'AGREGARLE UNA VUELTECITA A LOS IMPUESTOS
                                '-------------------------------------------
                                Dim clsAcomp As New CLS_AdditionalComponentsBAL With {
                            .ConnectionString = ConnectionString
                        }
                                ' The additional books read the same temporary file, which must
                                ' therefore still exist here and through the tax step.
                                clsAcomp.FillAdditionalBooks(Origen, Path.Combine(System.Environment.CurrentDirectory, "FacturaPDF.xml"), Nothing)

                                If ComprobanteInfo.Version = "3.3" Then
                                    Dim comprobante33 As Global.LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante
                                    comprobante33 = Global.LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(row("FullFileName"))

                                    ' Transfer and withholding rows are built only when the
                                    ' reloaded comprobante lists any. Each item is saved
                                    ' separately, so a failing save skips the rest and sends the
                                    ' uuid to the error table.
                                    If comprobante33.Impuestos.Traslados.Count > 0 Then
                                        Dim listaTraslados As List(Of CLS_gTrasladosInfo) = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(row, gMaestra.ID, "3.3")
                                        For Each gTrasladosInfo In listaTraslados
                                            clsgTrasladosBAL.Save(gTrasladosInfo, ConnectionString)
                                        Next
                                    End If

                                    '----------------------------------------------------------------------------------------------
                                    'RETENCIONES
                                    If comprobante33.Impuestos.Retenciones.Count > 0 Then
                                        Dim listaRetenciones As List(Of CLS_gRetencionesInfo) = Guardata.Core.BusinessLayer.CLS_IoXMLBAL.ImpuestosRetencionesComprobante(row, gMaestra.ID, "3.3")
                                        For Each gRetencionesInfo In listaRetenciones
                                            clsgRetencionesBAL.Save(gRetencionesInfo, ConnectionString)
                                        Next
                                    End If
                                Else
                                    Dim comprobante32 As Global.LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante
                                    comprobante32 = Global.LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(row("FullFileName"))

                                    If comprobante32.Impuestos.Traslados.Count > 0 Then
                                        Dim listaTraslados As List(Of CLS_gTrasladosInfo) = CLS_IoXMLBAL.ImpuestosTrasladosComprobante(row, gMaestra.ID, "3.2")
                                        For Each gTrasladosInfo In listaTraslados
                                            clsgTrasladosBAL.Save(gTrasladosInfo, ConnectionString)
                                        Next
                                    End If

                                    '----------------------------------------------------------------------------------------------
                                    'RETENCIONES
                                    If comprobante32.Impuestos.Retenciones.Count > 0 Then
                                        Dim listaRetenciones As List(Of CLS_gRetencionesInfo) = Guardata.Core.BusinessLayer.CLS_IoXMLBAL.ImpuestosRetencionesComprobante(row, gMaestra.ID, "3.2")
                                        For Each gRetencionesInfo In listaRetenciones
                                            clsgRetencionesBAL.Save(gRetencionesInfo, ConnectionString)
                                        Next
                                    End If
                                End If

                                ' The temporary file is removed at the end and a failed delete is
                                ' ignored. An earlier exception skips the delete, leaving the file
                                ' for the next uuid to overwrite.
                                Try
                                    File.Delete(Path.Combine(System.Environment.CurrentDirectory, "FacturaPDF.xml"))
                                Catch ex As Exception
                                End Try

                                Application.DoEvents()
                            End If

                        Catch ex As Exception
                            sqlTrans.RollBackTransaction()
                            ' If the same uuid fails twice, the later message replaces the
                            ' earlier one.
                            FacturasRowError(uuid) = ex.Message
                            bitacoraInfo.Message = ex.Message
                        Finally
                            sqlTrans.Dispose()
                            ' One log entry is saved for each uuid, whether it succeeded or
                            ' failed. Each uuid starts a new bitacoraInfo, which holds its data
                            ' once FillBitacoraObject has run for it.
                            bitBal.Save(bitacoraInfo)
                        End Try
                    Next
                    Return FacturasRowError
                Catch ex As Exception
                    Return Nothing
                End Try
            End Function
            ''' <summary>
            ''' Stores one payment complement identified by UUID and returns 1 only when it was
            ''' newly saved. An existing complement, an empty UUID or any caught error returns 0.
            ''' Every path except an empty UUID writes its own log entry.
            ''' </summary>
            Public Function Save_Pago(ByVal Origen As String,
                                     ByVal GuardataonnectionString As String,
                                     ByVal Num_Doc As String,
                                     ByVal UUID As String) As Integer
                Dim IdGestra As Integer = 0
                Dim error_message As String = ""
                Dim ComprobanteInfo As CLS_ComprobanteInfo = Nothing

                Dim sqlTrans As New CLS_SqlCommandWithTransaction(GuardataonnectionString)
                Dim bitBal As New CLS_BitacoraBAL With {
                    .ConnectionString = GuardataonnectionString
                }
                Dim bitacoraInfo As New CLS_BitacoraInfo
                Try
                    Dim clsgComprobanteBAL As New CLS_gComprobanteBAL
                    Dim gComprobanteInfo As New CLS_gComprobanteInfo
                    Dim ReciboBal As New CLS_ReciboBAL
                    ComprobanteInfo = New CLS_ComprobanteInfo
                    Dim pagosDT As DataTable = Nothing
                    Dim RowPagos As DataRow
                    Dim XmlString As String
                    Dim ClsBalCfdi As New Guardata.Core.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
                    Dim ClsBalComPago As New CLS_ComplementosPagosBAL
                    Dim ListClsPagosDocR As New List(Of Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado)
                    Dim ImportePagos As Double = 0
                    Dim ClsMaestraBal2 As New CLS_gMaestraBAL

                    bitacoraInfo = New CLS_BitacoraInfo
                    sqlTrans.Dispose()
                    sqlTrans = New CLS_SqlCommandWithTransaction(GuardataonnectionString)
                    If Not String.IsNullOrEmpty(UUID) Then
                        ' The XML later given to Save3_3Pagos comes from this row's CFDXML column,
                        ' separately from the voucher loaded by GetComprobanteInfo.
                        RowPagos = ClsBalCfdi.GetCFDXMLByPagos(Num_Doc, UUID)
                        XmlString = RowPagos.Item("CFDXML")
                        ' Presence is checked by operation ID through the complement records, not
                        ' by the master lookup that StartImportation uses.
                        If Not ClsBalComPago.GetCompPagoByOperationID(UUID, GuardataonnectionString) Then
                            'guardar el comprobante 
                            ComprobanteInfo = GetComprobanteInfo(Origen, UUID)
                            UpdateComprobanteTable(ComprobanteInfo, Origen, sqlTrans)
                            Dim gMaestra_ As CLS_gMaestraInfo = FillgMaestraObject(ComprobanteInfo, Origen, GuardataonnectionString)

                            ' Here the master save receives sqlTrans, while StartImportation's
                            ' save receives the connection string.
                            gMaestra_.ID = ClsMaestraBal2.Save(gMaestra_, "", sqlTrans)
                            bitacoraInfo = FillBitacoraObject(gMaestra_)

                            Dim xmlFrom40 As New XmlDocument
                            xmlFrom40.LoadXml(gMaestra_.XML)
                            xmlFrom40.Save(Path.Combine(System.Environment.CurrentDirectory, "FacturaPDF.xml"))
                            Dim row As DataRow
                            Dim xTabla As New DataTable
                            xTabla.Columns.Add("FullFileName")
                            row = xTabla.NewRow
                            row("FullFileName") = Path.Combine(System.Environment.CurrentDirectory, "FacturaPDF.xml")
                            xTabla.Rows.Add(row)

                            ' Payment complements are always handled as version 3.3 here, whatever
                            ' the voucher's version.
                            gComprobanteInfo = CreategComprobanteObject(row, gMaestra_.ID, "3.3", "")
                            clsgComprobanteBAL.Save(gComprobanteInfo, sqlTrans)
                            bitacoraInfo = FillBitacoraObject(gMaestra_)
                            bitacoraInfo.Message = "Complemento pago"
                            sqlTrans.CommitTransaction()
                            'Para que se inserte este CFDI en el compelmento de pago
                            ReciboBal.Save3_3Pagos(XmlString, gMaestra_.ID, GuardataonnectionString, False)
                            bitBal.Save(bitacoraInfo)
                            IdGestra = 1

                        Else
                            'exite, recuperar el id 
                            Dim gMaestra_ As CLS_gMaestraInfo = ClsMaestraBal2.GetEntityObjectsByUUID(UUID, sqlTrans)
                            ComprobanteInfo = GetComprobanteInfo(Origen, UUID)
                            UpdateComprobanteTable(ComprobanteInfo, Origen, sqlTrans)
                            bitacoraInfo = FillBitacoraObject(gMaestra_)
                            bitacoraInfo.Message = "Ya existe el complemento pago"
                            sqlTrans.CommitTransaction()
                            bitBal.Save(bitacoraInfo)
                        End If
                    End If
                Catch ex As Exception
                    sqlTrans.RollBackTransaction()
                    ' When no log data was filled before the failure, defaults are set so the
                    ' error is still logged: the event name, today's date, the folio series as
                    ' file name, and 0 as the master id.
                    If bitacoraInfo Is Nothing OrElse String.IsNullOrEmpty(bitacoraInfo.Evento) Then
                        bitacoraInfo.Evento = "Envío a Guardata"
                        bitacoraInfo.FechaDeEvento = Now.Date
                        bitacoraInfo.FechaImportacion = Now.Date
                        If ComprobanteInfo IsNot Nothing Then
                            bitacoraInfo.FileName = ComprobanteInfo.FolioSeries
                        End If
                        bitacoraInfo.IdgMaestra = 0
                        bitacoraInfo.Origen = Origen
                        bitacoraInfo.Usuario = [GLOBAL].gUsuario.Login
                        bitacoraInfo.XML = "0"
                    End If
                    bitacoraInfo.Message = ex.Message
                    bitBal.Save(bitacoraInfo)
                Finally
                    If sqlTrans IsNot Nothing Then
                        sqlTrans.Dispose()
                    End If
                End Try
                Return IdGestra
            End Function

#End Region

        End Class
    End Class
End Namespace
