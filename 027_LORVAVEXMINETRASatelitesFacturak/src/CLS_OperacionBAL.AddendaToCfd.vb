' Attaches a client-specific addenda to a CFD's XML and reads the partial construction services
' complement for an operation. The comprobante overload of GetAddendaToCfd copies the
' comprobante's fields into a CfdEntity and passes it to the CfdEntity overload. That overload
' resolves the addenda, strips any existing Addenda element from the XML, builds the new addenda
' XML from the stored form fields, then parses it and merges it into the XML. The comprobante
' overload copies the edited XML back afterwards. The two complement readers produce the same
' entity type from different sources: one from a book's header table, one from a data access
' object.
Imports System.Xml.XPath

Partial Public Class CLS_OperacionBAL

#Region "Metodos"
#Region "CFD"

    ''' <summary>
    ''' Adapter overload. A missing comprobante raises an exception with a Spanish message.
    ''' Otherwise the result is whatever the CfdEntity overload returns, and that can be Nothing.
    ''' </summary>
    Public Function GetAddendaToCfd(ComprobanteInfo As CLS_ComprobanteInfo, OperacionInfo As CLS_OperacionInfo, AddendaInfo As Facturak.CLS_AddendaInfo) As Facturak.CLS_AddendaInfo
        Dim mLorvavexComprobante As CFDLib.Entities.CfdEntity
        Try
            If Not ComprobanteInfo Is Nothing Then
                mLorvavexComprobante = New CFDLib.Entities.CfdEntity()
                mLorvavexComprobante.Version = ComprobanteInfo.Version
                mLorvavexComprobante.NoCertificado = ComprobanteInfo.CertificateSerialNumber
                mLorvavexComprobante.ApprovalNumber = ComprobanteInfo.FolioApprovalNumber
                mLorvavexComprobante.ApprovalYear = ComprobanteInfo.FolioApprovalYear
                mLorvavexComprobante.Serie = ComprobanteInfo.FolioSeries
                mLorvavexComprobante.Folio = ComprobanteInfo.FolioNumber
                mLorvavexComprobante.Fecha = ComprobanteInfo.InvoiceDate
                mLorvavexComprobante.CadenaOriginal = ComprobanteInfo.OriginalString
                mLorvavexComprobante.CFDXML = ComprobanteInfo.CFDXML

                ' The argument type selects the CfdEntity overload. That overload rewrites
                ' CfdEntity.CFDXML, so the XML must be copied back into ComprobanteInfo afterwards
                ' or the merged addenda would be lost.
                GetAddendaToCfd = GetAddendaToCfd(mLorvavexComprobante, OperacionInfo, AddendaInfo)
                ComprobanteInfo.CFDXML = mLorvavexComprobante.CFDXML
            Else
                Throw New Exception("La operación no contiene un objeto ComprobanteFiscal válido")
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Este método obtiene GetAddendaToCfd
    ''' </summary>
    Public Function GetAddendaToCfd(ByVal CfdInfo As CFDLib.Entities.CfdEntity, ByVal OperacionInfo As CLS_OperacionInfo, AddendaInfo As Facturak.CLS_AddendaInfo) As Facturak.CLS_AddendaInfo
        Dim mAddendaBAL As BusinessLayer.CLS_AddendaBAL
        Dim lIndex As Integer
        Try
            ' The addenda business object takes this class's connection string and temp path
            ' before any lookup or XML generation is done.
            mAddendaBAL = New BusinessLayer.CLS_AddendaBAL
            mAddendaBAL.ConnectionString = ConnectionString
            mAddendaBAL.TempPath = TempPath
            ' With no addenda supplied, the addenda is looked up by the receiver's RFC. If that
            ' lookup yields Nothing, both blocks below are skipped and the function ends without
            ' an assignment, so it returns Nothing and the XML stays unchanged.
            If AddendaInfo Is Nothing Then
                AddendaInfo = New Facturak.CLS_AddendaInfo
                AddendaInfo.Rfc = OperacionInfo.Receptor.Rfc
                AddendaInfo = mAddendaBAL.GetAddenda(AddendaInfo)
            End If
            If Not AddendaInfo Is Nothing Then
                ' The XML is only edited when the addenda has no book (id 0) or when its book
                ' holds a document for this operation's id and book. In every other case, a
                ' negative book id included, the method returns Nothing and leaves CFDXML as it
                ' was.
                If AddendaInfo.AddendaBookId = 0 OrElse (AddendaInfo.AddendaBookId > 0 AndAlso mAddendaBAL.GetAddendaDocumentId(AddendaInfo.AddendaBookId, OperacionInfo.Id, OperacionInfo.BookId) <> 0) Then
                    ' Cuts out the existing addenda so the merge does not add a second one.
                    ' Example: "<Addenda" found at 500 and "</Addenda>" at 900 gives a removal
                    ' length of 900 + 10 - 500 = 410, which ends exactly after the closing tag. A
                    ' match at index 0 or no match (-1) skips the removal.
                    lIndex = CfdInfo.CFDXML.IndexOf("<Addenda")
                    If lIndex > 0 Then
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Remove(lIndex, CfdInfo.CFDXML.IndexOf("</Addenda>", lIndex) + "</Addenda>".Length - lIndex)
                    End If

                    Dim lObjAT As New BusinessLayer.CLS_AddendaTypeBAL
                    Dim lItem As Facturak.EntityObjects.CLS_AddendaTypeInfo

                    ' The addenda type record is loaded here because its Code selects the handler
                    ' below. The addenda XML is then generated from the form fields into
                    ' AddendaInfo.Addenda, and the handlers read it from there.
                    lItem = lObjAT.GetAddendaType(AddendaInfo.AddendaType)
                    AddendaInfo.Addenda = mAddendaBAL.GetXmlFromFormFiels(AddendaInfo)

                    ' A type id of zero or less goes straight to the generic handler. A positive
                    ' id dispatches on the type's Code: the three listed codes get their own
                    ' classes and any other code falls back to the generic one. Every branch
                    ' parses first and merges second, and the merge writes into CfdInfo.CFDXML.
                    If AddendaInfo.AddendaType > 0 Then
                        Select Case lItem.Code
                            Case "AHMSA"
                                Dim lAddenda As BusinessLayer.Addendas.CLS_AddendaAHMSABAL
                                lAddenda = New BusinessLayer.Addendas.CLS_AddendaAHMSABAL
                                lAddenda.ParseAddendaXml(CfdInfo, OperacionInfo, AddendaInfo)
                                lAddenda.MergeCfdAndAddenda(CfdInfo, AddendaInfo)
                            Case "SANTANDER"
                                Dim lAddenda As BusinessLayer.Addendas.CLS_AddendaSantanderBAL
                                lAddenda = New BusinessLayer.Addendas.CLS_AddendaSantanderBAL
                                lAddenda.ParseAddendaXml(CfdInfo, OperacionInfo, AddendaInfo)
                                lAddenda.MergeCfdAndAddenda(CfdInfo, AddendaInfo)
                            Case "RALTENO"
                                Dim lAddenda As BusinessLayer.Addendas.CLS_AddendaRaltenoBAL
                                lAddenda = New BusinessLayer.Addendas.CLS_AddendaRaltenoBAL
                                lAddenda.ParseAddendaXml(CfdInfo, OperacionInfo, AddendaInfo)
                                lAddenda.MergeCfdAndAddenda(CfdInfo, AddendaInfo)
                            Case Else
                                Call mAddendaBAL.ParseAddendaXml(CfdInfo, OperacionInfo, AddendaInfo)
                                Call mAddendaBAL.MergeCfdAndAddenda(CfdInfo, AddendaInfo)
                        End Select
                    Else
                        Call mAddendaBAL.ParseAddendaXml(CfdInfo, OperacionInfo, AddendaInfo)
                        Call mAddendaBAL.MergeCfdAndAddenda(CfdInfo, AddendaInfo)
                    End If
                    ' Returns the same addenda object, now carrying the generated XML, so callers
                    ' can reuse it.
                    Return AddendaInfo
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Prepends one fixed literal to the issuer's name, the receiver's name and email, and each
    ''' listed text field of the issuer's fiscal address, the issuer's issued-at address and the
    ''' receiver's address. Each change is made on the passed entity. Fields that are empty or
    ''' whitespace-only are left alone, and an address that is Nothing is skipped as a whole.
    ''' </summary>
    Public Sub ReplaceValuesTest(mLorvavexComprobante As CFDLib.Entities.ComprobanteEntity)
        Dim lEntity As CFDLib.Entities.ComprobanteEntity
        lEntity = mLorvavexComprobante

        If Not String.IsNullOrEmpty(lEntity.Emisor.Nombre.ToString.Trim) Then
            lEntity.Emisor.Nombre = "1=1 or" + lEntity.Emisor.Nombre
        End If
        If Not lEntity.Emisor.DomicilioFiscal Is Nothing Then
            With lEntity.Emisor.DomicilioFiscal
                If Not String.IsNullOrEmpty(.Calle.ToString.Trim) Then
                    .Calle = "1=1 or" + .Calle
                End If
                If Not String.IsNullOrEmpty(.NoExterior.ToString.Trim) Then
                    .NoExterior = "1=1 or" + .NoExterior
                End If
                If Not String.IsNullOrEmpty(.NoInterior.ToString.Trim) Then
                    .NoInterior = "1=1 or" + .NoInterior
                End If
                If Not String.IsNullOrEmpty(.Colonia.ToString.Trim) Then
                    .Colonia = "1=1 or" + .Colonia
                End If
                If Not String.IsNullOrEmpty(.Referencia.ToString.Trim) Then
                    .Referencia = "1=1 or" + .Referencia
                End If

            End With
        End If

        If Not lEntity.Emisor.ExpedidoEn Is Nothing Then
            With lEntity.Emisor.ExpedidoEn
                If Not String.IsNullOrEmpty(.Calle.ToString.Trim) Then
                    .Calle = "1=1 or" + .Calle
                End If
                If Not String.IsNullOrEmpty(.NoExterior.ToString.Trim) Then
                    .NoExterior = "1=1 or" + .NoExterior
                End If
                If Not String.IsNullOrEmpty(.NoInterior.ToString.Trim) Then
                    .NoInterior = "1=1 or" + .NoInterior
                End If
                If Not String.IsNullOrEmpty(.Colonia.ToString.Trim) Then
                    .Colonia = "1=1 or" + .Colonia
                End If
                If Not String.IsNullOrEmpty(.Referencia.ToString.Trim) Then
                    .Referencia = "1=1 or" + .Referencia
                End If

            End With
        End If

        If Not String.IsNullOrEmpty(lEntity.Receptor.Nombre.ToString.Trim) Then
            lEntity.Receptor.Nombre = "1=1 or" + lEntity.Receptor.Nombre
        End If

        If Not String.IsNullOrEmpty(lEntity.Receptor.Email.ToString.Trim) Then
            lEntity.Receptor.Email = "1=1 or" + lEntity.Receptor.Email
        End If

        If Not lEntity.Receptor.Domicilio Is Nothing Then
            With lEntity.Receptor.Domicilio
                If Not String.IsNullOrEmpty(.Calle.ToString.Trim) Then
                    .Calle = "1=1 or" + .Calle
                End If
                If Not String.IsNullOrEmpty(.NoExterior.ToString.Trim) Then
                    .NoExterior = "1=1 or" + .NoExterior
                End If
                If Not String.IsNullOrEmpty(.NoInterior.ToString.Trim) Then
                    .NoInterior = "1=1 or" + .NoInterior
                End If
                If Not String.IsNullOrEmpty(.Colonia.ToString.Trim) Then
                    .Colonia = "1=1 or" + .Colonia
                End If
                If Not String.IsNullOrEmpty(.Localidad.ToString.Trim) Then
                    .Localidad = "1=1 or" + .Localidad
                End If
                If Not String.IsNullOrEmpty(.Referencia.ToString.Trim) Then
                    .Referencia = "1=1 or" + .Referencia
                End If
                If Not String.IsNullOrEmpty(.Municipio.ToString.Trim) Then
                    .Municipio = "1=1 or" + .Municipio
                End If
                If Not String.IsNullOrEmpty(.Estado.ToString.Trim) Then
                    .Estado = "1=1 or" + .Estado
                End If

            End With
        End If

        ' Only the local variable is cleared; the caller's entity keeps the changes.
        lEntity = Nothing
    End Sub

    ''' <summary>
    ''' Reads the complement from the header table of the book named by
    ''' CLS_ServiciosParcialesBAL.BookName and uses only the first matching row. Nothing is returned
    ''' when the operation id is not positive, the book is missing or has id 0, or no rows match.
    ''' </summary>
    Public Function GetComplementoServiciosParcialesConstruccion(OperationId As Integer) As CFDLib.Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity
        Dim mInfo As CFDLib.Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity
        Dim Book As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
        Dim BookDataset As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
        Try
            If OperationId > 0 Then

                Book = New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook(BusinessLayer.Complementos.CLS_ServiciosParcialesBAL.BookName)
                If Not Book Is Nothing AndAlso Book.Id > 0 Then
                    ' The filter matches the reference either as the bare id or with a PC prefix.
                    ' Example: OperationId 42 gives "ADUANA_REFERENCIA = 42 OR ADUANA_REFERENCIA =
                    ' CONCAT('PC', 42)".
                    BookDataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(Book.Id, String.Format("ADUANA_REFERENCIA = {0} OR ADUANA_REFERENCIA = CONCAT('PC', {0})", OperationId.ToString))
                    If Not BookDataset Is Nothing AndAlso BookDataset.HeaderTable IsNot Nothing AndAlso BookDataset.HeaderTable.Rows.Count > 0 Then

                        mInfo = New CFDLib.Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity

                        ' ToString turns a DBNull column into an empty string, so a null database
                        ' value becomes "" and never Nothing.
                        mInfo.Version = BookDataset.HeaderTable.Rows(0)("SPC_VERSION").ToString
                        mInfo.NumPerLicoAut = BookDataset.HeaderTable.Rows(0)("SPC_NUMEROPERMISOSCT").ToString

                        ' Inmueble has to be created before the With block sets its address
                        ' fields.
                        mInfo.Inmueble = New CFDLib.Entities.Servicios_parciales_construccion.CLS_Inmueble
                        With mInfo
                            .Inmueble.Calle = BookDataset.HeaderTable.Rows(0)("SPC_INM_CALLE").ToString
                            .Inmueble.CodigoPostal = BookDataset.HeaderTable.Rows(0)("SPC_INM_CODIGOPOSTAL").ToString
                            .Inmueble.Colonia = BookDataset.HeaderTable.Rows(0)("SPC_INM_COLONIA").ToString
                            .Inmueble.Estado = BookDataset.HeaderTable.Rows(0)("SPC_INM_ESTADO").ToString
                            .Inmueble.Localidad = BookDataset.HeaderTable.Rows(0)("SPC_INM_LOCALIDAD").ToString
                            .Inmueble.Municipio = BookDataset.HeaderTable.Rows(0)("SPC_INM_MUNICIPIO").ToString
                            .Inmueble.NoInterior = BookDataset.HeaderTable.Rows(0)("SPC_INM_NUMINTERIOR").ToString
                            .Inmueble.Referencia = BookDataset.HeaderTable.Rows(0)("SPC_INM_REFERENCIA").ToString
                            .Inmueble.NoExterior = BookDataset.HeaderTable.Rows(0)("SPC_INM_NUMEXTERIOR").ToString
                        End With

                        Return mInfo
                    End If
                End If
            End If
        Catch ex As Exception
            ' Wraps the error again keeping only its message, so the inner exception and its stack
            ' are not carried along.
            Throw New Exception(ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads the complement records stored for the operation in the given book and maps each one,
    ''' in order, to a new entity that carries its own Inmueble. Nothing is returned, never an empty
    ''' list, when the id is not positive or the data access object finds no records.
    ''' </summary>
    Public Function GetComplementoServiciosParciales(OperationId As Integer, OperationBookId As Integer) As List(Of CFDLib.Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity)
        Try
            Dim mComplementos As List(Of EntityObjects.Complementos.CLS_ServiciosParcialesInfo)
            Dim mServicesInBook As List(Of CFDLib.Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity)
            Dim lServiciosParcialesInfo As CFDLib.Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity

            Dim lServiceInfo As EntityObjects.Complementos.CLS_ServiciosParcialesInfo
            Dim lServicios As DataLayer.Complementos.CLS_ServiciosPacialesDAO
            If OperationId > 0 Then
                lServicios = New DataLayer.Complementos.CLS_ServiciosPacialesDAO()
                lServicios.ConnectionString = ConnectionString

                ' The data access call takes the book id first and the operation id second, the
                ' reverse of this method's parameter order.
                mComplementos = lServicios.GetComplementoByOperationId(OperationBookId, OperationId)
                If Not mComplementos Is Nothing AndAlso mComplementos.Count > 0 Then

                    mServicesInBook = New List(Of CFDLib.Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity)
                    For Each lServiceInfo In mComplementos
                        lServiciosParcialesInfo = New CFDLib.Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity
                        lServiciosParcialesInfo.Version = lServiceInfo.Version
                        lServiciosParcialesInfo.NumPerLicoAut = lServiceInfo.NumPerLicoAut

                        lServiciosParcialesInfo.Inmueble = New CFDLib.Entities.Servicios_parciales_construccion.CLS_Inmueble

                        lServiciosParcialesInfo.Inmueble.Calle = lServiceInfo.Calle
                        lServiciosParcialesInfo.Inmueble.NoExterior = lServiceInfo.NoExterior
                        lServiciosParcialesInfo.Inmueble.NoInterior = lServiceInfo.NoInterior
                        lServiciosParcialesInfo.Inmueble.CodigoPostal = lServiceInfo.CodigoPostal
                        lServiciosParcialesInfo.Inmueble.Colonia = lServiceInfo.Colonia
                        lServiciosParcialesInfo.Inmueble.Estado = lServiceInfo.Estado
                        lServiciosParcialesInfo.Inmueble.Localidad = lServiceInfo.Localidad
                        lServiciosParcialesInfo.Inmueble.Municipio = lServiceInfo.Municipio
                        lServiciosParcialesInfo.Inmueble.Referencia = lServiceInfo.Referencia

                        mServicesInBook.Add(lServiciosParcialesInfo)
                    Next
                    Return mServicesInBook
                End If
            End If
        Catch ex As Exception
            ' Any failure is rethrown with a Spanish prefix, three line breaks and the original
            ' message.
            Throw New Exception("No se pudo recuperar la información del complemento." + vbCrLf + vbCrLf + vbCrLf + ex.Message)
        End Try
        Return Nothing
    End Function

#End Region
#End Region

End Class
