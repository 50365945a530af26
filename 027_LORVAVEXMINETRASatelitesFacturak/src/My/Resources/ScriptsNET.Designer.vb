Namespace My.Resources
    ''' <summary>
    ''' The ScriptsNET resources the code reads; texts the first commit lacks are their own key names.
    ''' </summary>
    Friend NotInheritable Class ScriptsNET
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.Facturak.ScriptsNET", GetType(ScriptsNET).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend Shared ReadOnly Property Create_FIELKSAT_tables() As String
            Get
                Return ResourceManager.GetString("Create_FIELKSAT_tables", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
