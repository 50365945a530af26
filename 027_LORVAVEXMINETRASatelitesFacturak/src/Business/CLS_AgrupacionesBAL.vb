Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.GLOBAL

Namespace Business

    ''' <summary>
    ''' Business side of the groupings: each call is handed on to CLS_AgrupacionesDAL.
    ''' </summary>
    Public Class CLS_AgrupacionesBAL

        Private dq As New CLS_AgrupacionesDAL

        Public Property ConnectionString As String
            Get
                Return dq.ConnectionString
            End Get
            Set(value As String)
                dq.ConnectionString = value
            End Set
        End Property

        Public Overloads Function GetAgrupacionSinClasificar(ByVal Origen As String, ByVal TipoComprobante As String) As CLS_AgrupacionesInfo
            Return dq.GetAgrupacionSinClasificar(Origen, TipoComprobante)
        End Function

        Public Overloads Function GetAgrupacionSinClasificar(ByVal Origen As String, ByVal TipoComprobante As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As CLS_AgrupacionesInfo
            Return dq.GetAgrupacionSinClasificar(Origen, TipoComprobante, Transaction)
        End Function

    End Class

End Namespace
