' Forwards lookups by numeric Id or by code string to the data layer and sends saves to its insert
' or update. Save throws when given Nothing, and on any failure writes a message to the console
' and throws a new exception that wraps the original message.
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects

Namespace ABCP.BusinessLayer
    ''' <summary>
    ''' Reads and saves system configuration records through the data layer.
    ''' </summary>
    Public Class CLS_System

#Region "Main get and Save"

        ''' <summary>
        ''' One data-layer instance is created per business object and is shared by all of its
        ''' calls.
        ''' </summary>
        Private DL As New DataLayer.CLS_System

        Public Function GetEntityObject(Id As Integer) As CLS_SystemInfo
            Return DL.GetEntityObject(Id)
        End Function

        Public Function GetEntityObject(Code As String) As CLS_SystemInfo
            Return DL.GetEntityObject(Code)
        End Function

        ''' <summary>
        ''' Id 0 inserts and any other Id updates. Both return the data layer's result.
        ''' </summary>
        Public Function Save(SystemInfo As CLS_SystemInfo) As Integer
            Try
                If Not SystemInfo Is Nothing Then
                    If SystemInfo.Id = 0 Then
                        Return DL.Insert(SystemInfo)
                    Else
                        Return DL.Update(SystemInfo)
                    End If
                Else
                    ' This throw is caught by the Catch below, so callers get it inside the
                    ' save-failure message.
                    Throw New Exception("No se encotro el registro a guardar")
                End If
            Catch ex As Exception
                Dim Err As String = String.Format("La información no pudó ser guardada[{0}]", ex.Message)
                System.Console.WriteLine(Err)
                ' The new exception carries only the message text, with no inner exception
                ' attached.
                Throw New Exception(Err)
            End Try
        End Function

#End Region

    End Class
End Namespace
