Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities.G_Entidades
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLogic.ModEnums
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the operation types: each call is handed on to CLS_TipoOperacionDAO.
    ''' </summary>
    Public Class CLS_TipoOperacionBAL

        Private dq As New CLS_TipoOperacionDAO

        Public Overloads Function GetTipoOperacionByTypeCFD(CFDType As TypeCFD) As CLS_TipoOperacionInfo
            Return dq.GetTipoOperacionByTypeCFD(CFDType)
        End Function

        Public Overloads Function GetTipoOperacionByTypeCFD(CFDType As TypeCFD, Transaccion As CLS_SqlCommandWithTransaction) As CLS_TipoOperacionInfo
            Return dq.GetTipoOperacionByTypeCFD(CFDType, Transaccion)
        End Function

        Public Sub VerifyDefaultCFDTypes()
            dq.VerifyDefaultCFDTypes()
        End Sub

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_TipoOperacionDAO reads and writes, with a template of its fields.</summary>
        Public Function GetTipoOperacionBookStructure(Optional ByVal AssemblyName As String = "") As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_TipoOperacionDAO.m_BookNamePrefix, CLS_TipoOperacionDAO.m_BookNamePrefix, BookTemplateVersion, CLS_TipoOperacionDAO.m_BookNamePrefix, {
                ("Descripcion", "Descripcion", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Tipo_CFD", "Tipo_CFD", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.DATA_ENTERO, 10, False)})
        End Function

        ''' <summary>The book a field bound to the operation types takes its values from: their book.</summary>
        Public Function GetBinding(ByVal BindingField As String, ByVal Description As String) As Integer
            Return New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetId(CLS_TipoOperacionDAO.m_BookNamePrefix)
        End Function

        ''' <summary>The help that lists the operation types (created once; 0 while their book does not exist).</summary>
        Public Function GetOrCreateTipoOperacionHelp() As Integer
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.GetOrCreateHelp(CLS_TipoOperacionDAO.m_BookNamePrefix, "Ayuda de " & CLS_TipoOperacionDAO.m_BookNamePrefix, "Id", "Descripcion")
        End Function

    End Class

End Namespace
