Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' Texts of the eBook windows (Common.resx): the company book's name and the messages of the
    ''' book windows.
    ''' </summary>
    Friend NotInheritable Class Common
        Private Shared ReadOnly resourceMan As New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.Facturak.Common", GetType(Common).Assembly)
        Friend Shared ReadOnly Property EBOOK As String = resourceMan.GetString("EBOOK")
        Friend Shared ReadOnly Property IDLIBRO_FORANEO As String = resourceMan.GetString("IDLIBRO_FORANEO")
        Friend Shared ReadOnly Property NO_EXISTE_EL_LIBRO_CONFIGURACION As String = resourceMan.GetString("NO_EXISTE_EL_LIBRO_CONFIGURACION")
        Friend Shared ReadOnly Property NO_EXISTE_EL_LIBRO_FORANEO As String = resourceMan.GetString("NO_EXISTE_EL_LIBRO_FORANEO")
        Friend Shared ReadOnly Property PRODCLI_INICIALIZA As String = resourceMan.GetString("PRODCLI_INICIALIZA")
    End Class

    ''' <summary>
    ''' Texts of Facturak's books (Facturak.resx): the names of the warehouse, invoicing and legal
    ''' books and their messages.
    ''' </summary>
    Friend NotInheritable Class Facturak
        Private Shared ReadOnly resourceMan As New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.Facturak.Facturak", GetType(Facturak).Assembly)
        Friend Shared ReadOnly Property IDLIBRO_ALMACEN As String = resourceMan.GetString("IDLIBRO_ALMACEN")
        Friend Shared ReadOnly Property IDLIBRO_FACTURAS As String = resourceMan.GetString("IDLIBRO_FACTURAS")
        Friend Shared ReadOnly Property IDLIBRO_HECHOS_JURIDICOS As String = resourceMan.GetString("IDLIBRO_HECHOS_JURIDICOS")
        Friend Shared ReadOnly Property NO_EXISTE_EL_LIBRO_ALMACEN As String = resourceMan.GetString("NO_EXISTE_EL_LIBRO_ALMACEN")
        Friend Shared ReadOnly Property PRODCLI_INICIALIZA As String = resourceMan.GetString("PRODCLI_INICIALIZA")
    End Class

End Namespace
