' Two shared routines each open a fresh connection from CONFIG.CONN_STRING_BOOK, run one stored
' procedure for a block and document number pair (an insert, or an update that also sends
' CVE_ENC), and close it, so no state carries between calls.
Imports System.Data.SqlClient

Imports LORVAVEX.EVRERA.GLOBAL

Namespace eBook
Public Class CLS_IDRELACIONAL


    ''' <summary>
    ''' Failures are shown in a message box and then rethrown to the caller.
    ''' </summary>
    Public Shared Sub GUARDAR_(ByVal CVE_BLOQ As Int32, ByVal NUM_DOC As Int32)

        ' These are declared outside Try so Finally can still clean up; each stays Nothing if
        ' construction or Open throws first.
        Dim MI_CONEXION As SqlConnection = Nothing
        Dim MI_COMANDO As SqlCommand = Nothing

        Try


            MI_CONEXION = New SqlConnection(CONFIG.CONN_STRING_BOOK)

            MI_CONEXION.Open()
            MI_COMANDO = New SqlCommand()
            MI_COMANDO.Connection = MI_CONEXION
            Dim TIEMPO_ESPERA As Int32 = MI_COMANDO.Connection.ConnectionTimeout
            ' The value is in seconds and applies to the procedure call, separately from the
            ' connection timeout read just above.
            MI_COMANDO.CommandTimeout = 99

            MI_COMANDO.CommandText = "CATALOGO.DGO_DOC_CVE_ENC_CONTROL_INS_"

            MI_COMANDO.CommandType = CommandType.StoredProcedure

            ' AddWithValue infers the SQL type from the Int32 arguments, so both are sent as int.
            MI_COMANDO.Parameters.AddWithValue("@NUMERO_BLOQUE", CVE_BLOQ)
            MI_COMANDO.Parameters.AddWithValue("@NUMERO_DOCUMENTO", NUM_DOC)

            ' The affected-row count is discarded, so a call that changes no rows still returns
            ' normally.
            MI_COMANDO.ExecuteNonQuery()
            Return


        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show("AL hacer el cambio en la CVE_ENC del Libro. " + ex.Message)
            ' The bare Throw keeps the original stack trace; the caller receives the exception
            ' only after the user closes the message box.
            Throw
        Finally

            ' The connection is closed and disposed on success and on failure alike.
            If MI_CONEXION IsNot Nothing Then MI_CONEXION.Close()
            If MI_COMANDO IsNot Nothing Then MI_COMANDO.Dispose()
            If MI_CONEXION IsNot Nothing Then MI_CONEXION.Dispose()

        End Try

    End Sub
    ''' <summary>
    ''' Sets CVE_ENC for the block and document pair; errors are shown and then rethrown.
    ''' </summary>
    Public Shared Sub ACTUALIZAR_(ByVal CVE_BLOQ As Int32, ByVal NUM_DOC As Int32, ByVal CVE_ENC As Int32)

        Dim MI_CONEXION As SqlConnection = Nothing
        Dim MI_COMANDO As SqlCommand = Nothing

        Try


            MI_CONEXION = New SqlConnection(CONFIG.CONN_STRING_BOOK)

            MI_CONEXION.Open()
            MI_COMANDO = New SqlCommand()
            MI_COMANDO.Connection = MI_CONEXION
            Dim TIEMPO_ESPERA As Int32 = MI_COMANDO.Connection.ConnectionTimeout
            MI_COMANDO.CommandTimeout = 99

            MI_COMANDO.CommandText = "CATALOGO.DOC_CVE_ENC_CONTROL_UPD_"

            MI_COMANDO.CommandType = CommandType.StoredProcedure

            MI_COMANDO.Parameters.AddWithValue("@NUMERO_BLOQUE", CVE_BLOQ)
            MI_COMANDO.Parameters.AddWithValue("@NUMERO_DOCUMENTO", NUM_DOC)
            ' Unlike GUARDAR_, the update also sends the new CVE_ENC value.
            MI_COMANDO.Parameters.AddWithValue("@CVE_ENC", CVE_ENC)

            MI_COMANDO.ExecuteNonQuery()
            Return


        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show("Al actualizar el RECUADRO del libro. " + ex.Message)
            Throw
        Finally

            If MI_CONEXION IsNot Nothing Then MI_CONEXION.Close()
            If MI_COMANDO IsNot Nothing Then MI_COMANDO.Dispose()
            If MI_CONEXION IsNot Nothing Then MI_CONEXION.Dispose()

        End Try

    End Sub

End Class
End Namespace
