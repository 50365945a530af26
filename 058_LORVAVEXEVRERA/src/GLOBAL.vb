Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.Classes

''' <summary>
''' Values shared by every program that loads this library: the project configuration, the
''' corporate configuration and the user who signed in. The hosts fill them at start.
''' </summary>
Public Module [GLOBAL]

    Public CONFIG As CLS_Config99
    Public CONFIG_CORP As CLS_ConfigCorp
    Public gUsuario As CLS_USUARIO
    Public Customization As Global.LORVAVEX.CLS_Customization

    ''' <summary>
    ''' Login name given on the command line of a satellite.
    ''' </summary>
    Public UserName As String = String.Empty
    Public SateliteProductName As String = String.Empty
    Public SateliteProductVersion As String = String.Empty
    Public MINETRANET_APP_NAME As String = String.Empty

    ''' <summary>
    ''' Caption of the program's message boxes.
    ''' </summary>
    Public gMensajePn As String = String.Empty
    Public gShortDateFormat As String = "dd/MM/yyyy"
    Public gLongTimeFormat As String = "HH:mm:ss"
    ''' <summary>
    ''' Time-of-day format written to the time columns of the Pass database.
    ''' </summary>
    Public FORMATO_TIME As String = "HH:mm:ss"

    ''' <summary>
    ''' True when the corporate configuration names a central (Minetra) server: users, positions
    ''' and groups are then read from the central database instead of the project's Pass database.
    ''' </summary>
    Public ReadOnly Property LoadFromDbMinetra As Boolean
        Get
            Return CONFIG_CORP IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(CONFIG_CORP.DbMinetraServer)
        End Get
    End Property

    ''' <summary>
    ''' The program's texts are looked up by key; the table is not part of this library, so the
    ''' key itself is returned.
    ''' </summary>
    Public Function GetMinetraText(ByVal Key As String) As String
        Return Key
    End Function

    ''' <summary>Terms the messages name.</summary>
    Public NotInheritable Class TERM
        Public Const COMP_FISCAL_DIGITAL As String = "Comprobante Fiscal Digital"
    End Class

End Module
