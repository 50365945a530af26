Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.GLOBAL

Namespace Business

    ''' <summary>
    ''' Business side of the groupings: each call is handed on to CLS_AgrupacionesDAL.
    ''' </summary>
    Public Class CLS_AgrupacionesBAL

        Protected dq As New CLS_AgrupacionesDAL

        Public Property ConnectionString As String
            Get
                Return dq.ConnectionString
            End Get
            Set(value As String)
                dq.ConnectionString = value
            End Set
        End Property

        ''' <summary>The default records of the book; none stand in the repository, so there is nothing to add.</summary>
        Public Sub FillDefaulDataBase()
        End Sub

        Public Overloads Function GetAgrupacionSinClasificar(ByVal Origen As String, ByVal TipoComprobante As String) As CLS_AgrupacionesInfo
            Return dq.GetAgrupacionSinClasificar(Origen, TipoComprobante)
        End Function

        Public Overloads Function GetAgrupacionSinClasificar(ByVal Origen As String, ByVal TipoComprobante As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As CLS_AgrupacionesInfo
            Return dq.GetAgrupacionSinClasificar(Origen, TipoComprobante, Transaction)
        End Function

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_AgrupacionesDAL reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_AgrupacionesDAL.m_BookName, CLS_AgrupacionesDAL.m_BookName, BookTemplateVersion, CLS_AgrupacionesDAL.m_BookName, {
                ("Nombre", "Nombre", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Descripcion", "Descripcion", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("ParentId", "ParentId", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.DATA_ENTERO, 10, False),
                ("PrintFormaName", "PrintFormaName", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Origen", "Origen", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("TipoComprobante", "TipoComprobante", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("IsDefault", "IsDefault", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
        End Function

    End Class

End Namespace
