' Builds the payroll complement entity for a receipt from two sources. A DataSet supplies the
' header totals and the deduction, disability and other-payment rows. The comprobante's existing
' Complemento XML supplies, from its Nomina element, the issuer, the receiver and the perceptions.
' PrepararDatosNomina is a private member of the partial CLS_ReciboBAL, so it runs only when
' another member of the class calls it with both inputs. The DataSet is read first and the XML
' second, each filling separate parts of one NominaEntity that is returned whole. Any failure,
' including a missing or empty header table, ends as a plain Exception whose message carries the
' original message and stack trace.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports System.Net.Mail
Imports LORVAVEX.ComponenteDeConsulta
Imports DevExpress.XtraReports.UI
Imports LORVAVEX.MINETRA.Satelites.Facturak.Util
Imports CFDLib
Imports CFDLib.Entities
Imports CFDLib.Entities.Complementos.Nomina12

Namespace Business
Partial Public Class CLS_ReciboBAL

    ''' <summary>
    ''' Returns a filled NominaEntity only when ds holds a Nomina table with at least one row.
    ''' Header values come from the first row only, so any further rows of that table are ignored.
    ''' Every optional column is copied only when present, so a missing column leaves that property
    ''' at the entity's default instead of raising an error.
    ''' </summary>
    Private Function PrepararDatosNomina(ds As System.Data.DataSet, comprobante As EntityObjects.cfdv3_2.Comprobante) As CFDLib.Entities.Complementos.Nomina12.NominaEntity

        ' The Try wraps the whole body, so every exception passes through the single Catch at the
        ' end and is re-wrapped there. This includes the exception deliberately thrown for empty
        ' input.
        Try

            ' The entity is created before any check but is returned only from inside the inner
            ' If. On the empty-input paths it is simply discarded.
            Dim complementoNomina As New CFDLib.Entities.Complementos.Nomina12.NominaEntity

            ' A Nothing ds skips straight to the empty-DataSet exception at the end rather than
            ' failing on member access.
            If ds IsNot Nothing Then
                ' Both the table's presence and at least one row are required. A Nomina table with
                ' zero rows is treated exactly like a missing one.
                If ds.Tables.Contains(MinetraCore.Constantes.Tablas.Nomina) AndAlso ds.Tables(MinetraCore.Constantes.Tablas.Nomina).Rows.Count > 0 Then

                    ' Each header field follows the same guard: the value is read from row 0 only
                    ' when the column exists, which lets the data source send a reduced set of
                    ' columns.
                    If ds.Tables(MinetraCore.Constantes.Tablas.Nomina).Columns.Contains(MinetraCore.Constantes.Campos.Version) Then
                        ' The row item is an Object and is converted implicitly to the property's
                        ' type on assignment. A value that cannot be converted throws, and the
                        ' Catch re-wraps it.
                        complementoNomina.Version = ds.Tables(MinetraCore.Constantes.Tablas.Nomina).Rows(0)(MinetraCore.Constantes.Campos.Version)
                    End If

                    If ds.Tables(MinetraCore.Constantes.Tablas.Nomina).Columns.Contains(MinetraCore.Constantes.Campos.TipoNomina) Then
                        complementoNomina.TipoNomina = ds.Tables(MinetraCore.Constantes.Tablas.Nomina).Rows(0)(MinetraCore.Constantes.Campos.TipoNomina)
                    End If

                    If ds.Tables(MinetraCore.Constantes.Tablas.Nomina).Columns.Contains(MinetraCore.Constantes.Campos.TotalPercepciones) Then
                        ' The totals are copied as stored and are not recomputed from the detail
                        ' rows read later. Whether they agree with those rows depends entirely on
                        ' the data supplied.
                        complementoNomina.TotalPercepciones = ds.Tables(MinetraCore.Constantes.Tablas.Nomina).Rows(0)(MinetraCore.Constantes.Campos.TotalPercepciones)
                    End If

                    If ds.Tables(MinetraCore.Constantes.Tablas.Nomina).Columns.Contains(MinetraCore.Constantes.Campos.TotalDeducciones) Then
                        complementoNomina.TotalDeducciones = ds.Tables(MinetraCore.Constantes.Tablas.Nomina).Rows(0)(MinetraCore.Constantes.Campos.TotalDeducciones)
                    End If

                    If ds.Tables(MinetraCore.Constantes.Tablas.Nomina).Columns.Contains(MinetraCore.Constantes.Campos.TotalOtrosPagos) Then
                        complementoNomina.TotalOtrosPagos = ds.Tables(MinetraCore.Constantes.Tablas.Nomina).Rows(0)(MinetraCore.Constantes.Campos.TotalOtrosPagos)
                    End If

                    If ds.Tables(MinetraCore.Constantes.Tablas.Nomina).Columns.Contains(MinetraCore.Constantes.Campos.NumDiasPagados) Then
                        complementoNomina.NumDiasPagados = ds.Tables(MinetraCore.Constantes.Tablas.Nomina).Rows(0)(MinetraCore.Constantes.Campos.NumDiasPagados)
                    End If

                    If ds.Tables(MinetraCore.Constantes.Tablas.Nomina).Columns.Contains(MinetraCore.Constantes.Campos.FechaInicialPago) Then
                        complementoNomina.FechaInicialPago = ds.Tables(MinetraCore.Constantes.Tablas.Nomina).Rows(0)(MinetraCore.Constantes.Campos.FechaInicialPago)
                    End If

                    If ds.Tables(MinetraCore.Constantes.Tablas.Nomina).Columns.Contains(MinetraCore.Constantes.Campos.FechaFinalPago) Then
                        complementoNomina.FechaFinalPago = ds.Tables(MinetraCore.Constantes.Tablas.Nomina).Rows(0)(MinetraCore.Constantes.Campos.FechaFinalPago)
                    End If

                    If ds.Tables(MinetraCore.Constantes.Tablas.Nomina).Columns.Contains(MinetraCore.Constantes.Campos.FechaPago) Then
                        complementoNomina.FechaPago = ds.Tables(MinetraCore.Constantes.Tablas.Nomina).Rows(0)(MinetraCore.Constantes.Campos.FechaPago)
                    End If

                    'Deducciones
                    If ds.Tables.Contains(MinetraCore.Constantes.Tablas.DeduccionesCabecera) AndAlso ds.Tables(MinetraCore.Constantes.Tablas.DeduccionesCabecera).Rows.Count > 0 Then
                        ' Deducciones is created as soon as the header table has a row. From this
                        ' point the detail table is required: if it is missing or empty, the
                        ' method throws in the Else branch below.
                        complementoNomina.Deducciones = New CFDLib.Entities.Complementos.Nomina12.DeduccionesEntity
                        ' The two deduction totals come from row 0 of the header table; its other
                        ' rows are never read.
                        If ds.Tables(MinetraCore.Constantes.Tablas.DeduccionesCabecera).Columns.Contains(MinetraCore.Constantes.Campos.TotalImpuestosRetenidos) Then
                            complementoNomina.Deducciones.TotalImpuestosRetenidos = ds.Tables(MinetraCore.Constantes.Tablas.DeduccionesCabecera).Rows(0)(MinetraCore.Constantes.Campos.TotalImpuestosRetenidos)
                        End If
                        If ds.Tables(MinetraCore.Constantes.Tablas.DeduccionesCabecera).Columns.Contains(MinetraCore.Constantes.Campos.TotalOtrasDeducciones) Then
                            complementoNomina.Deducciones.TotalOtrasDeducciones = ds.Tables(MinetraCore.Constantes.Tablas.DeduccionesCabecera).Rows(0)(MinetraCore.Constantes.Campos.TotalOtrasDeducciones)
                        End If

                        If ds.Tables.Contains(MinetraCore.Constantes.Tablas.Deducciones) AndAlso ds.Tables(MinetraCore.Constantes.Tablas.Deducciones).Rows.Count > 0 Then
                            ' One DeduccionEntity is appended per detail row in table order, so
                            ' the output list keeps the DataTable's row order.
                            complementoNomina.Deducciones.Deducciones = New List(Of CFDLib.Entities.Complementos.Nomina12.DeduccionEntity)
                            For Each fila As System.Data.DataRow In ds.Tables(MinetraCore.Constantes.Tablas.Deducciones).Rows

                                Dim uneDeduccion As New CFDLib.Entities.Complementos.Nomina12.DeduccionEntity

                                ' The column check concerns the table, not the row, so its result
                                ' is the same on every pass. A missing column leaves that property
                                ' unset on all deductions alike.
                                If ds.Tables(MinetraCore.Constantes.Tablas.Deducciones).Columns.Contains(MinetraCore.Constantes.Campos.Clave) Then
                                    uneDeduccion.Clave = fila.Item(MinetraCore.Constantes.Campos.Clave)
                                End If

                                If ds.Tables(MinetraCore.Constantes.Tablas.Deducciones).Columns.Contains(MinetraCore.Constantes.Campos.Concepto) Then
                                    uneDeduccion.Concepto = fila.Item(MinetraCore.Constantes.Campos.Concepto)
                                End If

                                If ds.Tables(MinetraCore.Constantes.Tablas.Deducciones).Columns.Contains(MinetraCore.Constantes.Campos.Importe) Then
                                    uneDeduccion.Importe = fila.Item(MinetraCore.Constantes.Campos.Importe)
                                End If

                                If ds.Tables(MinetraCore.Constantes.Tablas.Deducciones).Columns.Contains(MinetraCore.Constantes.Campos.TipoDeduccion) Then
                                    uneDeduccion.TipoDeduccion = fila.Item(MinetraCore.Constantes.Campos.TipoDeduccion)
                                End If

                                ' Each deduction is added even when none of its four columns
                                ' exist, which yields entries with only default values.
                                complementoNomina.Deducciones.Deducciones.Add(uneDeduccion)
                            Next
                        Else
                            ' Reached when the deduction header table has rows but the detail
                            ' table is absent or has none. Like every other error, the message is
                            ' re-wrapped by the Catch.
                            Throw New Exception("Falta capuuPrepararDatosNominarar la tabla detalla para el nodo Deducciones")
                        End If
                    End If

                    'Incapacidades
                    If ds.Tables.Contains(MinetraCore.Constantes.Tablas.IncapacidadesCabecera) AndAlso ds.Tables.Contains(MinetraCore.Constantes.Tablas.Incapacidades) AndAlso ds.Tables(MinetraCore.Constantes.Tablas.Incapacidades).Rows.Count > 0 Then
                        ' The disability header table only has to exist; none of its rows or
                        ' columns is read. The detail table must have at least one row. When this
                        ' condition fails, Incapacidades stays unset rather than becoming an empty
                        ' list.
                        complementoNomina.Incapacidades = New List(Of CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity)
                        For Each row As System.Data.DataRow In ds.Tables(MinetraCore.Constantes.Tablas.Incapacidades).Rows
                            Dim incapacidad As New CFDLib.Entities.Complementos.Nomina12.IncapacidadEntity
                            If ds.Tables(MinetraCore.Constantes.Tablas.Incapacidades).Columns.Contains(MinetraCore.Constantes.Campos.ImporteMonetario) Then
                                incapacidad.ImporteMonetario = row.Item(MinetraCore.Constantes.Campos.ImporteMonetario)
                            End If
                            If ds.Tables(MinetraCore.Constantes.Tablas.Incapacidades).Columns.Contains(MinetraCore.Constantes.Campos.DiasIncapacidad) Then
                                ' CInt rounds to the nearest integer with halves going to the even
                                ' neighbour: 2.5 gives 2 and 3.5 gives 4. A value that is not
                                ' numeric throws.
                                incapacidad.DiasIncapacidad = CInt(row.Item(MinetraCore.Constantes.Campos.DiasIncapacidad))
                            End If
                            If ds.Tables(MinetraCore.Constantes.Tablas.Incapacidades).Columns.Contains(MinetraCore.Constantes.Campos.TipoIncapacidad) Then
                                incapacidad.TipoIncapacidad = row.Item(MinetraCore.Constantes.Campos.TipoIncapacidad)
                            End If
                            complementoNomina.Incapacidades.Add(incapacidad)
                        Next
                    End If

                    'OtrosPagos
                    If ds.Tables.Contains(MinetraCore.Constantes.Tablas.OtrosPagosCabecera) AndAlso ds.Tables.Contains(MinetraCore.Constantes.Tablas.OtrosPagos) AndAlso ds.Tables(MinetraCore.Constantes.Tablas.OtrosPagos).Rows.Count > 0 Then
                        ' As with disabilities, the header table must exist but is never read. One
                        ' OtroPagoEntity is added per detail row, in table order.
                        complementoNomina.OtrosPagos = New List(Of CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity)
                        ' These two counters are cursors into the subsidy and compensation tables.
                        ' They advance only when a matching payment consumes a row, so those
                        ' tables are paired with payments by position rather than by any key.
                        Dim indiceSubsidio As Integer = 0
                        Dim indiceCompensacion As Integer = 0
                        For Each row As System.Data.DataRow In ds.Tables(MinetraCore.Constantes.Tablas.OtrosPagos).Rows
                            Dim otroPago As New CFDLib.Entities.Complementos.Nomina12.OtroPagoEntity
                            If ds.Tables(MinetraCore.Constantes.Tablas.OtrosPagos).Columns.Contains(MinetraCore.Constantes.Campos.TipoOtroPago) Then
                                otroPago.TipoOtroPago = row.Item(MinetraCore.Constantes.Campos.TipoOtroPago)
                            End If
                            If ds.Tables(MinetraCore.Constantes.Tablas.OtrosPagos).Columns.Contains(MinetraCore.Constantes.Campos.Clave) Then
                                otroPago.Clave = row.Item(MinetraCore.Constantes.Campos.Clave)
                            End If
                            If ds.Tables(MinetraCore.Constantes.Tablas.OtrosPagos).Columns.Contains(MinetraCore.Constantes.Campos.Concepto) Then
                                otroPago.Concepto = row.Item(MinetraCore.Constantes.Campos.Concepto)
                            End If
                            If ds.Tables(MinetraCore.Constantes.Tablas.OtrosPagos).Columns.Contains(MinetraCore.Constantes.Campos.Importe) Then
                                otroPago.Importe = row.Item(MinetraCore.Constantes.Campos.Importe)
                            End If
                            ' Only other payments of subsidy type (002) get a SubsidioAlEmpleoEntity.
                            ' Subsidy rows are taken in table order, one per such payment. When no
                            ' row remains, SubsidioAlEmpleo is left unset.
                            If ds.Tables.Contains(MinetraCore.Constantes.Tablas.SubsidioAlEmpleo) AndAlso ds.Tables(MinetraCore.Constantes.Tablas.OtrosPagos).Columns.Contains(MinetraCore.Constantes.Campos.TipoOtroPago) AndAlso Convert.ToString(row.Item(MinetraCore.Constantes.Campos.TipoOtroPago)).Trim() = "002" AndAlso indiceSubsidio < ds.Tables(MinetraCore.Constantes.Tablas.SubsidioAlEmpleo).Rows.Count Then
                                    ' Example: take other payments of types 001, 002, 002 and a
                                    ' subsidy table with one row. The 001 row skips this block,
                                    ' and the first 002 row takes row 0, moving the cursor to 1.
                                    ' For the second 002 row the test 1 < 1 fails, so it gets no
                                    ' subsidy. The type text is trimmed before comparing, so " 002
                                    ' " matches but "2" does not.
                                    Dim rwSubsidioAlEmpleo As System.Data.DataRow = ds.Tables(MinetraCore.Constantes.Tablas.SubsidioAlEmpleo).Rows(indiceSubsidio)
                                    indiceSubsidio += 1
                                    Dim subsidioAlEmpleo As New CFDLib.Entities.Complementos.Nomina12.SubsidioAlEmpleoEntity
                                    ' The subsidy entity is attached even when the SubsidioCausado
                                    ' column is absent; in that case its amount stays at the
                                    ' default.
                                    If ds.Tables(MinetraCore.Constantes.Tablas.SubsidioAlEmpleo).Columns.Contains(MinetraCore.Constantes.Campos.SubsidioCausado) Then
                                        subsidioAlEmpleo.SubsidioCausado = rwSubsidioAlEmpleo.Item(MinetraCore.Constantes.Campos.SubsidioCausado)
                                    End If
                                    otroPago.SubsidioAlEmpleo = subsidioAlEmpleo

                            End If
                            ' Same rule as the subsidy: only other payments of compensation type
                            ' (004) receive a compensation, taking rows of this table in order.
                            If ds.Tables.Contains(MinetraCore.Constantes.Tablas.CompensacionesSaldos) AndAlso ds.Tables(MinetraCore.Constantes.Tablas.OtrosPagos).Columns.Contains(MinetraCore.Constantes.Campos.TipoOtroPago) AndAlso Convert.ToString(row.Item(MinetraCore.Constantes.Campos.TipoOtroPago)).Trim() = "004" AndAlso indiceCompensacion < ds.Tables(MinetraCore.Constantes.Tablas.CompensacionesSaldos).Rows.Count Then
                                    ' Same positional pairing: the nth payment of type 004 takes
                                    ' the nth row of the compensation table. Because the cursor is
                                    ' compared with the row count first, Rows is never indexed
                                    ' past its end.
                                    Dim dr As System.Data.DataRow = ds.Tables(MinetraCore.Constantes.Tablas.CompensacionesSaldos).Rows(indiceCompensacion)
                                    indiceCompensacion += 1
                                    ' Each of the three fields is copied only when its column
                                    ' exists, so a compensation table with fewer columns yields an
                                    ' entity with some fields unset rather than an error.
                                    Dim compensacionSaldosAFavor As New CFDLib.Entities.Complementos.Nomina12.CompensacionSaldosAFavorEntity
                                    If ds.Tables(MinetraCore.Constantes.Tablas.CompensacionesSaldos).Columns.Contains(MinetraCore.Constantes.Campos.SaldoAFavor) Then
                                        compensacionSaldosAFavor.SaldoAFavor = dr.Item(MinetraCore.Constantes.Campos.SaldoAFavor)
                                    End If
                                    If ds.Tables(MinetraCore.Constantes.Tablas.CompensacionesSaldos).Columns.Contains(MinetraCore.Constantes.Campos.Año) Then
                                        compensacionSaldosAFavor.Año = dr.Item(MinetraCore.Constantes.Campos.Año)
                                    End If
                                    If ds.Tables(MinetraCore.Constantes.Tablas.CompensacionesSaldos).Columns.Contains(MinetraCore.Constantes.Campos.RemanenteSalFav) Then
                                        compensacionSaldosAFavor.RemanenteSalFav = dr.Item(MinetraCore.Constantes.Campos.RemanenteSalFav)
                                    End If
                                    otroPago.CompensacionSaldosAFavor = compensacionSaldosAFavor
                            End If
                            ' The payment is added whether or not a subsidy or compensation was
                            ' attached, so payments of every type appear in the list.
                            complementoNomina.OtrosPagos.Add(otroPago)
                        Next
                    End If


                    ' comprobante and its Complemento are dereferenced before any test, so both
                    ' must be non-null; only Any itself is checked. Every element in Any is
                    ' visited. If several carry the Nomina name, each later one that contains an
                    ' Emisor, Receptor or Percepciones part overwrites what an earlier one set.
                    If comprobante.Complemento.Any IsNot Nothing AndAlso comprobante.Complemento.Any.Count > 0 Then
                        For Each unNodo As System.Xml.XmlElement In comprobante.Complemento.Any

                            ' XmlElement.Name is the qualified name with any prefix included. This
                            ' test matches only when the constant is spelled exactly as the
                            ' element appears in the XML; other complement elements are skipped.
                            If unNodo.Name = MinetraCore.Constantes.Campos.Nomina Then

                                ' GetElementsByTagName searches all descendants, not only direct
                                ' children. Only the first match is used, so any further Emisor
                                ' elements beneath this Nomina node are ignored.
                                If unNodo.GetElementsByTagName(MinetraCore.Constantes.Campos.NominaEmisor).Count > 0 Then
                                    complementoNomina.Emisor = New CFDLib.Entities.Complementos.Nomina12.EmisorEntity

                                    Dim oNodoDen As System.Xml.XmlNode = unNodo.GetElementsByTagName(MinetraCore.Constantes.Campos.NominaEmisor).Item(0)
                                    ' The element's outer XML is loaded into a fresh DataSet.
                                    ' ReadXml infers a schema in which the element's attributes
                                    ' become columns of a table and nested child elements become
                                    ' tables of their own. That is how the EntidadSNCF table is
                                    ' found below.
                                    Dim objLector As New Xml.XmlTextReader(oNodoDen.OuterXml, Xml.XmlNodeType.Element, Nothing)
                                    Dim dsNomEmi As New System.Data.DataSet()
                                    dsNomEmi.ReadXml(objLector)

                                    ' With no inferred table, Emisor stays created but with none
                                    ' of its fields set.
                                    If dsNomEmi.Tables.Count > 0 Then
                                        Dim dtEmisor As New System.Data.DataTable
                                        dtEmisor = dsNomEmi.Tables(0)
                                        ' Every row is visited and each assignment overwrites the
                                        ' previous one, so if more than one row were present the
                                        ' last row's values win. A missing column leaves its
                                        ' property unset.
                                        For Each uneFila As System.Data.DataRow In dtEmisor.Rows

                                            If dtEmisor.Columns.Contains(MinetraCore.Constantes.Campos.RfcPatronOrig) Then
                                                complementoNomina.Emisor.RfcPatronOrigen = uneFila.Item(MinetraCore.Constantes.Campos.RfcPatronOrig)
                                            End If

                                            If dtEmisor.Columns.Contains(MinetraCore.Constantes.Campos.CURP) Then
                                                complementoNomina.Emisor.Curp = uneFila.Item(MinetraCore.Constantes.Campos.CURP)
                                            End If

                                            If dtEmisor.Columns.Contains(MinetraCore.Constantes.Campos.RegistroPatronal) Then
                                                complementoNomina.Emisor.RegistroPatronal = uneFila.Item(MinetraCore.Constantes.Campos.RegistroPatronal)
                                            End If
                                        Next

                                    End If

                                    ' The nested element is looked up by table name, since ReadXml
                                    ' gives it a table named after the element.
                                    If dsNomEmi.Tables.Contains(MinetraCore.Constantes.Tablas.EntidadSNCF) Then
                                        ' This first instance is replaced on each pass of the loop
                                        ' below, where one entity is built per row and the last
                                        ' row's entity is the one kept. With an empty table the
                                        ' loop does not run, and this blank instance remains.
                                        complementoNomina.Emisor.EntidadSNCF = New EntidadSNCFEntity
                                        For Each row As System.Data.DataRow In dsNomEmi.Tables(MinetraCore.Constantes.Tablas.EntidadSNCF).Rows
                                            Dim entidadSNCF As New CFDLib.Entities.Complementos.Nomina12.EntidadSNCFEntity

                                            ' OrigenRecurso and MontoRecursoPropio are each copied
                                            ' only when the nested table has a column for them.
                                            If dsNomEmi.Tables(MinetraCore.Constantes.Tablas.EntidadSNCF).Columns.Contains(MinetraCore.Constantes.Campos.OrigenRecurso) Then
                                                entidadSNCF.OrigenRecurso = row.Item(MinetraCore.Constantes.Campos.OrigenRecurso)
                                            End If

                                            If dsNomEmi.Tables(MinetraCore.Constantes.Tablas.EntidadSNCF).Columns.Contains(MinetraCore.Constantes.Campos.MontoRecursoPropio) Then
                                                entidadSNCF.MontoRecursoPropio = row.Item(MinetraCore.Constantes.Campos.MontoRecursoPropio)
                                            End If

                                            complementoNomina.Emisor.EntidadSNCF = entidadSNCF

                                        Next
                                    End If

                                End If
                                ' Receptor is filled by the same route as Emisor: the first
                                ' matching descendant is loaded into its own DataSet, and for each
                                ' field the last row wins.
                                If unNodo.GetElementsByTagName(MinetraCore.Constantes.Campos.NominaReceptor).Count > 0 Then
                                    complementoNomina.Receptor = New CFDLib.Entities.Complementos.Nomina12.ReceptorEntity

                                    ' Item(0) exists here because the count tested just above is
                                    ' positive.
                                    Dim oNodoDen As System.Xml.XmlNode = unNodo.GetElementsByTagName(MinetraCore.Constantes.Campos.NominaReceptor).Item(0)

                                    Dim objLector As New Xml.XmlTextReader(oNodoDen.OuterXml, Xml.XmlNodeType.Element, Nothing)

                                    Dim dsNomRec As New System.Data.DataSet()

                                    dsNomRec.ReadXml(objLector)

                                    Dim dtReceptor As New DataTable

                                    ' The first inferred table is taken as the Receptor element's
                                    ' own table. If ReadXml inferred no tables, this indexing
                                    ' throws, and the Catch re-wraps the error.
                                    dtReceptor = dsNomRec.Tables(0)

                                    ' Every field is copied only when the inferred table has a
                                    ' column of that name. Attributes absent from the element
                                    ' therefore leave their properties at the default.
                                    For Each uneFila As System.Data.DataRow In dtReceptor.Rows

                                        If dtReceptor.Columns.Contains(MinetraCore.Constantes.Campos.ClaveEntFed) Then
                                            complementoNomina.Receptor.ClaveEntFed = uneFila.Item(MinetraCore.Constantes.Campos.ClaveEntFed)
                                        End If

                                        If dtReceptor.Columns.Contains(MinetraCore.Constantes.Campos.SalarioDiarioIntegrado) Then
                                            complementoNomina.Receptor.SalarioDiarioIntegrado = uneFila.Item(MinetraCore.Constantes.Campos.SalarioDiarioIntegrado)
                                        End If

                                        If dtReceptor.Columns.Contains(MinetraCore.Constantes.Campos.SalarioBaseCotApor) Then
                                            complementoNomina.Receptor.SalarioBaseCotApor = uneFila.Item(MinetraCore.Constantes.Campos.SalarioBaseCotApor)
                                        End If

                                        If dtReceptor.Columns.Contains(MinetraCore.Constantes.Campos.Banco) Then
                                            complementoNomina.Receptor.Banco = uneFila.Item(MinetraCore.Constantes.Campos.Banco)
                                        End If

                                        If dtReceptor.Columns.Contains(MinetraCore.Constantes.Campos.PeriodicidadPago) Then
                                            complementoNomina.Receptor.PeriodicidadPago = uneFila.Item(MinetraCore.Constantes.Campos.PeriodicidadPago)
                                        End If

                                        If dtReceptor.Columns.Contains(MinetraCore.Constantes.Campos.RiesgoPuesto) Then
                                            complementoNomina.Receptor.RiesgoPuesto = uneFila.Item(MinetraCore.Constantes.Campos.RiesgoPuesto)
                                        End If

                                        If dtReceptor.Columns.Contains(MinetraCore.Constantes.Campos.Puesto) Then
                                            complementoNomina.Receptor.Puesto = uneFila.Item(MinetraCore.Constantes.Campos.Puesto)
                                        End If

                                        If dtReceptor.Columns.Contains(MinetraCore.Constantes.Campos.Departamento) Then
                                            complementoNomina.Receptor.Departamento = uneFila.Item(MinetraCore.Constantes.Campos.Departamento)
                                        End If

                                        If dtReceptor.Columns.Contains(MinetraCore.Constantes.Campos.NumEmpleado) Then
                                            complementoNomina.Receptor.NumEmpleado = uneFila.Item(MinetraCore.Constantes.Campos.NumEmpleado)
                                        End If

                                        If dtReceptor.Columns.Contains(MinetraCore.Constantes.Campos.TipoRegimen) Then
                                            complementoNomina.Receptor.TipoRegimen = uneFila.Item(MinetraCore.Constantes.Campos.TipoRegimen)
                                        End If

                                        If dtReceptor.Columns.Contains(MinetraCore.Constantes.Campos.TipoJornada) Then
                                            complementoNomina.Receptor.TipoJornada = uneFila.Item(MinetraCore.Constantes.Campos.TipoJornada)
                                        End If

                                        If dtReceptor.Columns.Contains(MinetraCore.Constantes.Campos.Sindicalizado) Then
                                            complementoNomina.Receptor.Sindicalizado = uneFila.Item(MinetraCore.Constantes.Campos.Sindicalizado)
                                        End If

                                        If dtReceptor.Columns.Contains(MinetraCore.Constantes.Campos.TipoContrato) Then
                                            complementoNomina.Receptor.TipoContrato = uneFila.Item(MinetraCore.Constantes.Campos.TipoContrato)
                                        End If

                                        If dtReceptor.Columns.Contains(MinetraCore.Constantes.Campos.Antigüedad) Then
                                            complementoNomina.Receptor.Antigüedad = uneFila.Item(MinetraCore.Constantes.Campos.Antigüedad)
                                        End If

                                        If dtReceptor.Columns.Contains(MinetraCore.Constantes.Campos.FechaInicioRelLaboral) Then
                                            complementoNomina.Receptor.FechaInicioRelLaboral = uneFila.Item(MinetraCore.Constantes.Campos.FechaInicioRelLaboral)
                                        End If

                                        If dtReceptor.Columns.Contains(MinetraCore.Constantes.Campos.NumSeguridadSocial) Then
                                            complementoNomina.Receptor.NumSeguridadSocial = uneFila.Item(MinetraCore.Constantes.Campos.NumSeguridadSocial)
                                        End If

                                        If dtReceptor.Columns.Contains(MinetraCore.Constantes.Campos.CURP) Then
                                            ' The same CURP constant is used for both issuer and
                                            ' receiver, so both blocks look for the same column
                                            ' name in their own tables.
                                            complementoNomina.Receptor.Curp = uneFila.Item(MinetraCore.Constantes.Campos.CURP)
                                        End If

                                        If dtReceptor.Columns.Contains(MinetraCore.Constantes.Campos.CuentaBancaria) Then
                                            complementoNomina.Receptor.CuentaBancaria = uneFila.Item(MinetraCore.Constantes.Campos.CuentaBancaria)
                                        End If



                                    Next


                                    'SubContratacion
                                    If dsNomRec.Tables.Contains(MinetraCore.Constantes.Tablas.SubContratacion) Then
                                        ' Nested SubContratacion elements land in a table of their
                                        ' own in the same DataSet. Every row becomes one list
                                        ' entry in table order, and the list is created only when
                                        ' that table exists.
                                        complementoNomina.Receptor.SubContrataciones = New List(Of CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity)
                                        For Each rw As System.Data.DataRow In dsNomRec.Tables(MinetraCore.Constantes.Tablas.SubContratacion).Rows
                                            Dim subcontratacion As New CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity
                                            If dsNomRec.Tables(MinetraCore.Constantes.Tablas.SubContratacion).Columns.Contains(MinetraCore.Constantes.Campos.RfcLabora) Then
                                                subcontratacion.RfcLabora = rw.Item(MinetraCore.Constantes.Campos.RfcLabora)
                                            End If

                                            If dsNomRec.Tables(MinetraCore.Constantes.Tablas.SubContratacion).Columns.Contains(MinetraCore.Constantes.Campos.PorcentajeTiempo) Then
                                                subcontratacion.PorcentajeTiempo = rw.Item(MinetraCore.Constantes.Campos.PorcentajeTiempo)
                                            End If
                                            complementoNomina.Receptor.SubContrataciones.Add(subcontratacion)
                                        Next
                                    End If

                                End If


                                'Importes Sumarios
                                If unNodo.GetElementsByTagName(MinetraCore.Constantes.Campos.NominaPercepciones).Count > 0 Then
                                    ' Perceptions are read straight from XmlNode attributes
                                    ' instead of through a DataSet. Attribute values are strings
                                    ' and are converted to each property's type on assignment.
                                    complementoNomina.Percepciones = New CFDLib.Entities.Complementos.Nomina12.PercepcionesEntity

                                    Dim oNodoDen As System.Xml.XmlNode = unNodo.GetElementsByTagName(MinetraCore.Constantes.Campos.NominaPercepciones).Item(0)

                                    ' Only the three totals named here are taken from the first
                                    ' Percepciones element's attributes. Any other attribute falls
                                    ' through the Select Case and is ignored.
                                    For Each unAtr As System.Xml.XmlAttribute In oNodoDen.Attributes
                                        Select Case unAtr.Name
                                            Case MinetraCore.Constantes.Campos.TotalExento
                                                complementoNomina.Percepciones.TotalExento = unAtr.Value
                                            Case MinetraCore.Constantes.Campos.TotalGravado
                                                complementoNomina.Percepciones.TotalGravado = unAtr.Value
                                            Case MinetraCore.Constantes.Campos.TotalSueldos
                                                complementoNomina.Percepciones.TotalSueldos = unAtr.Value
                                        End Select
                                    Next


                                    'Detalle de Percepcion
                                    complementoNomina.Percepciones.Percepciones = New List(Of CFDLib.Entities.Complementos.Nomina12.PercepcionEntity)

                                    ' This searches the whole Nomina element, not just the
                                    ' Percepciones node whose totals were read. Every Percepcion
                                    ' element anywhere in the subtree becomes one entity, in
                                    ' document order.
                                    For Each unFila As System.Xml.XmlNode In unNodo.GetElementsByTagName(MinetraCore.Constantes.Campos.NominaPercepcion)

                                        Dim percep As New CFDLib.Entities.Complementos.Nomina12.PercepcionEntity

                                        For Each unAtr As System.Xml.XmlAttribute In unFila.Attributes
                                            Select Case unAtr.Name
                                                Case MinetraCore.Constantes.Campos.Clave
                                                    percep.Clave = unAtr.Value
                                                Case MinetraCore.Constantes.Campos.Concepto
                                                    percep.Concepto = unAtr.Value
                                                Case MinetraCore.Constantes.Campos.ImporteExento
                                                    ' CDec parses the attribute text using the current
                                                    ' culture's number format. "1500.50" gives 1500.50
                                                    ' where the decimal separator is a period; text that
                                                    ' does not parse throws.
                                                    percep.ImporteExento = CDec(unAtr.Value)
                                                Case MinetraCore.Constantes.Campos.ImporteGravado
                                                    percep.ImporteGravado = CDec(unAtr.Value)
                                                Case MinetraCore.Constantes.Campos.TipoPercepcion
                                                    percep.TipoPercepcion = unAtr.Value
                                            End Select
                                        Next

                                        'Horas extra
                                        Dim listaDeHorasExtra As New List(Of HorasExtraEntity)
                                        ' Only direct children are scanned here, unlike the
                                        ' descendant searches elsewhere. Every child whose name
                                        ' matches becomes one HorasExtraEntity.
                                        For Each unNodoExtra As System.Xml.XmlNode In unFila.ChildNodes
                                            If unNodoExtra.Name.ToString() = MinetraCore.Constantes.Campos.TipoHorasExtra Then
                                                Dim horaExtra As New HorasExtraEntity
                                                For Each unAtr As System.Xml.XmlAttribute In unNodoExtra.Attributes
                                                    Select Case unAtr.Name
                                                        Case MinetraCore.Constantes.Campos.TipoHoras
                                                            horaExtra.TipoHoras = unAtr.Value
                                                        Case MinetraCore.Constantes.Campos.Dias
                                                            horaExtra.Dias = unAtr.Value
                                                        Case MinetraCore.Constantes.Campos.HorasExtra
                                                            horaExtra.HorasExtra = unAtr.Value
                                                        Case MinetraCore.Constantes.Campos.ImportePagado
                                                            horaExtra.ImportePagado = unAtr.Value
                                                    End Select
                                                Next
                                                listaDeHorasExtra.Add(horaExtra)
                                            End If
                                        Next
                                        ' HorasExtra is assigned on every perception, as an empty
                                        ' list when there is no overtime child, so consumers see
                                        ' an empty collection rather than Nothing.
                                        percep.HorasExtra = listaDeHorasExtra


                                        'acciones o titulos
                                        For Each unNodoExtra As System.Xml.XmlNode In unFila.ChildNodes
                                            ' The children are scanned a second time for share
                                            ' entries. A perception holds only one
                                            ' AccionesOTitulosEntity, so when there are two such
                                            ' children the later one replaces the earlier.
                                            If unNodoExtra.Name.ToString() = MinetraCore.Constantes.Campos.AccionesOTitulos Then
                                                Dim accionesOTitulo As New AccionesOTitulosEntity
                                                For Each unAtr As System.Xml.XmlAttribute In unNodoExtra.Attributes
                                                    Select Case unAtr.Name
                                                        Case MinetraCore.Constantes.Campos.ValorMercado
                                                            accionesOTitulo.ValorMercado = unAtr.Value
                                                        Case MinetraCore.Constantes.Campos.PrecioAlOtorgarse
                                                            accionesOTitulo.PrecioAlOtorgarse = unAtr.Value
                                                    End Select
                                                Next
                                                percep.AccionesOTitulos = accionesOTitulo
                                            End If
                                        Next
                                        ' Each perception is added only after its overtime and
                                        ' share children have been attached.
                                        complementoNomina.Percepciones.Percepciones.Add(percep)
                                    Next

                                    'JubilacionPension
                                    For Each unFila As System.Xml.XmlNode In unNodo.GetElementsByTagName(MinetraCore.Constantes.Campos.JubilacionPensionRetiro)
                                        ' One entity is built per matching element anywhere under
                                        ' Nomina, but the property holds a single value. The
                                        ' element that comes last in document order is the one
                                        ' kept.
                                        Dim jubilacionPensionRetiro As New CFDLib.Entities.Complementos.Nomina12.JubilacionPensionRetiroEntity
                                        For Each unAtr As System.Xml.XmlAttribute In unFila.Attributes
                                            Select Case unAtr.Name
                                                Case MinetraCore.Constantes.Campos.TotalUnaExhibicion
                                                    jubilacionPensionRetiro.TotalUnaExhibicion = unAtr.Value
                                                Case MinetraCore.Constantes.Campos.TotalParcialidad
                                                    jubilacionPensionRetiro.TotalParcialidad = unAtr.Value
                                                Case MinetraCore.Constantes.Campos.MontoDiario
                                                    jubilacionPensionRetiro.MontoDiario = unAtr.Value
                                                Case MinetraCore.Constantes.Campos.IngresoAcumulable
                                                    jubilacionPensionRetiro.IngresoAcumulable = unAtr.Value
                                                Case MinetraCore.Constantes.Campos.IngresoNoAcumulable
                                                    jubilacionPensionRetiro.IngresoNoAcumulable = unAtr.Value
                                            End Select
                                        Next
                                        complementoNomina.Percepciones.JubilacionPensionRetiro = jubilacionPensionRetiro
                                    Next

                                    'SeparacionIndemnizacion
                                    For Each unFila As System.Xml.XmlNode In unNodo.GetElementsByTagName(MinetraCore.Constantes.Campos.SeparacionIndemnizacion)
                                        ' The same last-one-wins rule applies as for pensions.
                                        ' Both blocks match the IngresoAcumulable and
                                        ' IngresoNoAcumulable constants, and each Select Case
                                        ' writes them only into its own entity.
                                        Dim separacionIndemnizacion As New CFDLib.Entities.Complementos.Nomina12.SeparacionIndemnizacionEntity
                                        For Each unAtr As System.Xml.XmlAttribute In unFila.Attributes
                                            Select Case unAtr.Name
                                                Case MinetraCore.Constantes.Campos.NumAñosServicio
                                                    separacionIndemnizacion.NumAñosServicio = unAtr.Value
                                                Case MinetraCore.Constantes.Campos.TotalPagado
                                                    separacionIndemnizacion.TotalPagado = unAtr.Value
                                                Case MinetraCore.Constantes.Campos.UltimoSueldoMensOrd
                                                    separacionIndemnizacion.UltimoSueldoMensOrd = unAtr.Value
                                                Case MinetraCore.Constantes.Campos.IngresoAcumulable
                                                    separacionIndemnizacion.IngresoAcumulable = unAtr.Value
                                                Case MinetraCore.Constantes.Campos.IngresoNoAcumulable
                                                    separacionIndemnizacion.IngresoNoAcumulable = unAtr.Value
                                            End Select
                                        Next
                                        complementoNomina.Percepciones.SeparacionIndemnizacion = separacionIndemnizacion
                                    Next


                                End If

                            End If

                        Next
                    End If

                    ' This return is reachable only after the Nomina table check succeeded; every
                    ' other path falls through to the exception below.
                    Return complementoNomina

                End If
            End If
            ' Reached when ds is Nothing, lacks the Nomina table, or that table has no rows.
            ' Because it is thrown inside the Try, the caller receives it re-wrapped by the Catch:
            ' this text, a line break, then the stack trace.
            Throw New Exception("El DataSet está vacío")


        Catch ex As Exception
            ' Every exception is replaced by a plain Exception whose message is the original
            ' message, a newline and the original stack trace. The original type and inner
            ' exception are not carried over, so callers can tell errors apart only by their
            ' message text.
            Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
        End Try

    End Function

End Class
End Namespace
