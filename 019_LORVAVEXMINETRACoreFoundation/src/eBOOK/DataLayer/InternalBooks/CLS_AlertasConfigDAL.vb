Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks

Namespace eBOOK.DataLayer.InternalBooks
    ''' <summary>The alerts shown at start (book AlertasConfig).</summary>
    Public Class CLS_AlertasConfigDAL
        Inherits CLS_BookDAL(Of CLS_AlertasConfigInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return "AlertasConfig"
            End Get
        End Property

        ''' <summary>The active alerts.</summary>
        Public Function GetActiveAlerts() As List(Of CLS_AlertasConfigInfo)
            Return Records(Column("Activo") & " = @p0", Column("Id"), {1})
        End Function

        ''' <summary>The alert with that title, or Nothing.</summary>
        Public Function GetAlert(ByVal Titulo As String) As CLS_AlertasConfigInfo
            Return Record(Column("Titulo") & " = @p0", Titulo)
        End Function
    End Class
End Namespace
