' Turns complement records read from data-access objects into the invoice library's entity graphs
' for three complements: foreign trade, INE and third-party payment. Each method first checks that
' OperationId is positive. It then builds a DAO that shares this class's ConnectionString and
' fetches by operation book and operation id. It copies the result level by level into new library
' objects, skipping any source value that is DBNull. Each method returns Nothing when the id is
' not positive or no data comes back, and rethrows any failure as a new Exception whose message
' names the method. Option Strict Off lets the Object returned by IIf in the third method be
' assigned to an enum field without an explicit cast.
Option Strict Off

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Partial Public Class CLS_OperacionBAL
    ''' <summary>
    ''' Builds one foreign-trade entity per record the DAO returns, keeping the DAO's order. Only
    ''' OperationId is range-checked, and OperationBookId is passed through as given. The result is
    ''' Nothing rather than an empty list when the id is zero or negative, or when nothing is found,
    ''' so callers must test for Nothing before iterating.
    ''' </summary>
    Public Function GetComplementoComercioExterior(OperationId As Integer, OperationBookId As Integer) As List(Of CFDLib.Entities.ComercioExteriorConstruccion.CLS_ComercioExteriorEntity)
        Try
            ' With an id of 0 or below the database is never queried, and control drops to the
            ' final Return Nothing.
            If OperationId > 0 Then
                Dim _complementoCom = New DataLayer.Complementos.CLS_ComercioExteriorDAO With {.ConnectionString = Me.ConnectionString}
                ' The DAO takes the book id first, the reverse of this method's own parameter
                ' order, so the two must not be swapped when the call is edited.
                Dim listaComplementoCom As List(Of Entity.CLS_ComercioExteriorInfo) = _complementoCom.GetComplementoByOperationId(OperationBookId, OperationId)
                ' A Nothing result and an empty list are handled alike: neither builds a list, and
                ' both reach the final Return Nothing.
                If listaComplementoCom IsNot Nothing AndAlso listaComplementoCom.Count > 0 Then
                    Dim complementoCE As New List(Of CFDLib.Entities.ComercioExteriorConstruccion.CLS_ComercioExteriorEntity)
                    For Each _complemento As Entity.CLS_ComercioExteriorInfo In listaComplementoCom
                        Dim _comercioExterior As New CFDLib.Entities.ComercioExteriorConstruccion.CLS_ComercioExteriorEntity
                        _comercioExterior.Version = _complemento.Version
                        _comercioExterior.MotivoTraslado = _complemento.MotivoTraslado
                        _comercioExterior.TipoOperacion = _complemento.TipoOperacion
                        _comercioExterior.ClaveDePedimento = _complemento.ClaveDePedimento
                        ' When the source holds DBNull the library entity keeps its own default
                        ' for the field. The same guard protects Subdivision, TipoCambioUSD and
                        ' TotalUSD below, while the plain string fields are copied
                        ' unconditionally.
                        If IsDBNull(_complemento.CertificadoOrigen) = False Then
                            _comercioExterior.CertificadoOrigen = _complemento.CertificadoOrigen
                        End If
                        _comercioExterior.NumCertificadoOrigen = _complemento.NumCertificadoOrigen
                        _comercioExterior.NumeroExportadorConfiable = _complemento.NumeroExportadorConfiable
                        _comercioExterior.Incoterm = _complemento.Incoterm
                        If IsDBNull(_complemento.Subdivision) = False Then
                            _comercioExterior.Subdivision = _complemento.Subdivision
                        End If
                        _comercioExterior.Observaciones = _complemento.Observaciones
                        If IsDBNull(_complemento.TipoCambioUSD) = False Then
                            _comercioExterior.TipoCambioUSD = _complemento.TipoCambioUSD
                        End If
                        If IsDBNull(_complemento.TotalUSD) = False Then
                            _comercioExterior.TotalUSD = _complemento.TotalUSD
                        End If
                        'Emisor
                        _comercioExterior.Emisor = New CFDLib.Entities.ComercioExteriorConstruccion.CLS_Emisor
                        ' Emisor and its Domicilio are dereferenced without a Nothing check, as
                        ' are Receptor, Destinatario and Propietario. A record lacking any of them
                        ' raises a NullReferenceException that the catch turns into the wrapped
                        ' error.
                        _comercioExterior.Emisor.Curp = _complemento.Emisor.Curp
                        ' Every address gets a fresh library Domicilio filled field by field. The
                        ' same ten-field copy repeats for Receptor and Destinatario, so a new
                        ' address field must be added in all three places.
                        _comercioExterior.Emisor.Domicilio = New CFDLib.Entities.ComercioExteriorConstruccion.CLS_Domicilio
                        _comercioExterior.Emisor.Domicilio.Calle = _complemento.Emisor.Domicilio.Calle
                        _comercioExterior.Emisor.Domicilio.NumeroExterior = _complemento.Emisor.Domicilio.NumeroExterior
                        _comercioExterior.Emisor.Domicilio.NumeroInterior = _complemento.Emisor.Domicilio.NumeroInterior
                        _comercioExterior.Emisor.Domicilio.Colonia = _complemento.Emisor.Domicilio.Colonia
                        _comercioExterior.Emisor.Domicilio.Localidad = _complemento.Emisor.Domicilio.Localidad
                        _comercioExterior.Emisor.Domicilio.Referencia = _complemento.Emisor.Domicilio.Referencia
                        _comercioExterior.Emisor.Domicilio.Municipio = _complemento.Emisor.Domicilio.Municipio
                        _comercioExterior.Emisor.Domicilio.Estado = _complemento.Emisor.Domicilio.Estado
                        _comercioExterior.Emisor.Domicilio.Pais = _complemento.Emisor.Domicilio.Pais
                        _comercioExterior.Emisor.Domicilio.CodigoPostal = _complemento.Emisor.Domicilio.CodigoPostal
                        'Propietario
                        _comercioExterior.Propietario = New CFDLib.Entities.ComercioExteriorConstruccion.CLS_Propietario
                        ' The source field NumRegIdTrib is stored under the library's differently
                        ' named PropietarioNumRegIdTrib.
                        _comercioExterior.Propietario.PropietarioNumRegIdTrib = _complemento.Propietario.NumRegIdTrib
                        _comercioExterior.Propietario.ResidenciaFiscal = _complemento.Propietario.ResidenciaFiscal
                        'receptor
                        _comercioExterior.Receptor = New CFDLib.Entities.ComercioExteriorConstruccion.CLS_Receptor
                        ' The receptor copies only Curp and NumRegIdTrib plus the address. Rfc and
                        ' Nombre are copied only for Destinatario below.
                        _comercioExterior.Receptor.Curp = _complemento.Receptor.Curp
                        _comercioExterior.Receptor.NumRegIdTrib = _complemento.Receptor.NumRegIdTrib
                        _comercioExterior.Receptor.Domicilio = New CFDLib.Entities.ComercioExteriorConstruccion.CLS_Domicilio
                        _comercioExterior.Receptor.Domicilio.Calle = _complemento.Receptor.Domicilio.Calle
                        _comercioExterior.Receptor.Domicilio.NumeroExterior = _complemento.Receptor.Domicilio.NumeroExterior
                        _comercioExterior.Receptor.Domicilio.NumeroInterior = _complemento.Receptor.Domicilio.NumeroInterior
                        _comercioExterior.Receptor.Domicilio.Colonia = _complemento.Receptor.Domicilio.Colonia
                        _comercioExterior.Receptor.Domicilio.Localidad = _complemento.Receptor.Domicilio.Localidad
                        _comercioExterior.Receptor.Domicilio.Referencia = _complemento.Receptor.Domicilio.Referencia
                        _comercioExterior.Receptor.Domicilio.Municipio = _complemento.Receptor.Domicilio.Municipio
                        _comercioExterior.Receptor.Domicilio.Estado = _complemento.Receptor.Domicilio.Estado
                        _comercioExterior.Receptor.Domicilio.Pais = _complemento.Receptor.Domicilio.Pais
                        _comercioExterior.Receptor.Domicilio.CodigoPostal = _complemento.Receptor.Domicilio.CodigoPostal
                        'destinatario
                        _comercioExterior.Destinatario = New CFDLib.Entities.ComercioExteriorConstruccion.CLS_Destinatario
                        ' Destinatario carries both the foreign tax id (NumRegIdTrib) and the
                        ' Rfc/Curp pair, so all four identifiers are passed through as stored.
                        _comercioExterior.Destinatario.NumRegIdTrib = _complemento.Destinatario.NumRegIdTrib
                        _comercioExterior.Destinatario.Rfc = _complemento.Destinatario.Rfc
                        _comercioExterior.Destinatario.Curp = _complemento.Destinatario.Curp
                        _comercioExterior.Destinatario.Nombre = _complemento.Destinatario.Nombre
                        _comercioExterior.Destinatario.Domicilio = New CFDLib.Entities.ComercioExteriorConstruccion.CLS_Domicilio
                        _comercioExterior.Destinatario.Domicilio.Calle = _complemento.Destinatario.Domicilio.Calle
                        _comercioExterior.Destinatario.Domicilio.NumeroExterior = _complemento.Destinatario.Domicilio.NumeroExterior
                        _comercioExterior.Destinatario.Domicilio.NumeroInterior = _complemento.Destinatario.Domicilio.NumeroInterior
                        _comercioExterior.Destinatario.Domicilio.Colonia = _complemento.Destinatario.Domicilio.Colonia
                        _comercioExterior.Destinatario.Domicilio.Localidad = _complemento.Destinatario.Domicilio.Localidad
                        _comercioExterior.Destinatario.Domicilio.Referencia = _complemento.Destinatario.Domicilio.Referencia
                        _comercioExterior.Destinatario.Domicilio.Municipio = _complemento.Destinatario.Domicilio.Municipio
                        _comercioExterior.Destinatario.Domicilio.Estado = _complemento.Destinatario.Domicilio.Estado
                        _comercioExterior.Destinatario.Domicilio.Pais = _complemento.Destinatario.Domicilio.Pais
                        _comercioExterior.Destinatario.Domicilio.CodigoPostal = _complemento.Destinatario.Domicilio.CodigoPostal
                        ' The goods list is always created, so a record with no goods yields an
                        ' empty list rather than Nothing. The For Each below does require the
                        ' source Mercancias to be non-Nothing.
                        _comercioExterior.Mercancias = New List(Of CFDLib.Entities.ComercioExteriorConstruccion.CLS_Mercancia)
                        ' The loop variable is the source CLS_Mercancia from the imported
                        ' EntityObjects namespace. _merc is the library type with the same short
                        ' name, which is why the library one is fully qualified.
                        For Each _mercancia As CLS_Mercancia In _complemento.Mercancias
                            Dim _merc As New CFDLib.Entities.ComercioExteriorConstruccion.CLS_Mercancia
                            _merc.NoIdentificacion = _mercancia.NoIdentificacion
                            _merc.FraccionArancelaria = _mercancia.FraccionArancelaria
                            ' CantidadAduana, ValorUnitarioAduana and ValorDolares are each copied
                            ' only when not DBNull. UnidadAduana and the identification fields are
                            ' copied as they are.
                            If IsDBNull(_mercancia.CantidadAduana) = False Then
                                _merc.CantidadAduana = _mercancia.CantidadAduana
                            End If
                            _merc.UnidadAduana = _mercancia.UnidadAduana
                            If IsDBNull(_mercancia.ValorUnitarioAduana) = False Then
                                _merc.ValorUnitarioAduana = _mercancia.ValorUnitarioAduana
                            End If
                            If IsDBNull(_mercancia.ValorDolares) = False Then
                                _merc.ValorDolares = _mercancia.ValorDolares
                            End If
                            ' Like Mercancias, this list is created even when the source has no
                            ' specific descriptions, so each good always ends with a non-Nothing
                            ' list.
                            _merc.DescripcionesEspecificas = New List(Of CFDLib.Entities.ComercioExteriorConstruccion.CLS_DescripcionEspecifica)
                            For Each dEspecifica As CLS_DescripcionEspecifica In _mercancia.DescripcionesEspecificas
                                Dim nDescEspecifica As New CFDLib.Entities.ComercioExteriorConstruccion.CLS_DescripcionEspecifica
                                nDescEspecifica.Marca = dEspecifica.Marca
                                nDescEspecifica.Modelo = dEspecifica.Modelo
                                nDescEspecifica.SubModelo = dEspecifica.SubModelo
                                nDescEspecifica.NumeroSerie = dEspecifica.NumeroSerie
                                _merc.DescripcionesEspecificas.Add(nDescEspecifica)
                            Next
                            ' Goods are added after their descriptions are filled, so each
                            ' appended item is already complete.
                            _comercioExterior.Mercancias.Add(_merc)
                        Next
                        complementoCE.Add(_comercioExterior)
                    Next
                    Return complementoCE
                End If
            End If
        Catch ex As Exception
            ' Only the message text of the original exception is kept, with the method name
            ' prefixed. The original exception is not attached as InnerException.
            Throw New Exception("Complemento.GetComplementoComercioExterior.Error: " & ex.Message)
        End Try
        ' Reached when the id is not positive or the DAO returned no records.
        Return Nothing
    End Function

    ''' <summary>
    ''' Follows the same steps as the foreign-trade method, mapping INE records with their nested
    ''' entity and accounting lists. It uses the same (OperationId, OperationBookId) parameter order
    ''' and the reversed order at the DAO call.
    ''' </summary>
    Public Function GetComplementoINE(OperationId As Integer, OperationBookId As Integer) As List(Of CFDLib.Entities.INEConstruccion.CLS_INEEntity)
        Try
            If OperationId > 0 Then
                Dim _complementoINE = New DataLayer.Complementos.CLS_INEDAO With {.ConnectionString = Me.ConnectionString}
                Dim listINE As List(Of EntityObjects.Complementos.CLS_INEInfo) = _complementoINE.GetComplementoByOperationId(OperationBookId, OperationId)
                ' An empty or Nothing list again ends in Return Nothing rather than an empty
                ' result.
                If listINE IsNot Nothing AndAlso listINE.Count > 0 Then
                    Dim complementoINE As New List(Of CFDLib.Entities.INEConstruccion.CLS_INEEntity)
                    For Each INE As EntityObjects.Complementos.CLS_INEInfo In listINE
                        Dim complemento As New CFDLib.Entities.INEConstruccion.CLS_INEEntity
                        complemento.Version = INE.Version
                        complemento.TipoProceso = INE.TipoProceso
                        complemento.TipoComite = INE.TipoComite
                        ' The top-level IdContabilidad is guarded against DBNull, while Version,
                        ' TipoProceso and TipoComite are copied directly.
                        If IsDBNull(INE.IdContabilidad) = False Then
                            complemento.IdContabilidad = INE.IdContabilidad
                        End If
                        ' Entidad is always created, so an INE record without entities produces an
                        ' empty list.
                        complemento.Entidad = New List(Of CFDLib.Entities.INEConstruccion.CLS_Entidad)
                        For Each entity As EntityObjects.Complementos.CLS_Entidad In INE.Entidad
                            Dim entidad As New CFDLib.Entities.INEConstruccion.CLS_Entidad
                            entidad.ClaveEntidad = entity.ClaveEntidad
                            entidad.Ambito = entity.Ambito
                            entidad.Contabilidad = New List(Of CFDLib.Entities.INEConstruccion.CLS_Contabilidad)
                            ' The source entity already holds library CLS_Contabilidad objects, as
                            ' the loop variable's type shows. Each is still copied into a new
                            ' instance, and only IdContabilidad is carried over.
                            For Each cont As Global.CFDLib.Entities.INEConstruccion.CLS_Contabilidad In entity.Contabilidad
                                Dim contabilidad As New CFDLib.Entities.INEConstruccion.CLS_Contabilidad
                                ' When the id is DBNull the new Contabilidad is still added with
                                ' its default id, so the count of accounting entries always
                                ' matches the source.
                                If IsDBNull(cont.IdContabilidad) = False Then
                                    contabilidad.IdContabilidad = cont.IdContabilidad
                                End If
                                entidad.Contabilidad.Add(contabilidad)
                            Next
                            complemento.Entidad.Add(entidad)
                        Next
                        complementoINE.Add(complemento)
                    Next
                    Return complementoINE
                End If
            End If
        Catch ex As Exception
            ' Same wrapping as the other methods: the message names the method and keeps only the
            ' original message text.
            Throw New Exception("Complemento.GetComplementoINE.Error: " & ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a single third-party payment complement for one concept, not a list. Its parameters
    ''' come book first, unlike the two methods above. The result is Nothing when OperationId is not
    ''' positive or the DAO finds no record for the concept.
    ''' </summary>
    Public Function GetComplementoPagoTercero(OperationBookId As Integer, OperationId As Integer, ConceptoId As Integer) As CFDLib.Entities.Complementos.PagoTerceros.CLS_PorCuentadeTerceros
        Try
            If OperationId > 0 Then
                Dim complementoDataAccess As New DataLayer.Complementos.CLS_PorCuentadeTercerosDAO With {.ConnectionString = Me.ConnectionString}
                ' The lookup is narrowed by ConceptoId as well as by book and operation.
                Dim PorCuentadeTerceros As CLS_PorCuentadeTercerosInfo = complementoDataAccess.GetComplementByConceptId(OperationBookId, OperationId, ConceptoId)
                If PorCuentadeTerceros IsNot Nothing Then
                    Dim _pagoTerceros As New CFDLib.Entities.Complementos.PagoTerceros.CLS_PorCuentadeTerceros
                    _pagoTerceros.Version = PorCuentadeTerceros.Version
                    _pagoTerceros.RFC = PorCuentadeTerceros.RFC
                    _pagoTerceros.Nombre = PorCuentadeTerceros.Nombre
                    ' The fiscal address section is built only when InformacionTercero exists and
                    ' its Calle is non-blank after trimming. For example, a Calle of "   " trims
                    ' to "" and omits the whole section even if other fields are filled.
                    If Not PorCuentadeTerceros.InformacionTercero Is Nothing Then
                        ' Calle.ToString() is called on the value directly, so a Nothing Calle
                        ' throws here and ends up in the catch.
                        If Not String.IsNullOrEmpty(PorCuentadeTerceros.InformacionTercero.Calle.ToString().Trim()) Then
                            _pagoTerceros.InformacionFiscalTercero = New CFDLib.Entities.Complementos.PagoTerceros.CLS_InformacionFiscalTercero
                            _pagoTerceros.InformacionFiscalTercero.Calle = PorCuentadeTerceros.InformacionTercero.Calle
                            _pagoTerceros.InformacionFiscalTercero.CodigoPostal = PorCuentadeTerceros.InformacionTercero.CodigoPostal
                            _pagoTerceros.InformacionFiscalTercero.Colonia = PorCuentadeTerceros.InformacionTercero.Colonia
                            _pagoTerceros.InformacionFiscalTercero.Estado = PorCuentadeTerceros.InformacionTercero.Estado
                            _pagoTerceros.InformacionFiscalTercero.Localidad = PorCuentadeTerceros.InformacionTercero.Localidad
                            _pagoTerceros.InformacionFiscalTercero.Municipio = PorCuentadeTerceros.InformacionTercero.Municipio
                            _pagoTerceros.InformacionFiscalTercero.NoExterior = PorCuentadeTerceros.InformacionTercero.NoExterior
                            _pagoTerceros.InformacionFiscalTercero.NoInterior = PorCuentadeTerceros.InformacionTercero.NoInterior
                            _pagoTerceros.InformacionFiscalTercero.Pais = PorCuentadeTerceros.InformacionTercero.Pais
                            _pagoTerceros.InformacionFiscalTercero.Referencia = PorCuentadeTerceros.InformacionTercero.Referencia
                        End If
                    End If
                    ' The single customs entry at this level is copied whenever it exists, with no
                    ' checks on its three fields.
                    If Not PorCuentadeTerceros.Aduana Is Nothing Then
                        _pagoTerceros.InformacionAduanera = New CFDLib.Entities.Complementos.PagoTerceros.CLS_InformacionAduanera
                        _pagoTerceros.InformacionAduanera.Aduana = PorCuentadeTerceros.Aduana.Aduana
                        _pagoTerceros.InformacionAduanera.Fecha = PorCuentadeTerceros.Aduana.Fecha
                        _pagoTerceros.InformacionAduanera.Numero = PorCuentadeTerceros.Aduana.Numero
                    End If
                    ' Impuestos is required, and at least one of its two lists must be
                    ' non-Nothing. For example, an empty Retenciones list with Traslados as
                    ' Nothing passes this test, skips both blocks below, and leaves an Impuestos
                    ' object with neither list set.
                    If PorCuentadeTerceros.Impuestos Is Nothing OrElse (PorCuentadeTerceros.Impuestos.Retenciones Is Nothing AndAlso PorCuentadeTerceros.Impuestos.Traslados Is Nothing) Then
                        Throw New Exception("El campo Impuestos referentes al 'Complemento Pago Terceros' es requerido.")
                    End If
                    ' Impuestos is always created once the check passes, so the result never lacks
                    ' it.
                    _pagoTerceros.Impuestos = New CFDLib.Entities.Complementos.PagoTerceros.CLS_Impuestos
                    If Not PorCuentadeTerceros.Impuestos.Retenciones Is Nothing AndAlso PorCuentadeTerceros.Impuestos.Retenciones.Count > 0 Then
                        _pagoTerceros.Impuestos.Retenciones = New List(Of CFDLib.Entities.Complementos.PagoTerceros.CLS_Retencion)
                        For Each retencion As CLS_RetencionTerceros In PorCuentadeTerceros.Impuestos.Retenciones
                            Dim nRetencion As New CFDLib.Entities.Complementos.PagoTerceros.CLS_Retencion
                            nRetencion.Importe = retencion.Importe
                            ' The tax name is trimmed and upper-cased before the comparison. " isr
                            ' " maps to ISR, and every other value, including "IVA" or any
                            ' unrecognised name, maps to IVA.
                            nRetencion.Impuesto = IIf(retencion.Impuesto.ToString().Trim().ToUpper().Equals("ISR"), _
                                                      CFDLib.Enumerations.enumImpuestoRetencion.ISR, _
                                                      CFDLib.Enumerations.enumImpuestoRetencion.IVA)
                            _pagoTerceros.Impuestos.Retenciones.Add(nRetencion)
                        Next
                    End If
                    If Not PorCuentadeTerceros.Impuestos.Traslados Is Nothing AndAlso PorCuentadeTerceros.Impuestos.Traslados.Count > 0 Then
                        _pagoTerceros.Impuestos.Traslados = New List(Of CFDLib.Entities.Complementos.PagoTerceros.CLS_Traslado)
                        For Each traslado As CLS_TrasladoTerceros In PorCuentadeTerceros.Impuestos.Traslados
                            Dim nTraslado As New CFDLib.Entities.Complementos.PagoTerceros.CLS_Traslado
                            nTraslado.Importe = traslado.Importe
                            ' The transfer tax name is upper-cased but not trimmed, unlike the
                            ' retention name above, and is stored as text rather than as an enum.
                            nTraslado.Impuesto = traslado.Impuesto.ToUpper
                            nTraslado.Tasa = traslado.Tasa
                            _pagoTerceros.Impuestos.Traslados.Add(nTraslado)
                        Next
                    End If

                    ' The property-account section is added only when NumeroPredial is a non-empty
                    ' string. IsDBNull returns False for Nothing, so these tests do not stop a
                    ' Nothing CuentaPredial from being dereferenced.
                    If Not IsDBNull(PorCuentadeTerceros.CuentaPredial) AndAlso Not IsDBNull(PorCuentadeTerceros.CuentaPredial.NumeroPredial) AndAlso Not String.IsNullOrEmpty(PorCuentadeTerceros.CuentaPredial.NumeroPredial) Then
                        _pagoTerceros.CuentaPredial = New CFDLib.Entities.Complementos.PagoTerceros.CLS_CuentaPredial
                        _pagoTerceros.CuentaPredial.Numero = PorCuentadeTerceros.CuentaPredial.NumeroPredial
                    End If
                    'Partes
                    If Not PorCuentadeTerceros.Parte Is Nothing AndAlso PorCuentadeTerceros.Parte.Count > 0 Then
                        ' The parts list is created only when the source has at least one part;
                        ' otherwise Parte keeps the library default.
                        _pagoTerceros.Parte = New List(Of CFDLib.Entities.Complementos.PagoTerceros.CLS_Parte)
                        For Each parte As CLS_Parte In PorCuentadeTerceros.Parte
                            Dim nPorteTerceros As New CFDLib.Entities.Complementos.PagoTerceros.CLS_Parte
                            nPorteTerceros.Cantidad = parte.Cantidad
                            nPorteTerceros.Descripcion = parte.Descripcion
                            nPorteTerceros.Importe = parte.Importe
                            nPorteTerceros.NoIdentificacion = parte.NoIdentificacion
                            nPorteTerceros.Unidad = parte.Unidad
                            nPorteTerceros.ValorUnitario = parte.ValorUnitario
                            ' Each part may carry several customs entries. Its list is created
                            ' only when there is at least one, mirroring the Parte rule above.
                            If Not parte.InformacionAduanera Is Nothing AndAlso parte.InformacionAduanera.Count > 0 Then
                                nPorteTerceros.InformacionAduanera = New List(Of CFDLib.Entities.Complementos.PagoTerceros.CLS_InformacionAduanera)
                                For Each inform As CLS_InformacionAduanera In parte.InformacionAduanera
                                    Dim nInformacion As New CFDLib.Entities.Complementos.PagoTerceros.CLS_InformacionAduanera
                                    nInformacion.Aduana = inform.Aduana
                                    nInformacion.Fecha = inform.Fecha
                                    nInformacion.Numero = inform.Numero
                                    nPorteTerceros.InformacionAduanera.Add(nInformacion)
                                Next
                            End If
                            _pagoTerceros.Parte.Add(nPorteTerceros)
                        Next
                    End If
                    ' Returned only after the tax requirement has been met, so any returned object
                    ' has a non-Nothing Impuestos.
                    Return _pagoTerceros
                End If
            End If
        Catch ex As Exception
            ' Failures from the DAO, the required-tax check and missing nested data all leave
            ' through this single wrapped exception.
            Throw New Exception("Complemento.GetComplementoPagoTercero.Error: " & ex.Message)
        End Try
        ' Reached when OperationId is not positive or the DAO returned Nothing for the concept.
        Return Nothing
    End Function

End Class
