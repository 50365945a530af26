' Passes supplier end-user lookups straight to one data-access object owned by each instance,
' adding no logic of its own. The connection string is stored only on that object, so a value set
' here is what every later lookup on this instance uses.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace BusinessLayer
    Public Class CLS_EndUserSuppliersBAL
        Public Const BookName As String = "eSupplierUser"
        ''' <summary>
        ''' Created with the instance and never replaced, so the property and all lookups share it.
        ''' </summary>
        Dim objDAO As New CLS_EndUserSuppliersDAO
        Public Property ConnectionString As String
            Get
                Return objDAO.ConnectionString
            End Get
            Set(value As String)
                objDAO.ConnectionString = value
            End Set
        End Property
        Public Function GetEntityObject() As List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_EndUserSuppliersInfo)
            Return objDAO.GetEntityObject()
        End Function
        Public Function GetEntityObject(ByVal Id As Integer) As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_EndUserSuppliersInfo
            Return objDAO.GetEntityObject(Id)
        End Function
        Public Function GetEntityObject(ByVal UserName As String) As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_EndUserSuppliersInfo
            Return objDAO.GetEntityObject(UserName)
        End Function
        ''' <summary>
        ''' Both credentials go to the data layer unchanged, and any matching happens there.
        ''' </summary>
        Public Function GetEntityObject(ByVal UserName As String, ByVal Password As String) As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_EndUserSuppliersInfo
            Return objDAO.GetEntityObject(UserName, Password)
        End Function
        ''' <summary>
        ''' Returns a list rather than one object, the same type the data layer's RFC lookup
        ''' returns.
        ''' </summary>
        Public Function getEndUserbyRFC(ByVal RFC As String) As List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_EndUserSuppliersInfo)
            Return objDAO.getEndUserbyRFC(RFC)
        End Function
    End Class
End Namespace
