' Manages option type records by forwarding lookups, the table listing and searches to a
' CLS_EXEC02 data object, and by choosing between insert and update when saving. Both constructors
' create the data object, and setting ConnectionString later pushes the new value down to it.
Option Strict On
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.DataLayer
Namespace Estuder.BusinessLayer
Public Class CLS_OptionType
    Private moCfgDAL As CLS_EXEC02

    Sub New()
        moCfgDAL = New CLS_EXEC02
    End Sub

    ''' <summary>
    ''' Passes the string straight to the data object without setting mstrCnx, so the
    ''' ConnectionString getter returns Nothing until the property is assigned.
    ''' </summary>
    Sub New(ByVal ConnectionString As String)
        moCfgDAL = New CLS_EXEC02(ConnectionString)
    End Sub
    Private mstrCnx As String
    Public Property ConnectionString() As String
        Get
            Return mstrCnx
        End Get
        Set(ByVal Value As String)
            mstrCnx = Value
            If Not moCfgDAL Is Nothing Then
                moCfgDAL.ConnectionString = mstrCnx
            End If
        End Set
    End Property
    Public Function GetEntityObject(ByVal Id As Integer) As EntityObjects.CLS_OptionTypeInfo
        Return moCfgDAL.GetEntityObject(Id)
    End Function

    Public Function GetEntityObject(ByVal OptionType As String) As EntityObjects.CLS_OptionTypeInfo
        Return moCfgDAL.GetEntityObject(OptionType)
    End Function

    Public Function GetId(ByVal OptionType As String) As Integer
        Return moCfgDAL.GetId(OptionType)
    End Function

    Public Function GetOptionTypeTable() As DataTable
        Return moCfgDAL.GetOptionTypeTable
    End Function

    Public Function Save(ByVal ExeConfig As EntityObjects.CLS_OptionTypeInfo) As Integer
        Try
            If Not ExeConfig Is Nothing Then
                ' An Id of 0 marks a record that has not been stored yet, so it is inserted; any
                ' other Id is updated in place.
                If ExeConfig.Id = 0 Then
                    Return moCfgDAL.Insert(ExeConfig)
                Else
                    Return moCfgDAL.Update(ExeConfig)
                End If
            Else
                Throw New Exception("El objeto a salvar es null.")
            End If

        Catch ex As Exception
            ' Every failure, including the null check above, is written to the console and
            ' rethrown as a new exception that keeps only the message; a null argument comes out
            ' as "Error: [El objeto a salvar es null.] al registro en la configuracion...".
            Dim msg As String = String.Format("Error: [{0}] al registro en la configuracion en la tabla OptionType.", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    Public Function FindBy(ByVal ExeConfig As EntityObjects.CLS_OptionTypeInfo) As Collections.Generic.List(Of EntityObjects.CLS_OptionTypeInfo)
        Return moCfgDAL.FindBy(ExeConfig)
    End Function

End Class
End Namespace
