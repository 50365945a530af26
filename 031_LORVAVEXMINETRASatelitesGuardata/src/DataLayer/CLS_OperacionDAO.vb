' Builds the storage form of one operation and its line items and passes both, in a single call,
' to InsertinBook. Insert reads a CLS_OperacionInfo and turns each stored field into a
' CLS_FieldValues entry that pairs a column name with a value and a FieldType. These entries go
' into one master list and, for each line item, one detail list. Control then passes once to
' InsertinBook with the book id from CLS_SerieInfo and ConnectionString, and Insert returns that
' call's Integer result. No state is kept between calls, because the lists are locals rebuilt each
' time. Some master fields are added only when set, so the master columns vary from call to call,
' while every detail list carries the same 55 columns.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects

Namespace DataLayer
    Partial Public Class CLS_OperacionDAO
        Inherits CLS_BaseDataObject


#Region " Inserts " 'Métodos tipo Insert
        ''' <summary>
        ''' Maps one operation onto a master field list and one field list per line item, then hands
        ''' both to InsertinBook for the book given by SerieInfo.BookId and returns its Integer
        ''' unchanged. OperacionInfo, SerieInfo, Receptor, ExpedidoEn, EntregarA and Detalle are
        ''' used without checks, so none of them may be Nothing. Being Overridable, a derived class
        ''' can replace the whole mapping.
        ''' </summary>
        Overridable Function Insert(ByVal SerieInfo As CLS_SerieInfo _
                        , ByVal OperacionInfo As CLS_OperacionInfo) As Integer
            ' Each CLS_FieldValues holds a column name, a value and a field type. The master list
            ' describes the operation record, and lstFieldValuesDetail holds one such list per
            ' line item.
            Dim objFieldValuesMaster As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
            ' Rebound to a fresh list at the start of each pass through Detalle, so at any moment
            ' it holds only the line item being mapped. After the loop it still refers to the last
            ' line's list, which is also the last entry of lstFieldValuesDetail, but nothing reads
            ' it there.
            Dim objFieldValuesDetail As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
            ' Outer list with one inner list per line item, in Detalle order. With three line
            ' items it ends with three inner lists of 55 entries each. With none it stays empty,
            ' but it is not Nothing, because it is created before the loop runs.
            Dim lstFieldValuesDetail As List(Of List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues))
            ' One Try covers both the mapping and the InsertinBook call, so an exception raised
            ' inside InsertinBook leaves through the same Catch as a mapping error, and the caller
            ' cannot tell the two apart by where they were caught.
            Try
                ' Both lists are local and built fresh on every call, so no field values carry
                ' over from an earlier Insert, and two calls on the same instance do not share
                ' lists.
                objFieldValuesMaster = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                ' The With block only holds the reference. An OperacionInfo of Nothing is not
                ' caught here: it fails with a NullReferenceException at the first member read,
                ' the ExpedidoEn access just below, before any list entry exists.
                With OperacionInfo
                    ' ExpedidoEn.Nombre fills the ExpedidoEn column. The rest of ExpedidoEn's
                    ' address goes to the Exp-prefixed columns further down.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpedidoEn", .ExpedidoEn.Nombre, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    ' The IdEmpresa column takes Receptor.Id and passes it as NVarChar.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IdEmpresa", .Receptor.Id, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    ' Receptor supplies the identity columns and, through DomicilioFical, the
                    ' address columns that follow. DomicilioFical must therefore be non-Nothing
                    ' too, or the mapping stops at the Calle column.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RFC", .Receptor.RFC, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreComercial", .Receptor.NombreComercial, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RazonSocial", .Receptor.RazonSocial, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Calle", .Receptor.DomicilioFical.Calle, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoExterior", .Receptor.DomicilioFical.NoExterior, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoInterior", .Receptor.DomicilioFical.NoInterior, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Referencia", .Receptor.DomicilioFical.Referencia, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Colonia", .Receptor.DomicilioFical.Colonia, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Localidad", .Receptor.DomicilioFical.Localidad, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Municipio", .Receptor.DomicilioFical.Municipio, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Estado", .Receptor.DomicilioFical.Estado, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    ' Pais is read from Receptor itself, not from DomicilioFical like the address
                    ' columns around it, so a country kept only on the address object is not what
                    ' gets stored here.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Pais", .Receptor.Pais, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CodigoPostal", .Receptor.DomicilioFical.CodigoPostal, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Email", .Receptor.Email, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    ' The payment condition, method and form are stored as the text they hold, and
                    ' nothing here checks them against a list of allowed codes.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CondicionesPago", .CondicionesPago, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MetododePago", .MetodoPago, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FormadePago", .FormaPago, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Moneda", .Moneda, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    ' Paridad goes to its Decimal column with no conversion or rounding, unlike
                    ' numIVA below, which is forced to a whole number first.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Paridad", .Paridad, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    ' CInt rounds TasaIva to a whole number using banker's rounding, so any
                    ' fraction is lost. For example, 15.4 becomes 15, 15.5 becomes 16, and 16.5
                    ' also becomes 16.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("numIVA", CInt(.TasaIva), eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    ' Several column names differ from the property that feeds them: NodeOrden
                    ' takes NumeroOrden, TOT_Importe takes Subtotal, TotalaPagar takes
                    ' TotalImporte and IVACalculado takes TotalIva. When renaming or searching, go
                    ' by the column string in each entry, not by the property name.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NodeOrden", .NumeroOrden, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    ' NumeroControl is checked before it is trimmed, so a Nothing value is
                    ' skipped. A blank or whitespace-only value leaves the
                    ' NoControl column out. Otherwise the trimmed text is stored, for example "
                    ' A12 " is stored as "A12".
                    If String.IsNullOrWhiteSpace(.NumeroControl) = False Then
                        objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoControl", .NumeroControl.Trim, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    End If
                    ' NoRemision and MotivoDescuento are written on every call, even when empty,
                    ' unlike NoControl just above.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoRemision", .NumeroRemision, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MotivoDescuento", .MotivoDescuento, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    ' The discount percentage and the discount amount are stored independently,
                    ' and nothing here derives one from the other. A 10 percent discount on a
                    ' subtotal of 500 is stored with whatever amount DescuentoImporte holds,
                    ' whether 50 or not.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("deDescuento", .DescuentoPorciento, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descuento", .DescuentoImporte, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    ' The totals are copied, not computed. With Subtotal 100, TotalIva 16 and
                    ' TotalImporte 120, the record gets exactly 100, 120 and 16, so a caller that
                    ' changes one of them must keep the others consistent itself.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TOT_Importe", .Subtotal, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalaPagar", .TotalImporte, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IVACalculado", .TotalIva, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    ' The issuing address columns read ExpedidoEn directly, Pais included, so here
                    ' the country comes from the same object as the street, unlike the Receptor
                    ' columns above.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpCalle", .ExpedidoEn.Calle, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpNoExterior", .ExpedidoEn.NoExterior, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpNoInterior", .ExpedidoEn.NoInterior, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpReferencia", .ExpedidoEn.Referencia, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpColonia", .ExpedidoEn.Colonia, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpLocalidad", .ExpedidoEn.Localidad, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpMunicipio", .ExpedidoEn.Municipio, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpEstado", .ExpedidoEn.Estado, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpPais", .ExpedidoEn.Pais, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpCodigoPostal", .ExpedidoEn.CodigoPostal, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpLugarExpedicion", .ExpedidoEn.LugarExpedicion, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    ' Observaciones1 is stored under the unnumbered column Observaciones, while 2
                    ' to 10 keep their numbers. Observaciones11 to 25 are added much further down,
                    ' so the free-text columns do not sit together in the master list.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones", .Observaciones1, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones2", .Observaciones2, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones3", .Observaciones3, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones4", .Observaciones4, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones5", .Observaciones5, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones6", .Observaciones6, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones7", .Observaciones7, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones8", .Observaciones8, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones9", .Observaciones9, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones10", .Observaciones10, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    ' The ten ExtraNumerico values are written as Decimal on every call, zero or
                    ' not. The detail lists carry their own ten under DET-suffixed names.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico1", .ExtraNumerico1, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico2", .ExtraNumerico2, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico3", .ExtraNumerico3, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico4", .ExtraNumerico4, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico5", .ExtraNumerico5, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico6", .ExtraNumerico6, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico7", .ExtraNumerico7, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico8", .ExtraNumerico8, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico9", .ExtraNumerico9, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico10", .ExtraNumerico10, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    ' The taxable bases and the taxes by rate are copied as they are. Nothing
                    ' checks that Gravable10 and Iva10, or Gravable15 and Iva15, agree with their
                    ' rate.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Gravable0", .TotalGravado0, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Gravable10", .TotalGravado10, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Gravable15", .TotalGravado15, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Iva10", .TotalIva10, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Iva15", .TotalIva15, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    ' The IEPS, retention and ISH values follow the same pattern: each is copied
                    ' from OperacionInfo and none is summed from the line items, even though the
                    ' detail lists carry per-line IEPS and retention amounts of their own.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsImporte", .IepsImporte, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsPorcentaje", .IepsPorciento, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetencionISR", .IsrRetenido, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetencionIVA", .IvaRetenido, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ISHPorciento", .ISHPorciento, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ISHImporte", .ISHImporte, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    ' The retained local tax uses three columns: a free-text description here,
                    ' then a rate and an amount that are converted to text just below.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpLocRetenidoDesc", .ImpLocRetenidoDescripcion, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    ' The rate and amount are turned into text with CStr, which formats by the
                    ' current culture. Under a culture with a comma separator, 0.05 becomes
                    ' "0,05", even though the field is declared Decimal.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpLocRetenidoTasa", CStr(.ImpLocRetenidoTasa), eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    ' The amount gets the same CStr conversion as the rate above it.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpLocRetenidoImporte", CStr(.ImpLocRetenidoImporte), eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    ' The transferred local tax repeats the three-column layout of the retained
                    ' one: a description, then a rate and an amount as text.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpLocTrasladoDesc", .ImpLocTrasladoDescripcion, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    ' Same CStr conversion as the retained local tax above, so the text follows
                    ' the thread's current culture.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpLocTrasladoTasa", CStr(.ImpLocTrasladoTasa), eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    ' Converted with CStr like ImpLocTrasladoTasa, so it follows the same culture
                    ' rules.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpLocTrasladoImporte", CStr(.ImpLocTrasladoImporte), eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    ' ClaveCliente comes from Receptor but sits here, after the tax columns,
                    ' rather than with the other Receptor fields.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveCliente", .Receptor.ClaveCliente, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    ' Only four EntregarA members are stored, but EntregarA itself must still be
                    ' non-Nothing for this line to run.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarANombre", .EntregarA.NombreComercial, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    ' Colonia and Estado come from EntregarA.DomicilioFical, so that nested object
                    ' must be set as well. No street, number or postal code is mapped for the
                    ' delivery party.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarARazonSocial", .EntregarA.RazonSocial, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarAColonia", .EntregarA.DomicilioFical.Colonia, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarAEstado", .EntregarA.DomicilioFical.Estado, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    ' NumCtaPago and the original-folio identifiers are stored as text on every
                    ' call, blank or not.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumCtaPago", .NumCtaPago, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioFiscalOrig", .FolioFiscalOriginal, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SerieFolioFiscalOrig", .SerieFolioFiscalOriginal, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    ' Date columns are added only for values later than 1 Jan 1950. An unset Date
                    ' (1 Jan 0001) or any earlier date leaves the column out of the insert instead
                    ' of storing that value.
                    If .FechaFolioFiscalOriginal > New Date(1950, 1, 1) Then
                        ' Reached only on a strict greater-than against midnight of 1 Jan 1950. A
                        ' value of 1 Jan 1950 at 08:00 passes and is stored, while exactly
                        ' midnight on that day is left out.
                        objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaFolioFiscalOrig", .FechaFolioFiscalOriginal, eBOOK.DataLayer.ModEnums.FieldType.DateTime))
                    End If
                    ' MontoFolioFiscalOrig is not tied to the date check above, so a record can
                    ' receive an original amount with no original date.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MontoFolioFiscalOrig", .MontoFolioFiscalOriginal, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    ' Version and the fields that follow are written as text on every call,
                    ' including the related-CFDI pair of UUID and relation type.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Version", .Version, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NumRegIdTrib", .NumRegIdTrib, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ResidenciaFiscal", .ResidenciaFiscal, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("UUIDCFDIRelacionado", .UUIDCFDIRelacionado, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoRelacionCFDIRelacionado", .TipoRelacionCFDIRelacionado, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("UsoCFDI", .UsoCFDI, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    ' Same 1950 cut-off as FechaFolioFiscalOrig: an unset FechaTimbrado leaves the
                    ' column out.
                    If .FechaTimbrado > New Date(1950, 1, 1) Then
                        objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaTimbrado", .FechaTimbrado, eBOOK.DataLayer.ModEnums.FieldType.DateTime))
                    End If
                    ' CfdBookId and CfdId are written as Decimal on every call. A zero or unset
                    ' value is stored as it is, because there is no guard like the ones on the
                    ' dates.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ComprobanteBookId", .CfdBookId, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ComprobanteId", .CfdId, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    ' IIf turns the Boolean into 1 or 0 for a Decimal column. Both branches are
                    ' constants, so IIf evaluating both of them does no harm.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsGenerated", IIf(.IsGenerated, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    ' Unlike NumeroControl, these optional text fields are not trimmed. Only
                    ' Nothing or "" leaves the column out, so a value of "  " is still written as
                    ' it is. The same rule applies to FolioSerie, PDFFile, Pago and CveCtaContable
                    ' below.
                    If String.IsNullOrEmpty(.FolioNumber) = False Then
                        ' When FolioNumber and FolioSerie are both set, they go as two separate
                        ' columns, and nothing here joins them into one folio string.
                        objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioNumber", .FolioNumber, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    End If
                    If String.IsNullOrEmpty(.FolioSerie) = False Then
                        objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioSerie", .FolioSerie, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    End If
                    ' Same 1950 cut-off: an InvoiceDate on or before 1 Jan 1950 is not sent.
                    If .InvoiceDate > New Date(1950, 1, 1) Then
                        objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("InvoiceDate", .InvoiceDate, eBOOK.DataLayer.ModEnums.FieldType.DateTime))
                    End If
                    ' PDFFile is stored as the text given, and this method neither opens nor
                    ' checks any file.
                    If String.IsNullOrEmpty(.PDFFile) = False Then
                        objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PDFFile", .PDFFile, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    End If
                    If String.IsNullOrEmpty(.Pago) = False Then
                        objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Pago", .Pago, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    End If
                    ' Departamento sits between two guarded fields but has no guard of its own, so
                    ' it is written even when Nothing or empty.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Departamento", .Departamento, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    If String.IsNullOrEmpty(.CveCtaContable) = False Then
                        ' CveCtaContable is declared NVarChar, while CveCtaContablePago below is
                        ' declared NText, so the two account columns do not share a field type.
                        objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CveCtaContable", .CveCtaContable, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    End If
                    ' UUID, the cxc folio fields and CveCtaContablePago are always written, even
                    ' when empty, unlike the guarded optional fields above.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("UUID", .UUID, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("cxcFolioPoliza", .cxcFolioPoliza, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    ' CveCtaContablePago is the only master entry declared NText. Every other text
                    ' column in the master list uses NVarChar.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CveCtaContablePago", .CveCtaContablePago, eBOOK.DataLayer.ModEnums.FieldType.NText))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("cxcFolioPolizaCanc", .cxcFolioPolizaCanc, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    ' Observaciones11 to Observaciones25 continue the free-text series begun
                    ' earlier, and they are written on every call with no guard.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones11", .Observaciones11, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones12", .Observaciones12, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones13", .Observaciones13, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones14", .Observaciones14, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones15", .Observaciones15, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones16", .Observaciones16, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones17", .Observaciones17, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones18", .Observaciones18, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones19", .Observaciones19, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones20", .Observaciones20, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones21", .Observaciones21, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones22", .Observaciones22, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones23", .Observaciones23, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones24", .Observaciones24, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones25", .Observaciones25, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                    ' Stored as 1 or 0 by the same IIf pattern as IsGenerated.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("GenNotaAnticipo", IIf(.GenNotaAnticipo, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    ' EstadoPagado and IDCliente go to Decimal columns as given, with none of the
                    ' IIf conversion used for the Boolean flags.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EstadoPagado", .EstadoPagado, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IDCliente", .IDCliente, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpSanAmbientalPorciento", .ImpSanAmbientalPorciento, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpSanAmbientalImporte", .ImpSanAmbientalImporte, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    ' ImpuestosLocales is the last master entry, written as text next to the
                    ' separate ImpLoc columns above. Nothing here keeps the two in step.
                    objFieldValuesMaster.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ImpuestosLocales", .ImpuestosLocales, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))

                End With
                ' The detail list is created only after the master list is complete, so any error
                ' in the master mapping stops the method before a single line item is read.
                lstFieldValuesDetail = New List(Of List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues))
                ' An empty Detalle produces an empty detail list, which is still passed to
                ' InsertinBook. A Detalle of Nothing throws before anything is stored.
                For Each det In OperacionInfo.Detalle
                    ' A new list is needed for every line item because the list is added to
                    ' lstFieldValuesDetail by reference. Reusing one instance would leave every
                    ' entry pointing at the values of the last line.
                    objFieldValuesDetail = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                    ' If one element of Detalle is Nothing, the first read inside this With
                    ' throws. Earlier items have already been mapped, but since InsertinBook has
                    ' not run, none of them is stored.
                    With det
                        ' Identificacion goes to ClaveProducto as NText, the only NText column in
                        ' the detail list. ClaveProdServ, further down, is a separate NVarChar
                        ' column.
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveProducto", .Identificacion, eBOOK.DataLayer.ModEnums.FieldType.NText))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Codigo", .Codigo, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                        ' Quantity, unit value and amount are copied, not recomputed: Cantidad 3
                        ' with ValorUnitario 10 and Importe 25 is stored with Importe 25.
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Cantidad", .Cantidad, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Medida", .Unidades, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ValorUnitario", .ValorUnitario, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Importe", .Importe, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        ' IvaPorciento is written here and again as IvaPorcientoDET, so both
                        ' columns always hold the same rate.
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IVA", .IvaPorciento, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        ' The first line comment goes to ObservacionesDET without a number.
                        ' Observaciones2 to 10 go to ObservacionesDET2 to ObservacionesDET10
                        ' further down.
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET", .Observaciones, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                        ' ExcluirDelCFD and ExcluirDeImpresion are stored as 1 or 0 by the same
                        ' IIf pattern as the master flags.
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExcluirDelCFD", IIf(.ExcluirDelCFD, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExcluirDeImpresion", IIf(.ExcluirDeImpresion, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        ' FhaPedimento is declared NVarChar, not DateTime, and has no 1950
                        ' cut-off, so whatever it holds is passed on unchanged.
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Pedimento", .Pedimento, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FhaPedimento", .FhaPedimento, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Aduana", .AduanaPedimento, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CuentaPredial", .CuentaPredial, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                        ' DescuentoImporte is written here and again as DescuentoDET, so the two
                        ' columns always hold the same amount for a line.
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("PorcDstoDet", .DescuentoPorciento, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantDstoDet", .DescuentoImporte, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        ' IvaImporte is written here and again as IvaImporteDET, so both columns
                        ' always carry the same line tax amount.
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CantIVADet", .IvaImporte, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        ' The IEPS amount and rate for the line are copied as given, like the
                        ' retention pairs below.
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsImporteDET", .IepsImporte, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsPorcentajeDET", .IepsPorcentaje, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        ' Same value as the IVA column above.
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IvaPorcientoDET", .IvaPorciento, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        ' Same value as CantIVADet above.
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IvaImporteDET", .IvaImporte, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        ' Each retention is a pair of amount and rate. These per-line values are
                        ' not summed into the master RetencionISR or RetencionIVA, which take
                        ' their own totals from OperacionInfo.
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IVARetImporteDET", .IVARetImporte, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IVARetPorcentajeDET", .IVARetPorcentaje, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsrRetImporteDET", .ISRRetImporte, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsrRetPorcentajeDET", .ISRRetPorcentaje, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsRetImporteDET", .IepsRetImporte, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsRetPorcentajeDET", .IepsRetPorcentaje, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        ' ClaveProdServ and ClaveUnidad are stored beside Medida, which came from
                        ' Unidades. The two unit fields are separate, and neither is filled from
                        ' the other.
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveProdServ", .ClaveProdServ, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveUnidad", .ClaveUnidad, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                        ' Same value as CantDstoDet above; a change to one mapping must be made to
                        ' both to keep them equal.
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DescuentoDET", .DescuentoImporte, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET2", .Observaciones2, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET3", .Observaciones3, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET4", .Observaciones4, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET5", .Observaciones5, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET6", .Observaciones6, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET7", .Observaciones7, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET8", .Observaciones8, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET9", .Observaciones9, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET10", .Observaciones10, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                        ' ExtraNumericoDET1 to ExtraNumericoDET10 match the master ExtraNumerico
                        ' columns in name only, because their values come from the line item, not
                        ' from OperacionInfo.
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET1", .ExtraNumerico1, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET2", .ExtraNumerico2, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET3", .ExtraNumerico3, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET4", .ExtraNumerico4, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET5", .ExtraNumerico5, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET6", .ExtraNumerico6, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET7", .ExtraNumerico7, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET8", .ExtraNumerico8, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET9", .ExtraNumerico9, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET10", .ExtraNumerico10, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        ' The IVA and IEPS types are stored as text, while the rates and amounts
                        ' for those taxes sit in Decimal columns above.
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoIVATrasladado", .TipoIVATrasladado, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoIEPSTrasladado", .TipoIEPSTrasladado, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                        ' BaseGravada is copied from the line item, and this method does not
                        ' derive it from Importe or the line discount.
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("BaseGravada", .BaseGravada, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                        ' DescripcionLarga is a second description column next to Descripcion, and
                        ' both are written for each line, whatever their length.
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DescripcionLarga", .DescripcionLarga, eBOOK.DataLayer.ModEnums.FieldType.NVarChar))
                        ' This is the last detail column. The order of these Add calls is the
                        ' order in which the columns appear in each detail list.
                        objFieldValuesDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("GeneraISH", .GeneraISH, eBOOK.DataLayer.ModEnums.FieldType.Decimal))
                    End With
                    ' Inner lists are appended in the order Detalle yields its items, so detail
                    ' records reach InsertinBook in that order.
                    lstFieldValuesDetail.Add(objFieldValuesDetail)
                Next
                ' Nothing is handed over until every master and detail field has been built, so an
                ' exception while mapping any field means InsertinBook is never called and this
                ' method stores nothing.
                Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(SerieInfo.BookId, objFieldValuesMaster, lstFieldValuesDetail, ConnectionString)
            Catch ex As Exception
                ' Every failure reaches the caller as an exception, including a
                ' NullReferenceException from a missing nested object. The method never returns a
                ' value after a failure.
                Throw ex
            End Try

        End Function

#End Region

    End Class
End Namespace
