' Loads the partial construction services complement (Servicios_parciales_construccion) for an
' operation and marks a comprobante's names and addresses as test data.
' GetComplementoServiciosParcialesConstruccion reads one header row from an eBook dataset.
' GetComplementoServiciosParciales maps every record a DAO returns. Both loaders return Nothing
' when the operation id is not positive or nothing is found, and both rethrow any error as a plain
' Exception that carries the original message. ReplaceValuesTest changes the comprobante in place
' and shares no state with the loaders.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports CFDLib.Entities
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CartaPorteEntity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.ComercioExteriorEntity
Imports CFDLib.Entities.ComercioExterior
Imports CFDLib.Entities.Nomina
Imports CFDLib.Entities.Nomina.ComoEntities
Imports System.Drawing.Printing
Imports CFDLib.Reports
Imports System.Xml.Serialization
Imports DevExpress
Imports DevExpress.XtraReports.UI
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Catalogos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.ComercioExterior
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Nomina
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Nomina
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.TranspInternacionalEntity
Imports System.Transactions
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Traslados
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CartaPorteEntity.Figura
Imports CFDLib.Entities.ComplementoPagos
Imports CFDLib.Entities.Pagos10
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Nomina.Aero
Imports Tesseract
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Servicios
Imports CFDLib.Common.Bases
Imports CFDLib

