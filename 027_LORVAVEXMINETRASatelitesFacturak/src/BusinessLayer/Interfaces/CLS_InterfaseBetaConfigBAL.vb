Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

Namespace BusinessLayer.Interfaces

    ''' <summary>
    ''' Business side of the Beta interface's configuration: each call is handed on to CLS_InterfaseBetaConfigDAO.
    ''' </summary>
    Public Class CLS_InterfaseBetaConfigBAL

        Private dq As New CLS_InterfaseBetaConfigDAO

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The Beta interface's configuration, as its book holds it.</summary>
        Public Function LoadConfiguration() As CLS_InterfaseBetaConfigInfo
            Return dq.GetConfiguration()
        End Function

        ''' <summary>The book CLS_InterfaseBetaConfigDAO reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_InterfaseBetaConfigDAO.m_BookNamePrefix, CLS_InterfaseBetaConfigDAO.m_BookNamePrefix, BookTemplateVersion, CLS_InterfaseBetaConfigDAO.m_BookNamePrefix, {
                ("AutoStart", "AutoStart", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("CloseWhenFinish", "CloseWhenFinish", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("EmailForResults", "EmailForResults", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("ImportPath", "ImportPath", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("ProcessedPath", "ProcessedPath", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("SendResultEmail", "SendResultEmail", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("SendResultsToSuppliers", "SendResultsToSuppliers", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("OrdenarProcesadosPor", "OrdenarProcesadosPor", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("AttachResultFile", "AttachResultFile", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("primkey", "primkey", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
        End Function

    End Class

End Namespace
