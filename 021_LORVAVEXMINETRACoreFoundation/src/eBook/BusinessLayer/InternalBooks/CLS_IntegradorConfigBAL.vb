Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' The integrator configurations: each names the book an integrator screen shows, under a key
    ''' (Clave) that the programs look it up by.
    ''' </summary>
    Public Class CLS_IntegradorConfigBAL
        Public Const m_BookName As String = "iIntegradorConfig"

        Private ReadOnly _DAL As New CLS_IntegradorConfigDAL

        Public Function GetEntityObject(ByVal Clave As String) As CLS_IntegradorConfigInfo
            Return _DAL.GetEntityObject(Clave)
        End Function

        ''' <summary>The Id of the configuration with this key (0 when there is none).</summary>
        Public Function GetId(ByVal Clave As String) As Integer
            Dim Info As CLS_IntegradorConfigInfo = _DAL.GetEntityObject(Clave)
            Return If(Info Is Nothing, 0, Info.Id)
        End Function

        ''' <summary>Id 0 inserts the configuration, any other Id updates it; returns its Id.</summary>
        Public Function Save(ByVal Info As CLS_IntegradorConfigInfo) As Integer
            If Info Is Nothing Then Throw New Exception("El objeto por guardar no debe ser <Null>")
            If Info.Id = 0 Then Return _DAL.InsertRecord(Info)
            _DAL.UpdateRecord(Info)
            Return Info.Id
        End Function
    End Class
End Namespace
