' Prepares an invoice DataSet for later use by rewriting catalog codes as "code/description" text,
' making sure expected tables and columns exist, copying the branch, issuing-place and receiver
' addresses into their own tables, and recomputing the discount, tax and total amounts. All of
' this happens in one method of CLS_ComprobanteBAL, which edits the DataSet in place and hands
' back the same instance. The value in the first Detail row's Concept06 column chooses the branch:
' _CFD and _Servicio each turn on their own set of steps, and some steps run for either. Catalog
' descriptions come from m_ComprobanteDAO, and the company's fiscal address comes from a
' CLS_CompaniaBAL built with this class's ConnectionString. Any exception ends the work early, and
' the partly edited DataSet is returned.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports System.Xml.Serialization
Imports Procnasa.Vars
Imports System.Data.SqlClient

Namespace BusinessLayer
    Partial Public Class CLS_ComprobanteBAL

        ''' <summary>
        ''' Works top to bottom on the DataSet it receives, in this order: text rewrites, schema
        ''' additions, address tables, then amounts. It never builds a copy. Two values found early
        ''' are reused later: the combined regime text from the Emisor table and the combined
        ''' document type from the Master table. Most blocks read ds.Tables(_Detail).Rows(0) without
        ''' first checking that the Detail table exists or has a row. Without that row, the first
        ''' such read throws, the Catch returns ds, and only the Emisor rewrite has already been
        ''' done.
        ''' </summary>
        Private Function CalcularCampos_Old(ds As DataSet) As DataSet

            ' Scratch row reused to build a new first row for each of the three address tables
            ' when they start empty.
            Dim rw As DataRow
            ' Company data fetched once, in the _CFD branch, and used only to fill the branch
            ' fiscal address table.
            Dim cia As CLS_CompaniaInfo
            ' Row index for the pass over Composiciones that prefixes each description with its
            ' key.
            Dim ln As Integer
            ' c walks Composiciones and, by the same index, DetailRelated and DetailRelatedOC in
            ' the first amount loop; t walks DetailRelated alone in the second.
            Dim c As Integer, t As Integer
            ' Master subtotal as a Double, used as the divisor in the per-row test of the first
            ' amount loop.
            Dim SubTotal As Double
            ' Running discount, built from two sources: matching Composiciones rows in the
            ' _Servicio case, and DetailRelated rows flagged "CF-DESCUENTO". It is written to the
            ' Master discount at the end.
            Dim DescuentoSinConceptos As Double

            ' Every step below sits in this Try, so a missing table, column or row anywhere stops
            ' the rest of the work instead of surfacing to the caller.
            Try
                ' Gets the "code/description" regime text built from the Emisor row. It stays
                ' String.Empty when the Emisor table is missing or has no rows, and that empty
                ' value is then what the _Servicio ticket step writes.
                Dim ConceptoNivel03 As String = String.Empty
                ' Set only inside the _CFD Master block below. On any other path it is still
                ' String.Empty when the DetailRelatedDR steps copy it.
                Dim TipoDocumento As String = String.Empty


                ' ds.Tables(name) returns Nothing for a table the DataSet does not hold, so these
                ' two checks let a DataSet without an Emisor table skip this step.
                If ds.Tables(TablasFacturas._Emisor) IsNot Nothing Then
                    If (ds.Tables(TablasFacturas._Emisor).Rows.Count > 0) Then
                        ' Joins the stored regime code, a slash and the description that
                        ' m_ComprobanteDAO.ReplaceByDescripcion looks up for that code in the
                        ' regimes catalog, using its code and description columns. A code "X"
                        ' whose catalog description is "D" becomes "X/D".
                        ConceptoNivel03 = ds.Tables(TablasFacturas._Emisor).Rows(0).Item(TablasFacturas._RegimenFiscal) & "/" & m_ComprobanteDAO.ReplaceByDescripcion(TablasComprobantes._RegimenesFiscales, TablasComprobantes._Codigo, TablasComprobantes._Descripcion, ds.Tables(TablasFacturas._Emisor).Rows(0).Item(TablasFacturas._RegimenFiscal).ToString)
                        ' Overwrites the code in place. Later steps and later callers see the
                        ' combined text, and a second call on the same DataSet would start from
                        ' "X/D" as its code.
                        ds.Tables(TablasFacturas._Emisor).Rows(0).Item(TablasFacturas._RegimenFiscal) = ConceptoNivel03
                    End If
                End If


                ' Runs only when Master has a row and the first Detail row is marked _CFD. Detail
                ' itself is read here without a check, so a DataSet without Detail rows fails at
                ' this point and goes straight to the Catch.
                If ds.Tables(TablasFacturas._Master) IsNot Nothing AndAlso ds.Tables(TablasFacturas._Master).Rows.Count > 0 AndAlso ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._CFD Then
                    ' Same code-to-"code/description" rewrite as the regime, applied to the
                    ' payment form against the payment-forms catalog; the lookup uses the value
                    ' before it is rewritten.
                    ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterFormaPago) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterFormaPago) & "/" & m_ComprobanteDAO.ReplaceByDescripcion(TablasComprobantes._FormasDePago, TablasComprobantes._Codigo, TablasComprobantes._Descripcion, ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterFormaPago).ToString)
                    ' Same rewrite for the payment method, looked up in the payment-methods
                    ' catalog.
                    ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterMetodoPago) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterMetodoPago) & "/" & m_ComprobanteDAO.ReplaceByDescripcion(TablasComprobantes._MetodosDePago, TablasComprobantes._Codigo, TablasComprobantes._Descripcion, ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterMetodoPago).ToString)
                    ' Builds the combined document-type text once and keeps it in TipoDocumento,
                    ' so the DetailRelatedDR steps can copy exactly the same string.
                    TipoDocumento = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasComprobantes._TipoDeComprobante) & "/" & m_ComprobanteDAO.ReplaceByDescripcion(TablasComprobantes._TiposDeComprobantes, TablasComprobantes._Codigo, TablasComprobantes._Descripcion, ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasComprobantes._TipoDeComprobante).ToString)
                    ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasComprobantes._TipoDeComprobante) = TipoDocumento

                    ' Composiciones is optional here: when it is missing or empty the loop is
                    ' skipped, although the amount loops near the end read it without such a
                    ' check.
                    If ds.Tables(TablasFacturas._Composiciones) IsNot Nothing Then
                        If ds.Tables(TablasFacturas._Composiciones).Rows.Count > 0 Then
                            ' Each Composiciones row gets its key put in front of its own
                            ' description. A row with key "A1" and description "Item" ends up with
                            ' "A1/Item". There is no catalog lookup in this loop.
                            For ln = 0 To ds.Tables(TablasFacturas._Composiciones).Rows.Count - 1
                                ds.Tables(TablasFacturas._Composiciones).Rows(ln).Item(TablasComprobantes._Descripcion) = ds.Tables(TablasFacturas._Composiciones).Rows(ln).Item(TablasFacturas._ComposicionesClave) & "/" & ds.Tables(TablasFacturas._Composiciones).Rows(ln).Item(TablasComprobantes._Descripcion)
                            Next
                        End If
                    End If
                End If


                ' Gives the Detail table five extra item columns for _CFD documents. Each column
                ' is added only when absent, because DataColumnCollection.Add throws
                ' DuplicateNameException for a name already present, so repeated calls stay
                ' harmless.
                If ds.Tables(TablasFacturas._Detail) IsNot Nothing AndAlso ds.Tables(TablasFacturas._Detail).Rows.Count > 0 AndAlso ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._CFD Then
                    If ds.Tables(TablasFacturas._Detail).Columns.Contains(TablasFacturas._DetailItem01) = False Then
                        ds.Tables(TablasFacturas._Detail).Columns.Add(TablasFacturas._DetailItem01, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._Detail).Columns.Contains(TablasFacturas._DetailItem02) = False Then
                        ds.Tables(TablasFacturas._Detail).Columns.Add(TablasFacturas._DetailItem02, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._Detail).Columns.Contains(TablasFacturas._DetailItem03) = False Then
                        ' Item03 is the one numeric column of the five; it receives the Master
                        ' exchange rate just below.
                        ds.Tables(TablasFacturas._Detail).Columns.Add(TablasFacturas._DetailItem03, Type.GetType(DataTypeDecimal))
                    End If
                    If ds.Tables(TablasFacturas._Detail).Columns.Contains(TablasFacturas._DetailItem04) = False Then
                        ds.Tables(TablasFacturas._Detail).Columns.Add(TablasFacturas._DetailItem04, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._Detail).Columns.Contains(TablasFacturas._DetailItem05) = False Then
                        ds.Tables(TablasFacturas._Detail).Columns.Add(TablasFacturas._DetailItem05, Type.GetType(DataTypeString))
                    End If
                    ' Copies Master's exchange rate into Item03 of the first Detail row only;
                    ' other Detail rows keep DBNull. Master row 0 must exist, or this read throws
                    ' and the Catch returns ds.
                    ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailItem03) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterTipoCambio)
                End If

                ' DetailTicket gets schema or data only when it already exists with at least one
                ' row; it is never created here.
                If ds.Tables(TablasFacturas._DetailTicket) IsNot Nothing AndAlso ds.Tables(TablasFacturas._DetailTicket).Rows.Count > 0 Then
                    ' For _CFD only a LugarDeExpedicion column is added, left empty; no value is
                    ' written to it in this block.
                    If ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._CFD AndAlso ds.Tables(TablasFacturas._DetailTicket).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalLugarDeExpedicion) = False Then
                        ds.Tables(TablasFacturas._DetailTicket).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalLugarDeExpedicion, Type.GetType(DataTypeString))
                    End If
                    ' For _Servicio the first ticket row receives the regime text computed from
                    ' Emisor, after its column is made sure to exist. That text is String.Empty
                    ' when Emisor had no row.
                    If ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._Servicio Then
                        If ds.Tables(TablasFacturas._DetailTicket).Columns.Contains(TablasFacturas._RegimenFiscal) = False Then
                            ds.Tables(TablasFacturas._DetailTicket).Columns.Add(TablasFacturas._RegimenFiscal, Type.GetType(DataTypeString))
                        End If
                        ds.Tables(TablasFacturas._DetailTicket).Rows(0).Item(TablasFacturas._RegimenFiscal) = ConceptoNivel03
                    End If
                End If

                ' DetailRelatedDR is handled only when present with rows. Both the _CFD and the
                ' _Servicio paths end by writing TipoDocumento into the first row's document-type
                ' column.
                If ds.Tables(TablasFacturas._DetailRelatedDR) IsNot Nothing AndAlso ds.Tables(TablasFacturas._DetailRelatedDR).Rows.Count > 0 Then
                    ' The _CFD path also adds a ResidenciaFiscal column, which stays empty here.
                    If ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._CFD Then
                        If ds.Tables(TablasFacturas._DetailRelatedDR).Columns.Contains(TablasFacturas._ResidenciaFiscal) = False Then
                            ds.Tables(TablasFacturas._DetailRelatedDR).Columns.Add(TablasFacturas._ResidenciaFiscal, Type.GetType(DataTypeString))
                        End If
                        If ds.Tables(TablasFacturas._DetailRelatedDR).Columns.Contains(TablasComprobantes._TipoDeComprobante) = False Then
                            ds.Tables(TablasFacturas._DetailRelatedDR).Columns.Add(TablasComprobantes._TipoDeComprobante, Type.GetType(DataTypeString))
                        End If
                        ' Holds the "code/description" text from the Master block above, because
                        ' that block runs under the same _CFD condition.
                        ds.Tables(TablasFacturas._DetailRelatedDR).Rows(0).Item(TablasComprobantes._TipoDeComprobante) = TipoDocumento
                    End If
                    ' TipoDocumento is filled only in the _CFD Master block, so when that block
                    ' did not run this path writes String.Empty into the first row.
                    If ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._Servicio Then
                        If ds.Tables(TablasFacturas._DetailRelatedDR).Columns.Contains(TablasComprobantes._TipoDeComprobante) = False Then
                            ds.Tables(TablasFacturas._DetailRelatedDR).Columns.Add(TablasComprobantes._TipoDeComprobante, Type.GetType(DataTypeString))
                        End If
                        ds.Tables(TablasFacturas._DetailRelatedDR).Rows(0).Item(TablasComprobantes._TipoDeComprobante) = TipoDocumento
                    End If
                End If

                ' Adds key and unit columns to DetailRelatedOC for _Servicio documents that
                ' already have rows there. The columns are left empty; the amount loop later reads
                ' this table's rows by the Composiciones index.
                If ds.Tables(TablasFacturas._DetailRelatedOC) IsNot Nothing AndAlso ds.Tables(TablasFacturas._DetailRelatedOC).Rows.Count > 0 AndAlso ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._Servicio Then
                    If ds.Tables(TablasFacturas._DetailRelatedOC).Columns.Contains(TablasFacturas._ComposicionesClave) = False Then
                        ds.Tables(TablasFacturas._DetailRelatedOC).Columns.Add(TablasFacturas._ComposicionesClave, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DetailRelatedOC).Columns.Contains(TablasFacturas._ComposicionesUnidad) = False Then
                        ds.Tables(TablasFacturas._DetailRelatedOC).Columns.Add(TablasFacturas._ComposicionesUnidad, Type.GetType(DataTypeString))
                    End If
                End If

                ' After this block a _DeCompra table always exists. When it has rows, a _Servicio
                ' document also gets a folio column. When it is missing, an empty table with that
                ' name is added.
                If ds.Tables(TablasFacturas._DeCompra) IsNot Nothing AndAlso ds.Tables(TablasFacturas._DeCompra).Rows.Count > 0 Then
                    If ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._Servicio AndAlso ds.Tables(TablasFacturas._DeCompra).Columns.Contains(TablasFacturas._Master_Folio) = False Then
                        ds.Tables(TablasFacturas._DeCompra).Columns.Add(TablasFacturas._Master_Folio, Type.GetType(DataTypeString))
                    End If
                ElseIf ds.Tables.Contains(TablasFacturas._DeCompra) = False Then
                    ds.Tables.Add(TablasFacturas._DeCompra)
                End If

                ' Same pattern as _DeCompra: afterwards a _DetailRelated table always exists, so
                ' the second amount loop can iterate it even when it was missing and has zero
                ' rows.
                If ds.Tables(TablasFacturas._DetailRelated) IsNot Nothing AndAlso ds.Tables(TablasFacturas._DetailRelated).Rows.Count > 0 Then
                    ' _CFD documents get a decimal balance column; _Servicio documents get
                    ' discount, code and rate columns. All are left empty here.
                    If ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._CFD AndAlso ds.Tables(TablasFacturas._DetailRelated).Columns.Contains(TablasFacturas._DetailRelatedSaldo) = False Then
                        ds.Tables(TablasFacturas._DetailRelated).Columns.Add(TablasFacturas._DetailRelatedSaldo, Type.GetType(DataTypeDecimal))
                    End If
                    If ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._Servicio Then
                        If ds.Tables(TablasFacturas._DetailRelated).Columns.Contains(TablasFacturas._DetailRelatedDescuento) = False Then
                            ds.Tables(TablasFacturas._DetailRelated).Columns.Add(TablasFacturas._DetailRelatedDescuento, Type.GetType(DataTypeDecimal))
                        End If
                        If ds.Tables(TablasFacturas._DetailRelated).Columns.Contains(TablasFacturas._DetailRelatedCodigo) = False Then
                            ds.Tables(TablasFacturas._DetailRelated).Columns.Add(TablasFacturas._DetailRelatedCodigo, Type.GetType(DataTypeString))
                        End If
                        If ds.Tables(TablasFacturas._DetailRelated).Columns.Contains(TablasFacturas._DetailRelatedTasa) = False Then
                            ds.Tables(TablasFacturas._DetailRelated).Columns.Add(TablasFacturas._DetailRelatedTasa, Type.GetType(DataTypeDecimal))
                        End If
                    End If
                ElseIf ds.Tables.Contains(TablasFacturas._DetailRelated) = False Then
                    ds.Tables.Add(TablasFacturas._DetailRelated)
                End If

                ' DetailRelatedNC gets the same column additions as DetailRelated, but only when
                ' it already has rows. Unlike DetailRelated, it is not created when missing.
                If ds.Tables(TablasFacturas._DetailRelatedNC) IsNot Nothing AndAlso ds.Tables(TablasFacturas._DetailRelatedNC).Rows.Count > 0 Then
                    If ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._CFD AndAlso ds.Tables(TablasFacturas._DetailRelatedNC).Columns.Contains(TablasFacturas._DetailRelatedSaldo) = False Then
                        ds.Tables(TablasFacturas._DetailRelatedNC).Columns.Add(TablasFacturas._DetailRelatedSaldo, Type.GetType(DataTypeDecimal))
                    End If
                    If ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._Servicio Then
                        If ds.Tables(TablasFacturas._DetailRelatedNC).Columns.Contains(TablasFacturas._DetailRelatedDescuento) = False Then
                            ds.Tables(TablasFacturas._DetailRelatedNC).Columns.Add(TablasFacturas._DetailRelatedDescuento, Type.GetType(DataTypeDecimal))
                        End If
                        If ds.Tables(TablasFacturas._DetailRelatedNC).Columns.Contains(TablasFacturas._DetailRelatedCodigo) = False Then
                            ds.Tables(TablasFacturas._DetailRelatedNC).Columns.Add(TablasFacturas._DetailRelatedCodigo, Type.GetType(DataTypeString))
                        End If
                        If ds.Tables(TablasFacturas._DetailRelatedNC).Columns.Contains(TablasFacturas._DetailRelatedTasa) = False Then
                            ds.Tables(TablasFacturas._DetailRelatedNC).Columns.Add(TablasFacturas._DetailRelatedTasa, Type.GetType(DataTypeDecimal))
                        End If
                    End If
                End If

                ' Every test sits in one AndAlso chain, so a missing AutorizadoPor table stops the
                ' chain before Rows is read, and the number column is added only once.
                If ds.Tables(TablasFacturas._AutorizadoPor) IsNot Nothing AndAlso ds.Tables(TablasFacturas._AutorizadoPor).Rows.Count > 0 AndAlso ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._Servicio AndAlso ds.Tables(TablasFacturas._AutorizadoPor).Columns.Contains(TablasFacturas._AutorizadoPorNumero) = False Then
                    ds.Tables(TablasFacturas._AutorizadoPor).Columns.Add(TablasFacturas._AutorizadoPorNumero, Type.GetType(DataTypeString))
                End If


                ' The _CFD-only address work starts here. It makes sure the branch fiscal address,
                ' issuing address, regime and receiver tables exist with their columns, then fills
                ' exactly one row in each of the three address tables.
                If ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._CFD Then

                    ' Eleven address columns are made sure to exist. The last one,
                    ' LugarDeExpedicion, is not filled from the company data below.
                    If ds.Tables.Contains(TablasFacturas._DomicilioFiscalDeLaSucursal) = False Then
                        ds.Tables.Add(TablasFacturas._DomicilioFiscalDeLaSucursal)
                    End If
                    If ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalCalle) = False Then
                        ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalCalle, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursal_NoExterior) = False Then
                        ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursal_NoExterior, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursal_NoInterior) = False Then
                        ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursal_NoInterior, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalColonia) = False Then
                        ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalColonia, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalLocalidad) = False Then
                        ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalLocalidad, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalReferencia) = False Then
                        ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalReferencia, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalMunicipio) = False Then
                        ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalMunicipio, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalEstado) = False Then
                        ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalEstado, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalPais) = False Then
                        ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalPais, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalCodigoPostal) = False Then
                        ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalCodigoPostal, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalLugarDeExpedicion) = False Then
                        ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalLugarDeExpedicion, Type.GetType(DataTypeString))
                    End If

                    ' Builds a fresh CLS_CompaniaBAL with this object's ConnectionString on every
                    ' call and asks it for the company record; the only fields used are those of
                    ' DomicilioFical.
                    cia = (New CLS_CompaniaBAL With {.ConnectionString = ConnectionString}).GetCompaniaInfo

                    ' When no company record comes back, the table keeps its schema and any
                    ' existing row is left as it was.
                    If cia IsNot Nothing Then
                        ' Only the first row is maintained. When the table is empty, a new row is
                        ' built and added; otherwise row 0 is overwritten and any further rows are
                        ' left alone.
                        If ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Rows.Count = 0 Then
                            rw = ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).NewRow
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalCalle) = cia.DomicilioFical.Calle
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursal_NoExterior) = cia.DomicilioFical.noExterior
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursal_NoInterior) = cia.DomicilioFical.noInterior
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalColonia) = cia.DomicilioFical.Colonia
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalLocalidad) = cia.DomicilioFical.Localidad
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalReferencia) = cia.DomicilioFical.Referencia
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalMunicipio) = cia.DomicilioFical.Municipio
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalEstado) = cia.DomicilioFical.Estado
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalPais) = cia.DomicilioFical.Pais
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalCodigoPostal) = cia.DomicilioFical.CodigoPostal

                            ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Rows.Add(rw)
                        Else
                            ' The existing first row gets every company address field written over
                            ' it, including fields that already held a value.
                            ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalCalle) = cia.DomicilioFical.Calle
                            ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalCalle) = cia.DomicilioFical.Calle
                            ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursal_NoExterior) = cia.DomicilioFical.noExterior
                            ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursal_NoInterior) = cia.DomicilioFical.noInterior
                            ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalColonia) = cia.DomicilioFical.Colonia
                            ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalLocalidad) = cia.DomicilioFical.Localidad
                            ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalReferencia) = cia.DomicilioFical.Referencia
                            ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalMunicipio) = cia.DomicilioFical.Municipio
                            ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalEstado) = cia.DomicilioFical.Estado
                            ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalPais) = cia.DomicilioFical.Pais
                            ds.Tables(TablasFacturas._DomicilioFiscalDeLaSucursal).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalCodigoPostal) = cia.DomicilioFical.CodigoPostal
                        End If
                    End If


                    ' The issuing-address table reuses the branch address column names, so both
                    ' tables share one layout. Its values come from Master instead of the company
                    ' record.
                    If ds.Tables.Contains(TablasFacturas._DomicilioDeExpedicion) = False Then
                        ds.Tables.Add(TablasFacturas._DomicilioDeExpedicion)
                    End If

                    If ds.Tables(TablasFacturas._DomicilioDeExpedicion).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalCalle) = False Then
                        ds.Tables(TablasFacturas._DomicilioDeExpedicion).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalCalle, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioDeExpedicion).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursal_NoExterior) = False Then
                        ds.Tables(TablasFacturas._DomicilioDeExpedicion).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursal_NoExterior, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioDeExpedicion).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursal_NoInterior) = False Then
                        ds.Tables(TablasFacturas._DomicilioDeExpedicion).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursal_NoInterior, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioDeExpedicion).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalColonia) = False Then
                        ds.Tables(TablasFacturas._DomicilioDeExpedicion).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalColonia, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioDeExpedicion).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalLocalidad) = False Then
                        ds.Tables(TablasFacturas._DomicilioDeExpedicion).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalLocalidad, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioDeExpedicion).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalReferencia) = False Then
                        ds.Tables(TablasFacturas._DomicilioDeExpedicion).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalReferencia, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioDeExpedicion).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalMunicipio) = False Then
                        ds.Tables(TablasFacturas._DomicilioDeExpedicion).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalMunicipio, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioDeExpedicion).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalEstado) = False Then
                        ds.Tables(TablasFacturas._DomicilioDeExpedicion).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalEstado, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioDeExpedicion).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalPais) = False Then
                        ds.Tables(TablasFacturas._DomicilioDeExpedicion).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalPais, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioDeExpedicion).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalCodigoPostal) = False Then
                        ds.Tables(TablasFacturas._DomicilioDeExpedicion).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalCodigoPostal, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioDeExpedicion).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalLugarDeExpedicion) = False Then
                        ds.Tables(TablasFacturas._DomicilioDeExpedicion).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalLugarDeExpedicion, Type.GetType(DataTypeString))
                    End If


                    ' Copies each Master issuing-address field only when it is not DBNull. In a
                    ' new row a DBNull field stays DBNull; in an existing row it leaves the
                    ' earlier value in place instead of blanking it.
                    If ds.Tables(TablasFacturas._DomicilioDeExpedicion).Rows.Count = 0 Then
                        rw = ds.Tables(TablasFacturas._DomicilioDeExpedicion).NewRow
                        ' Master must define every _MasterDomicilio_Expedicion_ column.
                        ' DataRow.Item with an unknown column name throws ArgumentException, which
                        ' ends the method through the Catch.
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Calle) IsNot DBNull.Value Then
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalCalle) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Calle)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_NoExterior) IsNot DBNull.Value Then
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursal_NoExterior) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_NoExterior)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_NoInterior) IsNot DBNull.Value Then
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursal_NoInterior) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_NoInterior)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Colonia) IsNot DBNull.Value Then
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalColonia) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Colonia)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Localidad) IsNot DBNull.Value Then
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalLocalidad) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Localidad)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Referencia) IsNot DBNull.Value Then
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalReferencia) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Referencia)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Municipio) IsNot DBNull.Value Then
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalMunicipio) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Municipio)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Estado) IsNot DBNull.Value Then
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalEstado) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Estado)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Pais) IsNot DBNull.Value Then
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalPais) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Pais)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_CodigoPostal) IsNot DBNull.Value Then
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalCodigoPostal) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_CodigoPostal)
                        End If

                        ' The row is added only after all fields are set, so the table never holds
                        ' a half-filled new row.
                        ds.Tables(TablasFacturas._DomicilioDeExpedicion).Rows.Add(rw)
                    Else
                        ' When the table already has a row, each non-DBNull Master field is
                        ' written over the matching field of row 0.
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Calle) IsNot DBNull.Value Then
                            ds.Tables(TablasFacturas._DomicilioDeExpedicion).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalCalle) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Calle)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_NoExterior) IsNot DBNull.Value Then
                            ds.Tables(TablasFacturas._DomicilioDeExpedicion).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursal_NoExterior) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_NoExterior)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_NoInterior) IsNot DBNull.Value Then
                            ds.Tables(TablasFacturas._DomicilioDeExpedicion).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursal_NoInterior) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_NoInterior)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Colonia) IsNot DBNull.Value Then
                            ds.Tables(TablasFacturas._DomicilioDeExpedicion).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalColonia) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Colonia)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Localidad) IsNot DBNull.Value Then
                            ds.Tables(TablasFacturas._DomicilioDeExpedicion).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalLocalidad) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Localidad)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Referencia) IsNot DBNull.Value Then
                            ds.Tables(TablasFacturas._DomicilioDeExpedicion).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalReferencia) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Referencia)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Municipio) IsNot DBNull.Value Then
                            ds.Tables(TablasFacturas._DomicilioDeExpedicion).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalMunicipio) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Municipio)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Estado) IsNot DBNull.Value Then
                            ds.Tables(TablasFacturas._DomicilioDeExpedicion).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalEstado) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Estado)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Pais) IsNot DBNull.Value Then
                            ds.Tables(TablasFacturas._DomicilioDeExpedicion).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalPais) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_Pais)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_CodigoPostal) IsNot DBNull.Value Then
                            ds.Tables(TablasFacturas._DomicilioDeExpedicion).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalCodigoPostal) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDomicilio_Expedicion_CodigoPostal)
                        End If
                    End If


                    ' The regime table gets only its description and LugarDeExpedicion columns. No
                    ' row is added or filled in this method.
                    If ds.Tables.Contains(TablasFacturas._RegimenFiscal) = False Then
                        ds.Tables.Add(TablasFacturas._RegimenFiscal)
                    End If
                    If ds.Tables(TablasFacturas._RegimenFiscal).Columns.Contains(TablasFacturas._RegimenFiscalDescripcion) = False Then
                        ds.Tables(TablasFacturas._RegimenFiscal).Columns.Add(TablasFacturas._RegimenFiscalDescripcion, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._RegimenFiscal).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalLugarDeExpedicion) = False Then
                        ds.Tables(TablasFacturas._RegimenFiscal).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalLugarDeExpedicion, Type.GetType(DataTypeString))
                    End If
                    ' The receiver address table uses the same address column names as the two
                    ' tables above, plus a ResidenciaFiscal column that is created but not filled
                    ' here.
                    If ds.Tables.Contains(TablasFacturas._DomicilioReceptor) = False Then
                        ds.Tables.Add(TablasFacturas._DomicilioReceptor)
                    End If

                    If ds.Tables(TablasFacturas._DomicilioReceptor).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalCalle) = False Then
                        ds.Tables(TablasFacturas._DomicilioReceptor).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalCalle, Type.GetType(DataTypeString))
                    End If

                    If ds.Tables(TablasFacturas._DomicilioReceptor).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursal_NoExterior) = False Then
                        ds.Tables(TablasFacturas._DomicilioReceptor).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursal_NoExterior, Type.GetType(DataTypeString))
                    End If

                    If ds.Tables(TablasFacturas._DomicilioReceptor).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursal_NoInterior) = False Then
                        ds.Tables(TablasFacturas._DomicilioReceptor).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursal_NoInterior, Type.GetType(DataTypeString))
                    End If

                    If ds.Tables(TablasFacturas._DomicilioReceptor).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalColonia) = False Then
                        ds.Tables(TablasFacturas._DomicilioReceptor).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalColonia, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioReceptor).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalLocalidad) = False Then
                        ds.Tables(TablasFacturas._DomicilioReceptor).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalLocalidad, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioReceptor).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalReferencia) = False Then
                        ds.Tables(TablasFacturas._DomicilioReceptor).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalReferencia, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioReceptor).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalMunicipio) = False Then
                        ds.Tables(TablasFacturas._DomicilioReceptor).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalMunicipio, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioReceptor).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalEstado) = False Then
                        ds.Tables(TablasFacturas._DomicilioReceptor).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalEstado, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioReceptor).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalPais) = False Then
                        ds.Tables(TablasFacturas._DomicilioReceptor).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalPais, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioReceptor).Columns.Contains(TablasFacturas._DomicilioFiscalDeLaSucursalCodigoPostal) = False Then
                        ds.Tables(TablasFacturas._DomicilioReceptor).Columns.Add(TablasFacturas._DomicilioFiscalDeLaSucursalCodigoPostal, Type.GetType(DataTypeString))
                    End If
                    If ds.Tables(TablasFacturas._DomicilioReceptor).Columns.Contains(TablasFacturas._ResidenciaFiscal) = False Then
                        ds.Tables(TablasFacturas._DomicilioReceptor).Columns.Add(TablasFacturas._ResidenciaFiscal, Type.GetType(DataTypeString))
                    End If


                    ' Same fill rule as the issuing address, with values taken from Master's
                    ' receiver columns: a DBNull source never overwrites anything and never
                    ' supplies a value.
                    If ds.Tables(TablasFacturas._DomicilioReceptor).Rows.Count = 0 Then
                        rw = ds.Tables(TablasFacturas._DomicilioReceptor).NewRow

                        ' The Master source column names for the receiver
                        ' (_DomicilioReceptorCalle, _NoExt, _NoInt, _CP and so on) differ from the
                        ' target names, which are the branch address column names.
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorCalle) IsNot DBNull.Value Then
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalCalle) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorCalle)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptor_NoExt) IsNot DBNull.Value Then
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursal_NoExterior) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptor_NoExt)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptor_NoInt) IsNot DBNull.Value Then
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursal_NoInterior) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptor_NoInt)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorColonia) IsNot DBNull.Value Then
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalColonia) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorColonia)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorLocalidad) IsNot DBNull.Value Then
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalLocalidad) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorLocalidad)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorReferencia) IsNot DBNull.Value Then
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalReferencia) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorReferencia)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorMunicipio) IsNot DBNull.Value Then
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalMunicipio) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorMunicipio)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorEstado) IsNot DBNull.Value Then
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalEstado) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorEstado)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorPais) IsNot DBNull.Value Then
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalPais) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorPais)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorCP) IsNot DBNull.Value Then
                            rw.Item(TablasFacturas._DomicilioFiscalDeLaSucursalCodigoPostal) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorCP)
                        End If

                        ds.Tables(TablasFacturas._DomicilioReceptor).Rows.Add(rw)
                    Else
                        ' When the table already has a row, each non-DBNull receiver field from
                        ' Master is written over the matching field of row 0.
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorCalle) IsNot DBNull.Value Then
                            ds.Tables(TablasFacturas._DomicilioReceptor).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalCalle) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorCalle)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptor_NoExt) IsNot DBNull.Value Then
                            ds.Tables(TablasFacturas._DomicilioReceptor).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursal_NoExterior) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptor_NoExt)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptor_NoInt) IsNot DBNull.Value Then
                            ds.Tables(TablasFacturas._DomicilioReceptor).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursal_NoInterior) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptor_NoInt)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorColonia) IsNot DBNull.Value Then
                            ds.Tables(TablasFacturas._DomicilioReceptor).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalColonia) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorColonia)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorLocalidad) IsNot DBNull.Value Then
                            ds.Tables(TablasFacturas._DomicilioReceptor).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalLocalidad) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorLocalidad)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorReferencia) IsNot DBNull.Value Then
                            ds.Tables(TablasFacturas._DomicilioReceptor).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalReferencia) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorReferencia)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorMunicipio) IsNot DBNull.Value Then
                            ds.Tables(TablasFacturas._DomicilioReceptor).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalMunicipio) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorMunicipio)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorEstado) IsNot DBNull.Value Then
                            ds.Tables(TablasFacturas._DomicilioReceptor).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalEstado) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorEstado)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorPais) IsNot DBNull.Value Then
                            ds.Tables(TablasFacturas._DomicilioReceptor).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalPais) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorPais)
                        End If
                        If ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorCP) IsNot DBNull.Value Then
                            ds.Tables(TablasFacturas._DomicilioReceptor).Rows(0).Item(TablasFacturas._DomicilioFiscalDeLaSucursalCodigoPostal) = ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._DomicilioReceptorCP)
                        End If
                    End If
                End If


                ' For _Servicio documents, Pedimentos and FacturasRelacionadas gain extra string
                ' columns, but only when each already exists with rows. No values are written.
                If ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._Servicio Then
                    ' Once this test passes, the table is known to exist, so the inner Tables.Add
                    ' branch is never taken and the code goes on to the column additions.
                    If ds.Tables(TablasFacturas._Pedimentos) IsNot Nothing AndAlso ds.Tables(TablasFacturas._Pedimentos).Rows.Count > 0 Then
                        If ds.Tables.Contains(TablasFacturas._Pedimentos) = False Then
                            ds.Tables.Add(TablasFacturas._Pedimentos)
                        End If
                        If ds.Tables(TablasFacturas._Pedimentos).Columns.Contains(TablasFacturas._Pedimentos_PedimentoItem) = False Then
                            ds.Tables(TablasFacturas._Pedimentos).Columns.Add(TablasFacturas._Pedimentos_PedimentoItem, Type.GetType(DataTypeString))
                        End If
                        If ds.Tables(TablasFacturas._Pedimentos).Columns.Contains(TablasFacturas._DescripcionClave) = False Then
                            ds.Tables(TablasFacturas._Pedimentos).Columns.Add(TablasFacturas._DescripcionClave, Type.GetType(DataTypeString))
                        End If
                    End If
                    ' Same handling as Pedimentos: version and key-description columns are added
                    ' to an existing, non-empty FacturasRelacionadas table.
                    If ds.Tables(TablasFacturas._FacturasRelacionadas) IsNot Nothing AndAlso ds.Tables(TablasFacturas._FacturasRelacionadas).Rows.Count > 0 Then
                        If ds.Tables.Contains(TablasFacturas._FacturasRelacionadas) = False Then
                            ds.Tables.Add(TablasFacturas._FacturasRelacionadas)
                        End If
                        If ds.Tables(TablasFacturas._FacturasRelacionadas).Columns.Contains(TablasFacturas._VersionCFDI) = False Then
                            ds.Tables(TablasFacturas._FacturasRelacionadas).Columns.Add(TablasFacturas._VersionCFDI, Type.GetType(DataTypeString))
                        End If
                        If ds.Tables(TablasFacturas._FacturasRelacionadas).Columns.Contains(TablasFacturas._DescripcionClave) = False Then
                            ds.Tables(TablasFacturas._FacturasRelacionadas).Columns.Add(TablasFacturas._DescripcionClave, Type.GetType(DataTypeString))
                        End If
                    End If
                End If


                ' The amount work starts here. The discount is rebuilt from zero on each call
                ' instead of being added to the Master value.
                DescuentoSinConceptos = 0.0R
                SubTotal = Convert.ToDouble(ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterSubTotal))


                ' Rows are matched by position: Composiciones row c is compared with DetailRelated
                ' row c and read with DetailRelatedOC row c. If either of those tables has fewer
                ' rows than Composiciones, an index error ends the method through the Catch.
                For c = 0 To ds.Tables(TablasFacturas._Composiciones).Rows.Count - 1
                    ' A row passes when its item amount divided by the subtotal, rounded to a
                    ' whole number, is within 1 of its DetailRelated amount, also rounded. With
                    ' amount 1000 and subtotal 500 the ratio rounds to 2; a DetailRelated amount
                    ' of 2.4 rounds to 2, the difference is 0, and the row passes. A zero subtotal
                    ' gives Infinity or NaN, which never passes.
                    If (Math.Abs(Math.Round(Convert.ToDecimal(ds.Tables(TablasFacturas._Composiciones).Rows(c).Item(TablasFacturas._ComposicionesPartidasImporte)) / SubTotal, 0) - Math.Round(Convert.ToDecimal(ds.Tables(TablasFacturas._DetailRelated).Rows(c).Item(TablasFacturas._DetailRelatedImporte)), 0)) <= 1) Then
                        ' Only rows whose item quantity is 0 are changed, and only for _CFD or
                        ' _Servicio documents.
                        If (ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._CFD OrElse ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._Servicio) AndAlso ds.Tables(TablasFacturas._Composiciones).Rows(c).Item(TablasFacturas._ComposicionesPartidasCantidad) = 0 Then
                            ' The row's amount and cumulative total are replaced by the matching
                            ' DetailRelatedOC values times the first Detail row's Concept01
                            ' factor. An OC amount of 150 with Concept01 of 20 gives 3000.
                            ds.Tables(TablasFacturas._Composiciones).Rows(c).Item(TablasFacturas._DetailRelatedImporte) = ds.Tables(TablasFacturas._DetailRelatedOC).Rows(c).Item(TablasFacturas._DetailRelatedImporte) * ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept01)
                            ds.Tables(TablasFacturas._Composiciones).Rows(c).Item(TablasFacturas._ComposicionesOrderCumulativeTotal) = ds.Tables(TablasFacturas._DetailRelatedOC).Rows(c).Item(TablasFacturas._ComposicionesOrderCumulativeTotal) * ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept01)
                            ' Only _Servicio documents add these rows to the discount, using the
                            ' DetailRelated amount times the same factor. For _CFD the row is
                            ' rewritten but adds nothing here.
                            If ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._Servicio Then
                                DescuentoSinConceptos = DescuentoSinConceptos + (ds.Tables(TablasFacturas._DetailRelated).Rows(c).Item(TablasFacturas._DetailRelatedImporte) * ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept01))
                            End If
                        End If
                    End If
                Next
                ' Second source of discount, for any document kind: each DetailRelated row whose
                ' NCDescuento column holds "CF-DESCUENTO" and whose discount column is not DBNull
                ' adds its amount times Concept01.
                For t = 0 To ds.Tables(TablasFacturas._DetailRelated).Rows.Count - 1
                    ' And does not short-circuit in Visual Basic, so the NCDescuento column is
                    ' read for every row even when the discount column is DBNull; both columns
                    ' must exist in DetailRelated.
                    If Not IsDBNull(ds.Tables(TablasFacturas._DetailRelated).Rows(t).Item(TablasFacturas._DetailRelatedDescuento)) And ds.Tables(TablasFacturas._DetailRelated).Rows(t).Item(TablasFacturas._DetailRelatedNCDescuento) = "CF-DESCUENTO" Then
                        DescuentoSinConceptos = DescuentoSinConceptos + ds.Tables(TablasFacturas._DetailRelated).Rows(t).Item(TablasFacturas._DetailRelatedImporte) * ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept01)
                    End If
                Next
                ' Master IVA is replaced by Concept02 times Concept01 from the first Detail row,
                ' but only when IVA already has a value. A DBNull IVA stays DBNull.
                If (Not ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterIVA) Is DBNull.Value AndAlso (ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._CFD OrElse ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._Servicio)) Then
                    ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterIVA) = ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept02) * ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept01)
                End If
                ' Master total is replaced in the same way, by Concept03 times Concept01, and only
                ' when a total is already present.
                If (Not ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterTotal) Is DBNull.Value AndAlso (ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._CFD OrElse ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._Servicio)) Then
                    ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterTotal) = ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept03) * ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept01)
                End If
                ' Existing total taxes are rounded to two decimals with banker's rounding, so
                ' 0.125 becomes 0.12 rather than 0.13. The value is not recomputed from the detail
                ' rows.
                If (Not ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterTotalImpuestos) Is DBNull.Value AndAlso (ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._CFD OrElse ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._Servicio)) Then
                    ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterTotalImpuestos) = Math.Round(ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterTotalImpuestos), 2, MidpointRounding.ToEven)
                End If
                ' Master discount receives the rebuilt sum from both loops, but only when it
                ' already holds a value. Any earlier discount figure is dropped, not added to.
                If (Not ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDescuento) Is DBNull.Value AndAlso (ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._CFD OrElse ds.Tables(TablasFacturas._Detail).Rows(0).Item(TablasFacturas._DetailConcept06) = TablasPorCobrarPagar._Servicio)) Then
                    ds.Tables(TablasFacturas._Master).Rows(0).Item(TablasFacturas._MasterDescuento) = DescuentoSinConceptos
                End If

                ' Returns the same DataSet object that came in, now carrying all of the edits
                ' above.
                Return ds
            Catch ex As Exception
                ' No error is reported. The caller gets the same DataSet with every edit made
                ' before the exception, and the remaining steps are left undone.
                Return ds
            End Try

        End Function


    End Class
End Namespace
