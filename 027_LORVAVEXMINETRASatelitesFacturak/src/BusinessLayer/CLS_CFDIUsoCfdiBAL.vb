Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the CFDI use catalogue: each call is handed on to CLS_CFDIUsoCfdiDAL.
    ''' </summary>
    Public Class CLS_CFDIUsoCfdiBAL

        Public Const BookName As String = "Cat_UsoCfdi"

        Private dq As New CLS_CFDIUsoCfdiDAL

        ''' <summary>The SAT's catalogue of CFDI uses, as stored in its book.</summary>
        Public Function GetData() As DataTable
            Return dq.GetCatalogo()
        End Function

        ''' <summary>The catalogue's book: the use's key, its description and whether it applies to individuals and to companies.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, BookName, "Uso CFDI", "1.0.0.0", BookName, {
                ("IDS_Cat_UsoCfdi", "Clave", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 3, True),
                ("Descripcion", "Descripción", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Fisica", "Física", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 2, False),
                ("Moral", "Moral", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 2, False)})
        End Function

        ''' <summary>The help of the catalogue (created once); its Id.</summary>
        Public Function GetOrCreateUsoCFDIAyuda() As Integer
            Return dq.GetUsoCFDIHelp()
        End Function

        ''' <summary>The help the pre-invoices' use field opens: the catalogue's one help.</summary>
        Public Function GetOrCreateUsoCFDIPefacturaAyuda() As Integer
            Return dq.GetUsoCFDIHelp()
        End Function


    End Class

End Namespace
