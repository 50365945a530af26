' Turns database rows into invoice entity objects for the generic SQL DAO: one builder makes an
' invoice line item, the other a related-document record with prior, paid and outstanding
' balances. Each takes one DataRow whose columns are addressed by fixed numeric-string names;
' columns read without a Contains check must exist in the row's table, while the checked ones are
' optional. The line-item builder also scales amounts by an exchange rate and, when the
' product/service key is blank, fills it from a product lookup. Both builders catch any failure,
' prefix its message with their own name, print it to the console and throw a new exception to the
' caller.
Imports System.Data.SqlClient
Imports LORVAVEX.Data.Base
Imports LORVAVEX.Core.Extension
Imports LORVAVEX.Core.BaseDatos
Imports LORVAVEX.Core.Seguridad

Imports LORVAVEX.Satelites
Imports LORVAVEX.Satelites.LibraryBase
Imports LORVAVEX.Satelites.LibraryDAO

Imports LORVAVEX.Library.Procnasa.Data

Imports PROC_LibraryOCRModuleInfo = LORVAVEX.Library.Procnasa.EntityObjects.CLS_LibraryOCRModuleInfo
Imports IModuleInfo = LORVAVEX.Library.Procnasa.EntityObjects.IModuleInfo

Imports PROC_LibraryInfo = LORVAVEX.Library.Procnasa.EntityObjects.CLS_LibraryInfo
Imports LORVAVEX.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.Satelites.Facturak.EntityObjects.ComplementoIne

Imports NASAOCRModuleInfo = LORVAVEX.Library.LorvavexOCR.EntityObjects.CLS_LorvavexOCRModuleInfo
Imports CoreAvatar.CLS_AvatarInfo
Imports LORVAVEX.CFDI.Factura

