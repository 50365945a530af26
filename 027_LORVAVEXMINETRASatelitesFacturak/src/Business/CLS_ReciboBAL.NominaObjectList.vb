' Converts the payroll complements of a parsed CFDI voucher into payroll entities. It scans the
' loose XML elements held in Comprobante.Complemento.Any. For each element whose qualified name is
' exactly "nomina:Nomina", it copies the node's attributes into a NominaEntity and then fills its
' deductions, perceptions, disability and overtime parts from descendant elements. Attribute names
' are compared in lower case and unknown ones are ignored, while element names must match the
' "nomina:" prefix and case exactly. Any failure is rethrown as a plain Exception whose message
' carries the original message and stack trace.
Imports System.Linq.Expressions
Imports System.ServiceModel.Configuration
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.invoicecertification50

Namespace Business

    Partial Public Class CLS_ReciboBAL

#Region "-------    OBJECTS CREATION      -------"




        ''' <summary>
        ''' Returns Nothing when the complement holds no elements, an empty list when elements exist
        ''' but none is a payroll node, and otherwise one entity per payroll node in document order.
        ''' </summary>
        Public Function CreateNominaObject_List(ByVal FileName As String, ByVal Comprobante As EntityObjects.cfdv3_2.Comprobante) As List(Of CFDLib.Entities.NominaEntity)
            Try
                Dim lstNominas As New List(Of CFDLib.Entities.NominaEntity)

                ' Complemento itself is not checked for Nothing; dereferencing it would throw, and
                ' the Catch below turns that into a generic Exception.
                If Comprobante.Complemento.Any Is Nothing Then Return Nothing

                ' An empty array also yields Nothing rather than an empty list, so callers must
                ' handle both Nothing and an empty list.
                If Comprobante.Complemento.Any.Count = 0 Then
                    Return Nothing
                End If

                Dim RootNomina As Xml.XmlElement
                For Each RootNomina In Comprobante.Complemento.Any ' Agarra los nodos principales del XML
                    ' The comparison is case-sensitive and includes the prefix, so a payroll node
                    ' written as "n:Nomina" is skipped even if that prefix is bound to the same
                    ' namespace.
                    If RootNomina.Name = "nomina:Nomina" Then
                        Dim oNomina As CFDLib.Entities.NominaEntity = New CFDLib.Entities.NominaEntity
                        For Each oAttr As Xml.XmlAttribute In RootNomina.Attributes
                            ' Name includes any prefix, so only unprefixed attributes match;
                            ' lowering makes "NumEmpleado" and "numempleado" equivalent, and
                            ' attributes not listed are dropped silently.
                            Select Case oAttr.Name.ToLower
                                Case "version"
                                    oNomina.Version = oAttr.Value
                                Case "antiguedad"
                                    oNomina.Antiguedad = oAttr.Value
                                Case "banco"
                                    oNomina.Banco = oAttr.Value
                                Case "clabe"
                                    oNomina.Clabe = oAttr.Value
                                Case "curp"
                                    oNomina.Curp = oAttr.Value
                                Case "departamento"
                                    oNomina.Departamento = oAttr.Value
                                Case "fechafinalpago"
                                    oNomina.FechaFinalPago = oAttr.Value
                                Case "fechainicialpago"
                                    oNomina.FechaInicialPago = oAttr.Value
                                Case "fechainiciorellaboral"
                                    oNomina.FechaInicioRelLaboral = oAttr.Value
                                Case "fechapago"
                                    oNomina.FechaPago = oAttr.Value
                                Case "numdiaspagados"
                                    oNomina.NumDiasPagados = oAttr.Value
                                Case "numempleado"
                                    oNomina.NumEmpleado = oAttr.Value
                                Case "numseguridadsocial"
                                    oNomina.NumSeguridadSocial = oAttr.Value
                                Case "periodicidadpago"
                                    oNomina.PeriodicidadPago = oAttr.Value
                                Case "puesto"
                                    oNomina.Puesto = oAttr.Value
                                Case "registropatronal"
                                    oNomina.RegistroPatronal = oAttr.Value
                                Case "riesgopuesto"
                                    oNomina.RiesgoPuesto = oAttr.Value
                                Case "salariobasecotapor"
                                    oNomina.SalarioBaseCotApoor = oAttr.Value
                                Case "salariodiariointegrado"
                                    oNomina.SalarioDiarioIntegrado = oAttr.Value
                                Case "tipocontrato"
                                    oNomina.TipoContrato = oAttr.Value
                                Case "tipojornada"
                                    oNomina.TipoJornada = oAttr.Value
                                Case "tiporegimen"
                                    oNomina.TipoRegimen = oAttr.Value
                            End Select
                        Next

                        'Buscamos las deducciones de la nomina
                        For Each NodoDetalle As Xml.XmlElement In RootNomina.GetElementsByTagName("nomina:Deducciones")
                            ' GetElementsByTagName searches all descendants by qualified name, not
                            ' only direct children, so a Deducciones node nested anywhere under
                            ' this payroll node is picked up.
                            If NodoDetalle.Name = "nomina:Deducciones" Then
                                Dim oDeducciones As New CFDLib.Entities.DeduccionesEntity
                                ' The list is created before reading children, so a Deducciones
                                ' node with no Deduccion children still yields an empty list
                                ' rather than Nothing.
                                oDeducciones.DeduccionEntity = New List(Of CFDLib.Entities.DeduccionEntity)

                                For Each oAttr As Xml.XmlAttribute In NodoDetalle.Attributes
                                    Select Case oAttr.Name.ToLower
                                        Case "totalexento"
                                            oDeducciones.TotalExento = oAttr.Value
                                        Case "totalgravado"
                                            oDeducciones.TotalGravado = oAttr.Value

                                    End Select
                                Next

                                ' Searching from NodoDetalle limits matches to deductions under
                                ' this container, and the exact name keeps the
                                ' "nomina:Deducciones" container itself from matching.
                                For Each oEle As Xml.XmlElement In NodoDetalle.GetElementsByTagName("nomina:Deduccion")
                                    If oEle.Name = "nomina:Deduccion" Then
                                        Dim _Deduccion As New CFDLib.Entities.DeduccionEntity

                                        For Each oAttr As Xml.XmlAttribute In oEle.Attributes
                                            Select Case oAttr.Name.ToLower
                                                Case "clave"
                                                    _Deduccion.Clave = oAttr.Value
                                                Case "concepto"
                                                    _Deduccion.Concepto = oAttr.Value
                                                Case "importeexento"
                                                    _Deduccion.ImporteExento = oAttr.Value
                                                Case "importegravado"
                                                    _Deduccion.ImporteGravado = oAttr.Value
                                                Case "tipodeduccion"
                                                    _Deduccion.TipoDeduccion = oAttr.Value
                                            End Select
                                        Next

                                        oDeducciones.DeduccionEntity.Add(_Deduccion)
                                    End If
                                Next
                                ' Assigned inside the loop, so if several Deducciones nodes are
                                ' present each replaces the previous one and only the last
                                ' survives; with none, the property keeps whatever the
                                ' NominaEntity constructor set.
                                oNomina.DeduccionesEntity = oDeducciones
                            End If
                        Next

                        'Buscamos las percepciones de la nomina
                        For Each NodoDetalle As Xml.XmlElement In RootNomina.GetElementsByTagName("nomina:Percepciones")
                            If NodoDetalle.Name = "nomina:Percepciones" Then
                                Dim oPercepciones As New CFDLib.Entities.PercepcionesEntity
                                ' Same pattern as deductions; note the list property on this
                                ' entity is named PersepcionEntity.
                                oPercepciones.PersepcionEntity = New List(Of CFDLib.Entities.PercepcionEntity)

                                For Each oAttr As Xml.XmlAttribute In NodoDetalle.Attributes
                                    Select Case oAttr.Name.ToLower
                                        Case "totalexento"
                                            oPercepciones.TotalExento = oAttr.Value
                                        Case "totalgravado"
                                            oPercepciones.TotalGravado = oAttr.Value

                                    End Select
                                Next

                                For Each oEle As Xml.XmlElement In NodoDetalle.GetElementsByTagName("nomina:Percepcion")
                                    If oEle.Name = "nomina:Percepcion" Then
                                        Dim _Percepcion As New CFDLib.Entities.PercepcionEntity

                                        For Each oAttr As Xml.XmlAttribute In oEle.Attributes
                                            Select Case oAttr.Name.ToLower
                                                Case "clave"
                                                    _Percepcion.Clave = oAttr.Value
                                                Case "concepto"
                                                    _Percepcion.Concepto = oAttr.Value
                                                Case "importeexento"
                                                    _Percepcion.ImporteExento = oAttr.Value
                                                Case "importegravado"
                                                    _Percepcion.ImporteGravado = oAttr.Value
                                                Case "tipopercepcion"
                                                    _Percepcion.TipoPercepcion = oAttr.Value
                                            End Select
                                        Next

                                        oPercepciones.PersepcionEntity.Add(_Percepcion)
                                    End If
                                Next
                                ' As with deductions, when several Percepciones nodes exist the
                                ' last one processed wins.
                                oNomina.PercepcionesEntity = oPercepciones
                            End If
                        Next

                        'Buscamos las incapacidades de la nomina
                        For Each NodoDetalle As Xml.XmlElement In RootNomina.GetElementsByTagName("nomina:Incapacidades")
                            If NodoDetalle.Name = "nomina:Incapacidades" Then
                                ' A fresh list per Incapacidades container; an empty container
                                ' still sets an empty list, and with several containers only the
                                ' last is kept.
                                Dim lstIncapacidades As New List(Of CFDLib.Entities.IncapacidadEntity)
                                For Each oEle As Xml.XmlElement In NodoDetalle.GetElementsByTagName("nomina:Incapacidad")
                                    If oEle.Name = "nomina:Incapacidad" Then
                                        Dim _Incapacidad As New CFDLib.Entities.IncapacidadEntity

                                        For Each oAttr As Xml.XmlAttribute In oEle.Attributes
                                            Select Case oAttr.Name.ToLower
                                                Case "descuento"
                                                    _Incapacidad.Descuento = oAttr.Value
                                                Case "diasincapacidad"
                                                    _Incapacidad.DiasIncapacidad = oAttr.Value
                                                Case "tipoincapacidad"
                                                    _Incapacidad.TipoIncapacidad = oAttr.Value
                                            End Select
                                        Next
                                        lstIncapacidades.Add(_Incapacidad)
                                    End If
                                Next
                                oNomina.IncapacidadEntity = lstIncapacidades
                            End If
                        Next

                        'Buscamos las horas extra de la nomina
                        Dim lstHorasExtra As New List(Of CFDLib.Entities.HoraExtraEntity)
                        ' Unlike the other sections, each HorasExtra element becomes one entry in
                        ' a single list shared across all matches, so two HorasExtra elements give
                        ' a list of two.
                        For Each NodoDetalle As Xml.XmlElement In RootNomina.GetElementsByTagName("nomina:HorasExtra")
                            If NodoDetalle.Name = "nomina:HorasExtra" Then
                                Dim oHorasExtra As New CFDLib.Entities.HoraExtraEntity


                                For Each oAttr As Xml.XmlAttribute In NodoDetalle.Attributes
                                    Select Case oAttr.Name.ToLower
                                        Case "dias"
                                            ' CDec parses with the current culture, then
                                            ' Convert.ToInt32 rounds the decimal to the nearest
                                            ' integer with ties going to even: "2.5" gives 2,
                                            ' "3.5" gives 4, "1.0" gives 1. A non-numeric value
                                            ' throws and ends the whole call through the Catch.
                                            oHorasExtra.Dias = Convert.ToInt32(CDec(oAttr.Value))
                                        Case "horasextra"
                                            oHorasExtra.HorasExtra = oAttr.Value
                                        Case "importepagado"
                                            oHorasExtra.ImportePagado = oAttr.Value
                                        Case "tipohoras"
                                            oHorasExtra.TipoHoras = oAttr.Value
                                    End Select
                                Next
                                lstHorasExtra.Add(oHorasExtra)
                            End If
                        Next

                        ' The property is only set when at least one overtime element was found,
                        ' so a payroll without overtime leaves HorasExtraEntity at its default
                        ' instead of an empty list.
                        If lstHorasExtra.Count > 0 Then
                            oNomina.HorasExtraEntity = lstHorasExtra
                        End If

                        ' Added only after all four sections have been read, so each entity placed
                        ' in the list is fully populated.
                        lstNominas.Add(oNomina)

                    End If
                Next

                Return lstNominas
            Catch ex As Exception
                ' The new exception keeps only text; the original exception type and
                ' InnerException are not carried, so callers cannot catch specific exception types
                ' coming from this method.
                Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
            End Try
        End Function

#End Region

    End Class
End Namespace
