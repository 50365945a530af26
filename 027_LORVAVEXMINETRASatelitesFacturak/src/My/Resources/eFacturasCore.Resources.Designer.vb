Namespace My.eFacturasCore
    ''' <summary>
    ''' The eFacturasCore Resources the SAT catalogue books read; texts the first commit lacks are their own key names.
    ''' </summary>
    Friend NotInheritable Class Resources
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.Facturak.eFacturasCore.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared ReadOnly Property BookDescTipoHoras() As String
            Get
                Return ResourceManager.GetString("BookDescTipoHoras", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property BookDescTipoIncapacidad() As String
            Get
                Return ResourceManager.GetString("BookDescTipoIncapacidad", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property BookDescTipoJornada() As String
            Get
                Return ResourceManager.GetString("BookDescTipoJornada", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property BookDescTipoNomina() As String
            Get
                Return ResourceManager.GetString("BookDescTipoNomina", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property BookDescTipoOtroPago() As String
            Get
                Return ResourceManager.GetString("BookDescTipoOtroPago", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property eFacturas_FrmtWS_FiltroDTVerShowMostrarTableroConFecha() As String
            Get
                Return ResourceManager.GetString("eFacturas_FrmtWS_FiltroDTVerShowMostrarTableroConFecha", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ErrOnExecuteSpr() As String
            Get
                Return ResourceManager.GetString("ErrOnExecuteSpr", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Integration_DefaultSection() As String
            Get
                Return ResourceManager.GetString("Integration_DefaultSection", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property SATTipoHoras() As Byte()
            Get
                Return CType(ResourceManager.GetObject("SATTipoHoras", resourceCulture), Byte())
            End Get
        End Property
        Friend Shared ReadOnly Property SATTipoIncapacidad() As Byte()
            Get
                Return CType(ResourceManager.GetObject("SATTipoIncapacidad", resourceCulture), Byte())
            End Get
        End Property
        Friend Shared ReadOnly Property SATTipoJornada() As Byte()
            Get
                Return CType(ResourceManager.GetObject("SATTipoJornada", resourceCulture), Byte())
            End Get
        End Property
        Friend Shared ReadOnly Property SATTipoNomina() As Byte()
            Get
                Return CType(ResourceManager.GetObject("SATTipoNomina", resourceCulture), Byte())
            End Get
        End Property
        Friend Shared ReadOnly Property SATTipoOtroPago() As Byte()
            Get
                Return CType(ResourceManager.GetObject("SATTipoOtroPago", resourceCulture), Byte())
            End Get
        End Property
        Friend Shared ReadOnly Property Strings_Clave() As String
            Get
                Return ResourceManager.GetString("Strings_Clave", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Strings_Descripcion() As String
            Get
                Return ResourceManager.GetString("Strings_Descripcion", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Strings_FieldTypeString() As String
            Get
                Return ResourceManager.GetString("Strings_FieldTypeString", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Strings_FieldTypeText() As String
            Get
                Return ResourceManager.GetString("Strings_FieldTypeText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