Namespace DataLayer.Interfaces

    Partial Public Class CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Builds one line item from a row, using pmoneda and ptipocambio to decide whether and how
        ''' to convert amounts; returns a new object per call and never Nothing, since a null row
        ''' throws instead.
        ''' </summary>
        Private Function MapBuild_OperacionDetalleInfo(ByVal dr As DataRow, ByVal pmoneda As String, ByVal ptipocambio As Double) As CLS_OperacionDetalleInfo

            Dim objOperacionDetalle As CLS_OperacionDetalleInfo

            ' Everything, including the null-row check below, runs inside this Try so every error
            ' leaves through the same prefixed rethrow at the end.
            Try

                If Not dr Is Nothing Then

                    Dim objOperacionDetalle_Item As New CLS_OperacionDetalleInfo

                    objOperacionDetalle = objOperacionDetalle_Item

aqui:
                    With objOperacionDetalle

                        ' DBNull gives a quantity of 0; otherwise Val reads the number from the
                        ' value. Quantity is never scaled by the exchange rate below.
                        .Cantidad = CType(IIf(Not IsDBNull(dr("96328092")), Val(dr("96328092")), 0), Decimal)
                        .Unidades = dr("96453752").ToString.Trim
                        .Identificacion = dr("96452839").ToString.Trim
                        .Codigo = dr("96321203").ToString.Trim
                        .Descripcion = dr("96385555").ToString.Trim

                        ' Numeric fields left DBNull keep the object's default value, which is
                        ' what the currency conversion later multiplies.
                        If Not IsDBNull(dr("96384339")) Then
                            .ValorUnitario = CType(dr("96384339"), Decimal)
                        End If

                        If Not IsDBNull(dr("96687859")) Then
                            .DescuentoPorciento = CType(dr("96687859"), Decimal)
                        End If

                        If Not IsDBNull(dr("96687108")) Then
                            .DescuentoImporte = CType(dr("96687108"), Decimal)
                        End If

                        If Not IsDBNull(dr("96312473")) Then
                            .IvaPorciento = CType(dr("96312473"), Decimal)
                        End If

                        If Not IsDBNull(dr("96663269")) Then
                            .IvaImporte = CType(dr("96663269"), Decimal)
                        End If

                        If Not IsDBNull(dr("96743058")) Then
                            .IVARetPorcentaje = CType(dr("96743058"), Decimal)
                        End If

                        If Not IsDBNull(dr("96743070")) Then
                            .IVARetImporte = CType(dr("96743070"), Decimal)
                        End If

                        If Not IsDBNull(dr("96741099")) Then
                            .ISRRetPorcentaje = CType(dr("96741099"), Decimal)
                        End If

                        If Not IsDBNull(dr("96742897")) Then
                            .ISRRetImporte = CType(dr("96742897"), Decimal)
                        End If

                        ' IEPS columns may be absent from the table, so both existence and DBNull
                        ' are checked before reading; the value is assigned without an explicit
                        ' cast.
                        If dr.Table.Columns.Contains("96676635") AndAlso Not IsDBNull(dr("96676635")) Then
                            .IepsImporte = dr("96676635")
                        End If

                        If dr.Table.Columns.Contains("96316102") AndAlso Not IsDBNull(dr("96316102")) Then
                            .IepsPorcentaje = dr("96316102")
                        End If

                        If Not IsDBNull(dr("96375295")) Then
                            .Importe = CType(dr("96375295"), Decimal)
                        End If

                        If Not IsDBNull(dr("96376747")) Then
                            .TipoIVATrasladado = CType(dr("96376747"), String)
                        End If

                        If Not IsDBNull(dr("96376723")) Then
                            .TipoIEPSTrasladado = CType(dr("96376723"), String)
                        End If

                        ' These text columns are required; a DBNull value becomes an empty string
                        ' through ToString, and surrounding spaces are trimmed.
                        .Observaciones = dr("96740844").ToString.Trim
                        .Pedimento = dr("96318222").ToString.Trim
                        .FhaPedimento = dr("96318174").ToString.Trim
                        .AduanaPedimento = dr("96318147").ToString.Trim
                        .CuentaPredial = dr("96618947").ToString.Trim

                        ' Extra observation columns 2 to 10 are optional: when a column is missing
                        ' the property is left untouched, and a DBNull value becomes an empty
                        ' string.
                        If dr.Table.Columns.Contains("96341226") Then
                            .Observaciones2 = dr("96341226").ToString.Trim
                        End If
                        If dr.Table.Columns.Contains("96341257") Then
                            .Observaciones3 = dr("96341257").ToString.Trim
                        End If
                        If dr.Table.Columns.Contains("96341284") Then
                            .Observaciones4 = dr("96341284").ToString.Trim
                        End If
                        If dr.Table.Columns.Contains("96341307") Then
                            .Observaciones5 = dr("96341307").ToString.Trim
                        End If

                        If dr.Table.Columns.Contains("96637480") Then
                            .Observaciones6 = dr("96637480").ToString.Trim
                        End If
                        If dr.Table.Columns.Contains("96637457") Then
                            .Observaciones7 = dr("96637457").ToString.Trim
                        End If
                        If dr.Table.Columns.Contains("96637478") Then
                            .Observaciones8 = dr("96637478").ToString.Trim
                        End If
                        If dr.Table.Columns.Contains("96637503") Then
                            .Observaciones9 = dr("96637503").ToString.Trim
                        End If
                        If dr.Table.Columns.Contains("96637484") Then
                            .Observaciones10 = dr("96637484").ToString.Trim
                        End If

                        ' Extra numeric columns 1 to 10 are set only when the column exists and
                        ' holds a value, so missing or null ones keep their defaults.
                        If dr.Table.Columns.Contains("96638785") AndAlso Not IsDBNull(dr("96638785")) Then
                            .ExtraNumerico1 = dr("96638785")
                        End If
                        If dr.Table.Columns.Contains("96638814") AndAlso Not IsDBNull(dr("96638814")) Then
                            .ExtraNumerico2 = dr("96638814")
                        End If
                        If dr.Table.Columns.Contains("96638897") AndAlso Not IsDBNull(dr("96638897")) Then
                            .ExtraNumerico3 = dr("96638897")
                        End If
                        If dr.Table.Columns.Contains("96638932") AndAlso Not IsDBNull(dr("96638932")) Then
                            .ExtraNumerico4 = dr("96638932")
                        End If
                        If dr.Table.Columns.Contains("96638955") AndAlso Not IsDBNull(dr("96638955")) Then
                            .ExtraNumerico5 = dr("96638955")
                        End If

                        If dr.Table.Columns.Contains("96637438") AndAlso Not IsDBNull(dr("96637438")) Then
                            .ExtraNumerico6 = dr("96637438")
                        End If
                        If dr.Table.Columns.Contains("96637451") AndAlso Not IsDBNull(dr("96637451")) Then
                            .ExtraNumerico7 = dr("96637451")
                        End If
                        If dr.Table.Columns.Contains("96637528") AndAlso Not IsDBNull(dr("96637528")) Then
                            .ExtraNumerico8 = dr("96637528")
                        End If
                        If dr.Table.Columns.Contains("96637529") AndAlso Not IsDBNull(dr("96637529")) Then
                            .ExtraNumerico9 = dr("96637529")
                        End If
                        If dr.Table.Columns.Contains("96637603") AndAlso Not IsDBNull(dr("96637603")) Then
                            .ExtraNumerico10 = dr("96637603")
                        End If

                        ' The exclusion flags are optional; ExcluirDelCFD is read again after the
                        ' With block to decide whether a missing product key must be looked up.
                        If dr.Table.COLUMNS.Contains("96741123") AndAlso Not IsDBNull(dr("96741123")) Then
                            .ExcluirDelCFD = dr("96741123")
                        End If

                        If dr.Table.COLUMNS.Contains("96323344") AndAlso Not IsDBNull(dr("96323344")) Then
                            .ExcluirDeImpresion = dr("96323344")
                        End If

                        ' Conversion is skipped when the trimmed currency matches either of these
                        ' two codes, compared without regard to case; any other currency triggers
                        ' it. A Nothing pmoneda fails here and is reported through the Catch.
                        If String.Compare(pmoneda.Trim(), "96433553", True) <> 0 AndAlso _
                           String.Compare(pmoneda.Trim(), "96340945", True) <> 0 Then

                            ' Only amounts are multiplied, never percentages or quantity. With
                            ' ValorUnitario 10 and ptipocambio 18.5 the stored value becomes 185.
                            ' This runs after every amount is read, so defaults left by null or
                            ' missing columns are scaled too.
                            .ValorUnitario = CType((.ValorUnitario * ptipocambio), Decimal)
                            .DescuentoImporte = CType((.DescuentoImporte * ptipocambio), Decimal)
                            .IvaImporte = CType((.IvaImporte * ptipocambio), Decimal)
                            .Importe = CType((.Importe * ptipocambio), Decimal)
                            .IepsImporte = CType((.IepsImporte * ptipocambio), Decimal)
                            .IVARetImporte = CType((.IVARetImporte * ptipocambio), Decimal)
                            .ISRRetImporte = CType((.ISRRetImporte * ptipocambio), Decimal)

                        End If

                        ' Product/service and unit keys are required columns; an empty product key
                        ' here is what triggers the lookup after the With block.
                        .ClaveProdServ = dr("96384843").ToString.Trim
                        .ClaveUnidad = dr("96385862").ToString.Trim

                        ' GeneraISH is optional and, like the other optional fields, stays at its
                        ' default when the column is missing or null.
                        If dr.Table.Columns.Contains("96707055") AndAlso Not IsDBNull(dr("96707055")) Then

                            .GeneraISH = dr("96707055")

                        End If

                    End With

                    ' Lines excluded from the CFD skip the lookup even when their product key is
                    ' empty.
                    If Not objOperacionDetalle.ExcluirDelCFD AndAlso String.IsNullOrEmpty(objOperacionDetalle.ClaveProdServ) Then

                        Dim objProductDAO_Local As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.CLS_ProductDAO
                        Dim objProduct_Item As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ProductInfo

                        ' A new product DAO is created for each line that needs the lookup, so
                        ' building many such lines means one product query per line.
                        objProductDAO_Local.ConnectionString = Me.FacturakConnectionString

aqui2:

                        ' When no Facturak connection string is set, the lookup falls back to this
                        ' DAO's own connection string.
                        If objProductDAO_Local.ConnectionString Is Nothing Then
                            objProductDAO_Local.ConnectionString = Me.ConnectionString
                        End If

                        ' The product is found by the line's Identificacion value; when nothing
                        ' comes back the key stays as it was.
                        objProduct_Item = objProductDAO_Local.GetEntityObject(objOperacionDetalle.Identificacion)

                        If Not objProduct_Item Is Nothing Then

                            objOperacionDetalle.ClaveProdServ = objProduct_Item.ClaveProdServ

                        End If

                        ' A key that is still empty after the lookup only prints a notice; the
                        ' line is returned anyway without it.
                        If String.IsNullOrEmpty(objOperacionDetalle.ClaveProdServ) Then

                            Console.WriteLine(String.Format("El campo [ClaveProdServ] del código [{0}] está vacío.", objOperacionDetalle.Identificacion))

                        End If

                    End If

                    Return objOperacionDetalle

                Else

                    ' A null row is rejected here and reaches the caller as "ERROR
                    ' [MapBuild_OperacionDetalleInfo] dr es nulo." after the Catch adds its
                    ' prefix.
                    Throw New Exception("dr es nulo.")

                End If

            Catch ex As Exception

                ' The new exception carries only the prefixed message text, so callers see which
                ' builder failed but receive a fresh exception object.
                Dim strException As String = String.Format("ERROR [MapBuild_OperacionDetalleInfo] {0}", ex.Message)

                Console.WriteLine(strException)

                Throw New Exception(strException)

            End Try

        End Function

        ''' <summary>
        ''' Builds one related-document record from a row, with no currency conversion; a null row
        ''' or any read error is reported and rethrown like the line-item builder.
        ''' </summary>
        Private Function MapBuild_DocumentoRelacionadoInfo(ByVal dr As DataRow) As CLS_DoctoRelacionado

            Dim objDocumentoRelacionado As CLS_DoctoRelacionado

            Try

                If Not dr Is Nothing Then

                    Dim objDocumentoRelacionado_Item As New CLS_DoctoRelacionado
aquiDoctoRelacionado:
                    With objDocumentoRelacionado_Item

                        ' All columns in this block are required. Only IdDocumento and NoControl
                        ' turn DBNull into an empty string; the other values are assigned as read
                        ' from the row.
                        .Id = dr("96810138")
                        .IdDocumento = IIf(Not IsDBNull(dr("96422378")), dr("96422378"), String.Empty)
                        .Serie = dr("96422780").ToString.Trim()
                        .Folio = dr("96422826")
                        .MonedaDR = dr("96422732").ToString.Trim()
                        .TipoCambioDR = dr("96422803")
                        .MetodoDePagoDR = dr("96422774").ToString.Trim()
                        .NumParcialidad = dr("96422829")
                        .ImpSaldoAnt = dr("96422870")
                        .ImpPagado = dr("96422894")
                        .ImpSaldoInsoluto = dr("96422922")
                        .NoControl = IIf(Not IsDBNull(dr("96586793")), dr("96586793"), String.Empty)

                        ' The tip fields are read only when the global configuration's client
                        ' payment type is anything other than PagoNormal, so their columns are
                        ' needed only in that mode; in normal mode they keep their defaults.
                        If MOD_General.gGeneralConfig.TipoPagoClientes <> LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eTipoClientePago.PagoNormal Then

                            ' A DBNull tip value is replaced by an empty string before assignment
                            ' to the property.
                            .PropinaAnt = IIf(Not IsDBNull(dr("96586771")), dr("96586771"), String.Empty)
                            .PropinaPagada = IIf(Not IsDBNull(dr("96586837")), dr("96586837"), String.Empty)
                            .PropinaInsoluto = IIf(Not IsDBNull(dr("96585916")), dr("96585916"), String.Empty)
                            .GranTotal = IIf(Not IsDBNull(dr("96585986")), dr("96585986"), String.Empty)

                        End If


aquiDoctoRelacionado2:

                    End With

                    ' The record is returned only after every field is filled, so a failure
                    ' partway through returns nothing and goes straight to the Catch.
                    objDocumentoRelacionado = objDocumentoRelacionado_Item

                    Return objDocumentoRelacionado

                Else

                    Throw New Exception("dr es nulo.")

                End If

            Catch ex As Exception

                ' Same reporting as the line-item builder, with this method's name as the prefix
                ' so the two can be told apart in console output.
                Dim strException As String = String.Format("ERROR [MapBuild_DocumentoRelacionadoInfo] {0}", ex.Message)

                Console.WriteLine(strException)

                Throw New Exception(strException)

            End Try

        End Function


    End Class 'CLS_GenericSQLInterfaseDAO

End Namespace
