Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports System.Linq
Imports System.Data
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the folio control of the series: each call is handed on to CLS_FoliosControlDAO.
    ''' </summary>
    Public Class CLS_FoliosControlBAL

        Private dq As New CLS_FoliosControlDAO

        Public Function GetEntityObject() As CLS_FoliosControlInfo
            Return dq.GetEntityObject()
        End Function

        Public Function GetFoliosControl(Transaction As CLS_SqlCommandWithTransaction) As CLS_FoliosControlInfo
            Return dq.GetFoliosControl(Transaction)
        End Function

        Public Function SetFoliosControl() As CLS_FoliosControlInfo
            Return dq.SetFoliosControl()
        End Function

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_FoliosControlDAO reads and writes, with a template of its fields (the header's, which SetFoliosControl also reads).</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_FoliosControlDAO.BookName, CLS_FoliosControlDAO.BookName, BookTemplateVersion, CLS_FoliosControlDAO.BookName, {
                ("FolioControl", "FolioControl", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("FesCompra", "FesCompra", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("SerialKey", "SerialKey", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Fecha", "Fecha", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.eFieldType.DATETIME, 20, False),
                ("Cantidad", "Cantidad", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("FoliosDescargados", "FoliosDescargados", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.eFieldType.Integer, 20, False),
                ("IdFolio", "IdFolio", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.eFieldType.Integer, 20, False)})
        End Function

    Public Property ConnectionString As String
        Get
            Return dq.ConnectionString
        End Get
        Set(value As String)
            dq.ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Warns by e-mail, once a day, when more than 80% of the purchased folios are used: the same
    ''' notice as a series' (CLS_SerieBAL.NotifyCantidadFolios), over the purchased folios.
    ''' </summary>
    Public Function NotifyCantidadFolios(ByVal FoliosControlInfo As CLS_FoliosControlInfo, ByVal GeneralCfg As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo) As Boolean
        If FoliosControlInfo Is Nothing OrElse FoliosControlInfo.FoliosComprados <= 0 Then Return False
        Return New CLS_SerieBAL().NotifyCantidadFolios(CLng(FoliosControlInfo.FolioConsumidos), New CLS_SerieInfo With {.LastFolio = CLng(FoliosControlInfo.FoliosComprados)}, GeneralCfg)
    End Function

    End Class

End Namespace
