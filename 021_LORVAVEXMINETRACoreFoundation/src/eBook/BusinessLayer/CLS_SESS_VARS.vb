' Keeps named string variables for one session in the database. A header record identifies the
' session, and each variable is a detail row keyed by session id and name. The parameterless
' constructor inserts a new header and keeps its id, while the other constructor attaches to an
' existing id. getVar and putVar then read and write detail rows under that id, and closeSession
' deletes the rows and then the header. The id is held as text and shared by every method.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.[GLOBAL]
Namespace eBook.BusinessLayer
    Public Class CLS_SESS_VARS

        ''' <summary>
        ''' Holds the session id as integer text; stays Nothing if creating the header fails.
        ''' </summary>
        Private sessvar_id As String

        ''' <summary>The database of the session's variables; the project's when empty.</summary>
        Public Property ConnectionString As String

        Public Sub New()


            create_session()

        End Sub

        ''' <summary>
        ''' Attaches to an existing session without touching the database; "42" keeps "42", while
        ''' text CInt can't convert, such as "abc", leaves the id "0".
        ''' </summary>
        Sub New(ByVal sessionid As String)

            If sessionid Is Nothing Then
                sessvar_id = 0
            End If

            Try
                Dim iid = CInt(sessionid)
                sessvar_id = iid
            Catch
                sessvar_id = 0
            End Try

        End Sub


        Private Sub create_session()

            Try
                Dim HDR = New CLS_SESSVARS_HDR With {
                    .Create_Date = Today,
                    .Create_User = gUsuario.Iniciales,
                    .Session_Status = 1
                }

                ' Insert returns the new header id; a non-positive result or a caught error leaves
                ' the id unset, so later calls work against no session.
                Dim ssid = HDR.Insert()

                If ssid > 0 Then
                    sessvar_id = ssid
                End If
            Catch ex As Exception
                Console.WriteLine("Error al crear sesione: " + ex.Message)
                Return
            End Try

        End Sub

        Public Sub closeSession()

            Try
                ' Details are cleared before the header is deleted so no variables stay behind for
                ' a removed session; an unset, non-numeric or zero id does nothing.
                If sessvar_id IsNot Nothing AndAlso IsNumeric(sessvar_id) AndAlso CInt(sessvar_id) > 0 Then
                    CLS_SESSVARS_DET.ClearVariables(CInt(sessvar_id))
                    Dim HDR = New CLS_SESSVARS_HDR(CInt(sessvar_id))
                    HDR.Delete()
                End If
            Catch ex As Exception
                Dim s = "Error al cerrar sesion: " + ex.TargetSite.Name + " " + ex.Message
                Console.WriteLine(s)
                Return
            End Try


        End Sub

        ''' <summary>
        ''' found tells a missing variable apart from one stored with an empty value, since both
        ''' return String.Empty; a caught error also reports not found.
        ''' </summary>
        Public Function getVar(ByVal varName As String, ByRef found As Boolean) As String

            Dim varValue As String


            Try
                Dim v = New CLS_SESSVARS_DET(CInt(sessvar_id), varName, ConnectionString)
                If v.Session_Id > 0 Then
                    found = True
                    varValue = v.Var_Value
                Else
                    found = False
                    varValue = String.Empty
                End If
            Catch ex As Exception
                Console.WriteLine("Error al obtener variable" + ex.TargetSite.Name + " " + ex.Message)
                found = False
                varValue = String.Empty
            End Try

            Return varValue


        End Function

        Public Function putVar(ByVal varName As String, ByVal varValue As String) As Boolean

            Dim result As Boolean

            Try
                Dim v = New CLS_SESSVARS_DET(CInt(sessvar_id), varName, ConnectionString)
                v.Var_Name = varName
                v.Var_Value = varValue
                ' A positive Session_Id means the lookup matched an existing row, so it is
                ' updated; otherwise the new row is tied to this session and inserted. Returns
                ' False only when an exception is caught.
                If v.Session_Id > 0 Then
                    v.Update()
                Else
                    v.Session_Id = CInt(sessvar_id)
                    v.Insert()
                End If
                result = True
                v = Nothing
            Catch ex As Exception
                Console.WriteLine("Error al poner variable " + ex.TargetSite.Name + " " + ex.Message)
            End Try

            Return result


        End Function

        Public Function getSessionId() As String
            If sessvar_id Is Nothing Then
                Return String.Empty
            Else
                Return sessvar_id.Trim()
            End If
        End Function

    End Class
End Namespace
