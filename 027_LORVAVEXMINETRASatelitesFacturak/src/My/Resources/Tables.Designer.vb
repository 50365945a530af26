Namespace My.Resources
    ''' <summary>
    ''' The Tables resources the code reads; texts the first commit lacks are their own key names.
    ''' </summary>
    Friend NotInheritable Class Tables
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.Facturak.Tables", GetType(Tables).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared ReadOnly Property MDL_SERIE_KEY() As String
            Get
                Return ResourceManager.GetString("MDL_SERIE_KEY", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
