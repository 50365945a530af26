Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' Texts of the eBook windows (Common.resx): the company book's name and the messages of the
    ''' book windows.
    ''' </summary>
    Friend NotInheritable Class Common

        Private Shared ReadOnly resourceMan As New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.Facturak.Common", GetType(Common).Assembly)

        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property EBOOK() As String
            Get
                Return resourceMan.GetString("EBOOK")
            End Get
        End Property

        Friend Shared ReadOnly Property IDLIBRO_FORANEO() As String
            Get
                Return resourceMan.GetString("IDLIBRO_FORANEO")
            End Get
        End Property

        Friend Shared ReadOnly Property NO_EXISTE_EL_LIBRO_CONFIGURACION() As String
            Get
                Return resourceMan.GetString("NO_EXISTE_EL_LIBRO_CONFIGURACION")
            End Get
        End Property

        Friend Shared ReadOnly Property NO_EXISTE_EL_LIBRO_FORANEO() As String
            Get
                Return resourceMan.GetString("NO_EXISTE_EL_LIBRO_FORANEO")
            End Get
        End Property

        Friend Shared ReadOnly Property PRODCLI_INICIALIZA() As String
            Get
                Return resourceMan.GetString("PRODCLI_INICIALIZA")
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Texts of Facturak's books (Facturak.resx): the names of the warehouse, invoicing and legal
    ''' books and their messages.
    ''' </summary>
    Friend NotInheritable Class Facturak

        Private Shared ReadOnly resourceMan As New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.Facturak.Facturak", GetType(Facturak).Assembly)

        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property IDLIBRO_ALMACEN() As String
            Get
                Return resourceMan.GetString("IDLIBRO_ALMACEN")
            End Get
        End Property

        Friend Shared ReadOnly Property IDLIBRO_FACTURAS() As String
            Get
                Return resourceMan.GetString("IDLIBRO_FACTURAS")
            End Get
        End Property

        Friend Shared ReadOnly Property IDLIBRO_HECHOS_JURIDICOS() As String
            Get
                Return resourceMan.GetString("IDLIBRO_HECHOS_JURIDICOS")
            End Get
        End Property

        Friend Shared ReadOnly Property NO_EXISTE_EL_LIBRO_ALMACEN() As String
            Get
                Return resourceMan.GetString("NO_EXISTE_EL_LIBRO_ALMACEN")
            End Get
        End Property

        Friend Shared ReadOnly Property PRODCLI_INICIALIZA() As String
            Get
                Return resourceMan.GetString("PRODCLI_INICIALIZA")
            End Get
        End Property
    End Class

End Namespace
