Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

''' <summary>
''' Business side of Facturak's configuration: each call is handed on to CLS_ConfiguracionDAL.
''' </summary>
Public Class CLS_ConfiguracionBAL

    Private dq As New CLS_ConfiguracionDAL

    Public Const BookTemplateVersion As String = "1.0.0.0"

    ''' <summary>The book CLS_ConfiguracionDAL reads and writes, with a template of its fields.</summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_ConfiguracionDAL.m_BookNamePrefix, CLS_ConfiguracionDAL.m_BookNamePrefix, BookTemplateVersion, CLS_ConfiguracionDAL.m_BookNamePrefix, {
            ("AutomaticAutomaticSendToMailFactura", "AutomaticAutomaticSendToMailFactura", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("AutomaticSendToMailNotaCD", "AutomaticSendToMailNotaCD", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("AutomaticAutomaticSendToPrinterFactura", "AutomaticAutomaticSendToPrinterFactura", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("AutomaticSendToPrinterNotaCD", "AutomaticSendToPrinterNotaCD", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("AutoStart", "AutoStart", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("Nombre Empresa", "Nombre Empresa", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("MailEmisor", "MailEmisor", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("ProcessOption", "ProcessOption", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("ImportProcess", "ImportProcess", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("ImportDirectorio", "ImportDirectorio", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("InterfaseType", "InterfaseType", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("MessageToClient", "MessageToClient", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("NumberOfCopiesFactura", "NumberOfCopiesFactura", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("NumberOfCopiesNotas", "NumberOfCopiesNotas", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("ExportDirectorio", "ExportDirectorio", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("CFDPrinterName", "CFDPrinterName", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("CFDNotasPrinterName", "CFDNotasPrinterName", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("ImportTempDirectorio", "ImportTempDirectorio", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("AutoSaveClients", "AutoSaveClients", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("AutoSaveProducts", "AutoSaveProducts", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("AutoPrintPreInvoice", "AutoPrintPreInvoice", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("Encoding", "Encoding", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("Attemps", "Attemps", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("AutomaticSendToPrinterPagosCD", "AutomaticSendToPrinterPagosCD", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("AutomaticSendToMailPagosCD", "AutomaticSendToMailPagosCD", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("SavePrepago", "SavePrepago", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("CorreoEnvioAuto", "CorreoEnvioAuto", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("CorreoEnvioNotaAuto", "CorreoEnvioNotaAuto", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("ImpresionAuto", "ImpresionAuto", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("ImpresionAutoNC", "ImpresionAutoNC", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("AutoIniciar", "AutoIniciar", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("Clave", "Clave", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("EmailDefault", "EmailDefault", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("FeedBackProcess", "FeedBackProcess", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("DirEntrada", "DirEntrada", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("MensajeCliente", "MensajeCliente", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("NumCopias", "NumCopias", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("NoCopiasNC", "NoCopiasNC", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("DirSalida", "DirSalida", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("Impresora", "Impresora", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("ImpresoraAux", "ImpresoraAux", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("ImpresoraNC", "ImpresoraNC", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("DirTemporal", "DirTemporal", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("ImpresionAutoPagos", "ImpresionAutoPagos", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
            ("CorreoEnvioPagosAuto", "CorreoEnvioPagosAuto", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
    End Function

End Class
