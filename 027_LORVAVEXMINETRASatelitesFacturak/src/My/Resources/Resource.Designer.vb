Namespace My.Resources
    ''' <summary>
    ''' The Resource resources the code reads; texts the first commit lacks are their own key names.
    ''' </summary>
    Friend NotInheritable Class Resource
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.Facturak.Resource", GetType(Resource).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared ReadOnly Property ADDENDA_LogoCreacion() As String
            Get
                Return ResourceManager.GetString("ADDENDA_LogoCreacion", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_LogoCreacionDoc() As String
            Get
                Return ResourceManager.GetString("ADDENDA_LogoCreacionDoc", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_LogoCreacionNombreCampo() As String
            Get
                Return ResourceManager.GetString("ADDENDA_LogoCreacionNombreCampo", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_LogoStore() As String
            Get
                Return ResourceManager.GetString("ADDENDA_LogoStore", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_LogoStoreDoc() As String
            Get
                Return ResourceManager.GetString("ADDENDA_LogoStoreDoc", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_LogoStoreNombreCampo() As String
            Get
                Return ResourceManager.GetString("ADDENDA_LogoStoreNombreCampo", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_NombreOrganizacion() As String
            Get
                Return ResourceManager.GetString("ADDENDA_NombreOrganizacion", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_NombreOrganizacionDoc() As String
            Get
                Return ResourceManager.GetString("ADDENDA_NombreOrganizacionDoc", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_NombreOrganizacionNombreCampo() As String
            Get
                Return ResourceManager.GetString("ADDENDA_NombreOrganizacionNombreCampo", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_NumReferencia() As String
            Get
                Return ResourceManager.GetString("ADDENDA_NumReferencia", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_NumReferenciaComentario() As String
            Get
                Return ResourceManager.GetString("ADDENDA_NumReferenciaComentario", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_NumReferenciaComentarioDoc() As String
            Get
                Return ResourceManager.GetString("ADDENDA_NumReferenciaComentarioDoc", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_NumReferenciaComentarioNombreCampo() As String
            Get
                Return ResourceManager.GetString("ADDENDA_NumReferenciaComentarioNombreCampo", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_NumReferenciaComentarioToolTip() As String
            Get
                Return ResourceManager.GetString("ADDENDA_NumReferenciaComentarioToolTip", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_NumReferenciaDoc() As String
            Get
                Return ResourceManager.GetString("ADDENDA_NumReferenciaDoc", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_NumReferenciaNombreCampo() As String
            Get
                Return ResourceManager.GetString("ADDENDA_NumReferenciaNombreCampo", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_OxxoBookName() As String
            Get
                Return ResourceManager.GetString("ADDENDA_OxxoBookName", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_OxxoBookNameCode() As String
            Get
                Return ResourceManager.GetString("ADDENDA_OxxoBookNameCode", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_OxxoBookNameDesc() As String
            Get
                Return ResourceManager.GetString("ADDENDA_OxxoBookNameDesc", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_PhotoOJ() As String
            Get
                Return ResourceManager.GetString("ADDENDA_PhotoOJ", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_PhotoOJDoc() As String
            Get
                Return ResourceManager.GetString("ADDENDA_PhotoOJDoc", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_PhotoOJNombreCampo() As String
            Get
                Return ResourceManager.GetString("ADDENDA_PhotoOJNombreCampo", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_Schema() As String
            Get
                Return ResourceManager.GetString("ADDENDA_Schema", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_SchemaDoc() As String
            Get
                Return ResourceManager.GetString("ADDENDA_SchemaDoc", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_SchemaNombreCampo() As String
            Get
                Return ResourceManager.GetString("ADDENDA_SchemaNombreCampo", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_SubTitulo() As String
            Get
                Return ResourceManager.GetString("ADDENDA_SubTitulo", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_SubTituloDoc() As String
            Get
                Return ResourceManager.GetString("ADDENDA_SubTituloDoc", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_SubTituloName() As String
            Get
                Return ResourceManager.GetString("ADDENDA_SubTituloName", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_Titulo() As String
            Get
                Return ResourceManager.GetString("ADDENDA_Titulo", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_TituloDoc() As String
            Get
                Return ResourceManager.GetString("ADDENDA_TituloDoc", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ADDENDA_TituloName() As String
            Get
                Return ResourceManager.GetString("ADDENDA_TituloName", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property letter_Column_E() As String
            Get
                Return ResourceManager.GetString("letter_Column_E", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Log_BookStructureError() As String
            Get
                Return ResourceManager.GetString("Log_BookStructureError", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Log_ConditionInvalid() As String
            Get
                Return ResourceManager.GetString("Log_ConditionInvalid", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property TiposFactura_Text() As String
            Get
                Return ResourceManager.GetString("TiposFactura_Text", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
