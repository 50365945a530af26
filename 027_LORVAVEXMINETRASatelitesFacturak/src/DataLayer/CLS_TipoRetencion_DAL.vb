' Holds the eTipoRetencion book name and a connection string, which the constructor takes from the
' global configuration.
Imports LORVAVEX.EVRERA
Namespace DataLayer
    Public Class CLS_TipoRetencion_DAL
        Public Const BookName As String = "eTipoRetencion"
        Private _ConnectionString As Object
        Public Property ConnectionString As Object
            Get
                Return _ConnectionString
            End Get
            Set(ByVal value As Object)
                _ConnectionString = value
            End Set
        End Property
        Public Sub New()
            MyBase.New()
            ' Falls back to String.Empty when [GLOBAL].CONFIG is Nothing or its
            ' SystemConnectionString is empty.
            Me.ConnectionString = If([GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString), [GLOBAL].CONFIG.SystemConnectionString, String.Empty)
        End Sub
    End Class
End Namespace
