' Stores one invoice operation, its header plus its detail lines, in the book named by
' SerieInfo.BookId, and reads a header back by its NUMMAT value. Insert and Update do the same
' flattening. Each turns CLS_OperacionInfo into a list of named CLS_FieldValues for the header and
' one such list per detail line. They then hand both to Functions.InsertinBook or
' Functions.UpdateinBook, which do the writing. The read path works differently: it resolves the
' physical header table through CLS_MAESTRA, runs a SQL query and maps one row into a new
' CLS_OperacionInfo without loading any detail lines. The only state shared across methods is the
' inherited ConnectionString, which the read path passes to CLS_MAESTRA.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports System.Data.OleDb
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer.Soldenia
    ''' <summary>
    ''' Soldenia-specific data access for invoice headers and their lines. Each value is bound to a
    ''' book column by name, and the column names here must exist in the target book.
    ''' </summary>
    Public Class CLS_SoldeniaOperacionDAO
        Inherits CLS_OperacionDAO
        ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
        Private Const CONST_HeaderFechaDocumento As String = "CONST_HeaderFechaDocumento"
        ''' <summary>
        ''' Each constant's value is its own name, so a row lookup through one of them reads the
        ''' column whose name is exactly that text. Changing a value changes which column
        ''' GetOperacionBySerieFolio reads.
        ''' </summary>
        Private Const CONST_HeaderFormaPago As String = "CONST_HeaderFormaPago"
        Private Const CONST_HeaderIDCampo As String = "CONST_HeaderIDCampo"
        Private Const CONST_HeaderMetodoPago As String = "CONST_HeaderMetodoPago"
        Private Const CONST_IsGenerated As String = "CONST_IsGenerated"
        Private Const CONST_OperacionSubtotal As String = "CONST_OperacionSubtotal"
        Private Const CONST_OperacionTotalImporte As String = "CONST_OperacionTotalImporte"
        Private Const CONST_OperacionTotalIva As String = "CONST_OperacionTotalIva"
        Private Const CONST_Receptor_DomFisc_NumExt As String = "CONST_Receptor_DomFisc_NumExt"
        Private Const CONST_Receptor_DomFisc_NumInt As String = "CONST_Receptor_DomFisc_NumInt"

        ''' <summary>
        ''' Builds the header list, then one detail list per line, and returns whatever InsertinBook
        ''' returns for the book. This class adds no validation of its own before the write, so any
        ''' required-field checks must happen in the caller or in InsertinBook.
        ''' </summary>
        Public Overrides Function Insert(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer

            ' Header values are matched to book columns by the first argument's text. Renaming a
            ' string here without renaming the book column makes that value unmatched.
            Dim values As New List(Of CLS_FieldValues)
            With OperacionInfo
                ' ExpedidoEn, Receptor and EntregarA are read through directly. A Nothing
                ' sub-object on OperacionInfo therefore throws a NullReferenceException before
                ' anything is written.
                values.Add(New CLS_FieldValues("ExpedidoEn_Nombre", .ExpedidoEn.Nombre))
                values.Add(New CLS_FieldValues("ExpedidoEn_Calle", .ExpedidoEn.Calle))
                values.Add(New CLS_FieldValues("ExpedidoEn_NumExt", .ExpedidoEn.NoExterior))
                values.Add(New CLS_FieldValues("ExpedidoEn_NumInt", .ExpedidoEn.NoInterior))
                values.Add(New CLS_FieldValues("ExpedidoEn_Referencia", .ExpedidoEn.Referencia))
                values.Add(New CLS_FieldValues("ExpedidoEn_Colonia", .ExpedidoEn.Colonia))
                values.Add(New CLS_FieldValues("ExpedidoEn_Localidad", .ExpedidoEn.Localidad))
                values.Add(New CLS_FieldValues("ExpedidoEn_Municipio", .ExpedidoEn.Municipio))
                values.Add(New CLS_FieldValues("ExpedidoEn_Estado", .ExpedidoEn.Estado))
                values.Add(New CLS_FieldValues("ExpedidoEn_Pais", .ExpedidoEn.Pais))
                values.Add(New CLS_FieldValues("ExpedidoEn_CodigoPostal", .ExpedidoEn.CodigoPostal))
                ' The receptor's RazonSocial goes into the column named Receptor_Nombre, while
                ' NombreComercial keeps its own column. GetOperacionBySerieFolio reads them back
                ' the same way.
                values.Add(New CLS_FieldValues("Receptor_RFC", .Receptor.Rfc))
                values.Add(New CLS_FieldValues("Receptor_NombreComercial", .Receptor.NombreComercial))
                values.Add(New CLS_FieldValues("Receptor_Nombre", .Receptor.RazonSocial))
                ' The fiscal address comes from the DomicilioFical sub-object. The client key,
                ' however, is read from Receptor itself and still stored under a Receptor_DomFisc_
                ' column name.
                values.Add(New CLS_FieldValues("Receptor_DomFisc_Calle", .Receptor.DomicilioFical.Calle))
                values.Add(New CLS_FieldValues("Receptor_DomFisc_NumExt", .Receptor.DomicilioFical.noExterior))
                values.Add(New CLS_FieldValues("Receptor_DomFisc_NumInt", .Receptor.DomicilioFical.noInterior))
                values.Add(New CLS_FieldValues("Receptor_DomFisc_ClaveCliente", .Receptor.ClaveCliente))
                values.Add(New CLS_FieldValues("Receptor_DomFisc_Colonia", .Receptor.DomicilioFical.Colonia))
                values.Add(New CLS_FieldValues("Receptor_DomFisc_Localidad", .Receptor.DomicilioFical.Localidad))
                values.Add(New CLS_FieldValues("Receptor_DomFisc_Municipio", .Receptor.DomicilioFical.Municipio))
                values.Add(New CLS_FieldValues("Receptor_DomFisc_Estado", .Receptor.DomicilioFical.Estado))
                values.Add(New CLS_FieldValues("Receptor_DomFisc_Pais", .Receptor.DomicilioFical.Pais))
                values.Add(New CLS_FieldValues("Receptor_DomFisc_CodigoPostal", .Receptor.DomicilioFical.CodigoPostal))
                values.Add(New CLS_FieldValues("Receptor_Email", .Receptor.Email))
                ' Fields added without a third argument use CLS_FieldValues' default field type.
                ' Only the fields tagged Numeric or Integer below are declared with an explicit
                ' type.
                values.Add(New CLS_FieldValues("CondicionesPago", .CondicionesPago))
                values.Add(New CLS_FieldValues("MetodoPago", .MetodoPago))
                values.Add(New CLS_FieldValues("FormaPago", .FormaPago))
                ' The currency key comes from Constantes.ClaveMoneda, not from OperacionInfo.
                ' Every header written by this class therefore carries the same currency key,
                ' whatever the operation holds.
                values.Add(New CLS_FieldValues("ClaveMoneda", Constantes.ClaveMoneda))
                values.Add(New CLS_FieldValues("NumeroOrden", .NumeroOrden))
                values.Add(New CLS_FieldValues("MotivoDescuento", .MotivoDescuento))
                ' Monetary amounts, percentages and rates are tagged Numeric so the book layer can
                ' treat them as numbers rather than text. Each Porciento/Importe pair (discount,
                ' special discount, Castigo, FalsoManejo) is stored as two independent values;
                ' nothing here derives one from the other.
                values.Add(New CLS_FieldValues("DescuentoPorciento", .DescuentoPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("DescuentoImporte", .DescuentoImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("TasaIVA", .TasaIva, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("Subtotal", .Subtotal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("TotalImporte", .TotalImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("TotalIVA", .TotalIva, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("Observaciones1", .Observaciones1))
                values.Add(New CLS_FieldValues("Observaciones2", .Observaciones2))
                values.Add(New CLS_FieldValues("Observaciones3", .Observaciones3))
                values.Add(New CLS_FieldValues("Observaciones4", .Observaciones4))
                values.Add(New CLS_FieldValues("SumaOfertas", .SumaOfertas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("SumaHoja", .SumaHoja, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                ' AgenteClave is the only header value tagged Integer. The agent name beside it
                ' stays untyped.
                values.Add(New CLS_FieldValues("AgenteClave", .AgenteClave, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                values.Add(New CLS_FieldValues("AgenteNombre", .AgenteNombre))
                values.Add(New CLS_FieldValues("Ruta", .Ruta))
                values.Add(New CLS_FieldValues("TotalGravado0", .TotalGravado0, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("TotalGravado10", .TotalGravado10, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("TotalGravado15", .TotalGravado15, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("TotalIva10", .TotalIva10, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("TotalIva15", .TotalIva15, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("DescuentoEspecialImporte", .DescuentoEspecialImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("DescuentoEspecialPorciento", .DescuentoEspecialPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("CastigoImporte", .CastigoImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("CastigoPorciento", .CastigoPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("FalsoManejoImporte", .FalsoManejoImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("FalsoManejoPorciento", .FalsoManejoPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                ' Only four EntregarA fields are stored: both names plus colonia and estado.
                ' Street, numbers and postal code of that party are not written by this method.
                values.Add(New CLS_FieldValues("EntregarA_NombreComercial", .EntregarA.NombreComercial))
                values.Add(New CLS_FieldValues("EntregarA_Nombre", .EntregarA.RazonSocial))
                values.Add(New CLS_FieldValues("EntregarA_DomFisc_Colonia", .EntregarA.DomicilioFical.Colonia))
                values.Add(New CLS_FieldValues("EntregarA_DomFisc_Estado", .EntregarA.DomicilioFical.Estado))
            End With

            ' Each inner list is one detail line, kept in the order of OperacionInfo.Detalle. An
            ' empty Detalle yields an empty outer list, so the header is still sent with zero
            ' lines.
            Dim dvalues As New List(Of List(Of CLS_FieldValues))
            ' Iterating a Nothing Detalle throws a NullReferenceException, so callers must provide
            ' at least an empty collection.
            For Each detset As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                Dim detValues As New List(Of CLS_FieldValues)
                With detset
                    ' The line's Identificacion is written as an Integer under CodigoArticulo. The
                    ' separate Codigo field further down is stored as text.
                    detValues.Add(New CLS_FieldValues("CodigoArticulo", .Identificacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                    ' The ClaveUnidad column receives the line's Cantidad, tagged Numeric. Any
                    ' reader of this column must interpret it accordingly.
                    detValues.Add(New CLS_FieldValues("ClaveUnidad", .Cantidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    ' Unidad is always written as an empty string, whatever the detail object
                    ' holds.
                    detValues.Add(New CLS_FieldValues("Unidad", ""))
                    detValues.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                    detValues.Add(New CLS_FieldValues("ValorUnitario", .ValorUnitario, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    detValues.Add(New CLS_FieldValues("Importe", .Importe, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    ' ClaveGrupo, Laboratorio, Obsequio and Ubicacion go in untyped, while the
                    ' price, margin and IVA percentage fields are tagged Numeric.
                    detValues.Add(New CLS_FieldValues("ClaveGrupo", .ClaveGrupo))
                    detValues.Add(New CLS_FieldValues("Laboratorio", .Laboratorio))
                    detValues.Add(New CLS_FieldValues("IvaPorciento", .IvaPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    detValues.Add(New CLS_FieldValues("Obsequio", .Obsequio))
                    detValues.Add(New CLS_FieldValues("Ubicacion", .Ubicacion))
                    detValues.Add(New CLS_FieldValues("MargenFarmacia", .MargenFarmacia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    detValues.Add(New CLS_FieldValues("Codigo", .Codigo))
                    detValues.Add(New CLS_FieldValues("PrecioPublico", .PrecioPublico, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                End With
                ' The detail list is added only after all fourteen of its fields are filled, so
                ' every inner list has the same shape.
                dvalues.Add(detValues)
            Next

            ' The header and all detail lists travel in a single call, keyed by the book id from
            ' SerieInfo. The integer result is passed straight through to the caller.
            Return Functions.InsertinBook(SerieInfo.BookId, values, dvalues)
        End Function

        ''' <summary>
        ''' Sends the same header and detail fields as Insert to UpdateinBook, targeting the
        ''' existing record by OperacionInfo.Id. Changing a field in one method without the other
        ''' makes insert and update write different sets of columns.
        ''' </summary>
        Public Overrides Function Update(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer

            ' The header list matches Insert's field set. The one difference is that TasaIVA is
            ' added right after ClaveMoneda instead of after DescuentoImporte.
            Dim values As New List(Of CLS_FieldValues)
            With OperacionInfo
                values.Add(New CLS_FieldValues("ExpedidoEn_Nombre", .ExpedidoEn.Nombre))
                values.Add(New CLS_FieldValues("ExpedidoEn_Calle", .ExpedidoEn.Calle))
                values.Add(New CLS_FieldValues("ExpedidoEn_NumExt", .ExpedidoEn.NoExterior))
                values.Add(New CLS_FieldValues("ExpedidoEn_NumInt", .ExpedidoEn.NoInterior))
                values.Add(New CLS_FieldValues("ExpedidoEn_Referencia", .ExpedidoEn.Referencia))
                values.Add(New CLS_FieldValues("ExpedidoEn_Colonia", .ExpedidoEn.Colonia))
                values.Add(New CLS_FieldValues("ExpedidoEn_Localidad", .ExpedidoEn.Localidad))
                values.Add(New CLS_FieldValues("ExpedidoEn_Municipio", .ExpedidoEn.Municipio))
                values.Add(New CLS_FieldValues("ExpedidoEn_Estado", .ExpedidoEn.Estado))
                values.Add(New CLS_FieldValues("ExpedidoEn_Pais", .ExpedidoEn.Pais))
                values.Add(New CLS_FieldValues("ExpedidoEn_CodigoPostal", .ExpedidoEn.CodigoPostal))
                values.Add(New CLS_FieldValues("Receptor_RFC", .Receptor.Rfc))
                values.Add(New CLS_FieldValues("Receptor_NombreComercial", .Receptor.NombreComercial))
                values.Add(New CLS_FieldValues("Receptor_Nombre", .Receptor.RazonSocial))
                values.Add(New CLS_FieldValues("Receptor_DomFisc_Calle", .Receptor.DomicilioFical.Calle))
                values.Add(New CLS_FieldValues("Receptor_DomFisc_NumExt", .Receptor.DomicilioFical.noExterior))
                values.Add(New CLS_FieldValues("Receptor_DomFisc_NumInt", .Receptor.DomicilioFical.noInterior))
                values.Add(New CLS_FieldValues("Receptor_DomFisc_ClaveCliente", .Receptor.ClaveCliente))
                values.Add(New CLS_FieldValues("Receptor_DomFisc_Colonia", .Receptor.DomicilioFical.Colonia))
                values.Add(New CLS_FieldValues("Receptor_DomFisc_Localidad", .Receptor.DomicilioFical.Localidad))
                values.Add(New CLS_FieldValues("Receptor_DomFisc_Municipio", .Receptor.DomicilioFical.Municipio))
                values.Add(New CLS_FieldValues("Receptor_DomFisc_Estado", .Receptor.DomicilioFical.Estado))
                values.Add(New CLS_FieldValues("Receptor_DomFisc_Pais", .Receptor.DomicilioFical.Pais))
                values.Add(New CLS_FieldValues("Receptor_DomFisc_CodigoPostal", .Receptor.DomicilioFical.CodigoPostal))
                values.Add(New CLS_FieldValues("Receptor_Email", .Receptor.Email))
                values.Add(New CLS_FieldValues("CondicionesPago", .CondicionesPago))
                values.Add(New CLS_FieldValues("MetodoPago", .MetodoPago))
                values.Add(New CLS_FieldValues("FormaPago", .FormaPago))
                values.Add(New CLS_FieldValues("ClaveMoneda", Constantes.ClaveMoneda))
                ' TasaIVA sits here, earlier than in Insert. If UpdateinBook binds by name, as the
                ' summary says, the position has no effect.
                values.Add(New CLS_FieldValues("TasaIVA", .TasaIva, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("NumeroOrden", .NumeroOrden))
                values.Add(New CLS_FieldValues("MotivoDescuento", .MotivoDescuento))
                values.Add(New CLS_FieldValues("DescuentoPorciento", .DescuentoPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("DescuentoImporte", .DescuentoImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("Subtotal", .Subtotal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("TotalImporte", .TotalImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("TotalIVA", .TotalIva, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("Observaciones1", .Observaciones1))
                values.Add(New CLS_FieldValues("Observaciones2", .Observaciones2))
                values.Add(New CLS_FieldValues("Observaciones3", .Observaciones3))
                values.Add(New CLS_FieldValues("Observaciones4", .Observaciones4))
                values.Add(New CLS_FieldValues("SumaOfertas", .SumaOfertas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("SumaHoja", .SumaHoja, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("AgenteClave", .AgenteClave, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                values.Add(New CLS_FieldValues("AgenteNombre", .AgenteNombre))
                values.Add(New CLS_FieldValues("Ruta", .Ruta))
                values.Add(New CLS_FieldValues("TotalGravado0", .TotalGravado0, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("TotalGravado10", .TotalGravado10, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("TotalGravado15", .TotalGravado15, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("TotalIva10", .TotalIva10, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("TotalIva15", .TotalIva15, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("DescuentoEspecialImporte", .DescuentoEspecialImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("DescuentoEspecialPorciento", .DescuentoEspecialPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("CastigoImporte", .CastigoImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("CastigoPorciento", .CastigoPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("FalsoManejoImporte", .FalsoManejoImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("FalsoManejoPorciento", .FalsoManejoPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                values.Add(New CLS_FieldValues("EntregarA_NombreComercial", .EntregarA.NombreComercial))
                values.Add(New CLS_FieldValues("EntregarA_Nombre", .EntregarA.RazonSocial))
                values.Add(New CLS_FieldValues("EntregarA_DomFisc_Colonia", .EntregarA.DomicilioFical.Colonia))
                values.Add(New CLS_FieldValues("EntregarA_DomFisc_Estado", .EntregarA.DomicilioFical.Estado))
            End With

            ' The detail lines are rebuilt in full from OperacionInfo.Detalle. An operation whose
            ' Detalle is empty sends an empty detail set to UpdateinBook.
            Dim dvalues As New List(Of List(Of CLS_FieldValues))
            ' As in Insert, a Nothing Detalle throws here, before UpdateinBook is reached.
            For Each detset As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                Dim detValues As New List(Of CLS_FieldValues)
                With detset
                    detValues.Add(New CLS_FieldValues("CodigoArticulo", .Identificacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer))
                    detValues.Add(New CLS_FieldValues("ClaveUnidad", .Cantidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    ' As in Insert, Unidad is always sent as an empty string.
                    detValues.Add(New CLS_FieldValues("Unidad", ""))
                    detValues.Add(New CLS_FieldValues("Descripcion", .Descripcion))
                    detValues.Add(New CLS_FieldValues("ValorUnitario", .ValorUnitario, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    detValues.Add(New CLS_FieldValues("Importe", .Importe, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    detValues.Add(New CLS_FieldValues("ClaveGrupo", .ClaveGrupo))
                    detValues.Add(New CLS_FieldValues("Laboratorio", .Laboratorio))
                    detValues.Add(New CLS_FieldValues("IvaPorciento", .IvaPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    detValues.Add(New CLS_FieldValues("Obsequio", .Obsequio))
                    detValues.Add(New CLS_FieldValues("Ubicacion", .Ubicacion))
                    detValues.Add(New CLS_FieldValues("MargenFarmacia", .MargenFarmacia, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    detValues.Add(New CLS_FieldValues("Codigo", .Codigo))
                    detValues.Add(New CLS_FieldValues("PrecioPublico", .PrecioPublico, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                End With
                dvalues.Add(detValues)
            Next
            ' Returns the operation's own Id when UpdateinBook reports more than zero, otherwise
            ' 0. For example, with Id 57, an UpdateinBook result of 1 returns 57 and a result of 0
            ' returns 0. IIf yields an Object that is converted to the Integer return type.
            Return IIf(Functions.UpdateinBook(SerieInfo.BookId, values, dvalues, OperacionInfo.Id) > 0, OperacionInfo.Id, 0)
        End Function

        ''' <summary>
        ''' Despite its name, this filters on NUMMAT, not on series and folio. A header matches when
        ''' its NUMMAT equals OperacionInfo.Observaciones1. Only the matching row with the
        ''' highest NUMFOL is loaded. Returns Nothing when no row matches.
        ''' </summary>
        Public Function GetOperacionBySerieFolio(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
            ' Stays Nothing unless a row is found, so a missing table result and an empty result
            ' both return Nothing.
            Dim result As CLS_OperacionInfo = Nothing
            Try
                ' CLS_MAESTRA gets this DAO's connection string so the table-name lookup reads the
                ' same database as the query that follows.
                Dim maestraDAO As New CLS_MAESTRA
                maestraDAO.ConnectionString = Me.ConnectionString
                ' The header table's physical name depends on the book, so it is looked up from
                ' BookId rather than fixed in the SQL.
                Dim tableHeaderName As String = maestraDAO.GetHeaderTableName(SerieInfo.BookId)

                ' The table name is inserted unquoted, as returned by GetHeaderTableName. The
                ' NUMMAT value goes inside single quotes.
                Dim sql As String = String.Format("SELECT * " & _
                    "FROM {0} " & _
                    "WHERE NUMMAT = '{1}' " & _
                    "ORDER BY NUMFOL DESC", tableHeaderName, Replace(OperacionInfo.Observaciones1, "'", "''"))

                ' The query text is complete and carries no parameters, so both trailing arguments
                ' are passed as Nothing.
                Dim Tabla As DataTable = ExecuteDatatable(sql, Nothing, Nothing)
                If Tabla IsNot Nothing Then
                    If Tabla.Rows.Count > 0 Then
                        ' Only the first row is mapped; rows with lower NUMFOL for the same NUMMAT
                        ' are ignored.
                        Dim rowOper As DataRow = Tabla.Rows(0)
                        ' The sub-objects are filled by assigning their properties directly. This
                        ' needs ExpedidoEn, Receptor and DomicilioFical to already exist on a new
                        ' CLS_OperacionInfo.
                        result = New CLS_OperacionInfo
                        ' Id and FechaFactura are assigned raw, without ToString or a DBNull
                        ' check. The stored values must therefore convert to the types those
                        ' properties declare.
                        result.Id = rowOper(CONST_HeaderIDCampo)
                        result.FechaFactura = rowOper(CONST_HeaderFechaDocumento)
                        ' ToString on a DBNull gives an empty string, so every text field mapped
                        ' this way comes back as "" rather than failing when the column is null.
                        result.FormaPago = rowOper(CONST_HeaderFormaPago).ToString
                        result.CondicionesPago = rowOper("CondicionesPago").ToString
                        result.MotivoDescuento = rowOper("MotivoDescuento").ToString
                        result.MetodoPago = rowOper(CONST_HeaderMetodoPago).ToString


                        ' The ExpedidoEn columns are read back under the same names Insert and
                        ' Update write them with.
                        result.ExpedidoEn.Nombre = rowOper("ExpedidoEn_Nombre").ToString
                        result.ExpedidoEn.Calle = rowOper("ExpedidoEn_Calle").ToString
                        result.ExpedidoEn.NoExterior = rowOper("ExpedidoEn_NumExt").ToString
                        result.ExpedidoEn.NoInterior = rowOper("ExpedidoEn_NumInt").ToString
                        result.ExpedidoEn.Referencia = rowOper("ExpedidoEn_Referencia").ToString
                        result.ExpedidoEn.Colonia = rowOper("ExpedidoEn_Colonia").ToString
                        result.ExpedidoEn.Localidad = rowOper("ExpedidoEn_Localidad").ToString
                        result.ExpedidoEn.Municipio = rowOper("ExpedidoEn_Municipio").ToString
                        result.ExpedidoEn.Estado = rowOper("ExpedidoEn_Estado").ToString
                        result.ExpedidoEn.Pais = rowOper("ExpedidoEn_Pais").ToString
                        result.ExpedidoEn.CodigoPostal = rowOper("ExpedidoEn_CodigoPostal").ToString


                        ' The receptor mapping mirrors the write side. Receptor_Nombre fills
                        ' RazonSocial, and the client key is read from
                        ' Receptor_DomFisc_ClaveCliente into Receptor.ClaveCliente.
                        result.Receptor.Rfc = rowOper("Receptor_RFC").ToString
                        result.Receptor.NombreComercial = rowOper("Receptor_NombreComercial").ToString
                        result.Receptor.RazonSocial = rowOper("Receptor_Nombre").ToString
                        result.Receptor.DomicilioFical.Calle = rowOper("Receptor_DomFisc_Calle").ToString
                        ' The exterior and interior numbers are read through the constants, so
                        ' they come from the columns named by those constants' values.
                        result.Receptor.DomicilioFical.noExterior = rowOper(CONST_Receptor_DomFisc_NumExt).ToString
                        result.Receptor.DomicilioFical.noInterior = rowOper(CONST_Receptor_DomFisc_NumInt).ToString
                        result.Receptor.ClaveCliente = rowOper("Receptor_DomFisc_ClaveCliente").ToString
                        result.Receptor.DomicilioFical.Colonia = rowOper("Receptor_DomFisc_Colonia").ToString
                        result.Receptor.DomicilioFical.Localidad = rowOper("Receptor_DomFisc_Localidad").ToString
                        result.Receptor.DomicilioFical.Municipio = rowOper("Receptor_DomFisc_Municipio").ToString
                        result.Receptor.DomicilioFical.Estado = rowOper("Receptor_DomFisc_Estado").ToString
                        result.Receptor.DomicilioFical.Pais = rowOper("Receptor_DomFisc_Pais").ToString
                        result.Receptor.DomicilioFical.CodigoPostal = rowOper("Receptor_DomFisc_CodigoPostal").ToString
                        result.Receptor.Email = rowOper("Receptor_Email").ToString

                        ' Null numeric columns default to 0. For example, a DBNull Subtotal
                        ' becomes 0, while a stored 125.50 is copied as 125.50. IIf evaluates both
                        ' branches, and reading a DBNull cell does not throw.
                        result.Subtotal = IIf(Not IsDBNull(rowOper(CONST_OperacionSubtotal)), rowOper(CONST_OperacionSubtotal), 0)
                        result.DescuentoImporte = IIf(Not IsDBNull(rowOper("DescuentoImporte")), rowOper("DescuentoImporte"), 0)
                        result.TasaIva = IIf(Not IsDBNull(rowOper("TasaIVA")), rowOper("TasaIVA"), 0)
                        result.TotalIva = IIf(Not IsDBNull(rowOper(CONST_OperacionTotalIva)), rowOper(CONST_OperacionTotalIva), 0)
                        result.TotalImporte = IIf(Not IsDBNull(rowOper(CONST_OperacionTotalImporte)), rowOper(CONST_OperacionTotalImporte), 0)
                        ' A null IsGenerated column is treated as False.
                        result.IsGenerated = IIf(Not IsDBNull(rowOper(CONST_IsGenerated)), rowOper(CONST_IsGenerated), False)

                        ' FolioSerie comes from the SerieInfo argument, not from the row that was
                        ' read.
                        result.FolioSerie = SerieInfo.Serie
                    End If
                End If
                ' Callers must handle a Nothing result when no header matches.
                Return result
            Catch ex As Exception
                ' Any failure in the lookup, the query or the mapping reaches the caller as an
                ' exception, and no partly filled result is returned.
                Throw ex
            End Try
        End Function

    End Class
End Namespace
