Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects

Namespace BusinessLayer
    ''' <summary>
    ''' Business side of the taxes of each line of the imported receipts (book gImpuestoProducto): the calls are
    ''' handed on to CLS_ImpuestoProducto_DAL. The first commit lacks this class; written from the Guardata
    ''' program's imports and its product-tax utility.
    ''' </summary>
    Public Class CLS_ImpuestoProducto_BAL
        Private ReadOnly dq As New CLS_ImpuestoProducto_DAL

        ''' <summary>Where the utility's run reports its progress.</summary>
        Public Property CallBack As CLS_BackgroundCallBack
            Get
                Return dq.CallBack
            End Get
            Set(value As CLS_BackgroundCallBack)
                dq.CallBack = value
            End Set
        End Property

        Public Sub GuardaImpuestosDeLosProductos(ByVal dt As DataTable)
            dq.GuardaImpuestosDeLosProductos(dt)
        End Sub

        Public Function GetXMLs(ByVal Year As Integer, ByVal Month As String, ByVal Origin As String) As DataTable
            Return dq.GetXMLs(Year, Month, Origin)
        End Function

        ''' <summary>
        ''' The transferred and withheld taxes of each line of the saved receipt ComprobanteId, the lines taken in
        ''' the order they were saved (their Id in the detail book of gComprobanteENC); lines without taxes give none.
        ''' </summary>
        Public Function GetImpuestos(ByVal ComprobanteId As Integer, ByVal ComprobanteInfo As Facturak.Entity.CLS_gComprobanteInfo) As List(Of CLS_ImpuestoProducto_Info)
            Dim Impuestos As New List(Of CLS_ImpuestoProducto_Info)
            If ComprobanteInfo Is Nothing OrElse ComprobanteInfo.Detalle Is Nothing Then Return Impuestos
            Dim DetailTable As String = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = dq.ConnectionString}.GetDetailTableName("gComprobanteENC")
            Dim Lines As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT IdDet FROM {0} WHERE Num_Doc = @Id ORDER BY IdDet", DetailTable),
                                                                New Hashtable From {{"@Id", ComprobanteId}}, dq.ConnectionString, 0)
            For i As Integer = 0 To ComprobanteInfo.Detalle.Count - 1
                Dim Line = ComprobanteInfo.Detalle(i)
                Dim IdDetalle As Integer = If(Lines IsNot Nothing AndAlso i < Lines.Rows.Count, CInt(Lines.Rows(i)("IdDet")), 0)
                If Not String.IsNullOrEmpty(Line.Tras_Impuesto) Then
                    Impuestos.Add(New CLS_ImpuestoProducto_Info With {.IdDetalle = IdDetalle, .Tipo = "Traslado", .Impuesto = Line.Tras_Impuesto,
                                  .TipoFactor = Line.Tras_TipoFactor, .TasaOCuota = Line.Tras_TasaoCuota, .Base = Line.Tras_Base, .Importe = Line.Tras_Importe})
                End If
                If Not String.IsNullOrEmpty(Line.Ret_Impuesto) Then
                    Impuestos.Add(New CLS_ImpuestoProducto_Info With {.IdDetalle = IdDetalle, .Tipo = "Retencion", .Impuesto = Line.Ret_Impuesto,
                                  .TipoFactor = Line.Ret_TipoFactor, .TasaOCuota = Line.Ret_TasaoCuota, .Base = Line.Ret_Base, .Importe = Line.Ret_Importe})
                End If
            Next
            Return Impuestos
        End Function

        Public Sub SaveList(ByVal Impuestos As List(Of CLS_ImpuestoProducto_Info))
            For Each Impuesto As CLS_ImpuestoProducto_Info In If(Impuestos, New List(Of CLS_ImpuestoProducto_Info))
                dq.Insert(Impuesto)
            Next
        End Sub

        ''' <summary>
        ''' The structure of the book (the taxes of each line of the imported receipts) with the columns the data class writes, for the installers that create the
        ''' books (AuditaNET's).
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Dim Fields As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
            Dim Y As Integer = 5
            For Each Column As String In "IdDetalle:NUMERO:E Importe:NUMERO:E Impuesto:TEXTO:E Base:NUMERO:E TasaOCuota:NUMERO:E Tipo:TEXTO:E TipoFactor:TEXTO:E ClaveGuidDet:TEXTO:E".Split(" "c)
                Dim Part() As String = Column.Split(":"c)
                Fields.Add(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.Coord_X = 5, .Coord_Y = Y, .Description = Part(0), .FieldName = Part(0),
                    .FieldType = Part(1), .Length = If(Part(1) = "TEXTO", 250, 18), .Width = 200, .SectionType = Part(2)(0), .TabIndex = Fields.Count + 1})
                Y += 20
            Next
            Dim Book As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo With {.Name = dq.BookName, .Description = dq.BookName, .HeaderTableName = dq.BookName, .ActualFolio = 1, .InitialFolio = 1}
            Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, Book, "", New CoreFoundation.eBook.BusinessLayer.CLS_Template With {.Description = dq.BookName, .Version = "1.0.0.0", .Fields = Fields})
        End Function
    End Class
End Namespace
