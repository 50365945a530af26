' Passes log-entry writes and log queries straight through to a data-layer object that each
' instance creates and owns, adding no checks or transformation of its own. The connection string
' is kept only on that inner object, so setting it here changes the database every later call
' uses. The two PushBitacora overloads differ only in where the station name comes from.
Imports System.Collections.Generic
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports System.Data


Namespace Estuder.BusinessLayer
Public Class CLS_Bitacora
    ''' <summary>
    ''' A new data-layer object is created per instance, so separate instances do not share a
    ''' connection string.
    ''' </summary>
    Dim oBitactoraDataLayer As DataLayer.CLS_Bitacora = New DataLayer.CLS_Bitacora
    Public Property ConnectionString As String
        Get
            Return oBitactoraDataLayer.ConnectionString
        End Get
        Set(value As String)
            oBitactoraDataLayer.ConnectionString = value
        End Set

    End Property

    Public Function PushBitacora(ByVal UserId As Integer, ByVal LogType As CLS_BitacoraInfo.eType, ByVal LogMessage As String, ByVal StationName As String) As Integer

        Return oBitactoraDataLayer.PushBitacora(UserId, LogType, LogMessage, StationName)

    End Function
    Public Function PushBitacora(ByVal UserId As Integer, ByVal LogType As CLS_BitacoraInfo.eType, ByVal LogMessage As String) As Integer

        ' Fills the station name with the local computer name from Windows Forms
        ' SystemInformation, then makes the same data-layer call as the four-argument overload.
        Return oBitactoraDataLayer.PushBitacora(UserId, LogType, LogMessage, Windows.Forms.SystemInformation.ComputerName())

    End Function
    Public Function GetSimpleReport(ByVal InitialDate As Date, ByVal FinalDate As Date) As DataTable

        Return oBitactoraDataLayer.GetSimpleReport(InitialDate, FinalDate)

    End Function
    ''' <summary>
    ''' Unlike the other members, this overload takes the user id as a String, while PushBitacora
    ''' takes an Integer.
    ''' </summary>
    Public Function GetSimpleReport(ByVal InitialDate As Date, ByVal FinalDate As Date, ByVal UserId As String) As DataTable

        Return oBitactoraDataLayer.GetSimpleReport(InitialDate, FinalDate, UserId)

    End Function
    Public Function ExisteEnBitacora(ByVal InitialDate As Date, ByVal FinalDate As Date, ByVal TipoBitacora As CLS_BitacoraInfo.eType) As Boolean

        Return oBitactoraDataLayer.ExisteEnBitacora(InitialDate, FinalDate, TipoBitacora)

    End Function
    Public Function GetBitacora(InitialDate As Date, FinalDate As Date, _
                                TipoBitacora As CLS_BitacoraInfo.eType, Mensaje As String) As List(Of CLS_BitacoraInfo)

        Return oBitactoraDataLayer.GetBitacora(InitialDate, FinalDate, TipoBitacora, Mensaje)
    End Function
End Class
End Namespace
