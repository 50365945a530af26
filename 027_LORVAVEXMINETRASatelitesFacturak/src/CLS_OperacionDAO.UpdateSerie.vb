' Maps one operation record and its detail lines onto lists of column/value pairs and sends them
' to a single book update call. Update reads the header members of OperacionInfo into one flat
' list of CLS_FieldValues, each keyed by a StringTable.GetString lookup and tagged as numeric,
' date, text or key where the storage type matters. It then builds one list per item of
' OperacionInfo.Detalle and gathers these lists in detail order. Both structures go to
' UpdateinBook together with SerieInfo.BookId, OperacionInfo.Id and the class's ConnectionString.
' Some header pairs are added only when a date passes a cutoff or a string is non-empty, so the
' header list's length varies from call to call.
Imports LORVAVEX.MINETRA.eBOOK.DataLayer
Imports System.Data.OleDb
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject


    ''' <summary>
    ''' Returns OperacionInfo.Id when UpdateinBook reports a positive result and 0 otherwise.
    ''' SerieInfo supplies only BookId, which selects the book to update. OperacionInfo supplies the
    ''' record Id, every header value and the Detalle collection. The method is Overridable, so a
    ''' derived DAO can replace the whole mapping and call sequence.
    ''' </summary>
    Public Overridable Function Update(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer

        ' Pairs are appended in a fixed order, and that order is the only structure the list has.
        ' The conditional blocks further down leave some pairs out, so no pair can be found by its
        ' position in this list.
        Dim _FieldValues As New List(Of Common.DataLayer.CLS_FieldValues)
        ' Inside this With block, each leading-dot member is read from OperacionInfo. The nested
        ' objects ExpedidoEn, Receptor, Receptor.DomicilioFical and EntregarA are dereferenced
        ' without checks, so any of them being Nothing raises a NullReferenceException before
        ' anything is sent.
        With OperacionInfo

            ' The ExpedidoEn address block is written field by field through LugarExpedicion. Each
            ' call uses the two-argument constructor, so these pairs carry no explicit FieldType.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917034725), .ExpedidoEn.Nombre))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917034740), .ExpedidoEn.Calle))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917034693), .ExpedidoEn.NoExterior))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917034665), .ExpedidoEn.NoInterior))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917034641), .ExpedidoEn.Referencia))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917034685), .ExpedidoEn.Colonia))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917034636), .ExpedidoEn.Localidad))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917034597), .ExpedidoEn.Municipio))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917034614), .ExpedidoEn.Estado))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917034566), .ExpedidoEn.Pais))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917034580), .ExpedidoEn.CodigoPostal))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364673), .ExpedidoEn.LugarExpedicion))

            ' The Receptor identity and DomicilioFical address come next. DomicilioFical members
            ' are spelled noExterior and noInterior here, unlike the NoExterior and NoInterior
            ' members of ExpedidoEn.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917074375), .Receptor.Rfc))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917074150), .Receptor.NombreComercial))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917074385), .Receptor.RazonSocial))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917074124), .Receptor.DomicilioFical.Calle))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917074136), .Receptor.DomicilioFical.noExterior))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917074091), .Receptor.DomicilioFical.noInterior))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917074199), .Receptor.DomicilioFical.Referencia))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917074106), .Receptor.DomicilioFical.Colonia))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917074056), .Receptor.DomicilioFical.Localidad))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917074072), .Receptor.DomicilioFical.Municipio))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917074024), .Receptor.DomicilioFical.Estado))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917074023), .Receptor.DomicilioFical.Pais))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917074032), .Receptor.DomicilioFical.CodigoPostal))
            ' Receptor.Email is the last Receptor pair in this group. Receptor.ClaveCliente is
            ' written further down, apart from the address block.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917052974), .Receptor.Email))

            ' CondicionesPago, MetodoPago and FormaPago are passed as plain two-argument pairs,
            ' with no type tag.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917066497), .CondicionesPago))

            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917363720), .MetodoPago))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917363741), .FormaPago))

            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917066874), .Moneda))
            ' Paridad is tagged eNumeric, so its value is handed over for numeric storage rather
            ' than as text.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(916994746), .Paridad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            ' CInt rounds TasaIva to the nearest whole number, and halves go to the even
            ' neighbour. For example, 15.6 becomes 16, while both 15.5 and 16.5 become 16. Any
            ' fractional part of the rate is therefore lost before storage.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917066442), CInt(.TasaIva), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364719), .NumeroOrden))
            ' The same NumeroControl value is written here and again under a second key just
            ' below, so both columns always receive identical values from this method.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917053022), .NumeroControl))

            'Legacy eBook-eFacturas
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917117364), .NumeroControl))


            ' MotivoDescuento is untyped. DescuentoPorciento and DescuentoImporte are tagged
            ' eNumeric.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917066416), .MotivoDescuento))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917066365), .DescuentoPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))

            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917067194), .DescuentoImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))

            ' Subtotal, TotalImporte and TotalIva are stored as given. This method does not
            ' recompute or cross-check them against the detail lines.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917066274), .Subtotal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364735), .TotalImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))

            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917134304), .TotalIva, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            ' Observaciones1 through Observaciones10 are written unconditionally. Observaciones11
            ' through Observaciones25 follow much later, after CveCtaContablePago.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917004775), .Observaciones1))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917056170), .Observaciones2))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917056177), .Observaciones3))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917056132), .Observaciones4))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917056107), .Observaciones5))

            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364648), .Observaciones6))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364671), .Observaciones7))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364610), .Observaciones8))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364585), .Observaciones9))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364604), .Observaciones10))

            ' ExtraNumerico1 through ExtraNumerico10 on the header are all tagged eNumeric. The
            ' detail loop writes members of the same names under different keys.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917332751), .ExtraNumerico1, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917332730), .ExtraNumerico2, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917332649), .ExtraNumerico3, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917332612), .ExtraNumerico4, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917332595), .ExtraNumerico5, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917333318), .ExtraNumerico6, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917333301), .ExtraNumerico7, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917333216), .ExtraNumerico8, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917333215), .ExtraNumerico9, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917333133), .ExtraNumerico10, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))

            ' These are the per-rate taxable totals and VAT totals, TotalGravado0/10/15 and
            ' TotalIva10/15, each passed through as a numeric value.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364546), .TotalGravado0, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364562), .TotalGravado10, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364517), .TotalGravado15, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364532), .TotalIva10, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364480), .TotalIva15, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))

            ' IsrRetenido and IvaRetenido are numeric header amounts, separate from the per-line
            ' retention columns in the detail loop.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917134240), .IsrRetenido, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917134261), .IvaRetenido, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))

            ' ISHPorciento and ISHImporte are written as a numeric pair, with no relation between
            ' them enforced here.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917212859), .ISHPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917102437), .ISHImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))

            ' Each ImpLoc group has one untyped description and two eNumeric values (rate and
            ' amount), first for the Retenido block and then for the Traslado block.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364462), .ImpLocRetenidoDescripcion))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364425), .ImpLocRetenidoTasa, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364432), .ImpLocRetenidoImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364412), .ImpLocTrasladoDescripcion))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364359), .ImpLocTrasladoTasa, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917134276), .ImpLocTrasladoImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))

            ' Receptor.ClaveCliente sits after the tax blocks, so it is the last Receptor pair
            ' added.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917039661), .Receptor.ClaveCliente))

            ' EntregarA contributes only four members: NombreComercial, RazonSocial, and the
            ' Colonia and Estado of its DomicilioFical.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917008123), .EntregarA.NombreComercial))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364334), .EntregarA.RazonSocial))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917000565), .EntregarA.DomicilioFical.Colonia))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917000288), .EntregarA.DomicilioFical.Estado))

            ' NumCtaPago, FolioFiscalOriginal and SerieFolioFiscalOriginal are written
            ' unconditionally, even when blank.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917034948), .NumCtaPago))

            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917035154), .FolioFiscalOriginal))

            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917035128), .SerieFolioFiscalOriginal))
            ' The date pair is added only when the value falls strictly after the 1950 cutoff. A
            ' Date left at Date.MinValue, or any date on or before the cutoff, produces no pair at
            ' all.
            If .FechaFolioFiscalOriginal > New Date(1950, 1, 1) Then
                _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917035077), .FechaFolioFiscalOriginal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eDate))
            End If

            ' MontoFolioFiscalOriginal is added unconditionally, unlike the guarded date above it.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917035054), .MontoFolioFiscalOriginal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))


            ' NumRegIdTrib, ResidenciaFiscal, UUIDCFDIRelacionado, TipoRelacionCFDIRelacionado and
            ' UsoCFDI are untyped pairs that are always added.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917051509), .NumRegIdTrib))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917068473), .ResidenciaFiscal))

            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917035935), .UUIDCFDIRelacionado))

            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917035965), .TipoRelacionCFDIRelacionado))

            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917069031), .UsoCFDI))

            ' String.IsNullOrEmpty skips both Nothing and an empty string. A string of only spaces
            ' is still added, so a blank-looking FolioNumber does get written.
            If String.IsNullOrEmpty(.FolioNumber) = False Then
                _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917002193), .FolioNumber))
            End If
            ' FolioSerie follows the same guard, so a null or empty serie produces no pair.
            If String.IsNullOrEmpty(.FolioSerie) = False Then
                _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917002190), .FolioSerie))
            End If
            ' InvoiceDate uses the same 1950 cutoff as FechaFolioFiscalOriginal and is tagged
            ' eDate when it passes.
            If .InvoiceDate > New Date(1950, 1, 1) Then
                _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917033258), .InvoiceDate, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eDate))
            End If

            ' PDFFile is added only when non-empty.
            If String.IsNullOrEmpty(.PDFFile) = False Then
                _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917038803), .PDFFile))
            End If

            ' Pago is added only when non-empty. Its pair is untyped, so it is passed as a string.
            If String.IsNullOrEmpty(.Pago) = False Then
                _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917062292), .Pago))
            End If

            ' Departamento is always added, with no emptiness check, whereas CveCtaContable just
            ' below is guarded.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917074332), .Departamento))
            If String.IsNullOrEmpty(.CveCtaContable) = False Then
                _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917074339), .CveCtaContable))
            End If

            ' UUID is always added, even when empty.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917077756), .UUID))

            ' Both cxc folio members are untyped and unconditional.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917035019), .cxcFolioPoliza))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917035038), .cxcFolioPolizaCanc))

            ' CveCtaContablePago is the only header value tagged eIsKey. Every other header pair
            ' uses eNumeric, eDate or no tag.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364299), .CveCtaContablePago, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eIsKey))
            ' The second run of Observaciones, 11 through 25, is written unconditionally. The key
            ' for Observaciones25 comes from a different numeric range than its neighbours.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364306), .Observaciones11))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364280), .Observaciones12))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364238), .Observaciones13))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917364244), .Observaciones14))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917357050), .Observaciones15))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917356992), .Observaciones16))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917357014), .Observaciones17))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917356988), .Observaciones18))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917356930), .Observaciones19))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917356904), .Observaciones20))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917356926), .Observaciones21))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917356868), .Observaciones22))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917356842), .Observaciones23))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917356848), .Observaciones24))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917133313), .Observaciones25))

            ' The Boolean GenNotaAnticipo is converted to 1 or 0 and stored as a number. IIf
            ' returns Object, and the boxed Integer is what CLS_FieldValues receives.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917356806), IIf(.GenNotaAnticipo, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            ' EstadoPagado and IDCliente are passed through as numeric values without conversion.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917117185), .EstadoPagado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))

            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917128156), .IDCliente, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            ' ImpSanAmbientalPorciento and ImpSanAmbientalImporte form a numeric pair, like the
            ' ISH pair above.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917356780), .ImpSanAmbientalPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917356749), .ImpSanAmbientalImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
            ' ImpuestosLocales is the last header pair and is untyped.
            _FieldValues.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917356712), .ImpuestosLocales))

        End With

        ' The outer list holds one inner list per detail item, in the order the items appear in
        ' OperacionInfo.Detalle. An empty Detalle leaves it empty, while a Detalle of Nothing
        ' makes the For Each throw.
        Dim _MultipleFieldValues As New List(Of List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues))
        For Each _ItemDet As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
            ' A new list is created on every iteration so that rows never share pairs. Reusing one
            ' list would make every entry in _MultipleFieldValues point to the same row.
            Dim _FieldValuesDet As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
            With _ItemDet
                ' Identificacion is tagged eIsKey and added first, making it the only key-typed
                ' pair in each detail row.
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917066934), .Identificacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eIsKey))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917010986), .Codigo))
                ' Cantidad, ValorUnitario and Importe are stored as given. The method does not
                ' check that Importe equals Cantidad times ValorUnitario.
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917068675), .Cantidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                ' This value is a fixed StringTable lookup rather than a member of the item, so
                ' every detail row receives the same constant for this column.
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917074800), StringTable.GetString(917001950)))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917074906), .Descripcion))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917074767), .ValorUnitario, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917067757), .Importe, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                ' IvaPorciento is written here and again under a second key further down, so two
                ' columns per row get the same percentage.
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917055281), .IvaPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(916993325), .Observaciones))
                ' ExcluirDelCFD and ExcluirDeImpresion are Booleans converted to 1 or 0, the same
                ' way GenNotaAnticipo is on the header.
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(916993477), IIf(.ExcluirDelCFD, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917332146), IIf(.ExcluirDeImpresion, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                ' The IEPS amount and percentage are numeric and come straight from the item.
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917332303), .IepsImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917332436), .IepsPorcentaje, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917067019), .IvaPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917066957), .IvaImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))

                ' Each retention type (IVA, ISR, IEPS) contributes an amount and a percentage, all
                ' tagged eNumeric.
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917356721), .IVARetImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917356678), .IVARetPorcentaje, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917134857), .ISRRetImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917356640), .ISRRetPorcentaje, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917356618), .IepsRetImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917356626), .IepsRetPorcentaje, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                ' ClaveProdServ and ClaveUnidad are untyped and always added, even when empty.
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917070336), .ClaveProdServ))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917070848), .ClaveUnidad))

                ' The per-line DescuentoImporte uses a different key from the header
                ' DescuentoImporte.
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917067120), .DescuentoImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                ' Detail Observaciones start at 2 here. The item's plain Observaciones member was
                ' written earlier, and there are ten in all, up to Observaciones10.
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917332023), .Observaciones2))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917332965), .Observaciones3))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917332947), .Observaciones4))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917332865), .Observaciones5))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917332550), .Observaciones6))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917332532), .Observaciones7))

                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917333474), .Observaciones8))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917333456), .Observaciones9))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917333390), .Observaciones10))

                ' Detail ExtraNumerico1 through ExtraNumerico10 use keys distinct from the
                ' header's ExtraNumerico keys, even where the numbers are close.
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917332863), .ExtraNumerico1, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917332754), .ExtraNumerico2, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917332673), .ExtraNumerico3, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917332668), .ExtraNumerico4, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917332587), .ExtraNumerico5, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917333374), .ExtraNumerico6, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917333293), .ExtraNumerico7, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917333272), .ExtraNumerico8, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917333239), .ExtraNumerico9, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917333154), .ExtraNumerico10, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))

                ' These three pairs are explicitly tagged eText, unlike the other untyped detail
                ' strings, which use the two-argument constructor.
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917069222), .TipoIVATrasladado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eText))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917069198), .TipoIEPSTrasladado, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eText))
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917074484), .DescripcionLarga, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eText))

                ' GeneraISH is passed as its own value under an eNumeric tag, without the IIf 1/0
                ' conversion applied to the other flags.
                _FieldValuesDet.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues(StringTable.GetString(917228518), .GeneraISH, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eNumeric))

            End With
            ' The finished row is appended only after every pair for the item has been added, so
            ' each inner list is complete when stored.
            _MultipleFieldValues.Add(_FieldValuesDet)
        Next
        ' IIf evaluates both branches and returns Object, and CInt converts the chosen value back
        ' to Integer. For example, with Id 57, a result of 1 returns 57 and a result of 0 returns
        ' 0. When Id itself is 0, the caller gets 0 either way.
        Return CInt(IIf(CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(SerieInfo.BookId, _FieldValues, _MultipleFieldValues, OperacionInfo.Id, ConnectionString) > 0, OperacionInfo.Id, 0))
    End Function

End Class
