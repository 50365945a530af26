Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports CLS_Template = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template
Imports CLS_Template_Fields = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
Imports CLS_Template_Field_Collection = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
Imports CLS_BookStructure = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
Imports CLS_gComprobanteDAL = LORVAVEX.MINETRA.Satelites.Facturak.Data.CLS_gComprobanteDAL

Namespace BusinessLayer
    ''' <summary>
    ''' The business side of the imported invoices' book (gComprobanteENC, its lines in the detail
    ''' table): the first commit holds only its data side (eFacturasCore's CLS_gComprobanteDAL); this
    ''' class is written from its callers (the XML and layout imports, the Guardata program, AuditaNET's
    ''' book setup and its SAT subclass).
    ''' </summary>
    Public Class CLS_gComprobanteBAL

        Public Const m_Version As String = "1.0.0.0"

        Public Sub New()
            If Not String.IsNullOrWhiteSpace(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
                ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>The database of the books; every call hands it to the data side.</summary>
        Public Property ConnectionString As String

        ''' <summary>The data side; a subclass over another book overrides it.</summary>
        Protected Overridable Function CreateDAL() As CLS_gComprobanteDAL
            Dim dal As New CLS_gComprobanteDAL()
            If Not String.IsNullOrEmpty(ConnectionString) Then dal.ConnectionString = ConnectionString
            Return dal
        End Function

        ''' <summary>The invoice of a gMaestra record (by its IdgMaestra); Nothing when it has none.</summary>
        Public Overridable Function GetEntityObject(IdgMaestra As Integer) As CLS_gComprobanteInfo
            Return CreateDAL().GetEntityObject(IdgMaestra)
        End Function

        ''' <summary>Adds the invoice with its lines, or updates it when it already has an Id; returns its Id.</summary>
        Public Overridable Function Save(Info As CLS_gComprobanteInfo) As Integer
            If Info Is Nothing Then Throw New ArgumentNullException(NameOf(Info))
            Dim dal As CLS_gComprobanteDAL = CreateDAL()
            If Info.Id > 0 Then
                dal.Update(Info)
            Else
                Info.Id = dal.Insert(Info)
            End If
            Return Info.Id
        End Function

        ''' <summary>As Save, inside the caller's transaction.</summary>
        Public Overridable Function Save(Info As CLS_gComprobanteInfo, ByRef Transaction As CLS_SqlCommandWithTransaction) As Integer
            If Transaction Is Nothing Then Return Save(Info)
            If Info Is Nothing Then Throw New ArgumentNullException(NameOf(Info))
            Dim dal As CLS_gComprobanteDAL = CreateDAL()
            If Info.Id > 0 Then
                dal.Update(Info, Transaction)
            Else
                Info.Id = dal.Insert(Info, Transaction)
            End If
            Return Info.Id
        End Function

        ''' <summary>Saves only the header of an invoice read from a text layout (it has no lines).</summary>
        Public Overridable Function SaveLayout(Info As CLS_gComprobanteInfo) As Integer
            If Info Is Nothing Then Throw New ArgumentNullException(NameOf(Info))
            Dim dal As CLS_gComprobanteDAL = CreateDAL()
            If Info.Id > 0 Then
                dal.Update(Info)
            Else
                Info.Id = dal.InsertLayout(Info)
            End If
            Return Info.Id
        End Function

#Region "Book"

        ''' <summary>The book of the invoices and its template (header and detail fields), as the modules register it.</summary>
        Public Overridable Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Dim dal As CLS_gComprobanteDAL = CreateDAL()
            Dim book As New CLS_BookInfo With {.Description = "Comprobantes importados", .IsForModule = True, .Name = CStr(dal.BookName)}
            Dim template As New CLS_Template With {.Description = CStr(dal.BookName), .Fields = GetTemplateFieldCollection(), .Version = m_Version}
            Return New CLS_BookStructure(AssemblyName, book, "Comprobantes importados", template)
        End Function

        ''' <summary>
        ''' The fields the data side writes: the header's (section E) and the lines' (section D), amounts
        ''' as numbers and the stamping date as a date.
        ''' </summary>
        Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Dim dal As CLS_gComprobanteDAL = CreateDAL()
            Dim h = dal.FieldName
            Dim d = dal.DetalleFieldName
            Dim fields As New CLS_Template_Field_Collection
            Dim header As (Name As String, Type As String)() = {
                (h.IdgMaestra, "NUMERO"), (h.Serie, "TEXTO"), (h.Folio, "TEXTO"), (h.UUID, "TEXTO"), (h.FechaTimbrado, "FECHA"),
                (h.NoCertificadoSAT, "TEXTO"), (h.Confirmacion, "TEXTO"), (h.CfdiRelacionadoTipoRelacion, "TEXTO"), (h.CfdiRelacionadoUUID, "TEXTO"),
                (h.EmisorRFC, "TEXTO"), (h.EmisorRazonSocial, "TEXTO"), (h.EmisorCalle, "TEXTO"), (h.EmisorNoExterior, "TEXTO"),
                (h.EmisorColonia, "TEXTO"), (h.EmisorMunicipio, "TEXTO"), (h.EmisorEstado, "TEXTO"), (h.EmisorPais, "TEXTO"), (h.EmisorCodigoPostal, "TEXTO"),
                (h.ReceptorRFC, "TEXTO"), (h.ReceptorRazonSocial, "TEXTO"), (h.ReceptorCalle, "TEXTO"), (h.ReceptorNoExterior, "TEXTO"),
                (h.ReceptorColonia, "TEXTO"), (h.ReceptorMunicipio, "TEXTO"), (h.ReceptorEstado, "TEXTO"), (h.ReceptorPais, "TEXTO"), (h.ReceptorCodigoPostal, "TEXTO"),
                (h.ReceptorResidenciafiscal, "TEXTO"), (h.ReceptorNumRegIdTrib, "TEXTO"), (h.ReceptorUsoCFDI, "TEXTO"),
                (h.FormaDePago, "TEXTO"), (h.CondicionesDePago, "TEXTO"), (h.CantidadConLetra, "TEXTO"),
                (h.Subtotal, "NUMERO"), (h.Descuento, "NUMERO"), (h.Iva, "NUMERO"), (h.Total, "NUMERO"), (h.SelloCFD, "TEXTO"), (h.SelloSAT, "TEXTO")}
            Dim detail As (Name As String, Type As String)() = {
                (d.Cantidad, "NUMERO"), (d.Unidad, "TEXTO"), (d.NoIdentificacion, "TEXTO"), (d.Descripcion, "TEXTO"), (d.ValorUnitario, "NUMERO"),
                (d.Importe, "NUMERO"), (d.ClaveProdServ, "TEXTO"), (d.ClaveUnidad, "TEXTO"), (d.DescuentoC, "NUMERO"),
                (d.Tras_Base, "NUMERO"), (d.Tras_Impuesto, "TEXTO"), (d.Tras_TipoFactor, "TEXTO"), (d.Tras_TasaoCuota, "NUMERO"), (d.Tras_Importe, "NUMERO"),
                (d.Tras_Iva, "NUMERO"), (d.Tras_IEPS, "NUMERO"), (d.Ret_Base, "NUMERO"), (d.Ret_Impuesto, "TEXTO"), (d.Ret_TipoFactor, "TEXTO"),
                (d.Ret_TasaoCuota, "NUMERO"), (d.Ret_Importe, "NUMERO")}
            AddFields(fields, header, "E"c)
            AddFields(fields, detail, "D"c)
            Return fields
        End Function

        Private Shared Sub AddFields(Fields As CLS_Template_Field_Collection, List As (Name As String, Type As String)(), Section As Char)
            For i As Integer = 0 To List.Length - 1
                Fields.Add(New CLS_Template_Fields With {
                    .FieldName = List(i).Name, .Description = List(i).Name, .FieldType = List(i).Type,
                    .Length = If(List(i).Type = "TEXTO", 500, 100), .Letter = String.Empty, .SectionType = Section,
                    .Coord_X = 5 + 300 * (i Mod 2), .Coord_Y = 5 + 20 * (i \ 2), .TabIndex = i + 1, .Width = 112})
            Next
        End Sub

#End Region

        ''' <summary>
        ''' The report that lists the invoices of the book ("Reporte de Comprobantes", from a stamping
        ''' date on), made the first time and rewritten while the stored one has ActualizarPorChk set, as
        ''' CLS_ReciboBAL makes the receipts'; returns its Id (0 when the book is not there yet).
        ''' </summary>
        Public Overridable Function GetOrCreateDefaultFormatPrint() As Integer
            Const ReportName As String = "Reporte de Comprobantes"
            Dim dal As CLS_gComprobanteDAL = CreateDAL()
            Dim maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim table As String = maestra.GetHeaderTableName(CStr(dal.BookName))
            If String.IsNullOrEmpty(table) Then Return 0

            Dim reportBal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim report As CLS_ReportInfo = reportBal.GetReport(ReportName)
            If report Is Nothing OrElse report.Id <= 0 Then report = New CLS_ReportInfo
            With report
                .Name = ReportName
                .Description = ReportName
                .ReportType = CLS_ReportInfo.eReportType.SQL
                .SQLStatement = String.Format("SELECT [{0}].* FROM [{0}]", table)
            End With
            Dim questions As New List(Of CLS_ReportQuestionInfo) From {
                New CLS_ReportQuestionInfo With {.FilterName = dal.FieldName.FechaTimbrado, .FilterPrompt = "Fecha", .FieldType = "Fecha", .CompareOperator = ">="}}
            Dim id As Integer = 0
            If report.ActualizarPorChk Then id = reportBal.Save(report, questions)
            If report.Id > 0 Then id = report.Id
            Return id
        End Function

    End Class
End Namespace
