' Holds a book name and a connection string copied from the global configuration's system
' connection string, or an empty string when that configuration is missing or its string is empty.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer
Public Class CLS_Pais_DAL
    Public Const BookName As String = "ePaises-Retencion"

#Region "Atributos"
    Public Property ConnectionString

#End Region

#Region "Constructores"
    Public Sub New()
        ConnectionString = If(LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, String.Empty)
    End Sub
#End Region

End Class
End Namespace
