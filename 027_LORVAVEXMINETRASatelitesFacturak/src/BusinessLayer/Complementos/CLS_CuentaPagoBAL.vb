Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports Microsoft.VisualBasic
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.EVRERA.Filters

Namespace BusinessLayer.Complementos

    ''' <summary>
    ''' Business side of the payment accounts (cuentas de pago): each call is handed on to CLS_CuentaPagoDAL.
    ''' </summary>
    Public Class CLS_CuentaPagoBAL

        Private dq As New CLS_CuentaPagoDAL

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_CuentaPagoDAL reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_CuentaPagoDAL.BookName, CLS_CuentaPagoDAL.BookName, BookTemplateVersion, CLS_CuentaPagoDAL.BookName, {
                ("CLAVEField", "CLAVEField", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("DESCRIPCIONField", "DESCRIPCIONField", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("CUENTA_CONTABLEField", "CUENTA_CONTABLEField", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
        End Function

    End Class

End Namespace
