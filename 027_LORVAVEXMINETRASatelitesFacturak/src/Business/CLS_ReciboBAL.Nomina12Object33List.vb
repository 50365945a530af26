' Turns the payroll complement of an already-loaded invoice object into a list of NominaEntity
' objects, reading the XML nodes found in its complemento.Any collection. The single method keeps
' the elements named nomina12:Nomina and copies each one's attributes into a NominaEntity. It then
' descends with GetElementsByTagName into the Emisor, Receptor, Percepciones, Deducciones,
' OtrosPagos and Incapacidades sections, building child entities and lists and attaching them to
' the parent as it goes. Attribute values are copied as the raw XML strings and matched by
' lowercased attribute name; unrecognised attributes are dropped. All objects are built in local
' variables, so nothing is shared between calls, and any exception is rewrapped with its message
' and stack trace.
Imports System
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports System.Xml
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports ClosedXML.Excel
Imports CFDLib
Imports CFDLib.Entities.Complementos
Imports System.Web
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.Extensions.cETL
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.Extensions.cFileManagement
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.Extensions.iText
Imports DevExpress.Pdf
Imports Oracle.ManagedDataAccess.Client
Imports LorvavexPdfReader
Imports DevExpress.XtraEditors
Imports System.IO.Compression
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.Extensions.cCryptography
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting.BarCode
Imports CFDLib.Entities.Complementos.Nomina12
Imports System.ServiceModel

