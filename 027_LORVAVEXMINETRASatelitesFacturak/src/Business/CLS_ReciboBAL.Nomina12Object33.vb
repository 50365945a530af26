' Builds a CFDLib Nomina12 NominaEntity from two sources. The DataSet Ds supplies the header
' values, deductions, incapacities and other payments. The late-bound Comprobante object supplies
' a collection of XML elements from which the emitter, receiver and perceptions are read.
' CreateNomina12Object3_3 fills the DataSet part first and then walks the XML elements. It
' reparses the emitter and receiver fragments into temporary DataSets and reads perception
' attributes directly from the XML. FilasRelacionadas picks the subsidy and compensation rows for
' each other-payment row, and any failure inside the builder reaches the caller as a single
' rewrapped Exception.
Imports System.Security.Cryptography.X509Certificates
Imports LorvavexPDFExtractor

Imports System.Xml
Imports CFDLib.Entities
Imports CFDLib.Providers
Imports LORVAVEX.Minetra.Core
Imports LORVAVEX.Minetra.Data
Imports LORVAVEX.Minetra.Satelites.Facturak.Entities
Imports LORVAVEX.MINETRA.Satelites.Facturak.Providers


Namespace Business
Partial Public Class CLS_ReciboBAL

#Region "CONSTRUCTOR Nomina 3.2"

    ''' <summary>
    ''' The entity is returned only when Ds is not Nothing and its table keyed by p.a(917050190)
    ''' exists with at least one row. Every other path ends in the throw after the nested Ifs.
    ''' Comprobante is read only through CallByName, so any object that exposes the needed
    ''' properties at run time is accepted.
    ''' </summary>
    Public Function CreateNomina12Object3_3(ByVal Ds As System.Data.DataSet, ByVal Comprobante As Object) As CFDLib.Entities.Complementos.Nomina12.NominaEntity
        ' Everything in the body, including the method's own Throw statements, passes through the
        ' Catch below, so callers only ever receive the rewrapped exception.
        Try
            Dim _Nomina As New CFDLib.Entities.Complementos.Nomina12.NominaEntity
            ' A Nothing DataSet skips all filling and falls through to the final throw instead of
            ' returning an empty entity.
            If Not Ds Is Nothing Then

                'Datos del Emisor
                If Ds.Tables.Contains(p.a(917050190)) Then
                    ' Only Rows(0) of this table is read for the header values; any further rows
                    ' are ignored.
                    If Ds.Tables(p.a(917050190)).Rows.Count > 0 Then
                        With _Nomina
                            ' Each column is optional: when it is missing, the property keeps its
                            ' default instead of raising an error, so Ds may carry any subset of
                            ' these columns. Version and TipoNomina are assigned as raw cell
                            ' objects and rely on implicit conversion.
                            If Ds.Tables(p.a(917050190)).Columns.Contains(p.a(917056441)) Then
                                .Version = Ds.Tables(p.a(917050190)).Rows(0).Item(p.a(917056441))
                            End If
                            If Ds.Tables(p.a(917050190)).Columns.Contains(p.a(917056261)) Then
                                .TipoNomina = Ds.Tables(p.a(917050190)).Rows(0).Item(p.a(917056261))
                            End If

                            If Ds.Tables(p.a(917050190)).Columns.Contains(p.a(917048797)) Then
                                ' The DBNull guard turns a null cell into 0. For example, a DBNull
                                ' cell gives CDec(0) = 0 and a cell holding 1500.50 stays 1500.50.
                                ' The next two totals follow the same rule.
                                .TotalPercepciones = CDec(If(Not IsDBNull(Ds.Tables(p.a(917050190)).Rows(0).Item(p.a(917048797))), Ds.Tables(p.a(917050190)).Rows(0).Item(p.a(917048797)), 0))
                            End If

                            If Ds.Tables(p.a(917050190)).Columns.Contains(p.a(917048741)) Then
                                .TotalDeducciones = CDec(If(Not IsDBNull(Ds.Tables(p.a(917050190)).Rows(0).Item(p.a(917048741))), Ds.Tables(p.a(917050190)).Rows(0).Item(p.a(917048741)), 0))
                            End If

                            If Ds.Tables(p.a(917050190)).Columns.Contains(p.a(917048714)) Then
                                .TotalOtrosPagos = CDec(If(Not IsDBNull(Ds.Tables(p.a(917050190)).Rows(0).Item(p.a(917048714))), Ds.Tables(p.a(917050190)).Rows(0).Item(p.a(917048714)), 0))
                            End If

                            If Ds.Tables(p.a(917050190)).Columns.Contains(p.a(917045623)) Then
                                ' Unlike the three totals, this value has no DBNull guard, so a
                                ' null cell makes CDec fail and the error leaves through the
                                ' Catch. The three dates below behave the same way with CDate.
                                .NumDiasPagados = CDec(Ds.Tables(p.a(917050190)).Rows(0).Item(p.a(917045623)))
                            End If

                            If Ds.Tables(p.a(917050190)).Columns.Contains(p.a(917045756)) Then
                                .FechaInicialPago = CDate(Ds.Tables(p.a(917050190)).Rows(0).Item(p.a(917045756)))
                            End If
                            If Ds.Tables(p.a(917050190)).Columns.Contains(p.a(917045701)) Then
                                .FechaFinalPago = CDate(Ds.Tables(p.a(917050190)).Rows(0).Item(p.a(917045701)))
                            End If
                            If Ds.Tables(p.a(917050190)).Columns.Contains(p.a(917062241)) Then
                                .FechaPago = CDate(Ds.Tables(p.a(917050190)).Rows(0).Item(p.a(917062241)))
                            End If

                            ' Deducciones is created only when this table exists and has rows;
                            ' otherwise it stays unset. Its two totals come from Rows(0) only.
                            If Ds.Tables.Contains(p.a(917046986)) Then
                                If Ds.Tables(p.a(917046986)).Rows.Count > 0 Then
                                    .Deducciones = New CFDLib.Entities.Complementos.Nomina12.DeduccionesEntity
                                    If Ds.Tables(p.a(917046986)).Columns.Contains(p.a(917062811)) Then
                                        ' These totals have no DBNull guard, so a null cell raises
                                        ' a conversion error.
                                        .Deducciones.TotalImpuestosRetenidos = CDec(Ds.Tables(p.a(917046986)).Rows(0).Item(p.a(917062811)))
                                    End If
                                    If Ds.Tables(p.a(917046986)).Columns.Contains(p.a(917048720)) Then
                                        .Deducciones.TotalOtrasDeducciones = CDec(Ds.Tables(p.a(917046986)).Rows(0).Item(p.a(917048720)))
                                    End If

                                    'Deducciones
                                    If Ds.Tables.Contains(p.a(917046963)) AndAlso Ds.Tables(p.a(917046963)).Rows.Count > 0 Then
                                        .Deducciones.Deducciones = New List(Of CFDLib.Entities.Complementos.Nomina12.DeduccionEntity)
                                        ' Each detail row becomes one DeduccionEntity, appended in
                                        ' table order. Missing columns leave that property at its
                                        ' default for every row.
                                        For Each ROW As DataRow In Ds.Tables(p.a(917046963)).Rows
                                            Dim newDeduccion As New CFDLib.Entities.Complementos.Nomina12.DeduccionEntity
                                            With newDeduccion
                                                If Ds.Tables(p.a(917046963)).Columns.Contains(p.a(917074941)) Then
                                                    .Clave = ROW.Item(p.a(917074941))
                                                End If
                                                If Ds.Tables(p.a(917046963)).Columns.Contains(p.a(917051442)) Then
                                                    .Concepto = ROW.Item(p.a(917051442))
                                                End If
                                                If Ds.Tables(p.a(917046963)).Columns.Contains(p.a(917067757)) Then
                                                    .Importe = CDec(ROW.Item(p.a(917067757)))
                                                End If
                                                If Ds.Tables(p.a(917046963)).Columns.Contains(p.a(917046915)) Then
                                                    .TipoDeduccion = ROW.Item(p.a(917046915))
                                                End If
                                            End With
                                            ' The list was created just before the loop, so it
                                            ' holds at least one entry whenever this point is
                                            ' reached.
                                            .Deducciones.Deducciones.Add(newDeduccion)
                                        Next
                                    Else
                                        ' Reached when the deduction totals row exists but the
                                        ' detail table is absent or empty. This message is caught
                                        ' by the Catch of this method and returned with the stack
                                        ' trace text appended.
                                        Throw New Exception(p.a(917046935))
                                    End If
                                End If

                            End If

                            'Incapacidades
                            If Ds.Tables.Contains(p.a(917046786)) Then
                                ' The table keyed by p.a(917046786) is only tested for presence
                                ' and never read; the incapacity rows come from p.a(917046806).
                                ' When either check fails, Incapacidades stays unset rather than
                                ' becoming an empty list.
                                If Ds.Tables.Contains(p.a(917046806)) Then
                                    If Ds.Tables(p.a(917046806)).Rows.Count > 0 Then
                                        .Incapacidades = New List(Of CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity)
                                        Dim newIncapacidad As CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity
                                        For Each ROW As DataRow In Ds.Tables(p.a(917046806)).Rows
                                            newIncapacidad = New CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity
                                            With newIncapacidad
                                                If Ds.Tables(p.a(917046806)).Columns.Contains(p.a(917045895)) Then
                                                    .ImporteMonetario = CDec(ROW.Item(p.a(917045895)))
                                                End If
                                                If Ds.Tables(p.a(917046806)).Columns.Contains(p.a(917045493)) Then
                                                    ' CInt rounds a fractional value to the nearest even
                                                    ' integer, so 2.5 becomes 2 and 3.5 becomes 4.
                                                    .DiasIncapacidad = CInt(ROW.Item(p.a(917045493)))
                                                End If
                                                If Ds.Tables(p.a(917046806)).Columns.Contains(p.a(917045660)) Then
                                                    .TipoIncapacidad = ROW.Item(p.a(917045660))
                                                End If
                                            End With
                                            ' Entries are appended in the table's row order.
                                            .Incapacidades.Add(newIncapacidad)
                                        Next

                                    End If
                                End If
                            End If

                            'Otros Pagos
                            If Ds.Tables.Contains(p.a(917048700)) Then
                                ' The gating follows the incapacity pattern: p.a(917048700) is
                                ' only checked for presence, and the payment rows come from
                                ' p.a(917048655).
                                If Ds.Tables.Contains(p.a(917048655)) Then
                                    If Ds.Tables(p.a(917048655)).Rows.Count > 0 Then
                                        .OtrosPagos = New List(Of CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity)
                                        For Each ROW As DataRow In Ds.Tables(p.a(917048655)).Rows
                                            Dim newOtroPago As New CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity
                                            With newOtroPago
                                                If Ds.Tables(p.a(917048655)).Columns.Contains(p.a(917053229)) Then
                                                    .TipoOtroPago = ROW.Item(p.a(917053229))
                                                End If
                                                If Ds.Tables(p.a(917048655)).Columns.Contains(p.a(917074941)) Then
                                                    .Clave = ROW.Item(p.a(917074941))
                                                End If
                                                If Ds.Tables(p.a(917048655)).Columns.Contains(p.a(917051442)) Then
                                                    .Concepto = ROW.Item(p.a(917051442))
                                                End If
                                                If Ds.Tables(p.a(917048655)).Columns.Contains(p.a(917067757)) Then
                                                    .Importe = CDec(ROW.Item(p.a(917067757)))
                                                End If

                                                ' SubsidioAlEmpleo holds a single entity, so each
                                                ' related row replaces the previous one and the last
                                                ' row wins. For example, with no DataRelation
                                                ' between the tables, FilasRelacionadas returns the
                                                ' whole subsidy table. With three subsidy rows,
                                                ' every other-payment row then ends with the third
                                                ' row's SubsidioCausado.
                                                If Ds.Tables.Contains(p.a(917048668)) Then
                                                    For Each row2 As DataRow In FilasRelacionadas(ROW, Ds.Tables(p.a(917048668)))
                                                        Dim newSubsidio As New CFDLib.Entities.Complementos.Nomina12.SubsidioAlEmpleoEntity
                                                        With newSubsidio
                                                            If Ds.Tables(p.a(917048668)).Columns.Contains(p.a(917048613)) Then
                                                                ' There is no DBNull guard here; a null cell raises
                                                                ' a conversion error that the Catch wraps.
                                                                .SubsidioCausado = CDec(row2.Item(p.a(917048613)))
                                                            End If
                                                        End With
                                                        .SubsidioAlEmpleo = newSubsidio
                                                    Next
                                                End If

                                                If Ds.Tables.Contains(p.a(917048587)) Then
                                                    ' The same last-row-wins rule applies to
                                                    ' CompensacionSaldosAFavor. When no rows are
                                                    ' returned, the property stays unset.
                                                    For Each row3 As DataRow In FilasRelacionadas(ROW, Ds.Tables(p.a(917048587)))
                                                        Dim newComp As New CFDLib.Entities.Complementos.Nomina12.CompensacionSaldosAFavorEntity
                                                        With newComp
                                                            If Ds.Tables(p.a(917048587)).Columns.Contains(p.a(917048552)) Then
                                                                .SaldoAFavor = CDec(row3.Item(p.a(917048552)))
                                                            End If
                                                            If Ds.Tables(p.a(917048587)).Columns.Contains(p.a(917059372)) Then
                                                                ' Año goes through CInt, so a fractional cell value
                                                                ' is rounded to the nearest even integer.
                                                                .Año = CInt(row3.Item(p.a(917059372)))
                                                            End If
                                                            If Ds.Tables(p.a(917048587)).Columns.Contains(p.a(917048570)) Then
                                                                .RemanenteSalFav = CDec(row3.Item(p.a(917048570)))
                                                            End If
                                                        End With
                                                        .CompensacionSaldosAFavor = newComp
                                                    Next
                                                End If
                                            End With
                                            ' Payments are appended in row order after their
                                            ' subsidy and compensation have been attached.
                                            .OtrosPagos.Add(newOtroPago)
                                        Next
                                    End If
                                End If
                            End If

                            ' The chain reads property p.a(917048512) of Comprobante, then
                            ' p.a(917075768) of that result. It requires that collection to be
                            ' non-Nothing and its p.a(917051665) to be greater than zero, and
                            ' AndAlso keeps the count from being read on Nothing. The chain is
                            ' evaluated again at each use rather than stored. When the count is 0,
                            ' Emisor, Receptor and Percepciones stay unset while the DataSet
                            ' values remain.
                            If CallByName(CallByName(Comprobante, p.a(917048512), CallType.Get), p.a(917075768), CallType.Get) IsNot Nothing AndAlso CallByName(CallByName(CallByName(Comprobante, p.a(917048512), CallType.Get), p.a(917075768), CallType.Get), p.a(917051665), CallType.Get) > 0 Then
                                ' The loop variable is typed, so every item of the collection must
                                ' be an XmlElement; any other item raises an invalid-cast error
                                ' that the Catch wraps. Only elements whose Name equals
                                ' p.a(917052799) are processed. When several match, each later one
                                ' replaces the Emisor, Receptor and Percepciones set by an earlier
                                ' one.
                                For Each xmlElement As Xml.XmlElement In CallByName(CallByName(Comprobante, p.a(917048512), CallType.Get), p.a(917075768), CallType.Get)
                                    If xmlElement.Name = p.a(917052799) Then
                                        ' GetElementsByTagName searches all descendants, not just
                                        ' direct children, and only the first match, Item(0), is
                                        ' used.
                                        If xmlElement.GetElementsByTagName(p.a(917048530)).Count > 0 Then
                                            _Nomina.Emisor = New CFDLib.Entities.Complementos.Nomina12.EmisorEntity
                                            Dim nodeEmisor As XmlNode
                                            nodeEmisor = xmlElement.GetElementsByTagName(p.a(917048530)).Item(0)
                                            ' The fragment's OuterXml is reparsed so
                                            ' DataSet.ReadXml can infer a schema. The element's
                                            ' attributes become columns of Tables(0), and nested
                                            ' child elements become further tables linked to it.
                                            ' Inferred columns hold strings, so the assignments
                                            ' below rely on implicit conversion.
                                            Dim xmlReaderEmisor As New XmlTextReader(nodeEmisor.OuterXml, XmlNodeType.Element, Nothing)
                                            Dim receptorDs As New System.Data.DataSet
                                            receptorDs.ReadXml(xmlReaderEmisor)
                                            Dim dt As New System.Data.DataTable
                                            ' When inference yields no table, Emisor stays as the
                                            ' empty entity created above.
                                            If receptorDs.Tables.Count > 0 Then
                                                dt = receptorDs.Tables(0)
                                                ' Every row writes the same three properties, so
                                                ' with more than one row the last one wins.
                                                For Each rowEm As DataRow In dt.Rows
                                                    If dt.Columns.Contains(p.a(917053000)) Then
                                                        _Nomina.Emisor.RfcPatronOrigen = rowEm.Item(p.a(917053000))
                                                    End If
                                                    If dt.Columns.Contains(p.a(917075762)) Then
                                                        _Nomina.Emisor.Curp = rowEm.Item(p.a(917075762))
                                                    End If
                                                    If dt.Columns.Contains(p.a(917076354)) Then
                                                        _Nomina.Emisor.RegistroPatronal = rowEm.Item(p.a(917076354))
                                                    End If
                                                Next
                                                'Entidad SNCF
                                                If receptorDs.Tables.Contains(p.a(917048504)) Then
                                                    ' An entity is created before the loop, so
                                                    ' EntidadSNCF is non-Nothing even when the child
                                                    ' table has no rows. Each row then replaces it with
                                                    ' a new entity, so only the last row is kept.
                                                    _Nomina.Emisor.EntidadSNCF = New CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity
                                                    For Each rowEntidadSNCF As DataRow In receptorDs.Tables(p.a(917048504)).Rows

                                                        Dim newSncf As New CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity

                                                        If receptorDs.Tables(p.a(917048504)).Columns.Contains(p.a(917052931)) Then
                                                            newSncf.OrigenRecurso = rowEntidadSNCF.Item(p.a(917052931))
                                                        End If
                                                        If receptorDs.Tables(p.a(917048504)).Columns.Contains(p.a(917045387)) Then
                                                            ' CDec parses the inferred string with the current
                                                            ' culture, so the decimal separator in the XML text
                                                            ' must match that culture.
                                                            newSncf.MontoRecursoPropio = CDec(rowEntidadSNCF.Item(p.a(917045387)))
                                                        End If
                                                        _Nomina.Emisor.EntidadSNCF = newSncf
                                                    Next
                                                End If
                                            End If
                                        End If
                                        If xmlElement.GetElementsByTagName(p.a(917048458)).Count > 0 Then
                                            ' The receiver is read the same way as the emitter:
                                            ' the first matching descendant is reparsed into its
                                            ' own DataSet.
                                            _Nomina.Receptor = New CFDLib.Entities.Complementos.Nomina12.ReceptorEntity
                                            Dim nodeReceptor As XmlNode
                                            nodeReceptor = xmlElement.GetElementsByTagName(p.a(917048458)).Item(0)
                                            Dim xmlReaderReceptor As New XmlTextReader(nodeReceptor.OuterXml, XmlNodeType.Element, Nothing)
                                            Dim receptorDs As New System.Data.DataSet
                                            receptorDs.ReadXml(xmlReaderReceptor)
                                            Dim dt As New System.Data.DataTable
                                            If receptorDs.Tables.Count > 0 Then
                                                dt = receptorDs.Tables(0)
                                                ' As with the emitter, each row overwrites the same
                                                ' properties and the last row wins. The values are
                                                ' assigned as raw string cells, leaving conversion
                                                ' to the property types.
                                                For Each rowRec As DataRow In dt.Rows
                                                    If dt.Columns.Contains(p.a(917076478)) Then
                                                        _Nomina.Receptor.ClaveEntFed = rowRec.Item(p.a(917076478))
                                                    End If
                                                    If dt.Columns.Contains(p.a(917075504)) Then
                                                        _Nomina.Receptor.SalarioDiarioIntegrado = rowRec.Item(p.a(917075504))
                                                    End If
                                                    If dt.Columns.Contains(p.a(917075497)) Then
                                                        _Nomina.Receptor.SalarioBaseCotApor = rowRec.Item(p.a(917075497))
                                                    End If
                                                    If dt.Columns.Contains(p.a(917076450)) Then
                                                        _Nomina.Receptor.Banco = rowRec.Item(p.a(917076450))
                                                    End If
                                                    If dt.Columns.Contains(p.a(917075520)) Then
                                                        _Nomina.Receptor.PeriodicidadPago = rowRec.Item(p.a(917075520))
                                                    End If
                                                    If dt.Columns.Contains(p.a(917075654)) Then
                                                        _Nomina.Receptor.RiesgoPuesto = rowRec.Item(p.a(917075654))
                                                    End If
                                                    If dt.Columns.Contains(p.a(917075729)) Then
                                                        _Nomina.Receptor.Puesto = rowRec.Item(p.a(917075729))
                                                    End If
                                                    If dt.Columns.Contains(p.a(917074332)) Then
                                                        _Nomina.Receptor.Departamento = rowRec.Item(p.a(917074332))
                                                    End If
                                                    If dt.Columns.Contains(p.a(917075727)) Then
                                                        _Nomina.Receptor.NumEmpleado = rowRec.Item(p.a(917075727))
                                                    End If
                                                    If dt.Columns.Contains(p.a(917075627)) Then
                                                        _Nomina.Receptor.TipoRegimen = rowRec.Item(p.a(917075627))
                                                    End If
                                                    If dt.Columns.Contains(p.a(917075645)) Then
                                                        _Nomina.Receptor.TipoJornada = rowRec.Item(p.a(917075645))
                                                    End If
                                                    If dt.Columns.Contains(p.a(917075600)) Then
                                                        _Nomina.Receptor.Sindicalizado = rowRec.Item(p.a(917075600))
                                                    End If
                                                    If dt.Columns.Contains(p.a(917075599)) Then
                                                        _Nomina.Receptor.TipoContrato = rowRec.Item(p.a(917075599))
                                                    End If
                                                    If dt.Columns.Contains(p.a(917048466)) Then
                                                        _Nomina.Receptor.Antigüedad = rowRec.Item(p.a(917048466))
                                                    End If
                                                    If dt.Columns.Contains(p.a(917075556)) Then
                                                        _Nomina.Receptor.FechaInicioRelLaboral = rowRec.Item(p.a(917075556))
                                                    End If
                                                    If dt.Columns.Contains(p.a(917075711)) Then
                                                        _Nomina.Receptor.NumSeguridadSocial = rowRec.Item(p.a(917075711))
                                                    End If
                                                    ' This is the same column key that supplies the
                                                    ' emitter's Curp; it is read here from the
                                                    ' receiver's own table.
                                                    If dt.Columns.Contains(p.a(917075762)) Then
                                                        _Nomina.Receptor.Curp = rowRec.Item(p.a(917075762))
                                                    End If
                                                    If dt.Columns.Contains(p.a(917075487)) Then
                                                        _Nomina.Receptor.CuentaBancaria = rowRec.Item(p.a(917075487))
                                                    End If
                                                Next
                                                '1.2.3 SubContratacion
                                                If receptorDs.Tables.Contains(p.a(917048421)) Then
                                                    ' The list is created whenever the child table
                                                    ' exists, so it may stay empty. Each row is appended
                                                    ' in document order.
                                                    _Nomina.Receptor.SubContrataciones = New List(Of CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity)
                                                    For Each RowNodeSubcontratacion As DataRow In receptorDs.Tables(p.a(917048421)).Rows
                                                        Dim newSubcontratacion As New CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity
                                                        If receptorDs.Tables(p.a(917048421)).Columns.Contains(p.a(917048395)) Then
                                                            newSubcontratacion.RfcLabora = RowNodeSubcontratacion.Item(p.a(917048395))
                                                        End If
                                                        If receptorDs.Tables(p.a(917048421)).Columns.Contains(p.a(917048411)) Then
                                                            ' PorcentajeTiempo is converted with CDec, so the
                                                            ' attribute text must parse as a decimal in the
                                                            ' current culture.
                                                            newSubcontratacion.PorcentajeTiempo = CDec(RowNodeSubcontratacion.Item(p.a(917048411)))
                                                        End If
                                                        _Nomina.Receptor.SubContrataciones.Add(newSubcontratacion)
                                                    Next
                                                End If
                                            End If
                                        End If

                                        ' Perceptions are read straight from XmlAttribute values
                                        ' rather than through an inferred DataSet.
                                        If xmlElement.GetElementsByTagName(p.a(917048352)).Count > 0 Then
                                            _Nomina.Percepciones = New CFDLib.Entities.Complementos.Nomina12.PercepcionesEntity
                                            Dim nodePercepciones As XmlNode
                                            nodePercepciones = xmlElement.GetElementsByTagName(p.a(917048352)).Item(0)
                                            ' Select Case matches on the attribute name.
                                            ' Unrecognised attributes are ignored, and absent ones
                                            ' leave the totals at their default. Each CDec parses
                                            ' the text with the current culture.
                                            For Each attrib As XmlAttribute In nodePercepciones.Attributes
                                                Select Case attrib.Name
                                                    Case p.a(917047004)
                                                        _Nomina.Percepciones.TotalExento = CDec(attrib.Value)
                                                    Case p.a(917046958)
                                                        _Nomina.Percepciones.TotalGravado = CDec(attrib.Value)
                                                    Case p.a(917048332)
                                                        _Nomina.Percepciones.TotalSueldos = CDec(attrib.Value)
                                                End Select
                                            Next
                                            ' The list is created whenever the node exists, even
                                            ' if no perception elements are found below.
                                            _Nomina.Percepciones.Percepciones = New List(Of CFDLib.Entities.Complementos.Nomina12.PercepcionEntity)
                                            ' This search runs on xmlElement rather than
                                            ' nodePercepciones, so it collects every matching
                                            ' descendant of the whole element in document order.
                                            For Each nodePercepcion As XmlNode In xmlElement.GetElementsByTagName(p.a(917048337))
                                                Dim newXmlPercepcion As New CFDLib.Entities.Complementos.Nomina12.PercepcionEntity
                                                For Each attrib As XmlAttribute In nodePercepcion.Attributes
                                                    Select Case attrib.Name
                                                        Case p.a(917074941)
                                                            newXmlPercepcion.Clave = attrib.Value
                                                        Case p.a(917051442)
                                                            newXmlPercepcion.Concepto = attrib.Value
                                                        Case p.a(917045534)
                                                            newXmlPercepcion.ImporteExento = CDec(attrib.Value)
                                                        Case p.a(917045515)
                                                            newXmlPercepcion.ImporteGravado = CDec(attrib.Value)
                                                        Case p.a(917047772)
                                                            newXmlPercepcion.TipoPercepcion = attrib.Value
                                                    End Select
                                                Next

                                                ' A fresh list is built for each perception and
                                                ' assigned even when it is empty, so HorasExtra is
                                                ' never Nothing on perceptions built here.
                                                Dim listaHorasExtra As New List(Of CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity)
                                                ' ChildNodes covers only direct children of the
                                                ' perception, unlike the descendant searches used
                                                ' above.
                                                For Each childNode As XmlNode In nodePercepcion.ChildNodes
                                                    If childNode.Name.ToString = p.a(917049339) Then
                                                        Dim newHorasExt As New CFDLib.Entities.Complementos.Nomina12.HorasExtraEntity
                                                        For Each attrHorasExt As XmlAttribute In childNode.Attributes
                                                            Select Case attrHorasExt.Name
                                                                Case p.a(917046834)
                                                                    newHorasExt.TipoHoras = attrHorasExt.Value
                                                                Case p.a(917046869)
                                                                    ' Dias and HorasExtra go through CInt, so an
                                                                    ' attribute such as "2.5" becomes 2.
                                                                    newHorasExt.Dias = CInt(attrHorasExt.Value)
                                                                Case p.a(917045474)
                                                                    newHorasExt.HorasExtra = CInt(attrHorasExt.Value)
                                                                Case p.a(917046830)
                                                                    newHorasExt.ImportePagado = CDec(attrHorasExt.Value)
                                                            End Select
                                                        Next
                                                        listaHorasExtra.Add(newHorasExt)
                                                    End If
                                                Next
                                                newXmlPercepcion.HorasExtra = listaHorasExtra
                                                ' This is a second pass over the same children.
                                                ' AccionesOTitulos holds one entity, so the last
                                                ' matching child wins, and it stays unset when none
                                                ' is found.
                                                For Each childNode As XmlNode In nodePercepcion.ChildNodes
                                                    If childNode.Name.ToString = p.a(917049285) Then
                                                        Dim newAccionesOTitulos As New CFDLib.Entities.Complementos.Nomina12.AccionesOTitulosEntity
                                                        For Each attribAccOTit As XmlAttribute In childNode.Attributes
                                                            Select Case attribAccOTit.Name
                                                                Case p.a(917049253)
                                                                    newAccionesOTitulos.ValorMercado = CDec(attribAccOTit.Value)
                                                                Case p.a(917049270)
                                                                    newAccionesOTitulos.PrecioAlOtorgarse = CDec(attribAccOTit.Value)
                                                            End Select
                                                        Next
                                                        newXmlPercepcion.AccionesOTitulos = newAccionesOTitulos
                                                    End If
                                                Next

                                                ' Perceptions are appended in document order, each
                                                ' carrying its own hours list.
                                                _Nomina.Percepciones.Percepciones.Add(newXmlPercepcion)
                                            Next

                                            'JubilacionPensionRetiro
                                            For Each JubiJubilacionPensionRetiro As XmlNode In xmlElement.GetElementsByTagName(p.a(917049246))
                                                ' The search covers the whole element, and
                                                ' JubilacionPensionRetiro is single-valued, so the
                                                ' last match is kept; it stays unset when none is
                                                ' found. The attribute keys p.a(917049097) and
                                                ' p.a(917049105) are shared with the separation
                                                ' block below.
                                                Dim newJubilacionPensionRetiro As New CFDLib.Entities.Complementos.Nomina12.JubilacionPensionRetiroEntity
                                                For Each attribJubilacionPensionRetiro As XmlAttribute In JubiJubilacionPensionRetiro.Attributes
                                                    Select Case attribJubilacionPensionRetiro.Name
                                                        Case p.a(917049207)
                                                            newJubilacionPensionRetiro.TotalUnaExhibicion = CDec(attribJubilacionPensionRetiro.Value)
                                                        Case p.a(917049182)
                                                            newJubilacionPensionRetiro.TotalParcialidad = CDec(attribJubilacionPensionRetiro.Value)
                                                        Case p.a(917049127)
                                                            newJubilacionPensionRetiro.MontoDiario = CDec(attribJubilacionPensionRetiro.Value)
                                                        Case p.a(917049097)
                                                            newJubilacionPensionRetiro.IngresoAcumulable = CDec(attribJubilacionPensionRetiro.Value)
                                                        Case p.a(917049105)
                                                            newJubilacionPensionRetiro.IngresoNoAcumulable = CDec(attribJubilacionPensionRetiro.Value)
                                                    End Select
                                                Next
                                                _Nomina.Percepciones.JubilacionPensionRetiro = newJubilacionPensionRetiro
                                            Next

                                            'Separacion Indemnizacion
                                            For Each sepIndemn As XmlNode In xmlElement.GetElementsByTagName(p.a(917049083))
                                                ' The same last-match rule applies here:
                                                ' SeparacionIndemnizacion keeps only the final
                                                ' element found anywhere in xmlElement.
                                                Dim newsepIndemn As New CFDLib.Entities.Complementos.Nomina12.SeparacionIndemnizacionEntity
                                                For Each attribsepIndemn As XmlAttribute In sepIndemn.Attributes
                                                    Select Case attribsepIndemn.Name
                                                        Case p.a(917049040)
                                                            ' NumAñosServicio goes through CInt, so fractional
                                                            ' text is rounded to the nearest even integer.
                                                            newsepIndemn.NumAñosServicio = CInt(attribsepIndemn.Value)
                                                        Case p.a(917048998)
                                                            newsepIndemn.TotalPagado = CDec(attribsepIndemn.Value)
                                                        Case p.a(917048968)
                                                            newsepIndemn.UltimoSueldoMensOrd = CDec(attribsepIndemn.Value)
                                                        Case p.a(917049097)
                                                            newsepIndemn.IngresoAcumulable = CDec(attribsepIndemn.Value)
                                                        Case p.a(917049105)
                                                            newsepIndemn.IngresoNoAcumulable = CDec(attribsepIndemn.Value)
                                                    End Select
                                                Next
                                                _Nomina.Percepciones.SeparacionIndemnizacion = newsepIndemn
                                            Next
                                        End If
                                    End If
                                Next
                            End If

                        End With
                        ' This is the only return point, reached once the header table has at
                        ' least one row, whatever the optional sections produced.
                        Return _Nomina
                    End If
                End If
            End If
            ' Reached when Ds is Nothing, or when the header table is missing or has no rows.
            ' Because it sits inside the Try, this exception is also caught and rewrapped below.
            Throw New Exception(p.a(917047715))
        Catch ex As Exception
            ' The new Exception joins the message, p.a(917062579) and the stack trace text, and
            ' passes no InnerException. The original exception type is therefore lost, and callers
            ' can inspect only the message text. For example, the deduction-detail throw arrives
            ' as its own message followed by that separator and the trace.
            Throw New Exception(ex.Message & p.a(917062579) & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Returns the rows of hija that belong to padre through a DataRelation. When no relation
    ''' links the two tables, all rows of hija are returned.
    ''' </summary>
    Private Function FilasRelacionadas(ByVal padre As DataRow, ByVal hija As DataTable) As DataRow()
        ' Only relations owned by the parent row's table are searched. A relation matches when its
        ' ChildTable is the same DataTable instance as hija, and the first match decides the
        ' result.
        For Each rel As DataRelation In padre.Table.ChildRelations
            If rel.ChildTable Is hija Then
                Return padre.GetChildRows(rel)
            End If
        Next
        ' With no filter expression, Select() returns the table's rows regardless of the parent. A
        ' caller looping over parents therefore sees the same rows for each one.
        Return hija.Select()
    End Function

#End Region

End Class
End Namespace
