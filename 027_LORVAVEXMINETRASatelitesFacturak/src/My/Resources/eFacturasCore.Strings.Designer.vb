Namespace My.eFacturasCore
    ''' <summary>
    ''' The eFacturasCore Strings the SAT catalogue books read; texts the first commit lacks are their own key names.
    ''' </summary>
    Friend NotInheritable Class Strings
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.Facturak.eFacturasCore.Strings", GetType(Strings).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared ReadOnly Property b0xSATTipoHoras_xlsx() As String
            Get
                Return ResourceManager.GetString("b0xSATTipoHoras_xlsx", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property b0xSATTipoIncapacidad_xlsx() As String
            Get
                Return ResourceManager.GetString("b0xSATTipoIncapacidad_xlsx", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property b0xSATTipoJornada_xlsx() As String
            Get
                Return ResourceManager.GetString("b0xSATTipoJornada_xlsx", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property b0xSATTipoNomina_xlsx() As String
            Get
                Return ResourceManager.GetString("b0xSATTipoNomina_xlsx", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property b0xSATTipoOtroPago_xlsx() As String
            Get
                Return ResourceManager.GetString("b0xSATTipoOtroPago_xlsx", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property xSATTipoHoras() As String
            Get
                Return ResourceManager.GetString("xSATTipoHoras", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property xSATTipoIncapacidad() As String
            Get
                Return ResourceManager.GetString("xSATTipoIncapacidad", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property xSATTipoJornada() As String
            Get
                Return ResourceManager.GetString("xSATTipoJornada", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property xSATTipoNomina() As String
            Get
                Return ResourceManager.GetString("xSATTipoNomina", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property xSATTipoOtroPago() As String
            Get
                Return ResourceManager.GetString("xSATTipoOtroPago", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
