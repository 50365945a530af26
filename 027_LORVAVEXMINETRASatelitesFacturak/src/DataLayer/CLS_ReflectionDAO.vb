' Loads files embedded in the executing assembly, forming each manifest resource name by prefixing
' "eFacturas." to the given name. One method returns the raw bytes through
' CLS_FileAccess.GetStreamAsByteArray, and the other returns the content read as text. On failure
' both write a message to the console and throw a new exception that carries only that message.
Imports LORVAVEX.EVRERA.BusinessLayer
Imports System.Reflection
Imports System.IO

Namespace DataLayer
    Public Class CLS_ReflectionDAO
#Region " Methods "

        Public Shared Function LoadEmbeddedFileResource(ByVal ResourceName As String) As Byte()
            Dim bResult As Byte() = Nothing
            Try
                bResult = CLS_FileAccess.GetStreamAsByteArray(Assembly.GetExecutingAssembly().GetManifestResourceStream(String.Format("eFacturas.{0}", ResourceName)))
            Catch ex As Exception
                Dim sMessage As String = String.Format("Hubo un problema mientras se intentaba extraer un archivo del recurso empotrado, Mensaje: [{0}]", ex.Message)
                Console.WriteLine(sMessage)
                Throw New Exception(sMessage)
            End Try
            Return bResult
        End Function

        ''' <summary>
        ''' A missing resource gives a Nothing stream, so the method returns Nothing without
        ''' throwing. The Using block disposes the reader, which also closes the resource stream.
        ''' </summary>
        Public Shared Function LoadEmbeddedScript(ByVal ScriptName As String) As String
            Dim Result As String = Nothing
            Try
                Dim streamResource As Stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(String.Format("eFacturas.{0}", ScriptName))
                If Not (streamResource Is Nothing) Then
                    Using reader As New StreamReader(streamResource)
                        Result = reader.ReadToEnd
                    End Using
                End If
            Catch ex As Exception
                Dim sMessage As String = String.Format("Hubo un problema mientras se intentaba extraer un script del recurso empotrado, Mensaje: [{0}]", ex.Message)
                Console.WriteLine(sMessage)
                Throw New Exception(sMessage)
            End Try
            Return Result
        End Function

#End Region
    End Class
End Namespace
