Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace DataLayer
''' <summary>
''' Clase lógica de entrada que define las directrices de acceso a la capa de datos.
''' </summary>
Public Class CLS_Estado_DAL
    Public Const BookName As String = "eEstados-Retencion"
    Public Property ConnectionString

    Public Sub New()
        Me.ConnectionString = If(PROCNASA.GLOBAL.CONFIG Is Nothing OrElse String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString), String.Empty, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
    End Sub
End Class
End Namespace
