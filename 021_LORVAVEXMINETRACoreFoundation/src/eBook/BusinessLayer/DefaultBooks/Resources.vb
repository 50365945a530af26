Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBook.BusinessLayer.DefaultBooks.Resources
    ''' <summary>
    ''' The default books' names and columns as the satellites name them: each field's name and
    ''' friendly name are the column of the book's table.
    ''' </summary>
    Public NotInheritable Class Client
        Private Sub New()
        End Sub

        Public NotInheritable Class Rfc_Cliente
            Public Const GetName As String = CLS_SupplierInfo.FieldName.RFC
            Public Const GetFriendlyName As String = GetName
        End Class
        Public NotInheritable Class Razon_Social
            Public Const GetName As String = CLS_SupplierInfo.FieldName.RazonSocial
            Public Const GetFriendlyName As String = GetName
        End Class
        Public NotInheritable Class Nombre_Comercial
            Public Const GetName As String = CLS_SupplierInfo.FieldName.NombreComercial
            Public Const GetFriendlyName As String = GetName
        End Class
        Public NotInheritable Class Calle
            Public Const GetName As String = CLS_SupplierInfo.FieldName.Calle
            Public Const GetFriendlyName As String = GetName
        End Class
        Public NotInheritable Class No_Exterior
            Public Const GetName As String = CLS_SupplierInfo.FieldName.NoExterior
            Public Const GetFriendlyName As String = GetName
        End Class
        Public NotInheritable Class No_Interior
            Public Const GetName As String = CLS_SupplierInfo.FieldName.NoInterior
            Public Const GetFriendlyName As String = GetName
        End Class
        Public NotInheritable Class Colonia
            Public Const GetName As String = CLS_SupplierInfo.FieldName.Colonia
            Public Const GetFriendlyName As String = GetName
        End Class
        Public NotInheritable Class Localidad
            Public Const GetName As String = CLS_SupplierInfo.FieldName.Localidad
            Public Const GetFriendlyName As String = GetName
        End Class
        Public NotInheritable Class Municipio
            Public Const GetName As String = CLS_SupplierInfo.FieldName.Municipio
            Public Const GetFriendlyName As String = GetName
        End Class
        Public NotInheritable Class Estado
            Public Const GetName As String = CLS_SupplierInfo.FieldName.Estado
            Public Const GetFriendlyName As String = GetName
        End Class
        Public NotInheritable Class Pais
            Public Const GetName As String = CLS_SupplierInfo.FieldName.Pais
            Public Const GetFriendlyName As String = GetName
        End Class
        Public NotInheritable Class Codigo_Postal
            Public Const GetName As String = CLS_SupplierInfo.FieldName.CodigoPostal
            Public Const GetFriendlyName As String = GetName
        End Class
    End Class

    ''' <summary>The default books of the library and the products' tax columns the satellites add.</summary>
    Public NotInheritable Class Library
        Private Sub New()
        End Sub

        Public NotInheritable Class DF_Products
            Public Const GetName As String = CLS_ProductBAL.BookName
            Public Const ClaveUnidad As String = CLS_ProductInfo.FieldName.ClaveUnidad
            Public Const Ieps As String = CLS_ProductInfo.FieldName.IEPS
            Public Const Iva As String = "Iva"
            Public Const Reteniva86 As String = "Reteniva86"
            Public Const Reteisr10 As String = "Reteisr10"
            Public Const Reten6 As String = "Reten6"
            Public Const DescGlobal As String = "DescGlobal"
        End Class

        Public NotInheritable Class Books
            Public NotInheritable Class DF_CatalogClient
                Public Const GetName As String = DefaultBooks.Client.BookName
                ''' <summary>Read as the dataset's filter: the whole book.</summary>
                Public Const GetLibraryName As String = ""
            End Class
        End Class
    End Class
End Namespace
