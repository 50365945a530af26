' Runs SQL scripts stored as project resources as final update steps, one method against the
' system database and one against the Estuder database. Each method catches any failure, writes a
' Spanish message to the console and throws a new exception with that message.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak


Namespace DataLayer

    Public Class CLS_SpecificScriptsDAO


        ''' <summary>
        ''' Instruccion para correr al final
        ''' </summary>
        Public Sub ExecuteFinalScriptUpdate()

            Try

                SqlHelper.ExecuteNonQuery(My.Resources.SCRIPT_VERSION_3_2_3_UPDATE_1, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                ' The first script always runs, but this second one runs only when the configured
                ' CFD version is not CFDI_40. It is skipped if the first script throws.
                If gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI_40 Then
                    SqlHelper.ExecuteNonQuery(My.Resources.SCRIPT_VERSION_3_2_3_UPDATE_2, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                End If


            Catch ex As Exception
                Dim message As String = String.Format("error en update final por secuencia de scripts {0}", ex.Message)
                System.Console.WriteLine(message)
                ' The new exception carries only the formatted text, because the original
                ' exception is not attached as an inner exception.
                Throw New Exception(message)
            End Try
        End Sub


        ''' <summary>
        ''' Instruccion para correr al final
        ''' </summary>
        Public Sub ExecuteFinalScriptUpdateMenu()

            Try

                ' This uses the Estuder connection string rather than the system one.
                SqlHelper.ExecuteNonQuery(My.Resources.SCRIPT_VERSION_UPD_EF_3_3_X_Forma_Pago, LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString)

            Catch ex As Exception
                Dim message As String = String.Format("error en update menu por secuencia de scripts {0}", ex.Message)
                System.Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Sub



    End Class

End Namespace