Namespace Business
Partial Public Class CLS_ReciboBAL



    ''' <summary>
    ''' Returns Nothing when the complement collection is missing or empty. Otherwise it returns a
    ''' list with one entry per nomina12:Nomina element, which can be an empty list when the
    ''' complement holds elements but none of them is a payroll node.
    ''' </summary>
    Public Function CreateNomina12Object3_3_List(ByVal Ds As DataSet, ByVal Comprobante As Object) As List(Of NominaEntity)
        Try

            ' Collects the parsed payroll entries in document order. It is returned even when
            ' nothing was added, which is what separates "no payroll node" (empty list) from "no
            ' complement at all" (Nothing).
            Dim Respuesta As New List(Of NominaEntity)

            ' Comprobante is typed as Object, so complemento and Any are resolved by late binding
            ' at run time. If the object lacks those members, the run-time error is caught below
            ' and rethrown as a generic Exception.
            If Comprobante.complemento.Any Is Nothing Then
                Return Nothing
            End If
            ' Count is also late bound. A zero-length collection gives Nothing, the same result as
            ' a missing one, so callers cannot tell those two cases apart.
            If Comprobante.complemento.Any.count = 0 Then
                Return Nothing
            End If
            Dim nodo As Xml.XmlElement
            ' Declaring nodo as XmlElement makes For Each convert every item of Any to XmlElement.
            ' An item of any other kind raises InvalidCastException, which ends the whole parse
            ' through the catch.
            For Each nodo In Comprobante.complemento.Any
                ' Name is the qualified name, compared exactly and case-sensitively, so the
                ' element must use the prefix nomina12. Other complement elements in the same
                ' collection are skipped without effect.
                If nodo.Name = "nomina12:Nomina" Then
                    Dim oNomina As New NominaEntity

                    ' atributo is declared once and reused by every attribute loop further down.
                    ' The name is lowercased before the Select Case, so "TotalPercepciones" and
                    ' "totalpercepciones" both reach the same branch. Names with no matching case,
                    ' such as xmlns declarations, are ignored.
                    Dim atributo As Xml.XmlAttribute
                    Dim comp As String
                    For Each atributo In nodo.Attributes
                        comp = atributo.Name.ToLower
                        Select Case comp
                            Case "version"
                                oNomina.Version = atributo.Value
                            Case "tiponomina"
                                oNomina.TipoNomina = atributo.Value
                            Case "totalpercepciones"
                                oNomina.TotalPercepciones = atributo.Value
                            Case "totaldeducciones"
                                oNomina.TotalDeducciones = atributo.Value
                            Case "totalotrospagos"
                                oNomina.TotalOtrosPagos = atributo.Value
                            Case "numdiaspagados"
                                oNomina.NumDiasPagados = atributo.Value
                            Case "fechainicialpago"
                                oNomina.FechaInicialPago = atributo.Value
                            Case "fechafinalpago"
                                oNomina.FechaFinalPago = atributo.Value
                            Case "fechapago"
                                oNomina.FechaPago = atributo.Value
                        End Select
                    Next

                    'Emisor
                    Dim nodeNomina As Xml.XmlElement
                    ' GetElementsByTagName searches all descendants of the Nomina element, not
                    ' just its direct children, and returns them in document order. If several
                    ' Emisor elements exist, each builds a fresh EmisorEntity and the last one
                    ' assigned to oNomina.Emisor wins.
                    For Each nodeNomina In nodo.GetElementsByTagName("nomina12:Emisor")
                        If nodeNomina.Name = "nomina12:Emisor" Then
                            Dim oEmisor As New EmisorEntity
                            For Each atributo In nodeNomina.Attributes
                                comp = atributo.Name.ToLower
                                Select Case comp
                                    Case "curp"
                                        oEmisor.Curp = atributo.Value
                                    Case "rfcpatronorigen"
                                        oEmisor.RfcPatronOrigen = atributo.Value
                                    Case "registropatronal"
                                        oEmisor.RegistroPatronal = atributo.Value
                                End Select
                            Next
                            Dim nodeNominaEmisor As Xml.XmlElement
                            ' The search starts from this Emisor element, so EntidadSNCF nodes
                            ' elsewhere in the payroll node are not picked up here.
                            For Each nodeNominaEmisor In nodeNomina.GetElementsByTagName("nomina12:EntidadSNCF")
                                If nodeNominaEmisor.Name = "nomina12:EntidadSNCF" Then
                                    ' oEntidadSNCF is only a temporary holder. Its two values are
                                    ' copied field by field into the emitter's own EntidadSNCF
                                    ' object below, and the temporary is then discarded.
                                    Dim oEntidadSNCF = New EntidadSNCFEntity
                                    For Each atributo In nodeNominaEmisor.Attributes
                                        comp = atributo.Name.ToLower
                                        Select Case comp
                                            Case "origenrecurso"
                                                oEntidadSNCF.OrigenRecurso = atributo.Value
                                            Case "montorecursopropio"
                                                oEntidadSNCF.MontoRecursoPropio = atributo.Value
                                        End Select
                                    Next
                                    ' This writes into the EntidadSNCF object that oEmisor already
                                    ' holds instead of assigning a new one, so that member must be
                                    ' non-null after New EmisorEntity. If it is Nothing, a
                                    ' NullReferenceException is raised and rewrapped by the catch.
                                    ' With several EntidadSNCF nodes, the last one's values
                                    ' remain.
                                    oEmisor.EntidadSNCF.OrigenRecurso = oEntidadSNCF.OrigenRecurso
                                    oEmisor.EntidadSNCF.MontoRecursoPropio = oEntidadSNCF.MontoRecursoPropio
                                End If
                            Next

                            ' Emisor is assigned only when a nomina12:Emisor element exists. A
                            ' payroll node without one leaves oNomina.Emisor as NominaEntity
                            ' initially holds it.
                            oNomina.Emisor = oEmisor

                        End If
                    Next
                    'Receptor
                    For Each nodeNomina In nodo.GetElementsByTagName("nomina12:Receptor")
                        ' The nodeNomina loop variable is reused for the receptor search. As with
                        ' Emisor, every matching descendant is parsed and the last one assigned to
                        ' oNomina.Receptor wins.
                        If nodeNomina.Name = "nomina12:Receptor" Then
                            Dim oReceptor As New ReceptorEntity
                            Dim comp2 As String
                            For Each atributo In nodeNomina.Attributes
                                comp2 = atributo.Name.ToLower
                                Select Case comp2
                                    Case "curp"
                                        oReceptor.Curp = atributo.Value
                                    Case "numseguridadsocial"
                                        oReceptor.NumSeguridadSocial = atributo.Value
                                    Case "fechainiciorellaboral"
                                        oReceptor.FechaInicioRelLaboral = atributo.Value
                                    ' The case label contains the letter ü. ToLower keeps that
                                    ' letter, so an attribute named Antigüedad lowercases to
                                    ' exactly this label and matches.
                                    Case "antigüedad"
                                        oReceptor.Antigüedad = atributo.Value
                                    Case "tipocontrato"
                                        oReceptor.TipoContrato = atributo.Value
                                    Case "sindicalizado"
                                        oReceptor.Sindicalizado = atributo.Value
                                    Case "tipojornada"
                                        oReceptor.TipoJornada = atributo.Value
                                    Case "tiporegimen"
                                        oReceptor.TipoRegimen = atributo.Value
                                    Case "numempleado"
                                        oReceptor.NumEmpleado = atributo.Value
                                    Case "departamento"
                                        oReceptor.Departamento = atributo.Value
                                    Case "puesto"
                                        oReceptor.Puesto = atributo.Value
                                    Case "riesgopuesto"
                                        oReceptor.RiesgoPuesto = atributo.Value
                                    Case "periodicidadpago"
                                        oReceptor.PeriodicidadPago = atributo.Value
                                    Case "banco"
                                        oReceptor.Banco = atributo.Value
                                    Case "cuentabancaria"
                                        oReceptor.CuentaBancaria = atributo.Value
                                    Case "salariobasecotapor"
                                        oReceptor.SalarioBaseCotApor = atributo.Value
                                    Case "salariodiariointegrado"
                                        oReceptor.SalarioDiarioIntegrado = atributo.Value
                                    Case "claveentfed"
                                        oReceptor.ClaveEntFed = atributo.Value
                                End Select
                            Next

                            'SubContratacion
                            Dim nodeSubContratacion As Xml.XmlElement
                            ' The list is created before the search for each Receptor and assigned
                            ' afterwards without condition. A parsed Receptor therefore gets an
                            ' empty list, not Nothing, when it has no SubContratacion children.
                            Dim listaSubContratacions As New List(Of SubContratacionEntity)
                            For Each nodeSubContratacion In nodeNomina.GetElementsByTagName("nomina12:SubContratacion")
                                If nodeSubContratacion.Name = "nomina12:SubContratacion" Then
                                    Dim oSubContratacion As New SubContratacionEntity
                                    Dim comp3 As String
                                    For Each atributo In nodeSubContratacion.Attributes
                                        comp3 = atributo.Name.ToLower
                                        Select Case comp3
                                            Case "rfclabora"
                                                oSubContratacion.RfcLabora = atributo.Value
                                            Case "porcentajetiempo"
                                                oSubContratacion.PorcentajeTiempo = atributo.Value
                                        End Select
                                    Next
                                    ' Entries are appended in document order. For example, two
                                    ' SubContratacion elements with PorcentajeTiempo 60 and 40
                                    ' yield a two-item list holding 60 and then 40.
                                    listaSubContratacions.Add(oSubContratacion)
                                End If

                            Next

                            oReceptor.SubContrataciones = listaSubContratacions


                            oNomina.Receptor = oReceptor
                        End If
                    Next

                    'Percepciones
                    Dim nodeNom As Xml.XmlElement

                    ' Percepciones follows the same last-wins rule when more than one matching
                    ' element appears under the payroll node.
                    For Each nodeNom In nodo.GetElementsByTagName("nomina12:Percepciones")
                        If nodeNom.Name = "nomina12:Percepciones" Then
                            Dim oPercepciones As New PercepcionesEntity
                            ' The inner list is created before any children are read, so
                            ' Percepciones.Percepciones is non-null even when the section holds no
                            ' Percepcion elements.
                            oPercepciones.Percepciones = New List(Of PercepcionEntity)
                            Dim comp4 As String
                            For Each atributo In nodeNom.Attributes
                                comp4 = atributo.Name.ToLower
                                Select Case comp4
                                    Case "totalsueldos"
                                        oPercepciones.TotalSueldos = atributo.Value
                                    Case "totalseparacionindemnizacion"
                                        oPercepciones.TotalSeparacionIndemnizacion = atributo.Value
                                    Case "totaljubilacionpensionretiro"
                                        oPercepciones.TotalJubilacionPensionRetiro = atributo.Value
                                    Case "totalgravado"
                                        oPercepciones.TotalGravado = atributo.Value
                                    Case "totalexento"
                                        oPercepciones.TotalExento = atributo.Value
                                End Select
                            Next

                            'Percepcion
                            Dim nodePer As Xml.XmlElement

                            ' Tag matching compares the full qualified name exactly, so
                            ' "nomina12:Percepcion" does not return the enclosing
                            ' nomina12:Percepciones element. It does return every Percepcion at
                            ' any depth below this section.
                            For Each nodePer In nodeNom.GetElementsByTagName("nomina12:Percepcion")
                                If nodePer.Name = "nomina12:Percepcion" Then
                                    Dim oPercepcion As New PercepcionEntity
                                    ' Each Percepcion starts with its own empty HorasExtra list,
                                    ' so the list exists even when no overtime detail is present.
                                    oPercepcion.HorasExtra = New List(Of HorasExtraEntity)
                                    Dim comp5 As String
                                    For Each atributo In nodePer.Attributes
                                        comp5 = atributo.Name.ToLower
                                        Select Case comp5
                                            Case "tipopercepcion"
                                                oPercepcion.TipoPercepcion = atributo.Value
                                            Case "clave"
                                                oPercepcion.Clave = atributo.Value
                                            Case "concepto"
                                                oPercepcion.Concepto = atributo.Value
                                            Case "importegravado"
                                                oPercepcion.ImporteGravado = atributo.Value
                                            Case "importeexento"
                                                oPercepcion.ImporteExento = atributo.Value
                                        End Select
                                    Next

                                    'AccionesOTitulos
                                    Dim nodeAcc As Xml.XmlElement

                                    ' AccionesOTitulos is held as a single object. With several
                                    ' matching children the last one wins, and with none the
                                    ' property is never set here.
                                    For Each nodeAcc In nodePer.GetElementsByTagName("nomina12:AccionesOTitulos")
                                        If nodeAcc.Name = "nomina12:AccionesOTitulos" Then
                                            Dim oAcciones As New AccionesOTitulosEntity
                                            Dim comp6 As String
                                            For Each atributo In nodeAcc.Attributes
                                                comp6 = atributo.Name.ToLower
                                                Select Case comp6
                                                    Case "valormercado"
                                                        oAcciones.ValorMercado = atributo.Value
                                                    Case "precioalotorgarse"
                                                        oAcciones.PrecioAlOtorgarse = atributo.Value
                                                End Select
                                            Next
                                            oPercepcion.AccionesOTitulos = oAcciones
                                        End If
                                    Next

                                    'HorasExtra
                                    Dim nodeHoras As Xml.XmlElement

                                    ' Each HorasExtra child is appended to this Percepcion's list.
                                    ' For example, a Percepcion with one Dobles and one Triples
                                    ' overtime entry ends with HorasExtra.Count = 2.
                                    For Each nodeHoras In nodePer.GetElementsByTagName("nomina12:HorasExtra")
                                        If nodeHoras.Name = "nomina12:HorasExtra" Then
                                            Dim oHoras As New HorasExtraEntity
                                            Dim comp7 As String
                                            For Each atributo In nodeHoras.Attributes
                                                comp7 = atributo.Name.ToLower
                                                Select Case comp7
                                                    Case "dias"
                                                        oHoras.Dias = atributo.Value
                                                    Case "tipohoras"
                                                        oHoras.TipoHoras = atributo.Value
                                                    Case "horasextra"
                                                        oHoras.HorasExtra = atributo.Value
                                                    Case "importepagado"
                                                        oHoras.ImportePagado = atributo.Value
                                                End Select
                                            Next
                                            oPercepcion.HorasExtra.Add(oHoras)
                                        End If
                                    Next

                                    ' The Percepcion is added only after its nested
                                    ' AccionesOTitulos and HorasExtra have been read, so it enters
                                    ' the list fully populated.
                                    oPercepciones.Percepciones.Add(oPercepcion)
                                End If
                            Next

                            'JubilacionPensionRetiro
                            Dim nodeJub As Xml.XmlElement

                            ' This search runs from the Percepciones element, not from a single
                            ' Percepcion. The retirement block is treated as a section-level
                            ' detail, stored once, and the last match wins.
                            For Each nodeJub In nodeNom.GetElementsByTagName("nomina12:JubilacionPensionRetiro")
                                If nodeJub.Name = "nomina12:JubilacionPensionRetiro" Then
                                    Dim oJubilacion As New JubilacionPensionRetiroEntity
                                    Dim comp8 As String
                                    For Each atributo In nodeJub.Attributes
                                        comp8 = atributo.Name.ToLower
                                        Select Case comp8
                                            Case "totalunaexhibicion"
                                                oJubilacion.TotalUnaExhibicion = atributo.Value
                                            Case "totalparcialidad"
                                                oJubilacion.TotalParcialidad = atributo.Value
                                            Case "montodiario"
                                                oJubilacion.MontoDiario = atributo.Value
                                            Case "ingresoacumulable"
                                                oJubilacion.IngresoAcumulable = atributo.Value
                                            Case "ingresonoacumulable"
                                                oJubilacion.IngresoNoAcumulable = atributo.Value
                                        End Select
                                    Next
                                    oPercepciones.JubilacionPensionRetiro = oJubilacion
                                End If
                            Next

                            'SeparacionIndemnizacion
                            Dim nodeSep As Xml.XmlElement

                            ' SeparacionIndemnizacion is gathered the same way, under the
                            ' Percepciones element with the last match kept. Both this block and
                            ' the retirement block stay unset when absent.
                            For Each nodeSep In nodeNom.GetElementsByTagName("nomina12:SeparacionIndemnizacion")
                                If nodeSep.Name = "nomina12:SeparacionIndemnizacion" Then
                                    Dim oSeparacion As New SeparacionIndemnizacionEntity
                                    Dim comp9 As String
                                    For Each atributo In nodeSep.Attributes
                                        comp9 = atributo.Name.ToLower
                                        Select Case comp9
                                            Case "totalpagado"
                                                oSeparacion.TotalPagado = atributo.Value
                                            ' The label contains ñ. ToLower on an attribute named
                                            ' NumAñosServicio produces exactly this string, so the
                                            ' match holds.
                                            Case "numañosservicio"
                                                oSeparacion.NumAñosServicio = atributo.Value
                                            Case "ultimosueldomensord"
                                                oSeparacion.UltimoSueldoMensOrd = atributo.Value
                                            Case "ingresoacumulable"
                                                oSeparacion.IngresoAcumulable = atributo.Value
                                            Case "ingresonoacumulable"
                                                oSeparacion.IngresoNoAcumulable = atributo.Value
                                        End Select
                                    Next
                                    oPercepciones.SeparacionIndemnizacion = oSeparacion
                                End If
                            Next

                            ' Percepciones is attached only after its Percepcion list and both
                            ' optional blocks are filled.
                            oNomina.Percepciones = oPercepciones
                        End If
                    Next

                    'Deducciones
                    Dim nodeDed As Xml.XmlElement

                    ' Deducciones is parsed like Percepciones. Its list is created up front, so it
                    ' is non-null even with no Deduccion children, and the last matching section
                    ' wins.
                    For Each nodeDed In nodo.GetElementsByTagName("nomina12:Deducciones")
                        If nodeDed.Name = "nomina12:Deducciones" Then
                            Dim oDeducciones As New DeduccionesEntity
                            oDeducciones.Deducciones = New List(Of DeduccionEntity)
                            Dim comp10 As String
                            For Each atributo In nodeDed.Attributes
                                comp10 = atributo.Name.ToLower
                                Select Case comp10
                                    Case "totalotrasdeducciones"
                                        oDeducciones.TotalOtrasDeducciones = atributo.Value
                                    Case "totalimpuestosretenidos"
                                        oDeducciones.TotalImpuestosRetenidos = atributo.Value
                                End Select
                            Next

                            'Deduccion
                            Dim nodeDeduccion As Xml.XmlElement

                            ' The exact name match keeps "nomina12:Deduccion" from returning the
                            ' enclosing nomina12:Deducciones element itself.
                            For Each nodeDeduccion In nodeDed.GetElementsByTagName("nomina12:Deduccion")
                                If nodeDeduccion.Name = "nomina12:Deduccion" Then
                                    Dim oDeduccion As New DeduccionEntity
                                    Dim comp11 As String
                                    For Each atributo In nodeDeduccion.Attributes
                                        comp11 = atributo.Name.ToLower
                                        Select Case comp11
                                            Case "tipodeduccion"
                                                oDeduccion.TipoDeduccion = atributo.Value
                                            Case "clave"
                                                oDeduccion.Clave = atributo.Value
                                            Case "concepto"
                                                oDeduccion.Concepto = atributo.Value
                                            Case "importe"
                                                oDeduccion.Importe = atributo.Value
                                        End Select
                                    Next
                                    ' Deductions keep document order. For example, two Deduccion
                                    ' elements with Importe 150.00 and 50.00 give a list holding
                                    ' 150.00 first.
                                    oDeducciones.Deducciones.Add(oDeduccion)
                                End If
                            Next
                            ' Attached after all Deduccion children are collected.
                            oNomina.Deducciones = oDeducciones
                        End If
                    Next

                    'OtrosPagos
                    Dim nodeOtro As Xml.XmlElement

                    ' Unlike Percepciones and Deducciones, the list here is created inside the If.
                    ' Without an OtrosPagos element, oNomina.OtrosPagos is never assigned by this
                    ' method; with an empty one, it becomes an empty list.
                    For Each nodeOtro In nodo.GetElementsByTagName("nomina12:OtrosPagos")
                        If nodeOtro.Name = "nomina12:OtrosPagos" Then
                            Dim listaOtrosPagos As New List(Of OtroPagoEntity)
                            Dim nodeOtros As Xml.XmlElement
                            ' Every OtroPago under this section is collected, including ones
                            ' nested at deeper levels, because the tag search spans all
                            ' descendants.
                            For Each nodeOtros In nodeOtro.GetElementsByTagName("nomina12:OtroPago")
                                If nodeOtros.Name = "nomina12:OtroPago" Then
                                    Dim oOtro As New OtroPagoEntity
                                    Dim comp12 As String
                                    For Each atributo In nodeOtros.Attributes
                                        comp12 = atributo.Name.ToLower
                                        Select Case comp12
                                            Case "tipootropago"
                                                oOtro.TipoOtroPago = atributo.Value
                                            Case "clave"
                                                oOtro.Clave = atributo.Value
                                            Case "concepto"
                                                oOtro.Concepto = atributo.Value
                                            Case "importe"
                                                oOtro.Importe = atributo.Value
                                        End Select
                                    Next

                                    'SubsidioAlEmpleo
                                    Dim nodeSubs As Xml.XmlElement

                                    ' SubsidioAlEmpleo is a single object per OtroPago, and only
                                    ' the subsidiocausado attribute is read. With repeated
                                    ' elements the last wins, and with none the property stays
                                    ' unset.
                                    For Each nodeSubs In nodeOtros.GetElementsByTagName("nomina12:SubsidioAlEmpleo")
                                        If nodeSubs.Name = "nomina12:SubsidioAlEmpleo" Then
                                            Dim oSubsidios As New SubsidioAlEmpleoEntity
                                            Dim comp13 As String
                                            For Each atributo In nodeSubs.Attributes
                                                comp13 = atributo.Name.ToLower
                                                Select Case comp13
                                                    Case "subsidiocausado"
                                                        oSubsidios.SubsidioCausado = atributo.Value
                                                End Select
                                            Next
                                            oOtro.SubsidioAlEmpleo = oSubsidios
                                        End If
                                    Next

                                    'CompensacionSaldosAFavor
                                    Dim nodeComp As Xml.XmlElement

                                    ' CompensacionSaldosAFavor follows the same single-object,
                                    ' last-wins rule. Its "año" label relies on ToLower preserving
                                    ' ñ, as with NumAñosServicio above.
                                    For Each nodeComp In nodeOtros.GetElementsByTagName("nomina12:CompensacionSaldosAFavor")
                                        If nodeComp.Name = "nomina12:CompensacionSaldosAFavor" Then
                                            Dim oCompensacion As New CompensacionSaldosAFavorEntity
                                            Dim comp14 As String
                                            For Each atributo In nodeComp.Attributes
                                                comp14 = atributo.Name.ToLower
                                                Select Case comp14
                                                    Case "saldoafavor"
                                                        oCompensacion.SaldoAFavor = atributo.Value
                                                    Case "año"
                                                        oCompensacion.Año = atributo.Value
                                                    Case "remanentesalfav"
                                                        oCompensacion.RemanenteSalFav = atributo.Value
                                                End Select
                                            Next
                                            oOtro.CompensacionSaldosAFavor = oCompensacion
                                        End If
                                    Next

                                    ' The OtroPago is appended after both optional nested blocks
                                    ' are read, preserving document order.
                                    listaOtrosPagos.Add(oOtro)
                                End If
                            Next
                            ' Multiple OtrosPagos sections would each build a separate list, and
                            ' only the last one is kept on the entity.
                            oNomina.OtrosPagos = listaOtrosPagos
                        End If
                    Next

                    'Incapacidades
                    Dim nodeInc As Xml.XmlElement

                    ' Incapacidades behaves like OtrosPagos. The list is built only when the
                    ' section exists, so the property is untouched when the section is absent.
                    For Each nodeInc In nodo.GetElementsByTagName("nomina12:Incapacidades")
                        If nodeInc.Name = "nomina12:Incapacidades" Then
                            Dim listaIncapacidades As New List(Of IncapacidadEntity)
                            Dim nodeIncaps As Xml.XmlElement
                            For Each nodeIncaps In nodeInc.GetElementsByTagName("nomina12:Incapacidad")
                                If nodeIncaps.Name = "nomina12:Incapacidad" Then
                                    Dim oIncapacidad As New IncapacidadEntity
                                    Dim comp15 As String
                                    For Each atributo In nodeIncaps.Attributes
                                        comp15 = atributo.Name.ToLower
                                        Select Case comp15
                                            Case "diasincapacidad"
                                                oIncapacidad.DiasIncapacidad = atributo.Value
                                            Case "tipoincapacidad"
                                                oIncapacidad.TipoIncapacidad = atributo.Value
                                            Case "importemonetario"
                                                oIncapacidad.ImporteMonetario = atributo.Value
                                        End Select
                                    Next

                                    ' Each Incapacidad becomes one list entry. For example, three
                                    ' Incapacidad elements yield a list of three in document
                                    ' order.
                                    listaIncapacidades.Add(oIncapacidad)
                                End If
                            Next
                            oNomina.Incapacidades = listaIncapacidades
                        End If
                    Next

                    ' The entry is added after every section has been processed. A complement with
                    ' two nomina12:Nomina elements yields Respuesta.Count = 2, in the order they
                    ' appear.
                    Respuesta.Add(oNomina)
                End If
            Next

            ' Reached even when no payroll element matched, in which case the caller receives an
            ' empty list rather than Nothing.
            Return Respuesta
        Catch ex As Exception
            ' Any failure is rethrown as a plain Exception whose message is the original message,
            ' a line break, and the original stack trace text. The original exception type is not
            ' passed on as InnerException, so callers can only inspect the combined text.
            Throw New Exception(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Function

End Class
End Namespace
