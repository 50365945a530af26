Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the branches (sucursales): each call is handed on to CLS_SucursalDAO.
    ''' </summary>
    Public Class CLS_SucursalBAL

        Private dq As New CLS_SucursalDAO

        Public Function GetSucursal(ByVal SucursalId As Integer) As CLS_SurcursalInfo
            Return dq.GetSucursal(SucursalId)
        End Function

        Public Function GetSucursales() As List(Of CLS_SurcursalInfo)
            Return dq.GetSucursales()
        End Function

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_SucursalDAO reads and writes, with a template of its fields.</summary>
        Public Function GetSucursalesBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_SucursalDAO.m_BookNamePrefix, CLS_SucursalDAO.m_BookNamePrefix, BookTemplateVersion, CLS_SucursalDAO.m_BookNamePrefix, {
                ("Nombre", "Nombre", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Rfc", "Rfc", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Calle", "Calle", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("NoExterior", "NoExterior", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("NoInterior", "NoInterior", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Colonia", "Colonia", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Referencia", "Referencia", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Localidad", "Localidad", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Municipio", "Municipio", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Estado", "Estado", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Pais", "Pais", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("CodigoPostal", "CodigoPostal", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Telefono", "Telefono", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("LugarExpedicion", "LugarExpedicion", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("ZonaHoraria", "ZonaHoraria", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
        End Function

    Public Property ConnectionString As String
        Get
            Return dq.ConnectionString
        End Get
        Set(value As String)
            dq.ConnectionString = value
        End Set
    End Property

    End Class

End Namespace
