Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer

    ''' <summary>
    ''' The members Guardata's import and installer call on the receipts' business class: the
    ''' imported CFDI's header and lines (book gComprobanteENC), each call handed on to
    ''' CLS_gComprobanteDAL on this class's connection.
    ''' </summary>
    Partial Public Class CLS_ComprobanteBAL

        Public Const gComprobanteTemplateVersion As String = "1.0.0.0"

        Private Function gComprobanteDAL() As Data.CLS_gComprobanteDAL
            Dim DAL As New Data.CLS_gComprobanteDAL
            If Not String.IsNullOrEmpty(ConnectionString) Then DAL.ConnectionString = ConnectionString
            Return DAL
        End Function

        ''' <summary>Stores the imported CFDI inside the transaction: updated when it has an Id, else inserted. Returns its Id.</summary>
        Public Function Save(ByVal gComprobanteInfo As CLS_gComprobanteInfo, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
            If gComprobanteInfo.Id > 0 Then
                gComprobanteDAL().Update(gComprobanteInfo, Transaction)
                Return gComprobanteInfo.Id
            End If
            Return gComprobanteDAL().Insert(gComprobanteInfo, Transaction)
        End Function

        Public Sub AltergComprobante()
            gComprobanteDAL().AltergComprobante()
        End Sub

        Public Function CreateIdgMaestraIndex() As Boolean
            Return gComprobanteDAL().CreateIdgMaestraIndex()
        End Function

        Public Function CreateIndexComprobanteCFDIRelacionado() As Boolean
            Return gComprobanteDAL().CreateIndexComprobanteCFDIRelacionado()
        End Function

        ''' <summary>The book of the imported CFDIs' headers, with a field for each column its data class writes.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Dim Fields As CLS_gComprobanteInfo.FieldNames = gComprobanteDAL().FieldName
            Dim Numbers As String() = {Fields.IdgMaestra, Fields.Subtotal, Fields.Descuento, Fields.Iva, Fields.Total}
            Dim Dates As String() = {Fields.InvoiceDate, Fields.FechaTimbrado}
            Dim Names As IEnumerable(Of String) = GetType(CLS_gComprobanteInfo.FieldNames).GetProperties().
                Select(Function(f) CStr(f.GetValue(Fields, Nothing))).Where(Function(n) n <> Fields.Id)
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, Data.CLS_gComprobanteDAL.m_BookName, Data.CLS_gComprobanteDAL.m_BookName,
                gComprobanteTemplateVersion, Data.CLS_gComprobanteDAL.m_BookName, Names.Select(Function(n) (n, n,
                    If(Numbers.Contains(n), CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.DATA_ENTERO,
                       If(Dates.Contains(n), CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.eFieldType.DATETIME, CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String)),
                    If(Dates.Contains(n), 20, 250), False)).ToArray())
        End Function

        ''' <summary>
        ''' The report of the imported CFDIs (every header of the book), found by its name or
        ''' created; its Id.
        ''' </summary>
        Public Function GetOrCreateDefaultFormatPrint() As Integer
            Const Name As String = "Reporte de Comprobantes"
            Dim ReportBal As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = ReportBal.GetReport(Name)
            If Report IsNot Nothing AndAlso Report.Id > 0 Then Return Report.Id
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo With {
                .Name = Name, .Description = Name, .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.SQL,
                .SQLStatement = String.Format("SELECT * FROM [{0}]", CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(Data.CLS_gComprobanteDAL.m_BookName, ConnectionString))}
            Return ReportBal.Save(Report, New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo))
        End Function

    End Class
End Namespace