Partial Public Class CLS_OperacionBAL


    ''' <summary>
    ''' Puts the "_PRUEBA_" marker and five spaces in front of each non-blank text field, so Calle
    ''' "Norte 5" becomes "_PRUEBA_     Norte 5". Null, empty or whitespace-only fields stay as they
    ''' are. Emisor and Receptor are used without a null check, so both must be set. The three
    ''' address objects are optional. A second call adds a second prefix, because nothing checks for
    ''' one already present.
    ''' </summary>
    Public Sub ReplaceValuesTest(ByVal mLorvavexComprobante As CFDLib.Entities.ComprobanteEntity)
        If Not String.IsNullOrWhiteSpace(mLorvavexComprobante.Emisor.Nombre) Then mLorvavexComprobante.Emisor.Nombre = "_PRUEBA_     " & mLorvavexComprobante.Emisor.Nombre
        ' For the emitter addresses, only Calle, NoExterior, NoInterior, Colonia and Referencia
        ' are marked. Any other address fields, such as a postal code, are left untouched.
        If mLorvavexComprobante.Emisor.DomicilioFiscal IsNot Nothing Then
            If Not String.IsNullOrWhiteSpace(mLorvavexComprobante.Emisor.DomicilioFiscal.Calle) Then mLorvavexComprobante.Emisor.DomicilioFiscal.Calle = "_PRUEBA_     " & mLorvavexComprobante.Emisor.DomicilioFiscal.Calle
            If Not String.IsNullOrWhiteSpace(mLorvavexComprobante.Emisor.DomicilioFiscal.NoExterior) Then mLorvavexComprobante.Emisor.DomicilioFiscal.NoExterior = "_PRUEBA_     " & mLorvavexComprobante.Emisor.DomicilioFiscal.NoExterior
            If Not String.IsNullOrWhiteSpace(mLorvavexComprobante.Emisor.DomicilioFiscal.NoInterior) Then mLorvavexComprobante.Emisor.DomicilioFiscal.NoInterior = "_PRUEBA_     " & mLorvavexComprobante.Emisor.DomicilioFiscal.NoInterior
            If Not String.IsNullOrWhiteSpace(mLorvavexComprobante.Emisor.DomicilioFiscal.Colonia) Then mLorvavexComprobante.Emisor.DomicilioFiscal.Colonia = "_PRUEBA_     " & mLorvavexComprobante.Emisor.DomicilioFiscal.Colonia
            If Not String.IsNullOrWhiteSpace(mLorvavexComprobante.Emisor.DomicilioFiscal.Referencia) Then mLorvavexComprobante.Emisor.DomicilioFiscal.Referencia = "_PRUEBA_     " & mLorvavexComprobante.Emisor.DomicilioFiscal.Referencia
        End If

        If mLorvavexComprobante.Emisor.ExpedidoEn IsNot Nothing Then
            If Not String.IsNullOrWhiteSpace(mLorvavexComprobante.Emisor.ExpedidoEn.Calle) Then mLorvavexComprobante.Emisor.ExpedidoEn.Calle = "_PRUEBA_     " & mLorvavexComprobante.Emisor.ExpedidoEn.Calle
            If Not String.IsNullOrWhiteSpace(mLorvavexComprobante.Emisor.ExpedidoEn.NoExterior) Then mLorvavexComprobante.Emisor.ExpedidoEn.NoExterior = "_PRUEBA_     " & mLorvavexComprobante.Emisor.ExpedidoEn.NoExterior
            If Not String.IsNullOrWhiteSpace(mLorvavexComprobante.Emisor.ExpedidoEn.NoInterior) Then mLorvavexComprobante.Emisor.ExpedidoEn.NoInterior = "_PRUEBA_     " & mLorvavexComprobante.Emisor.ExpedidoEn.NoInterior
            If Not String.IsNullOrWhiteSpace(mLorvavexComprobante.Emisor.ExpedidoEn.Colonia) Then mLorvavexComprobante.Emisor.ExpedidoEn.Colonia = "_PRUEBA_     " & mLorvavexComprobante.Emisor.ExpedidoEn.Colonia
            If Not String.IsNullOrWhiteSpace(mLorvavexComprobante.Emisor.ExpedidoEn.Referencia) Then mLorvavexComprobante.Emisor.ExpedidoEn.Referencia = "_PRUEBA_     " & mLorvavexComprobante.Emisor.ExpedidoEn.Referencia
        End If

        ' The receiver's Email gets the same prefix as its name, so after this call it no longer
        ' holds a usable address.
        If Not String.IsNullOrWhiteSpace(mLorvavexComprobante.Receptor.Nombre) Then mLorvavexComprobante.Receptor.Nombre = "_PRUEBA_     " & mLorvavexComprobante.Receptor.Nombre
        If Not String.IsNullOrWhiteSpace(mLorvavexComprobante.Receptor.Email) Then mLorvavexComprobante.Receptor.Email = "_PRUEBA_     " & mLorvavexComprobante.Receptor.Email

        ' The receiver address marks three fields that the emitter blocks skip: Localidad,
        ' Municipio and Estado.
        If mLorvavexComprobante.Receptor.Domicilio IsNot Nothing Then
            If Not String.IsNullOrWhiteSpace(mLorvavexComprobante.Receptor.Domicilio.Calle) Then mLorvavexComprobante.Receptor.Domicilio.Calle = "_PRUEBA_     " & mLorvavexComprobante.Receptor.Domicilio.Calle
            If Not String.IsNullOrWhiteSpace(mLorvavexComprobante.Receptor.Domicilio.NoExterior) Then mLorvavexComprobante.Receptor.Domicilio.NoExterior = "_PRUEBA_     " & mLorvavexComprobante.Receptor.Domicilio.NoExterior
            If Not String.IsNullOrWhiteSpace(mLorvavexComprobante.Receptor.Domicilio.NoInterior) Then mLorvavexComprobante.Receptor.Domicilio.NoInterior = "_PRUEBA_     " & mLorvavexComprobante.Receptor.Domicilio.NoInterior
            If Not String.IsNullOrWhiteSpace(mLorvavexComprobante.Receptor.Domicilio.Colonia) Then mLorvavexComprobante.Receptor.Domicilio.Colonia = "_PRUEBA_     " & mLorvavexComprobante.Receptor.Domicilio.Colonia
            If Not String.IsNullOrWhiteSpace(mLorvavexComprobante.Receptor.Domicilio.Localidad) Then mLorvavexComprobante.Receptor.Domicilio.Localidad = "_PRUEBA_     " & mLorvavexComprobante.Receptor.Domicilio.Localidad
            If Not String.IsNullOrWhiteSpace(mLorvavexComprobante.Receptor.Domicilio.Referencia) Then mLorvavexComprobante.Receptor.Domicilio.Referencia = "_PRUEBA_     " & mLorvavexComprobante.Receptor.Domicilio.Referencia
            If Not String.IsNullOrWhiteSpace(mLorvavexComprobante.Receptor.Domicilio.Municipio) Then mLorvavexComprobante.Receptor.Domicilio.Municipio = "_PRUEBA_     " & mLorvavexComprobante.Receptor.Domicilio.Municipio
            If Not String.IsNullOrWhiteSpace(mLorvavexComprobante.Receptor.Domicilio.Estado) Then mLorvavexComprobante.Receptor.Domicilio.Estado = "_PRUEBA_     " & mLorvavexComprobante.Receptor.Domicilio.Estado
        End If
    End Sub

    ''' <summary>
    ''' Builds a single entity from the first header row of the eBook named by
    ''' CLS_ServiciosParcialesBAL.BookName, filtered on this operation. Any further matching rows
    ''' are ignored. It returns Nothing when OperationId is zero or negative, when the book is
    ''' missing or has a non-positive Id, or when no header row matches.
    ''' </summary>
    Public Function GetComplementoServiciosParcialesConstruccion(ByVal OperationId As Integer) As CFDLib.Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity
        Try
            If OperationId > 0 Then
                Dim oNewServiciosParcials As New CFDLib.Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity
                Dim oBookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                ' The book is looked up by name on every call. Its Id is what the dataset query
                ' below needs.
                oBookInfo = New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook(CLS_ServiciosParcialesBAL.BookName)

                If oBookInfo IsNot Nothing AndAlso oBookInfo.Id > 0 Then
                    ' Obtiene el listado de complementos
                    Dim oBookData As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(oBookInfo.Id, String.Format("OperacionId = {0}", OperationId.ToString))
                    ' The dataset, its HeaderTable and at least one row must all exist before
                    ' Rows(0) is read. Otherwise the index would throw.
                    If oBookData IsNot Nothing AndAlso oBookData.HeaderTable IsNot Nothing AndAlso oBookData.HeaderTable.Rows.Count > 0 Then
                        With oNewServiciosParcials
                            ' Each column is read with ToString, so a DBNull cell becomes an empty
                            ' string rather than Nothing. A column name missing from the table
                            ' throws, and that error is rewrapped below.
                            .Version = oBookData.HeaderTable.Rows(0).Item("Version").ToString
                            .NumPerLicoAut = oBookData.HeaderTable.Rows(0).Item("NumPerLicoAut").ToString
                            ' Inmueble has to be created before its fields are assigned. Each
                            ' assignment below writes through this new object.
                            .Inmueble = New CFDLib.Entities.Servicios_parciales_construccion.CLS_Inmueble
                            .Inmueble.Calle = oBookData.HeaderTable.Rows(0).Item("Calle").ToString
                            .Inmueble.CodigoPostal = oBookData.HeaderTable.Rows(0).Item("CodigoPostal").ToString
                            .Inmueble.Colonia = oBookData.HeaderTable.Rows(0).Item("Colonia").ToString
                            .Inmueble.Estado = oBookData.HeaderTable.Rows(0).Item("Estado").ToString
                            .Inmueble.Localidad = oBookData.HeaderTable.Rows(0).Item("Localidad").ToString
                            .Inmueble.Municipio = oBookData.HeaderTable.Rows(0).Item("Municipio").ToString
                            .Inmueble.NoInterior = oBookData.HeaderTable.Rows(0).Item("NoInterior").ToString
                            .Inmueble.Referencia = oBookData.HeaderTable.Rows(0).Item("Referencia").ToString
                            .Inmueble.NoExterior = oBookData.HeaderTable.Rows(0).Item("NoExterior").ToString
                        End With
                        Return oNewServiciosParcials
                    End If
                End If
            End If
        Catch ex As Exception
            ' Only the message survives. The original exception type and inner exception are not
            ' passed on.
            Throw New Exception(ex.Message)
        End Try
        ' Reached on every "not found" path, so callers must treat Nothing as "no complement"
        ' rather than as an error.
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns one entity per stored record, in the order the DAO lists them. Each entity gets
    ''' Version, NumPerLicoAut and nine Inmueble address fields. Only OperationId is checked to be
    ''' positive. OperationBookId is passed to the DAO as given.
    ''' </summary>
    Public Function GetComplementoServiciosParciales(ByVal OperationId As Integer, ByVal OperationBookId As Integer) As List(Of CFDLib.Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity)
        Try
            If OperationId > 0 Then
                ' The DAO runs against this class's ConnectionString, so that property must be set
                ' before the call.
                Dim SPDao As New CLS_ServiciosPacialesDAO() With {.ConnectionString = Me.ConnectionString}
                ' Obtiene el listado de complementos
                Dim spList As List(Of EntityObjects.Complementos.CLS_ServiciosParcialesInfo)
                ' The book id goes first and the operation id second, which is the reverse of this
                ' method's own parameter order.
                spList = SPDao.GetComplementoByOperationId(OperationBookId, OperationId)
                ' An empty or null DAO result falls through to Return Nothing, not to an empty
                ' list.
                If spList IsNot Nothing AndAlso spList.Count > 0 Then
                    Dim spxList As New List(Of CFDLib.Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity)
                    For Each item In spList
                        Dim spEntity As New CFDLib.Entities.Servicios_parciales_construccion.CLS_ServiciosParcialesEntity()
                        With spEntity
                            .Version = item.Version
                            .NumPerLicoAut = item.NumPerLicoAut
                            ' Each entity gets its own new Inmueble, so entries in the returned
                            ' list never share an address object.
                            .Inmueble = New CFDLib.Entities.Servicios_parciales_construccion.CLS_Inmueble
                            .Inmueble.Calle = item.Calle
                            .Inmueble.NoExterior = item.NoExterior
                            .Inmueble.NoInterior = item.NoInterior
                            .Inmueble.CodigoPostal = item.CodigoPostal
                            .Inmueble.Colonia = item.Colonia
                            .Inmueble.Estado = item.Estado
                            .Inmueble.Localidad = item.Localidad
                            .Inmueble.Municipio = item.Municipio
                            .Inmueble.Referencia = item.Referencia
                        End With
                        ' The list grows one entry per DAO record. Three stored records give three
                        ' entities.
                        spxList.Add(spEntity)
                    Next
                    Return spxList
                End If
            End If
        Catch ex As Exception
            ' The method name is put before the message, so "timeout" arrives as
            ' "GetComplementoServiciosParciales: timeout".
            Throw New Exception("GetComplementoServiciosParciales: " & ex.Message)
        End Try
        ' Reached when OperationId is not positive or the DAO returned no records.
        Return Nothing
    End Function

End Class
