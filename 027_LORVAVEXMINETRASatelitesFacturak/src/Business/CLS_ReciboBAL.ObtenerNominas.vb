' Turns the payroll complements of a parsed CFDI voucher into a list of payroll entities for
' CLS_ReciboBAL. It walks every element of the voucher's Complemento.Any collection and keeps only
' those named nomina12:Nomina. For each one it builds a NominaEntity from the element's
' attributes, then searches its descendants section by section: emitter, receiver, perceptions,
' deductions, other payments and disabilities. Attribute names are lower-cased before matching,
' and attributes or elements it does not know are skipped without error. It returns Nothing when
' the voucher carries no complements, an empty list when none of them is a payroll complement, and
' rethrows any exception as a plain Exception.
Imports Microsoft.VisualBasic
Imports System.Xml
Imports DevExpress.Pdf
Imports LORVAVEX.MINETRA.Satelites.Minetra.Business.CommonUtils
Imports LORVAVEX.MINETRA.Core.Business.CatalogosBAL
Imports LORVAVEX.MINETRA.Core.Business.ResultadoOperaciones
Imports System.Data.SqlClient

Namespace Business
Partial Public Class CLS_ReciboBAL

    ''' <summary>
    ''' Reads each nomina12:Nomina complement of XmlComprobante into one NominaEntity, appending
    ''' them in the order they appear in Complemento.Any. Elements are matched on the full qualified
    ''' name including the nomina12 prefix, so a complement written with another prefix for the same
    ''' namespace is not recognised. Each attribute value is assigned as the string read from the
    ''' XML; any conversion depends on the type of the target property.
    ''' </summary>
    Private Function ObtenerNominas(dts As DataSet, ByVal XmlComprobante As EntityObjects.cfdv3_2.Comprobante) As List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)
        Try
            ' Holds only payroll complements. It is returned even when it stays empty, which
            ' callers can tell apart from the Nothing returned by the checks below.
            Dim ListadoNominas As New List(Of CFDLib.Entities.Complementos.Nomina12.NominaEntity)
            ''Verificar si existe al menos un complemento
            If XmlComprobante.Complemento.Any Is Nothing Then
                ' A missing complement collection gives Nothing rather than an empty list. If
                ' XmlComprobante.Complemento itself is Nothing, reading .Any throws and the Catch
                ' block rethrows it.
                Return Nothing
            ElseIf XmlComprobante.Complemento.Any.Count = 0 Then
                ' An empty collection is treated the same as a missing one and also yields
                ' Nothing.
                Return Nothing
            End If
            ''Aqui recorremos todos los complementos por que otras empresas pueden traer complementos de otras empresas y nominas
            For Each Complemento As Xml.XmlElement In XmlComprobante.Complemento.Any
                ''Solo procesaremos los complementos de nomina
                If Complemento.Name = "nomina12:Nomina" Then
                    ' One entity per payroll complement. Any section that does not occur in the
                    ' XML leaves the matching property unassigned by this method.
                    Dim NominaEntity As New CFDLib.Entities.Complementos.Nomina12.NominaEntity
                    'Obtiene los atributos de Nomina12
                    For Each att As XmlAttribute In Complemento.Attributes
                        ' Lower-casing makes the match case-insensitive, so TotalPercepciones,
                        ' totalpercepciones and TOTALPERCEPCIONES all reach the same case.
                        ' att.Name keeps any prefix, so a prefixed attribute such as
                        ' xmlns:nomina12 falls through the Select without effect.
                        Dim att_name As String = att.Name.ToLower

                        ' Unlisted attributes are ignored. Well-formed XML cannot repeat an
                        ' attribute on one element, so each property here is set at most once per
                        ' complement.
                        Select Case att_name
                            Case "version"
                                NominaEntity.Version = att.Value
                            Case "tiponomina"
                                NominaEntity.TipoNomina = att.Value
                            Case "totalpercepciones"
                                ' Totals are copied as given. This method never checks them
                                ' against the sums of the Percepcion, Deduccion or OtroPago
                                ' entries read below.
                                NominaEntity.TotalPercepciones = att.Value
                            Case "totaldeducciones"
                                NominaEntity.TotalDeducciones = att.Value
                            Case "totalotrospagos"
                                NominaEntity.TotalOtrosPagos = att.Value
                            Case "numdiaspagados"
                                NominaEntity.NumDiasPagados = att.Value
                            Case "fechainicialpago"
                                NominaEntity.FechaInicialPago = att.Value
                            Case "fechafinalpago"
                                NominaEntity.FechaFinalPago = att.Value
                            Case "fechapago"
                                NominaEntity.FechaPago = att.Value
                        End Select
                    Next

                    'Obtiene la informacion del evento emisor
                    For Each EmisorElement As Xml.XmlElement In Complemento.GetElementsByTagName("nomina12:Emisor")
                        ' GetElementsByTagName searches all descendants, not only direct children,
                        ' and this Name test repeats its filter. When several Emisor elements are
                        ' found, each replaces the previous one in NominaEntity.Emisor, so the
                        ' last in document order is kept.
                        If EmisorElement.Name = "nomina12:Emisor" Then
                            Dim EmisorEntity As New CFDLib.Entities.Complementos.Nomina12.EmisorEntity
                            For Each att As XmlAttribute In EmisorElement.Attributes
                                ' Emisor attributes are matched the same lower-cased way as the
                                ' Nomina ones; anything other than these three is ignored.
                                Dim att_name As String = att.Name.ToLower
                                Select Case att_name
                                    Case "curp"
                                        EmisorEntity.Curp = att.Value
                                    Case "rfcpatronorigen"
                                        EmisorEntity.RfcPatronOrigen = att.Value
                                    Case "registropatronal"
                                        EmisorEntity.RegistroPatronal = att.Value
                                End Select
                            Next
                            ' Searched only beneath the current Emisor element, so an EntidadSNCF
                            ' elsewhere in the complement is not attached to this emitter.
                            For Each EntidadSNCFElement As Xml.XmlElement In EmisorElement.GetElementsByTagName("nomina12:EntidadSNCF")
                                If EntidadSNCFElement.Name = "nomina12:EntidadSNCF" Then
                                    Dim EntidadSNCFEntity As New CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity
                                    For Each att As XmlAttribute In EntidadSNCFElement.Attributes
                                        Dim att_name As String = att.Name.ToLower
                                        Select Case att_name
                                            Case "origenrecurso"
                                                EntidadSNCFEntity.OrigenRecurso = att.Value
                                            Case "montorecursopropio"
                                                EntidadSNCFEntity.MontoRecursoPropio = att.Value
                                        End Select
                                    Next
                                    ' The values are copied into the EntidadSNCF object
                                    ' EmisorEntity already holds instead of assigning the new
                                    ' entity. That property must therefore be non-Nothing here or
                                    ' this line throws. With several EntidadSNCF elements, the
                                    ' last one's values remain.
                                    EmisorEntity.EntidadSNCF.OrigenRecurso = EntidadSNCFEntity.OrigenRecurso
                                    EmisorEntity.EntidadSNCF.MontoRecursoPropio = EntidadSNCFEntity.MontoRecursoPropio
                                End If
                            Next
                            ' Assigned once per Emisor found; XML with no Emisor leaves
                            ' NominaEntity.Emisor untouched.
                            NominaEntity.Emisor = EmisorEntity
                        End If
                    Next                    

                    'Obtiene la informacion del evento receptor
                    For Each ReceptorElemen As Xml.XmlElement In Complemento.GetElementsByTagName("nomina12:Receptor")
                        'Obtiene los atributos del nodo Receptor
                        If ReceptorElemen.Name = "nomina12:Receptor" Then
                            ' Filled from the Receptor's attributes. As with Emisor, a later
                            ' Receptor element replaces an earlier one in NominaEntity.Receptor.
                            Dim Receptor As New CFDLib.Entities.Complementos.Nomina12.ReceptorEntity
                            For Each att As XmlAttribute In ReceptorElemen.Attributes
                                Dim att_name As String = att.Name.ToLower
                                Select Case att_name
                                    Case "curp"
                                        Receptor.Curp = att.Value
                                    Case "numseguridadsocial"
                                        Receptor.NumSeguridadSocial = att.Value
                                    Case "fechainiciorellaboral"
                                        Receptor.FechaInicioRelLaboral = att.Value
                                    ' The label carries the accented character, so the ToLower of
                                    ' Antigüedad matches only when the XML spells the name with ü;
                                    ' an attribute written as Antiguedad is skipped.
                                    Case "antigüedad"
                                        Receptor.Antigüedad = att.Value
                                    Case "tipocontrato"
                                        Receptor.TipoContrato = att.Value
                                    Case "sindicalizado"
                                        Receptor.Sindicalizado = att.Value
                                    Case "tipojornada"
                                        Receptor.TipoJornada = att.Value
                                    Case "tiporegimen"
                                        Receptor.TipoRegimen = att.Value
                                    Case "numempleado"
                                        Receptor.NumEmpleado = att.Value
                                    Case "departamento"
                                        Receptor.Departamento = att.Value
                                    Case "puesto"
                                        Receptor.Puesto = att.Value
                                    Case "riesgopuesto"
                                        Receptor.RiesgoPuesto = att.Value
                                    Case "periodicidadpago"
                                        Receptor.PeriodicidadPago = att.Value
                                    Case "banco"
                                        Receptor.Banco = att.Value
                                    Case "cuentabancaria"
                                        Receptor.CuentaBancaria = att.Value
                                    Case "salariobasecotapor"
                                        Receptor.SalarioBaseCotApor = att.Value
                                    Case "salariodiariointegrado"
                                        Receptor.SalarioDiarioIntegrado = att.Value
                                    Case "claveentfed"
                                        Receptor.ClaveEntFed = att.Value
                                End Select
                            Next
                            ''Obtiene la información de la subcontratacion del Receptor
                            Dim Subcontrataciones As New List(Of CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity)
                            ' Every SubContratacion under this receptor is collected in document
                            ' order. With none, the receptor still receives an empty list rather
                            ' than Nothing.
                            For Each SubContratacionElement As XmlElement In ReceptorElemen.GetElementsByTagName("nomina12:SubContratacion")
                                If SubContratacionElement.Name = "nomina12:SubContratacion" Then
                                    Dim SubcontratacionEntity As New CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity
                                    For Each att As XmlAttribute In SubContratacionElement.Attributes
                                        Dim att_name As String = att.Name.ToLower
                                        Select Case att_name
                                            Case "rfclabora"
                                                SubcontratacionEntity.RfcLabora = att.Value
                                            Case "porcentajetiempo"
                                                ' PorcentajeTiempo is stored as read; the code does
                                                ' not check how the percentages of several
                                                ' SubContratacion entries relate to each other.
                                                SubcontratacionEntity.PorcentajeTiempo = att.Value
                                        End Select
                                    Next
                                    Subcontrataciones.Add(SubcontratacionEntity)
                                End If
                            Next
                            Receptor.SubContrataciones = Subcontrataciones
                            NominaEntity.Receptor = Receptor
                        End If
                    Next

                    ''Obtiene la información de la percepcion del receptor
                    For Each PercepcionesElemen As Xml.XmlElement In Complemento.GetElementsByTagName("nomina12:Percepciones")
                        'Obtiene los atributos del nodo Percepciones
                        If PercepcionesElemen.Name = "nomina12:Percepciones" Then
                            Dim Percepciones As New CFDLib.Entities.Complementos.Nomina12.PercepcionesEntity
                            ' The list is created before the child loop so that Percepcion entries
                            ' can be added directly. A Percepciones element with no Percepcion
                            ' children ends with an empty list.
                            Percepciones.Percepciones = New List(Of CFDLib.Entities.Complementos.Nomina12.PercepcionEntity)
                            For Each att As XmlAttribute In PercepcionesElemen.Attributes
                                Dim att_name As String = att.Name.ToLower
                                Select Case att_name
                                    Case "totalsueldos"
                                        Percepciones.TotalSueldos = att.Value
                                    Case "totalseparacionindemnizacion"
                                        Percepciones.TotalSeparacionIndemnizacion = att.Value
                                    Case "totaljubilacionpensionretiro"
                                        Percepciones.TotalJubilacionPensionRetiro = att.Value
                                    Case "totalgravado"
                                        Percepciones.TotalGravado = att.Value
                                    Case "totalexento"
                                        Percepciones.TotalExento = att.Value
                                End Select
                            Next
                            'Obtiene la información la nodos de percepcion
                            For Each PercepcionElemen As Xml.XmlElement In PercepcionesElemen.GetElementsByTagName("nomina12:Percepcion")
                                ' Searching by the exact name nomina12:Percepcion does not pick up
                                ' the enclosing nomina12:Percepciones, because tag matching
                                ' compares whole names.
                                If PercepcionElemen.Name = "nomina12:Percepcion" Then
                                    Dim PercepcionEntity As New CFDLib.Entities.Complementos.Nomina12.PercepcionEntity
                                    ' Created up front so that each HorasExtra child can be
                                    ' appended; a perception without overtime keeps an empty list.
                                    PercepcionEntity.HorasExtra = New List(Of CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity)
                                    'Obtiene los atributos de los nodos de percepcion
                                    For Each att As XmlAttribute In PercepcionElemen.Attributes
                                        Dim att_name As String = att.Name.ToLower
                                        Select Case att_name
                                            Case "tipopercepcion"
                                                PercepcionEntity.TipoPercepcion = att.Value
                                            Case "clave"
                                                PercepcionEntity.Clave = att.Value
                                            Case "concepto"
                                                PercepcionEntity.Concepto = att.Value
                                            Case "importegravado"
                                                PercepcionEntity.ImporteGravado = att.Value
                                            Case "importeexento"
                                                PercepcionEntity.ImporteExento = att.Value
                                        End Select
                                    Next
                                    'Obtiene la informacion de los nodos de los nodos ACCIONESOTITULOS
                                    For Each AccionOTitulosElement As XmlElement In PercepcionElemen.GetElementsByTagName("nomina12:AccionesOTitulos")
                                        ' Only one AccionesOTitulos is kept per perception; a
                                        ' second occurrence under the same Percepcion would
                                        ' overwrite the first.
                                        If AccionOTitulosElement.Name = "nomina12:AccionesOTitulos" Then
                                            Dim AccionesOTitulosEntity As New CFDLib.Entities.Complementos.Nomina12.AccionesOTitulosEntity
                                            'Obtiene los atributos de los nodos de ACCIONESOTITULOS
                                            For Each att As XmlAttribute In AccionOTitulosElement.Attributes
                                                Dim att_name As String = att.Name.ToLower
                                                Select Case att_name
                                                    Case "valormercado"
                                                        AccionesOTitulosEntity.ValorMercado = att.Value
                                                    Case "precioalotorgarse"
                                                        AccionesOTitulosEntity.PrecioAlOtorgarse = att.Value
                                                End Select
                                            Next
                                            PercepcionEntity.AccionesOTitulos = AccionesOTitulosEntity
                                        End If
                                    Next
                                    'Obtiene la informacion de los nodos HORASEXTRA
                                    For Each HorasExtraElement As XmlElement In PercepcionElemen.GetElementsByTagName("nomina12:HorasExtra")
                                        ' All HorasExtra elements under this perception are
                                        ' appended in document order. Example: two HorasExtra
                                        ' children with Dias=2 and Dias=1 give HorasExtra.Count =
                                        ' 2, with Dias 2 in the first entry.
                                        If HorasExtraElement.Name = "nomina12:HorasExtra" Then
                                            Dim HorasExtraEntity As New CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity
                                            'Obtiene los atributos de los nodos de horasextra
                                            For Each att As XmlAttribute In HorasExtraElement.Attributes
                                                Dim att_name As String = att.Name.ToLower
                                                Select Case att_name
                                                    Case "dias"
                                                        HorasExtraEntity.Dias = att.Value
                                                    Case "tipohoras"
                                                        HorasExtraEntity.TipoHoras = att.Value
                                                    Case "horasextra"
                                                        HorasExtraEntity.HorasExtra = att.Value
                                                    Case "importepagado"
                                                        HorasExtraEntity.ImportePagado = att.Value
                                                End Select
                                            Next
                                            PercepcionEntity.HorasExtra.Add(HorasExtraEntity)
                                        End If
                                    Next
                                    ' Added only after its nested AccionesOTitulos and HorasExtra
                                    ' nodes are read, so the entry in the list is complete.
                                    Percepciones.Percepciones.Add(PercepcionEntity)
                                End If
                            Next
                            'Obtiene la informacion de los nodos JUBILACIONPENSIONRETIRO
                            For Each JubilacionElemen As XmlElement In PercepcionesElemen.GetElementsByTagName("nomina12:JubilacionPensionRetiro")
                                ' Searched under the whole Percepciones element, so a
                                ' JubilacionPensionRetiro anywhere below it is found. Only one is
                                ' stored, and the last occurrence wins.
                                If JubilacionElemen.Name = "nomina12:JubilacionPensionRetiro" Then
                                    Dim JubilacionEntity As New CFDLib.Entities.Complementos.Nomina12.JubilacionPensionRetiroEntity
                                    'Obtiene los atributos de los nodos de Jubilacion
                                    For Each att As XmlAttribute In JubilacionElemen.Attributes
                                        Dim att_name As String = att.Name.ToLower
                                        Select Case att_name
                                            Case "totalunaexhibicion"
                                                JubilacionEntity.TotalUnaExhibicion = att.Value
                                            Case "totalparcialidad"
                                                JubilacionEntity.TotalParcialidad = att.Value
                                            Case "montodiario"
                                                JubilacionEntity.MontoDiario = att.Value
                                            Case "ingresoacumulable"
                                                JubilacionEntity.IngresoAcumulable = att.Value
                                            Case "ingresonoacumulable"
                                                JubilacionEntity.IngresoNoAcumulable = att.Value
                                        End Select
                                    Next
                                    Percepciones.JubilacionPensionRetiro = JubilacionEntity
                                End If
                            Next
                            'Obtiene la infomracion d los nodos de SEPARACIONINDEMNIZACION
                            For Each SeparacionIndemElement As XmlElement In PercepcionesElemen.GetElementsByTagName("nomina12:SeparacionIndemnizacion")
                                ' Follows the same single-value rule as JubilacionPensionRetiro:
                                ' the last SeparacionIndemnizacion found is the one stored.
                                If SeparacionIndemElement.Name = "nomina12:SeparacionIndemnizacion" Then
                                    Dim SeparacionIndemEntity As New CFDLib.Entities.Complementos.Nomina12.SeparacionIndemnizacionEntity
                                    'Obtiene los atributos de los nodos de SeparacionIndemnizacion
                                    For Each att As XmlAttribute In SeparacionIndemElement.Attributes
                                        Dim att_name As String = att.Name.ToLower
                                        Select Case att_name
                                            Case "totalpagado"
                                                SeparacionIndemEntity.TotalPagado = att.Value
                                            ' NumAñosServicio lower-cases to numañosservicio,
                                            ' which this label matches only when the XML uses the
                                            ' ñ spelling.
                                            Case "numañosservicio"
                                                SeparacionIndemEntity.NumAñosServicio = att.Value
                                            Case "ultimosueldomensord"
                                                SeparacionIndemEntity.UltimoSueldoMensOrd = att.Value
                                            Case "ingresoacumulable"
                                                SeparacionIndemEntity.IngresoAcumulable = att.Value
                                            Case "ingresonoacumulable"
                                                SeparacionIndemEntity.IngresoNoAcumulable = att.Value
                                        End Select
                                    Next
                                    Percepciones.SeparacionIndemnizacion = SeparacionIndemEntity
                                End If
                            Next
                            ' Stored after all sub-sections are read. A later Percepciones element
                            ' would replace this object entirely, including its list.
                            NominaEntity.Percepciones = Percepciones
                        End If
                    Next

                    ''Obtiene la informacion de deducciones
                    For Each DeduccionesElemen As Xml.XmlElement In Complemento.GetElementsByTagName("nomina12:Deducciones")
                        'Obtiene informacion del nodo Deducciones
                        If DeduccionesElemen.Name = "nomina12:Deducciones" Then
                            Dim Deducciones As New CFDLib.Entities.Complementos.Nomina12.DeduccionesEntity
                            ' Prepared before the loop so that each Deduccion can be appended;
                            ' with no Deduccion children the list stays empty.
                            Deducciones.Deducciones = New List(Of CFDLib.Entities.Complementos.Nomina12.DeduccionEntity)
                            'Obtiene la informacion de los atributos del nodo deducciones
                            For Each att As XmlAttribute In DeduccionesElemen.Attributes
                                Dim att_name As String = att.Name.ToLower
                                Select Case att_name
                                    Case "totalotrasdeducciones"
                                        Deducciones.TotalOtrasDeducciones = att.Value
                                    Case "totalimpuestosretenidos"
                                        Deducciones.TotalImpuestosRetenidos = att.Value
                                End Select
                            Next
                            'Obtiene informacion de nodos de deduccion
                            For Each DeduccionElemen As XmlElement In DeduccionesElemen.GetElementsByTagName("nomina12:Deduccion")
                                If DeduccionElemen.Name = "nomina12:Deduccion" Then
                                    Dim DeduccionEntity As New CFDLib.Entities.Complementos.Nomina12.DeduccionEntity
                                    'Obtiene informacion de atributos de deduccion
                                    For Each att As XmlAttribute In DeduccionElemen.Attributes
                                        Dim att_name As String = att.Name.ToLower
                                        Select Case att_name
                                            Case "tipodeduccion"
                                                DeduccionEntity.TipoDeduccion = att.Value
                                            Case "clave"
                                                DeduccionEntity.Clave = att.Value
                                            Case "concepto"
                                                DeduccionEntity.Concepto = att.Value
                                            Case "importe"
                                                DeduccionEntity.Importe = att.Value
                                        End Select
                                    Next
                                    ' Each Deduccion is kept in document order; entries with the
                                    ' same Clave are not merged.
                                    Deducciones.Deducciones.Add(DeduccionEntity)
                                End If
                            Next
                            ' A second Deducciones element, if present, would replace this whole
                            ' object together with its list.
                            NominaEntity.Deducciones = Deducciones
                        End If
                    Next
                    'Obtiene la informacion de los otros pagos
                    For Each PagosElemen As Xml.XmlElement In Complemento.GetElementsByTagName("nomina12:OtrosPagos")
                        If PagosElemen.Name = "nomina12:OtrosPagos" Then
                            ' The OtrosPagos container's own attributes are not read; only its
                            ' OtroPago children contribute.
                            Dim OtrosPagos As New List(Of CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity)
                            'Obtiene informacion de nodos de OtroPago
                            For Each OtroPagoElemen As XmlElement In PagosElemen.GetElementsByTagName("nomina12:OtroPago")
                                If OtroPagoElemen.Name = "nomina12:OtroPago" Then
                                    Dim OtroPagoEntity As New CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity
                                    'Obtiene informacion de atributos de OtroPago
                                    For Each att As XmlAttribute In OtroPagoElemen.Attributes
                                        Dim att_name As String = att.Name.ToLower
                                        Select Case att_name
                                            Case "tipootropago"
                                                OtroPagoEntity.TipoOtroPago = att.Value
                                            Case "clave"
                                                OtroPagoEntity.Clave = att.Value
                                            Case "concepto"
                                                OtroPagoEntity.Concepto = att.Value
                                            Case "importe"
                                                OtroPagoEntity.Importe = att.Value
                                        End Select
                                    Next
                                    ' SubsidioAlEmpleo and CompensacionSaldosAFavor are searched
                                    ' only below the current OtroPago, so each payment gets its
                                    ' own nested data. If either appears more than once under one
                                    ' payment, the last one is stored.
                                    For Each SubsidioElemen As XmlElement In OtroPagoElemen.GetElementsByTagName("nomina12:SubsidioAlEmpleo")
                                        If SubsidioElemen.Name = "nomina12:SubsidioAlEmpleo" Then
                                            Dim SubsidioEntity As New CFDLib.Entities.Complementos.Nomina12.SubsidioAlEmpleoEntity
                                            For Each att As XmlAttribute In SubsidioElemen.Attributes
                                                Dim att_name As String = att.Name.ToLower
                                                Select Case att_name
                                                    Case "subsidiocausado"
                                                        SubsidioEntity.SubsidioCausado = att.Value
                                                End Select
                                            Next
                                            OtroPagoEntity.SubsidioAlEmpleo = SubsidioEntity
                                        End If
                                    Next
                                    ''Obtenemos informacion de CompensacionSaldosAFavor
                                    For Each CompensacionSaldosElemen As XmlElement In OtroPagoElemen.GetElementsByTagName("nomina12:CompensacionSaldosAFavor")
                                        If CompensacionSaldosElemen.Name = "nomina12:CompensacionSaldosAFavor" Then
                                            Dim CompensacionSaldosEntity As New CFDLib.Entities.Complementos.Nomina12.CompensacionSaldosAFavorEntity
                                            For Each att As XmlAttribute In CompensacionSaldosElemen.Attributes
                                                Dim att_name As String = att.Name.ToLower
                                                Select Case att_name
                                                    Case "saldoafavor"
                                                        CompensacionSaldosEntity.SaldoAFavor = att.Value
                                                    ' Año lower-cases to año; the label matches only the
                                                    ' ñ spelling.
                                                    Case "año"
                                                        CompensacionSaldosEntity.Año = att.Value
                                                    Case "remanentesalfav"
                                                        CompensacionSaldosEntity.RemanenteSalFav = att.Value
                                                End Select
                                            Next
                                            OtroPagoEntity.CompensacionSaldosAFavor = CompensacionSaldosEntity
                                        End If
                                    Next
                                    ' Appended after its nested nodes are read, keeping the
                                    ' OtroPago elements in document order.
                                    OtrosPagos.Add(OtroPagoEntity)
                                End If
                            Next
                            ' Set only when an OtrosPagos element exists; otherwise
                            ' NominaEntity.OtrosPagos is left unassigned here.
                            NominaEntity.OtrosPagos = OtrosPagos
                        End If
                    Next

                    'Obtiene informacion de las Incapacidades
                    For Each IncapacidadesElemen As Xml.XmlElement In Complemento.GetElementsByTagName("nomina12:Incapacidades")
                        If IncapacidadesElemen.Name = "nomina12:Incapacidades" Then
                            ' Filled in document order; an Incapacidades element with no
                            ' Incapacidad children yields an empty list.
                            Dim Incapacidades As New List(Of CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity)
                            For Each IncapacidadElemen As XmlElement In IncapacidadesElemen.GetElementsByTagName("nomina12:Incapacidad")
                                If IncapacidadElemen.Name = "nomina12:Incapacidad" Then
                                    Dim IncapacidadEntity As New CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity
                                    For Each att As XmlAttribute In IncapacidadElemen.Attributes
                                        Dim att_name As String = att.Name.ToLower
                                        Select Case att_name
                                            Case "diasincapacidad"
                                                IncapacidadEntity.DiasIncapacidad = att.Value
                                            Case "tipoincapacidad"
                                                IncapacidadEntity.TipoIncapacidad = att.Value
                                            Case "importemonetario"
                                                IncapacidadEntity.ImporteMonetario = att.Value
                                        End Select
                                    Next
                                    Incapacidades.Add(IncapacidadEntity)
                                End If
                            Next
                            ' As in the other sections, a repeated Incapacidades element replaces
                            ' the earlier list.
                            NominaEntity.Incapacidades = Incapacidades
                        End If
                    Next

                    ' Added once per nomina12:Nomina complement, after every section has been
                    ' read. Example: a voucher with one payroll complement and one non-payroll
                    ' complement returns a list with Count = 1.
                    ListadoNominas.Add(NominaEntity)

                End If
            Next

            ' This list is empty when complements exist but none is named nomina12:Nomina.
            Return ListadoNominas
        Catch ex As Exception
            ' The original exception type and inner exception are not carried over. The caller
            ' receives a plain Exception whose message is the original message, a line break, and
            ' the original stack trace.
            Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Function

End Class
End Namespace
