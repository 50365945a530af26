' Shared pass-through methods that forward login-retry bookkeeping, keyed by a MAC string,
' straight to the data layer class of the same name, with no checks or state of their own.
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Namespace ABCP.BusinessLayer
    Public Class CLS_LockTable
        Public Shared Function ExitsTable() As Boolean
            Return DataLayer.CLS_LockTable.ExitsTable()
        End Function
        Public Shared Function GetLoginRetries(MAC As String) As Integer
            Return DataLayer.CLS_LockTable.GetLoginRetries(MAC)
        End Function
        ''' <summary>
        ''' The data layer's Boolean is returned as is; no retry limit is applied here.
        ''' </summary>
        Public Shared Function IncreaseLoginRetries(MAC As String, Info_Equipo As String) As Boolean
            Return DataLayer.CLS_LockTable.IncreaseLoginRetries(MAC, Info_Equipo)
        End Function
        Public Shared Function ResetLoginRetries(MAC As String, Info_Equipo As String) As Boolean
            Return DataLayer.CLS_LockTable.ResetLoginRetries(MAC, Info_Equipo)
        End Function
    End Class
End Namespace
