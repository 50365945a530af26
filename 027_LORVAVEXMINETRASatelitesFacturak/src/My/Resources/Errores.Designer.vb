Namespace My.Resources
    ''' <summary>
    ''' The Errores resources the code reads; texts the first commit lacks are their own key names.
    ''' </summary>
    Friend NotInheritable Class Errores
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.Facturak.Errores", GetType(Errores).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared ReadOnly Property Error00004() As String
            Get
                Return ResourceManager.GetString("Error00004", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Error00005() As String
            Get
                Return ResourceManager.GetString("Error00005", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Error00006() As String
            Get
                Return ResourceManager.GetString("Error00006", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Error00017() As String
            Get
                Return ResourceManager.GetString("Error00017", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
