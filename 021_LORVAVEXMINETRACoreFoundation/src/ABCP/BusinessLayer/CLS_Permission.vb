' Business wrapper that forwards permission reads and writes to one data-layer permission object,
' whose connection string it exposes and which must be set before use. A permission can be fetched
' by its own Id or by a system Id paired with an index. CreateSystemPermission hands the creation
' of such a pair straight to the data layer.
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer
Namespace ABCP.BusinessLayer
    Public Class CLS_Permission
        Private objDAC As New DataLayer.CLS_Permission
        Property ConnectionString As String
            Get
                Return objDAC.ConnectionString
            End Get
            Set(value As String)
                objDAC.ConnectionString = value
            End Set
        End Property
        Public Function GetEntityObject(Id As Integer) As CLS_PermissionInfo
            Return objDAC.GetEntityObject(Id)
        End Function
        Public Function GetEntityObject(SystemId As Integer, Index As Integer) As CLS_PermissionInfo
            Return objDAC.GetEntityObject(SystemId, Index)
        End Function
        ''' <summary>
        ''' Id 0 means insert, anything else update, and the data layer's result is passed back
        ''' unchanged. Any exception, including the null check below, is printed and rethrown with
        ''' "Desencadenador: " in front of its message.
        ''' </summary>
        Public Function Save(PermissionInfo As CLS_PermissionInfo) As Integer
            Try
                If Not PermissionInfo Is Nothing Then
                    If PermissionInfo.Id = 0 Then
                        Dim retorno = objDAC.Insert(PermissionInfo)
                        Return retorno
                    Else
                        Dim retorno = objDAC.Update(PermissionInfo)
                        Return retorno
                    End If
                Else
                    Throw New Exception("{Nothing}, Crear una instancia de {Permission} antes de usarla.")
                End If
            Catch ex As Exception
                Dim strMessage As String = String.Format("Desencadenador: {0}", ex.Message)
                Console.WriteLine(strMessage)
                Throw New Exception(strMessage)
            End Try
        End Function
        Public Function CreateSystemPermission(SystemId As Integer, Index As Integer, Description As String, UserDefault As Boolean) As Integer
            Return objDAC.CreateSystemPermission(SystemId, Index, Description, UserDefault)
        End Function
    End Class
End Namespace
