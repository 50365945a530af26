' Records user sessions in a LogAccesos table and serves localized menu resources. When BD is
' "Salir", RecordLogin writes an entry-and-exit row at once; otherwise it asks Acceso for the next
' LogCount value and writes the row only when that value is from 0 to 20. RecordLogout later
' updates the row that matches the user's initials and session start text. Each statement is built
' as text, with single quotes in the initials doubled, and any database error is shown in a
' message box instead of being thrown. AppResources creates one shared ResourceManager when first
' needed and reads every resource with the culture last set.
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.DataAccess

''' <summary>
''' Holds one shared ResourceManager for the "Menus" resources of this assembly and an optional
''' culture. While the culture is Nothing, ResourceManager uses the current UI culture.
''' </summary>
<Global.Microsoft.VisualBasic.HideModuleName(), Global.System.Diagnostics.DebuggerNonUserCode(), Global.System.CodeDom.Compiler.GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0")>
Friend Module AppResources
    Private Resources As System.Resources.ResourceManager
    Private resourceCulture As System.Globalization.CultureInfo

    Friend Function GetResourceManager() As Global.System.Resources.ResourceManager
        ' The first call creates the manager and every later call reuses the same instance.
        If Object.ReferenceEquals(Resources, Nothing) Then
            Resources = New Global.System.Resources.ResourceManager("Menus", GetType(AppResources).Assembly)
        End If
        Return Resources
    End Function

    Friend Function GetCulture() As System.Globalization.CultureInfo
        Return resourceCulture
    End Function

    ''' <summary>
    ''' Every lookup below passes resourceCulture, so this setting changes the language of all later
    ''' bitmap and string reads.
    ''' </summary>
    Friend Sub SetCulture(ByVal value As System.Globalization.CultureInfo)
        resourceCulture = value
    End Sub

    '''<summary>
    '''  Devuelve el recurso System.Drawing.Bitmap localizado al tipo de System.Drawing.Bitmap.
    '''</summary>
    Friend Function GetBitmapFirst() As System.Drawing.Bitmap
        ' A missing "Idioma" resource gives Nothing, while a resource of another type makes CType
        ' throw.
        Return CType(GetResourceManager().GetObject("Idioma", resourceCulture), System.Drawing.Bitmap)
    End Function

    Friend Function GetStringResource() As String
        Return GetResourceManager().GetString("IdiomaTooltip", resourceCulture)
    End Function

    Friend Function GetBitmapSecond() As System.Drawing.Bitmap
        Return CType(GetResourceManager().GetObject(ResourceStrings.GetString(589885432), resourceCulture), System.Drawing.Bitmap)
    End Function
End Module

Public NotInheritable Class AccessLogService
    ''' <summary>
    ''' Returns the Acceso count, -1 for a negative count, or 0 on the "Salir" path. Log receives
    ''' the exit stamp only when a row is written and is otherwise left empty.
    ''' </summary>
    Public Shared Function RecordLogin(oUsuario As CLS_USUARIO, Conexion As String, ByRef Log As String, BD As String) As Integer
        ' The entry stamp is year-first with a 12-hour hour and no AM/PM marker, so 14:05:09.123
        ' is written as 02:05:09.123. The exit stamps below are day-first with a 24-hour hour and
        ' keep 14.
        Dim FechaEntrada As String = FormatearDatetime_A_Texto(Now)
        Log = String.Empty
        If BD = "Salir" Then
            Dim FechaSalida As String = FormatearDatetime_A_Texto_Completa(Now)
            Log = FechaSalida
            ' The result of the insert is ignored, so this path returns 0 even when the insert
            ' fails.
            UPInsertarSalidaSist(oUsuario.Iniciales, FechaEntrada, FechaSalida, Conexion)
            Return 0
        Else
            Dim losaccesos As Integer = Acceso(oUsuario.Iniciales, FechaEntrada, Conexion)
            ' A count from 0 through 20 writes a row. For example, a count of 21 writes nothing,
            ' leaves Log empty and returns 21.
            If losaccesos >= 0 AndAlso losaccesos <= 20 Then
                Dim FechaSalida As String = FormatearDatetime_A_Texto_Completa(Now)
                Log = FechaSalida
                UPInsertarSalidaSist(oUsuario.Iniciales, FechaEntrada, FechaSalida, Conexion)
            End If

            If losaccesos < 0 Then
                Return -1
            Else
                Return losaccesos
            End If
        End If
    End Function


    Public Shared Function RecordLogout(oUsuario As CLS_USUARIO, Conexion As String) As Integer
        Dim FechaSalida As String = FormatearDatetime_A_Texto(Now)
        ' The row is matched by the initials and oUsuario.IniSesion, so IniSesion must hold the
        ' same entry text that was written when the session started.
        Return UPActualizarSalida(oUsuario.Iniciales, oUsuario.IniSesion, Conexion)
    End Function


    Private Shared Function FormatearDatetime_A_Texto(fechahora As DateTime) As String
        Return Format(fechahora, "yyyy/MM/dd hh:mm:ss.fff")
    End Function

    Private Shared Function FormatearDatetime_A_Texto_Completa(fechahora As DateTime) As String
        Return Format(fechahora, "dd/MM/yyyy HH:mm:ss.fff")
    End Function

    ''' <summary>
    ''' This reverses FormatearDatetime_A_Texto. With ParseExact, the "/" in the pattern stands for
    ''' the current culture's date separator.
    ''' </summary>
    Private Shared Function Texto_A_Datetime(Fecha As String) As DateTime
        Return DateTime.ParseExact(Fecha, "yyyy/MM/dd hh:mm:ss.fff", System.Globalization.CultureInfo.CurrentCulture)
    End Function

    Private Shared Function Acceso(Iniciales As String, finicio As String, Conexion As String) As Integer
        ' Doubling each single quote keeps the initials inside the quoted SQL literal.
        Dim Sesion As String = Replace(Iniciales, "'", "''")
        Dim Terminal_Log As String = finicio
        Dim All As String = "All"
        Dim dt As New DataTable
        Dim SQL As String
        Try
            ' ISNULL(MAX(LogCount)+1,0) gives the next count. A highest LogCount of 3 gives 4, and
            ' when no row matches, MAX is null, which gives 0.
            SQL = "SELECT ISNULL(MAX(LogCount)+1,0) AS Intentos FROM LogAccesos WHERE Usuario='" & Sesion & ResourceStrings.GetString(589868407) & Terminal_Log & ResourceStrings.GetString(589868417) & All & ResourceStrings.GetString(589868459)
            Using cn As New SqlConnection(Conexion)
                cn.Open()
                Using cm As New SqlCommand
                    cm.Connection = cn
                    ' The value is in seconds, so a slow log query can block the caller for more
                    ' than sixteen minutes.
                    cm.CommandTimeout = 999
                    cm.CommandText = SQL
                    Using da As New SqlDataAdapter(cm)
                        da.Fill(dt)
                    End Using
                End Using
            End Using
            ' An empty result becomes -1, which RecordLogin passes on to its caller.
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0).Item("Intentos")
            Else
                Return -1
            End If
        Catch ex As Exception
            MessageBox.Show("Error conectando con la BBDD" & ex.Message, "Error de conexión", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function


#Region "Query"
    Private Shared Function UPInsertarSalidaSist(Iniciales As String, FechaEntrada As String, FechaSalida As String, Conexion As String) As Integer
        Dim LaSesion As String = Replace(Iniciales, "'", "''")
        Dim LaHora As String = FechaEntrada
        Dim LaTerminal As String = "All"
        Dim LaSalida As String = FechaSalida
        Try
            ' Values are appended in this order: initials, entry stamp, terminal "All", exit
            ' stamp. The function returns 0 on success and -1 after showing the error.
            SqlHelper.ExecuteNonQuery(ResourceStrings.GetString(589868528) & LaSesion & "', '" & LaHora & "', '" & LaTerminal & "', '" & LaSalida & "')", Conexion)
            Return 0
        Catch ex As Exception
            MessageBox.Show("No se pudo registrar la entrada." & ex.Message, "Error de conexión", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return -1
        End Try
    End Function

    Private Shared Function UPActualizarSalida(Iniciales As String, FechaEntrada As String, Conexion As String) As Integer
        Dim Sesion As String = Replace(Iniciales, "'", "''")
        Dim Terminal_Log As String = "All"
        Dim Inicio As String = FechaEntrada
        Dim ONU As String = "Salir"
        Try
            ' The update runs only when SqlHelper confirms that the connection works.
            If SqlHelper.VerifyDatabaseConnection(Conexion) Then

                SqlHelper.ExecuteNonQuery("UPDATE LogAccesos SET LogCount = " & ONU & ResourceStrings.GetString(589868217) & Sesion & ResourceStrings.GetString(589868417) & Terminal_Log & ResourceStrings.GetString(589868225) & Inicio & ResourceStrings.GetString(589868459), Conexion)
                Return 0
            End If
        Catch ex As Exception
            MessageBox.Show("No se pudo registrar la salida." & ex.Message, "Error de conexión", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return -1
        End Try
    End Function

#End Region
End Class
