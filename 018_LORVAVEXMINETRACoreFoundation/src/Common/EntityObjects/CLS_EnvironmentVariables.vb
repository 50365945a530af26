Namespace Common.EntityObjects
    ''' <summary>
    ''' Shared lookup of current-session values, selected by eVariable.
    ''' </summary>
    Public Class CLS_EnvironmentVariables
        ''' <summary>
        ''' Lista de variables de entorno que se pueden utilizar
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum eVariable
            ''' <summary>
            ''' None comes first, so an eVariable left at its default of 0 returns Nothing.
            ''' </summary>
            None
            Usuario
            Contraseña
            FechaActual
            NombreDelUsuario
            InicialesDelUsuario
            InicialesYSusSubordinados
            LoginYSusSubordinados
            MesProcesoSinf
            AnioProcesoSinf
            MesPolizas
            AnioPolizas
            ProcLorvavex
            ProcLorvavex_Rev
        End Enum
        ''' <summary>
        '''     Obtiene el valor actual de las variables de entorno, por ej: Nombre del Usuario Actual, Fecha Actual del Servidor
        ''' </summary>
        ''' <param name="Variable">Enumeración que representa la variable de entorno a consultar</param>
        ''' <returns>Valor de la variable</returns>
        ''' <remarks></remarks>
        Public Shared Function GetEnvironmentVariableValue(ByVal Variable As eVariable) As Object
            Try
                ' The result is Object and callers must cast it. FechaActual gives a Date, the
                ' login and name cases give user fields, and unmatched values give Nothing.
                Select Case Variable
                    Case eVariable.Contraseña
                        Return LORVAVEX.EVRERA.[GLOBAL].gUsuario.Password
                    Case eVariable.FechaActual
                        ' This is the local clock of the machine running the code, with the time
                        ' of day included.
                        Return Date.Now
                    Case eVariable.NombreDelUsuario
                        Return LORVAVEX.EVRERA.[GLOBAL].gUsuario.Nombre
                    Case eVariable.Usuario
                        Return LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login
                    Case eVariable.InicialesDelUsuario
                        Return LORVAVEX.EVRERA.[GLOBAL].gUsuario.Iniciales
                    Case eVariable.InicialesYSusSubordinados
                        Return LORVAVEX.EVRERA.[GLOBAL].gUsuario.GetInicialesYSusSubordinados(LORVAVEX.EVRERA.[GLOBAL].gUsuario)
                    Case eVariable.LoginYSusSubordinados
                        Return LORVAVEX.EVRERA.[GLOBAL].gUsuario.GetLoginYSusSubordinados(LORVAVEX.EVRERA.[GLOBAL].gUsuario)
                    Case Else
                        Return Nothing
                End Select
            Catch e As Exception
                ' The message goes to the console and is then rethrown as a plain Exception with
                ' the same text. The caught exception is not attached as InnerException.
                Dim strEx As String = String.Format("Error en la funcion GetVariableEntornoValor: {0}", e.Message)
                Console.WriteLine(strEx)
                Throw New Exception(strEx)
            End Try
        End Function
    End Class
End Namespace
