' Copies one invoice record read from a generic SQL interface table into a CLS_OperacionInfo and
' then records the pieces that do not fit its fixed properties. SetValuesToOperation fills the
' operation. Along the way it picks a payment account for "PUE", merges the default mail into the
' recipient email, and turns related-CFDI entries into a ", "-joined UUID list.
' AddDocumentosRelacion later splits that list, pairs it by position with a comma-separated amount
' list and saves one relation record per UUID, so it needs the operation's Id and BookId already
' set. AddAditionalFieldsToOperacion uses GetAdditionalFields to find header and detail columns
' outside the fixed field-name constants, has VerifyPrefacturaStructure add hidden template fields
' for them, and writes their values into the operation's book document. The remaining functions
' hand off to DAO classes, and the record readers call VerifyInterfaseConnection before using
' GenericSQLConnectionString.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraException
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Comprobante
Imports System.Collections.Specialized

Namespace BusinessLayer.Interfase
    Partial Public Class CLS_InterfaseGenericSQLBAL
        Implements IFacturakGenericSQLInterfase

        ''' <summary>
        ''' Connection string for the interface database; the two record-reading functions below
        ''' pass it to CLS_InterfaseDAO right after VerifyInterfaseConnection.
        ''' </summary>
        Protected GenericSQLConnectionString As String
        ''' <summary>
        ''' DAO created on first need by SetValuesToOperation and reused on later calls on this
        ''' instance; the Catch variables named ex in other methods shadow it locally.
        ''' </summary>
        Private ex As CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Assignment order matters here: MetodoPago is copied before the "PUE" test, Receptor
        ''' before its email is merged, and TipoRelacionCFDIRelacionado before the related-UUID
        ''' block reads it.
        ''' </summary>
        Public Sub SetValuesToOperation(ByVal SQLOperacionInfo As CLS_InterfaseGenericOperationInfo, ByVal OperationInfo As CLS_OperacionInfo)

            Dim SerieFolioFiscal As String
            Dim UUIDCFDIRelacionado, UUID As String
            Dim ImpuestoInfo As CLS_ImpuestoInfo
            Dim ListaSeries As List(Of Integer)

            OperationInfo.FolioSerie = SQLOperacionInfo.FolioSerie
            OperationInfo.FolioNumber = SQLOperacionInfo.FolioNumber
            ' InvoiceDate and FechaFactura both take the same source date.
            OperationInfo.InvoiceDate = SQLOperacionInfo.FechaFactura
            OperationInfo.FechaFactura = SQLOperacionInfo.FechaFactura
            OperationInfo.FormaPago = SQLOperacionInfo.FormaPago
            OperationInfo.CondicionesPago = SQLOperacionInfo.CondicionesPago
            OperationInfo.MetodoPago = SQLOperacionInfo.MetodoPago

            ' Only "PUE" operations get a payment account here; for any other method
            ' CveCtaContablePago and GenPago are left as they were.
            If OperationInfo.MetodoPago = "PUE" Then
                OperationInfo.CveCtaContablePago = gGeneralConfig.CuentaPagoDefault
                ' A configured account that is empty or shorter than 10 characters is replaced by
                ' a lookup on the description "EFECTIVO". For example, a 4-character value such as
                ' "1101" triggers the lookup, while a 12-character account is kept as is.
                If String.IsNullOrEmpty(OperationInfo.CveCtaContablePago) OrElse OperationInfo.CveCtaContablePago.Length < 10 Then
                    If ex Is Nothing Then
                        ex = New CLS_GenericSQLInterfaseDAO
                    End If
                    OperationInfo.CveCtaContablePago = ex.GetCuentaByDescripcion(("EFECTIVO"))
                End If
                ' GenPago is turned on only when some account was found, from either the
                ' configuration or the lookup.
                If Not String.IsNullOrEmpty(OperationInfo.CveCtaContablePago) Then
                    OperationInfo.GenPago = True
                End If
            End If
            OperationInfo.MotivoDescuento = SQLOperacionInfo.MotivoDescuento
            OperationInfo.Moneda = SQLOperacionInfo.Moneda
            OperationInfo.Paridad = SQLOperacionInfo.Paridad
            OperationInfo.NumeroOrden = SQLOperacionInfo.NumeroOrden
            OperationInfo.NumeroControl = SQLOperacionInfo.NumeroControl
            OperationInfo.NumeroRemision = SQLOperacionInfo.NumeroRemision
            OperationInfo.ExpedidoEn = SQLOperacionInfo.Sucursal
            OperationInfo.Receptor = SQLOperacionInfo.Receptor
            OperationInfo.EntregarA = SQLOperacionInfo.EntregarA
            OperationInfo.Impresiones = SQLOperacionInfo.Impresiones
            OperationInfo.Subtotal = SQLOperacionInfo.Subtotal
            OperationInfo.DescuentoPorciento = SQLOperacionInfo.DescuentoPorciento
            OperationInfo.DescuentoImporte = SQLOperacionInfo.DescuentoImporte
            OperationInfo.IvaRetenido = SQLOperacionInfo.IvaRetenido
            OperationInfo.IsrRetenido = SQLOperacionInfo.IsrRetenido
            OperationInfo.IepsImporte = SQLOperacionInfo.IepsImporte
            OperationInfo.IepsPorciento = SQLOperacionInfo.IepsPorciento
            OperationInfo.TasaIva = SQLOperacionInfo.TasaIva
            OperationInfo.TotalIva = SQLOperacionInfo.TotalIva
            OperationInfo.TotalImporte = SQLOperacionInfo.TotalImporte
            OperationInfo.ISHPorciento = SQLOperacionInfo.ISHPorciento
            OperationInfo.ISHImporte = SQLOperacionInfo.ISHImporte
            OperationInfo.Observaciones1 = SQLOperacionInfo.Observaciones1
            OperationInfo.Observaciones2 = SQLOperacionInfo.Observaciones2
            OperationInfo.Observaciones3 = SQLOperacionInfo.Observaciones3
            OperationInfo.Observaciones4 = SQLOperacionInfo.Observaciones4
            OperationInfo.Observaciones5 = SQLOperacionInfo.Observaciones5
            OperationInfo.Observaciones6 = SQLOperacionInfo.Observaciones6
            OperationInfo.Observaciones7 = SQLOperacionInfo.Observaciones7
            OperationInfo.Observaciones8 = SQLOperacionInfo.Observaciones8
            OperationInfo.Observaciones9 = SQLOperacionInfo.Observaciones9
            OperationInfo.Observaciones10 = SQLOperacionInfo.Observaciones10
            OperationInfo.Observaciones11 = SQLOperacionInfo.Observaciones11
            OperationInfo.Observaciones12 = SQLOperacionInfo.Observaciones12
            OperationInfo.Observaciones13 = SQLOperacionInfo.Observaciones13
            OperationInfo.Observaciones14 = SQLOperacionInfo.Observaciones14
            OperationInfo.Observaciones15 = SQLOperacionInfo.Observaciones15
            OperationInfo.Observaciones16 = SQLOperacionInfo.Observaciones16
            OperationInfo.Observaciones17 = SQLOperacionInfo.Observaciones17
            OperationInfo.Observaciones18 = SQLOperacionInfo.Observaciones18
            OperationInfo.Observaciones19 = SQLOperacionInfo.Observaciones19
            OperationInfo.Observaciones20 = SQLOperacionInfo.Observaciones20
            OperationInfo.Observaciones21 = SQLOperacionInfo.Observaciones21
            OperationInfo.Observaciones22 = SQLOperacionInfo.Observaciones22
            OperationInfo.Observaciones23 = SQLOperacionInfo.Observaciones23
            OperationInfo.Observaciones24 = SQLOperacionInfo.Observaciones24
            OperationInfo.Observaciones25 = SQLOperacionInfo.Observaciones25
            OperationInfo.ExtraNumerico1 = SQLOperacionInfo.ExtraNumerico1
            OperationInfo.ExtraNumerico2 = SQLOperacionInfo.ExtraNumerico2
            OperationInfo.ExtraNumerico3 = SQLOperacionInfo.ExtraNumerico3
            OperationInfo.ExtraNumerico4 = SQLOperacionInfo.ExtraNumerico4
            OperationInfo.ExtraNumerico5 = SQLOperacionInfo.ExtraNumerico5
            OperationInfo.ExtraNumerico6 = SQLOperacionInfo.ExtraNumerico6
            OperationInfo.ExtraNumerico7 = SQLOperacionInfo.ExtraNumerico7
            OperationInfo.ExtraNumerico8 = SQLOperacionInfo.ExtraNumerico8
            OperationInfo.ExtraNumerico9 = SQLOperacionInfo.ExtraNumerico9
            OperationInfo.ExtraNumerico10 = SQLOperacionInfo.ExtraNumerico10
            OperationInfo.PDFFile = SQLOperacionInfo.PDFFile
            OperationInfo.Detalle = SQLOperacionInfo.Detalle
            OperationInfo.TipoComprobante = SQLOperacionInfo.TipoComprobante


            ' Builds a single tax entry from TasaIva and TotalIva and appends it to Impuestos
            ' without clearing the list, so calling this twice on the same OperationInfo leaves
            ' two entries.
            ImpuestoInfo = New CLS_ImpuestoInfo
            ImpuestoInfo.Tasa = SQLOperacionInfo.TasaIva
            ImpuestoInfo.Importe = SQLOperacionInfo.TotalIva
            OperationInfo.Impuestos.Add(ImpuestoInfo)
            OperationInfo.NumCtaPago = SQLOperacionInfo.NumCtaPago
            OperationInfo.SerieFolioFiscalOriginal = SQLOperacionInfo.SerieFolioFiscalOriginal
            OperationInfo.FolioFiscalOriginal = SQLOperacionInfo.FolioFiscalOriginal
            OperationInfo.MontoFolioFiscalOriginal = SQLOperacionInfo.MontoFolioFiscalOriginal
            OperationInfo.FechaFolioFiscalOriginal = SQLOperacionInfo.FechaFolioFiscalOriginal
            ' Reads through SQLOperacionInfo.Serie, so a record with no Serie fails here with a
            ' NullReferenceException.
            OperationInfo.BookId = SQLOperacionInfo.Serie.BookId
            OperationInfo.Complemento = SQLOperacionInfo.Complemento
            ' The cancellation policy folio always starts at zero for an operation built here.
            OperationInfo.cxcFolioPolizaCanc = 0
            OperationInfo.CCE = SQLOperacionInfo.CCE

            If String.IsNullOrEmpty(OperationInfo.Receptor.Email) Then
                OperationInfo.Receptor.Email = If(Not String.IsNullOrEmpty(gSystemConfig.DefaultMail), gSystemConfig.DefaultMail, String.Empty)
            ElseIf String.Compare(OperationInfo.Receptor.Email, gSystemConfig.DefaultMail) <> 0 Then
                OperationInfo.Receptor.Email =
                    String.Format("{0}{1}",
                                  OperationInfo.Receptor.Email,
                                  If(Not String.IsNullOrEmpty(gSystemConfig.DefaultMail),
                                     String.Format(",{0}", gSystemConfig.DefaultMail),
                                     String.Empty))
            End If

            OperationInfo.Version = SQLOperacionInfo.Version
            OperationInfo.UsoCFDI = SQLOperacionInfo.UsoCFDI
            OperationInfo.NumRegIdTrib = SQLOperacionInfo.NumRegIdTrib
            OperationInfo.ResidenciaFiscal = SQLOperacionInfo.ResidenciaFiscal
            OperationInfo.TipoRelacionCFDIRelacionado = SQLOperacionInfo.TipoRelacionCFDIRelacionado
            ' Related UUIDs are resolved only when both the relation type and the source list are
            ' non-empty; otherwise OperationInfo.UUIDCFDIRelacionado is not assigned in this
            ' method.
            If Not String.IsNullOrEmpty(OperationInfo.TipoRelacionCFDIRelacionado) AndAlso _
                Not String.IsNullOrEmpty(SQLOperacionInfo.UUIDCFDIRelacionado) AndAlso _
                SQLOperacionInfo.UUIDCFDIRelacionado IsNot Nothing Then

                Dim ListUUIDCFDIRelacionado = New List(Of String)
                ' Splits on commas without trimming, so in "A, B" the second entry keeps its
                ' leading space, and that space counts toward the length test below.
                ListUUIDCFDIRelacionado = SQLOperacionInfo.UUIDCFDIRelacionado.Split(",").ToList
                UUIDCFDIRelacionado = String.Empty

                For Each UUID In ListUUIDCFDIRelacionado
                    ' Entries of 36 or more characters are kept as written. Shorter entries are
                    ' treated as control numbers and looked up. For source "X,CTRL7", the result
                    ' is "X" (if 36+ long) followed by ", " and the UUID found for "CTRL7". A
                    ' control number with no match is dropped without error.
                    If UUID.Length >= 36 Then 'Es un UUID
                        UUIDCFDIRelacionado = UUIDCFDIRelacionado & If(UUIDCFDIRelacionado = String.Empty, UUID, String.Format(", {0}", UUID))
                    Else 'un NumCtrol que se debe buscar el UUID
                        ' For each short entry, a new DAO is built on the system connection string
                        ' and the book series list is re-read; the interface connection string is
                        ' not used for this lookup.
                        Dim DAO = New CLS_OperacionDAO With {.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString}
                        ListaSeries = DAO.GetSeriesBookId()
                        SerieFolioFiscal = DAO.GetUUIDByNoControl(UUID, ListaSeries)
                        If Not String.IsNullOrEmpty(SerieFolioFiscal) Then
                            UUIDCFDIRelacionado = UUIDCFDIRelacionado & If(UUIDCFDIRelacionado = String.Empty, SerieFolioFiscal, String.Format(", {0}", SerieFolioFiscal))
                        End If
                    End If
                Next
                OperationInfo.UUIDCFDIRelacionado = UUIDCFDIRelacionado
            End If
            ' In Visual Basic, a Nothing string equals String.Empty here. So when no UUID was
            ' resolved, or the operation never had one, the relation type is cleared and a type is
            ' never left without UUIDs.
            If OperationInfo.UUIDCFDIRelacionado = String.Empty Then
                OperationInfo.TipoRelacionCFDIRelacionado = String.Empty
            End If
            OperationInfo.IDCliente = SQLOperacionInfo.IDCliente
            OperationInfo.ImpuestosLocales = SQLOperacionInfo.ImpuestosLocales

        End Sub

        ''' <summary>
        ''' Expects UUIDCFDIRelacionado in the ", "-joined form built by SetValuesToOperation and an
        ''' amount list with the same number of comma-separated items. Amounts are matched to UUIDs
        ''' by position. Each UUID is trimmed before lookup, but amounts are stored exactly as
        ''' split.
        ''' </summary>
        Public Sub AddDocumentosRelacion(ByVal OperationInfo As CLS_OperacionInfo, ByVal MontoCFDisRelacionados As String)

            Try
                Dim UUIDList As List(Of String)
                Dim MontoList As List(Of String)
                Dim DocumentoRelacionBAL = New CLS_DocumentoRelacionBAL
                Dim ComprobanteBAL = New CLS_ComprobanteBAL
                Dim DocumentoRelacionInfo As CLS_DocumentoRelacionInfo
                Dim ComprobanteInfo As CLS_ComprobanteInfo

                If Not String.IsNullOrEmpty(OperationInfo.UUIDCFDIRelacionado) And _
                    Not String.IsNullOrEmpty(MontoCFDisRelacionados) Then

                    UUIDList = OperationInfo.UUIDCFDIRelacionado.Split(",").ToList
                    MontoList = MontoCFDisRelacionados.Split(",").ToList
                    ' Example: UUIDs "U1, U2" with amounts "100,50" save two records, U1 with
                    ' "100" and U2 with "50". The same UUIDs with "100,50,20" throw "Verifique el
                    ' UUID y el monto" before anything is saved.
                    If UUIDList IsNot Nothing AndAlso MontoList IsNot Nothing AndAlso UUIDList.Count >= 1 AndAlso _
                        MontoList.Count >= 1 AndAlso UUIDList.Count = MontoList.Count Then

                        Dim i As Integer = 0
                        For Each item In UUIDList
                            DocumentoRelacionInfo = New CLS_DocumentoRelacionInfo
                            ' If the lookup returns Nothing, the property reads below raise
                            ' NullReferenceException, which the Catch at the end wraps like any
                            ' other error.
                            ComprobanteInfo = ComprobanteBAL.GetComprobanteByUUID(item.Trim)
                            DocumentoRelacionInfo.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
                            DocumentoRelacionInfo.ComprobanteId = ComprobanteInfo.Id
                            DocumentoRelacionInfo.FechaTimbrado = ComprobanteInfo.FechaTimbrado
                            DocumentoRelacionInfo.FolioNumber = ComprobanteInfo.FolioNumber
                            DocumentoRelacionInfo.FolioSeries = ComprobanteInfo.FolioSeries
                            DocumentoRelacionInfo.InvoiceDate = ComprobanteInfo.InvoiceDate
                            DocumentoRelacionInfo.IVA = Convert.ToDouble(ComprobanteInfo.Iva)
                            DocumentoRelacionInfo.Moneda = ComprobanteInfo.Moneda
                            ' The record is tied to the operation through its BookId and Id, so
                            ' both must be set before this method is called.
                            DocumentoRelacionInfo.OperationBookId = OperationInfo.BookId
                            DocumentoRelacionInfo.OperationId = OperationInfo.Id
                            DocumentoRelacionInfo.Paridad = Convert.ToDouble(ComprobanteInfo.Paridad)
                            DocumentoRelacionInfo.ReceptorName = ComprobanteInfo.ReceptorName
                            DocumentoRelacionInfo.ReceptorRFC = ComprobanteInfo.ReceptorRfc
                            DocumentoRelacionInfo.SubTotal = Convert.ToDouble(ComprobanteInfo.SubTotal)
                            DocumentoRelacionInfo.Total = Convert.ToDouble(ComprobanteInfo.Total)
                            DocumentoRelacionInfo.UUID = ComprobanteInfo.UUID
                            DocumentoRelacionInfo.TipoRelacion = OperationInfo.TipoRelacionCFDIRelacionado
                            DocumentoRelacionInfo.Monto = MontoList(i)
                            ' Each record is saved as soon as it is built; a failure on a later
                            ' UUID leaves the earlier saves in place.
                            DocumentoRelacionBAL.Save(DocumentoRelacionInfo)
                            i += 1
                        Next
                    Else
                        Throw New Exception("Verifique el UUID y el monto")
                    End If
                Else
                    Throw New Exception("No vienen los UUID y el monto")
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Ocurrió el siguiente error al guardar los documentos relacionados: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Passes straight through to the shared DAO method of the same name with the given
        ''' connection string.
        ''' </summary>
        Public Shared Function CreateDatabaseTables(ByVal ConnString As String) As Boolean
            Return CLS_GenericSQLInterfaseDAO.CreateDatabaseTables(ConnString)
        End Function

        ''' <summary>
        ''' Passes straight through to the shared DAO method of the same name with the given
        ''' connection string.
        ''' </summary>
        Public Shared Function VerifyDatabaseTables33(ByVal ConnString As String) As Boolean
            Return CLS_GenericSQLInterfaseDAO.VerifyDatabaseTables33(ConnString)
        End Function

        ''' <summary>
        ''' Mapea los campos de la tabla de interfase que no caen en los campos mapeables al operacion info.
        ''' </summary>
        ''' <param name="GenericOperation">Objeto CLS_InterfaseGenericOperationInfo.</param>
        ''' <param name="OperationInfo">Objeto CLS_OperacionInfo.</param>
        ''' <remarks>La referencia especificada a OperationInfo puede variar de acuerdo al proveedor</remarks>
        Protected Sub AddAditionalFieldsToOperacion(ByVal GenericOperation As CLS_InterfaseGenericOperationInfo, ByVal OperationInfo As CLS_OperacionInfo)

            Dim HeaderAdditionalFields As StringCollection
            Dim DetailAdditionalFields As StringCollection
            Dim Book As CLS_BookInfo
            Dim Instance As CLS_Book_Document

            Try
                ' Se ejecuta si se enviaron la Factura y la Operación.
                If GenericOperation IsNot Nothing AndAlso OperationInfo IsNot Nothing Then

                    ' Se ejecuta si la Factura contiene tanto la tabla de Encabezado como la
                    ' de Detalle
                    If GenericOperation.dtFacturaEncabezado IsNot Nothing AndAlso GenericOperation.dtFacturaDetalle IsNot Nothing Then
                        ' Collects the constant values declared in FieldName.Header and
                        ' FieldName.Detail. GetAdditionalFields compares each column name,
                        ' lowercased, against these values.
                        Dim HeaderDefaultFieldCollection = CLS_Reflection.GetConstantValueStringCollection(GetType(CLS_InterfaseGenericOperationInfo.FieldName.Header), True, True)
                        Dim DetailDefaultFieldCollection = CLS_Reflection.GetConstantValueStringCollection(GetType(CLS_InterfaseGenericOperationInfo.FieldName.Detail), True, True)

                        ' Obtiene los campos extras que trae la Factura tando para el encabezado
                        ' como para el detalle.
                        HeaderAdditionalFields = GetAdditionalFields(GenericOperation.dtFacturaEncabezado, HeaderDefaultFieldCollection)
                        DetailAdditionalFields = GetAdditionalFields(GenericOperation.dtFacturaDetalle, DetailDefaultFieldCollection)
                        ' AndAlso binds tighter than OrElse, so this reads as "the header has
                        ' extra fields, or the detail has extra fields". When neither has any, no
                        ' book or document is touched.
                        If HeaderAdditionalFields IsNot Nothing AndAlso HeaderAdditionalFields.Count > 0 OrElse
                            DetailAdditionalFields IsNot Nothing AndAlso DetailAdditionalFields.Count > 0 Then

                            ' Obtiene el documento
                            Book = (New CLS_Book).GetBook(OperationInfo.BookId)
                            ' Verifica que para cada información extra tanto en el encabezado como el detalle
                            ' este creado su respectivo campos en el documento.
                            VerifyPrefacturaStructure(Book, GenericOperation, HeaderAdditionalFields, DetailAdditionalFields)
                            Instance = New CLS_Book_Document(Book)
                            ' Guarda la información en el documento
                            Instance.SetNumDocto(OperationInfo.Id)
                            For Each FieldName As String In HeaderAdditionalFields
                                Try
                                    ' Only header row 0 is copied. A field that fails, for example
                                    ' because either table has no row 0, is skipped silently by
                                    ' the empty Catch.
                                    Instance.dtEnc.Rows(0)(FieldName) = GenericOperation.dtFacturaEncabezado.Rows(0)(FieldName)
                                Catch
                                End Try
                            Next
                            ' Detail rows are paired by index and driven by the document's row
                            ' count. If the document has 3 rows and the source has 2, every write
                            ' for row index 2 fails and is skipped silently.
                            For I As Integer = 0 To Instance.dtDet.Rows.Count - 1
                                For Each FieldName As String In DetailAdditionalFields
                                    Try
                                        Instance.dtDet.Rows(I)(FieldName) = GenericOperation.dtFacturaDetalle.Rows(I)(FieldName)
                                    Catch
                                    End Try
                                Next
                            Next
                            ' The document is saved once, after every header and detail value has
                            ' been written.
                            Instance.Save()
                        End If
                    End If
                Else
                    ' This exception is caught by the Catch below, so its message arrives with the
                    ' creation-error prefix added in front.
                    Throw New Exception("Se recibió una referencia invalida.")
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Ocurrió el siguiente error al crear los documentos: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Obtiene los nombres de los campos extra del DataTable
        ''' </summary>
        ''' <param name="dtSource">Objeto DataTable</param>
        ''' <param name="FixedFieldCollection">StringCollection</param>
        ''' <returns>Objeto StringCollection</returns>
        Protected Function GetAdditionalFields(ByVal dtSource As DataTable, ByVal FixedFieldCollection As StringCollection) As StringCollection

            ' Returns, in column order and with their original case, the names of columns whose
            ' lowercased name is not in FixedFieldCollection. StringCollection.Contains is
            ' case-sensitive, so a fixed value only matches a column whose lowercased name equals
            ' it exactly. A table with no columns yields an empty collection, which the caller
            ' treats as nothing to add.
            Dim Result As StringCollection
            Dim ColumnEnumerator As System.Collections.IEnumerator
            Dim Column As DataColumn

            Try
                If dtSource IsNot Nothing AndAlso FixedFieldCollection IsNot Nothing Then
                    Result = New StringCollection
                    ColumnEnumerator = dtSource.Columns.GetEnumerator
                    While ColumnEnumerator.MoveNext
                        Column = DirectCast(ColumnEnumerator.Current, DataColumn)
                        ' Example: column "Total" is checked as "total" and skipped if that value
                        ' is in the fixed set; column "CampoExtra" is returned as "CampoExtra"
                        ' unless "campoextra" is present.
                        If FixedFieldCollection.Contains(Column.ColumnName.ToLower) Then Continue While
                        Result.Add(Column.ColumnName)
                    End While
                    Return Result
                Else
                    Throw New Exception("Se recibió una referencia invalida.")
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Ocurrió el siguiente error al obtener los campos adicionales: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Verifica que la estructura del prefactura para agregar un campo extra.
        ''' </summary>
        ''' <param name="Book">Objeto CLS_BookInfo</param>
        ''' <param name="GenericOperation">Objeto CLS_InterfaseGenericOperationInfo</param>
        ''' <param name="AdditionalHeaderFields">StringColection</param>
        ''' <param name="AdditionalDetailFields">StringColection</param>
        Protected Sub VerifyPrefacturaStructure(ByVal Book As CLS_BookInfo,
                                                ByVal GenericOperation As CLS_InterfaseGenericOperationInfo,
                                                ByVal AdditionalHeaderFields As StringCollection,
                                                ByVal AdditionalDetailFields As StringCollection)
            Dim Template As CLS_Template
            Dim MustUpdateBook As Boolean

            Try

                If Book IsNot Nothing AndAlso GenericOperation IsNot Nothing Then
                    ' Loads the template behind the book; fields are added to this object and
                    ' reach the book only through VerifyBookStruct at the end.
                    Template = New CLS_Template(Book.TemplateId)
                    MustUpdateBook = False
                    'Verifica el encabezado
                    If AdditionalHeaderFields IsNot Nothing AndAlso AdditionalHeaderFields.Count > 0 Then
                        For Each FieldName As String In AdditionalHeaderFields
                            ' Names the template already holds are skipped, so running this again
                            ' for the same fields adds nothing and does not trigger a book update.
                            If Template.Fields.Contains(FieldName) Then Continue For
                            If GenericOperation.dtFacturaEncabezado.Columns.Contains(FieldName) Then
                                ' Builds the field definition from the source DataColumn as a
                                ' header field. The length is then forced to 200 and the field is
                                ' hidden, whatever the column's type.
                                Dim NewField = CLS_Template_Fields.GetFieldConfiguration(GenericOperation.dtFacturaEncabezado.Columns(FieldName), Mod_Enums.eSectionType.HEADER, 0)
                                NewField.Length = 200
                                NewField.Hide = True
                                Template.Fields.Add(NewField)

                                MustUpdateBook = True
                            End If
                        Next
                    End If
                    'Verifica el detalle
                    If AdditionalDetailFields IsNot Nothing AndAlso AdditionalDetailFields.Count > 0 Then
                        For Each FieldName As String In AdditionalDetailFields
                            If Template.Fields.Contains(FieldName) Then Continue For
                            If GenericOperation.dtFacturaDetalle.Columns.Contains(FieldName) Then
                                ' Same as the header branch, but the field is built for the detail
                                ' section from the detail table's column.
                                Dim NewField = CLS_Template_Fields.GetFieldConfiguration(GenericOperation.dtFacturaDetalle.Columns(FieldName), Mod_Enums.eSectionType.DETAIL, 0)
                                NewField.Length = 200
                                NewField.Hide = True
                                Template.Fields.Add(NewField)

                                MustUpdateBook = True
                            End If
                        Next
                    End If
                    'Actualiza el libro
                    If MustUpdateBook Then
                        Dim BookBAL As New CLS_Book
                        BookBAL.VerifyBookStruct(Book, Template, False)
                    End If

                Else
                    ' Raised for a missing Book or GenericOperation, then wrapped with the
                    ' structure-verification prefix by the Catch below.
                    Throw New Exception("Se recibió una referencia invalida.")
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Ocurrió el siguiente error al verificar la estructura del documento: {0}", ex.Message))
            End Try
        End Sub

        Public Function GetRecordsFromInterfazTable(ByVal FechaInicial As Date, ByVal FechaFinal As Date) As DataTable
            Try
                ' The interface connection is verified before GenericSQLConnectionString is handed
                ' to the DAO, which reads the records between the two dates.
                VerifyInterfaseConnection()
                Return (New CLS_InterfaseDAO With {.ConnectionString = GenericSQLConnectionString}).GetRecordsFromInterfazTable(FechaInicial, FechaFinal)
            Catch ex As Exception
                ' Rethrowing with Throw ex restarts the exception's stack trace at this method.
                Throw ex
            End Try
        End Function

        Public Function GetRecordsFromInterfazPagoTable(ByVal FechaInicial As Date, ByVal FechaFinal As Date) As DataTable
            Try
                ' Same sequence as GetRecordsFromInterfazTable, reading from the payment interface
                ' table instead.
                VerifyInterfaseConnection()
                Return (New CLS_InterfaseDAO With {.ConnectionString = GenericSQLConnectionString}).GetRecordsFromInterfazPagoTable(FechaInicial, FechaFinal)
            Catch ex As Exception
                ' Rethrowing with Throw ex restarts the exception's stack trace at this method.
                Throw ex
            End Try
        End Function

    End Class

End Namespace
