' Saves the foreign-trade complement of one operation, and its goods and their specific
' descriptions, as three linked levels of eBOOK records. InsertCCE2 finds any complement record
' already stored for the operation and then updates it or inserts a new one. The resulting record
' id becomes the link value on each goods record. Each goods record id becomes the link value on
' its description records. Only the first element of the operation's CCE collection is read, so
' later elements are never stored.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

#Region "Complemento CCE"

    ''' <summary>
    ''' Upserts the complement from OperacionInfo.CCE(0) and then upserts each of its Mercancias.
    ''' CCE must hold at least one element, and Emisor, Propietario, Receptor, Destinatario and each
    ''' Domicilio must be set, or the property reads throw before anything is written.
    ''' </summary>
    Public Overridable Function InsertCCE2(OperacionInfo As CLS_OperacionInfo) As Boolean
        Try
            Dim data As List(Of CLS_FieldValues)
            Dim operacion As CLS_OperacionInfo
            Dim complementoCCEId As Long
            ' This DAO instance is used only for the lookup of an existing complement record.
            Dim txt As New CLS_ComercioExteriorDAO
            complementoCCEId = 0
            Dim result As Long
            Dim ListaComplemento As List(Of CLS_ComercioExteriorInfo)
            Dim complementoId As Integer
            ' Looks up the complement by book id and operation id. An empty result means the
            ' complement is new, so complementCCEId stays 0 and the insert branch runs later.
            ListaComplemento = txt.GetComplementoByOperationId(OperacionInfo.BookId, OperacionInfo.Id)
            ' When several records match, only the first one's Id is used, so the others are left
            ' unchanged.
            If ListaComplemento.Count > 0 Then
                result = ListaComplemento(0).Id
                complementoCCEId = result
            End If
            ' Every value in this list goes in as ModEnums.FieldType.Texto, so numeric and other
            ' non-string properties are first converted with CStr.
            data = New List(Of CLS_FieldValues)
            operacion = OperacionInfo
            ' The operation id and book id stored here tie the complement record back to the
            ' operation it belongs to.
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.OPERACION_ID, CStr(operacion.Id), ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.OPERACION_LIBRO_ID, CStr(operacion.BookId), ModEnums.FieldType.Texto))

            ' All fields from here to the end of the Destinatario block come from CCE(0) alone.
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("VersionCCE", operacion.CCE(0).Version, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MotivoTraslado", operacion.CCE(0).MotivoTraslado, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoOperacion", operacion.CCE(0).TipoOperacion, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveDePedimento", operacion.CCE(0).ClaveDePedimento, ModEnums.FieldType.Texto))
            ' CertificadoOrigen is converted with CStr, so its stored text is whatever VB's string
            ' conversion gives for that value.
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CertificadoOrigen", CStr(operacion.CCE(0).CertificadoOrigen), ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumCertificadoOrigen", operacion.CCE(0).NumCertificadoOrigen, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroExportadorConfiable", operacion.CCE(0).NumeroExportadorConfiable, ModEnums.FieldType.Texto))

            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Incoterm", operacion.CCE(0).Incoterm, ModEnums.FieldType.Texto))
            ' Subdivision is converted to text in the same way before it is stored.
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Subdivision", CStr(operacion.CCE(0).Subdivision), ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones", operacion.CCE(0).Observaciones, ModEnums.FieldType.Texto))
            'se cambio a la propiedad de TipoCambioUSD la cual se obtiene de forma directa de CFDi
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoCambioUSD", CStr(operacion.CCE(0).TipoCambioUSD), ModEnums.FieldType.Texto))
            ' TotalUSD is passed through CStr, so it is stored as text like the other amounts.
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalUSD", CStr(operacion.CCE(0).TotalUSD), ModEnums.FieldType.Texto))

            'Datos del Emisor
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Curp", operacion.CCE(0).Emisor.Curp, ModEnums.FieldType.Texto))
            ' The emitter's address fields use unsuffixed names such as Calle and Pais. The
            ' Receptor and Destinatario blocks below add a suffix to the same field names to keep
            ' them apart.
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Calle", operacion.CCE(0).Emisor.Domicilio.Calle, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroExterior", operacion.CCE(0).Emisor.Domicilio.NumeroExterior, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroInterior", operacion.CCE(0).Emisor.Domicilio.NumeroInterior, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Colonia", operacion.CCE(0).Emisor.Domicilio.Colonia, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Localidad", operacion.CCE(0).Emisor.Domicilio.Localidad, ModEnums.FieldType.Texto))

            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Referencia", operacion.CCE(0).Emisor.Domicilio.Referencia, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Municipio", operacion.CCE(0).Emisor.Domicilio.Municipio, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Estado", operacion.CCE(0).Emisor.Domicilio.Estado, ModEnums.FieldType.Texto))

            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Pais", operacion.CCE(0).Emisor.Domicilio.Pais, ModEnums.FieldType.Texto))

            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CodigoPostal", operacion.CCE(0).Emisor.Domicilio.CodigoPostal, ModEnums.FieldType.Texto))

            ' The owner's tax id and fiscal residence carry a Propietario suffix to tell them from
            ' the receptor and destinatario values with the same meaning.
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumRegIdTribPropietario", operacion.CCE(0).Propietario.NumRegIdTrib, ModEnums.FieldType.Texto))

            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ResidenciaFiscalPropietario", operacion.CCE(0).Propietario.ResidenciaFiscal, ModEnums.FieldType.Texto))

            'Datos del Receptor
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CurpReceptor", operacion.CCE(0).Receptor.Curp, ModEnums.FieldType.Texto))
            ' The receptor's tax registration id is stored under NumRegIdTribReceptor, while the
            ' destinatario's id further down uses the plain NumRegIdTrib name.
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumRegIdTribReceptor", operacion.CCE(0).Receptor.NumRegIdTrib, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CalleReceptor", operacion.CCE(0).Receptor.Domicilio.Calle, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroExteriorReceptor", operacion.CCE(0).Receptor.Domicilio.NumeroExterior, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroInteriorReceptor", operacion.CCE(0).Receptor.Domicilio.NumeroInterior, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ColoniaReceptor", operacion.CCE(0).Receptor.Domicilio.Colonia, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("LocalidadReceptor", operacion.CCE(0).Receptor.Domicilio.Localidad, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ReferenciaReceptor", operacion.CCE(0).Receptor.Domicilio.Referencia, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MunicipioReceptor", operacion.CCE(0).Receptor.Domicilio.Municipio, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EstadoReceptor", operacion.CCE(0).Receptor.Domicilio.Estado, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PaisReceptor", operacion.CCE(0).Receptor.Domicilio.Pais, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CodigoPostalReceptor", operacion.CCE(0).Receptor.Domicilio.CodigoPostal, ModEnums.FieldType.Texto))

            'Datos del Destinatario
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumRegIdTrib", operacion.CCE(0).Destinatario.NumRegIdTrib, ModEnums.FieldType.Texto))
            'se cambio la propiedad de RFCDestinatario por la propiedad de RFC ya que esta última es la que se extrae directamente del CFDi.
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RFC", operacion.CCE(0).Destinatario.Rfc, ModEnums.FieldType.Texto))
            ' The destinatario's CURP is added under the same field name, Curp, that the emitter's
            ' CURP uses earlier in this list.
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Curp", operacion.CCE(0).Destinatario.Curp, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreDestinatario", operacion.CCE(0).Destinatario.Nombre, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CalleDestinatario", operacion.CCE(0).Destinatario.Domicilio.Calle, ModEnums.FieldType.Texto))

            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroExteriorDestinatario", operacion.CCE(0).Destinatario.Domicilio.NumeroExterior, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroInteriorDestinatario", operacion.CCE(0).Destinatario.Domicilio.NumeroInterior, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ColoniaDestinatario", operacion.CCE(0).Destinatario.Domicilio.Colonia, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("LocalidadDestinatario", operacion.CCE(0).Destinatario.Domicilio.Localidad, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ReferenciaDestinatario", operacion.CCE(0).Destinatario.Domicilio.Referencia, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MunicipioDestinatario", operacion.CCE(0).Destinatario.Domicilio.Municipio, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EstadoDestinatario", operacion.CCE(0).Destinatario.Domicilio.Estado, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PaisDestinatario", operacion.CCE(0).Destinatario.Domicilio.Pais, ModEnums.FieldType.Texto))
            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CodigoPostalDestinatario", operacion.CCE(0).Destinatario.Domicilio.CodigoPostal, ModEnums.FieldType.Texto))

            ' Only the local alias is cleared. The goods loop below still reads through the
            ' OperacionInfo parameter.
            operacion = Nothing
            complementoId = 0

            ' A positive id means an existing complement record was found. Example: a lookup Id of
            ' 57 gives complementId 57 and an update of record 57. Otherwise the id returned by
            ' the insert is used. CInt throws OverflowException if the Long id is above
            ' Integer.MaxValue.
            If complementoCCEId > 0 Then
                complementoId = CInt(complementoCCEId)
                ' The update targets the record whose id was found in the lookup and rewrites it
                ' with the full field list built above.
                CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(CLS_ComercioExteriorBAL.BookName, data, Nothing, complementoCCEId)
            Else
                ' InsertinBook's return value is kept as complementId, and the goods records below
                ' are linked to the new complement through it.
                complementoId = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CLS_ComercioExteriorBAL.BookName, data, Nothing)
            End If


            'INSERT PARA LAS MERCANCIAS
            For Each mercancia As CLS_Mercancia In OperacionInfo.CCE(0).Mercancias
                ' A fresh field list is built for each goods item, so values from the previous
                ' item never carry over.
                data = New List(Of CLS_FieldValues)
                Dim merca As CLS_Mercancia = mercancia
                ' The OPERACION_ID field of a goods record holds the complement record id, not the
                ' operation id.
                data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.OPERACION_ID, CStr(complementoId), ModEnums.FieldType.Texto))
                data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoIdentificacion", merca.NoIdentificacion, ModEnums.FieldType.Texto))
                data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FraccionArancelaria", merca.FraccionArancelaria, ModEnums.FieldType.Texto))
                data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantidadAduana", CStr(merca.CantidadAduana), ModEnums.FieldType.Texto))
                data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("UnidadAduana", merca.UnidadAduana, ModEnums.FieldType.Texto))
                data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ValorUnitarioAduana", CStr(merca.ValorUnitarioAduana), ModEnums.FieldType.Texto))
                data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ValorDolares", CStr(merca.ValorDolares), ModEnums.FieldType.Texto))
                merca = Nothing
                'Se agrega consulta para saber si existe el registro en la tabla con el No. de identificación
                Dim queryResult As List(Of CLS_Mercancia)
                Dim mercanciaDao As New CLS_ComercioExteriorDAO
                ' Matches an existing goods record by NoIdentificacion within this complement. Two
                ' goods items in one call with the same NoIdentificacion therefore find the same
                ' record, and the second one overwrites it.
                queryResult = mercanciaDao.GetComplementoByOperationId2(mercancia.NoIdentificacion, complementoId)
                Dim mercanciaId As Integer = 0
                ' queryResult is also used below to decide whether descriptions are written, so
                ' its count carries the new-or-existing decision for the whole item.
                If queryResult.Count > 0 Then
                    mercanciaId = queryResult(0).Id
                    ' Only the first matching goods record is updated. Its id is the link value
                    ' for any descriptions of this item.
                    CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(CLS_MercanciaBAL.BookName, data, Nothing, CLng(queryResult(0).Id))
                Else

                    ' A new goods record is inserted, and its returned id becomes the link value
                    ' for the description records that follow.
                    mercanciaId = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CLS_MercanciaBAL.BookName, data, Nothing)

                End If

                'INSERT PARA DESCRIPCION ESPECIFICA
                For Each descripcionesEspecificas As CLS_DescripcionEspecifica In mercancia.DescripcionesEspecificas
                    ' A description is stored only when Marca has non-whitespace text. A null
                    ' Marca, or one that is blank after Trim, skips the description entirely.
                    If descripcionesEspecificas.Marca IsNot Nothing Then
                        If descripcionesEspecificas.Marca.Trim() <> String.Empty Then
                            data = New List(Of CLS_FieldValues)
                            Dim descripcion As CLS_DescripcionEspecifica = descripcionesEspecificas
                            ' Null Modelo, SubModelo and NumeroSerie are set to String.Empty on
                            ' the description, so those fields are not stored as null text.
                            If descripcionesEspecificas.Modelo Is Nothing Then
                                descripcionesEspecificas.Modelo = String.Empty
                            End If
                            If descripcionesEspecificas.SubModelo Is Nothing Then
                                descripcionesEspecificas.SubModelo = String.Empty
                            End If
                            If descripcionesEspecificas.NumeroSerie Is Nothing Then
                                descripcionesEspecificas.NumeroSerie = String.Empty
                            End If
                            ' OPERACION_ID on a description record holds the id of its goods
                            ' record, which is the third level of the link chain.
                            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(Constants.Fields.OPERACION_ID, CStr(mercanciaId), ModEnums.FieldType.Texto))
                            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Marca", descripcion.Marca, ModEnums.FieldType.Texto))
                            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Modelo", descripcion.Modelo, ModEnums.FieldType.Texto))
                            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SubModelo", descripcion.SubModelo, ModEnums.FieldType.Texto))
                            data.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumeroSerie", descripcion.NumeroSerie, ModEnums.FieldType.Texto))
                            descripcion = Nothing

                            'INSERTA SOLO SI NO EXISTE EL REGISTRO
                            If queryResult.Count = 0 Then
                                ' Descriptions are inserted only when the goods record was new in
                                ' this call. For a goods item that already existed, its
                                ' descriptions are neither added nor updated. Example: re-saving
                                ' an item with NoIdentificacion "A1" updates the goods record but
                                ' writes no descriptions.
                                CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(DataLayer.Complementos.CLS_ComercioExteriorDAO.BookName3, data, Nothing)
                            End If
                        End If
                    End If

                Next
            Next
        Catch ex As Exception
            ' Any failure from a lookup, a conversion or an eBOOK write is rethrown to the caller.
            ' Writes that ran before the failure stay in place, because no step here reverses
            ' them.
            Throw ex
        End Try
    End Function

#End Region

End Class
