' Two shared validation routines check the patient on the workbook's active sheet. The first reads
' the document type and number from the sheet, looks the patient up in the PACIENTE table, and
' rejects the record when the stored PERACTUAL value differs from the admission's document number.
' The second sends the sheet's ID number to the citizen-lookup web service and, on a success code,
' copies the returned personal data into the sheet's fields. Both take Book as Object, so their
' member calls are resolved late, at run time.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Utility
Imports System.Data
Imports LORVAVEX.MINETRA.Utils
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.DocumentosMedicos
Imports LORVAVEX.MINETRA.xBook.WebServiceFacade
Imports gen = LORVAVEX.EVRERA.Generics.Generics


Partial Public Class xBook

#Region "Funciones de validacion"

    ''' <summary>
    ''' Returns True when there is no active sheet, when either field is blank, or when no row
    ''' matches. After a mismatch message it returns False, and a caught exception also ends with
    ''' the Boolean default, False.
    ''' </summary>
    Private Shared Function ValidateRecordAgainstDatabase(ByVal Book As Object, ByVal Sender As Object) As Boolean

        Try
            If Book.ActiveSheet IsNot Nothing Then
                Dim dtPersona As DataTable
                Dim documentoOriginal As String = Book.Admision.Documento.Numero
                Dim TipoDocumento As String = Book.ActiveSheet.GetObject("admtipoId").ToString().Trim()
                Dim NumeroDocumento As String = Book.ActiveSheet.GetObject("admnumDoc").ToString().Trim()


                ' With a blank type or number the lookup is skipped and the record passes.
                If TipoDocumento <> String.Empty And NumeroDocumento <> String.Empty Then
                    dtPersona = Nothing

                    ' Single quotes are doubled so that a value containing an apostrophe stays
                    ' inside its SQL literal.
                    dtPersona = SqlHelper.ExecuteDatatable( _
                                        "SELECT PERACTUAL FROM PACIENTE WHERE TIPODOCUMENTO='" & TipoDocumento.Replace("'", "''") & "'AND identificacion ='" & NumeroDocumento.Replace("'", "''") & "'", _
                                                           PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

                    ' Only the first matching row is compared, and an empty result lets the record
                    ' pass.
                    If dtPersona IsNot Nothing AndAlso dtPersona.Rows.Count > 0 Then

                        'OBTENER EL NÚMERO DE DOCUMENTO DE LA PERSONA DE LA BASE DE DATOS
                        Dim Ocupacion As String = dtPersona.Rows(0).Item("PERACTUAL").ToString().Trim()

                        ' The plain string comparison is exact, so an extra space or a case
                        ' difference in either value counts as a change.
                        If documentoOriginal <> Ocupacion Then

                            MessageBox.Show("El paciente " & NumeroDocumento & " cambió de Ocupacion" & vbNewLine & "Documento Seleccionado: " & TipoDocumento & vbNewLine & "Documento del sistema: " & Ocupacion, _
                                             String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            Return False
                        End If
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            MsgBox("Error Verificar_Cambio_Documento  " & ex.Message)

        End Try
    End Function


    Public Shared Function Clinica_RegistroCivil_ValidaCedula(ByVal Book As Object, ByVal Sender As Object) As Boolean
        Try
            ' With no active sheet the service is never called and the result is True.
            If Book.ActiveSheet IsNot Nothing Then

                Dim numeroCedula As String = Book.ActiveSheet.GetObject("txtIDAsegurado").ToString().Trim()
                Dim objConsultaCiudadano As New WSConsultaCiudadano.ConsultaCiudadanoClient
                Dim objCiudadano As New WSConsultaCiudadano.ciudadano
                Try
                    objCiudadano = objConsultaCiudadano.BusquedaPorNui("a", "a", "a", "22956", numeroCedula)
                Finally
                    ' The client is closed or aborted whether or not the lookup throws. Close on a
                    ' faulted WCF channel would itself throw, so Abort is used in that state.
                    If objConsultaCiudadano.State = System.ServiceModel.CommunicationState.Faulted Then
                        objConsultaCiudadano.Abort()
                    Else
                        objConsultaCiudadano.Close()
                    End If
                End Try
                ' The error code is checked before any form field is written.
                If objCiudadano.CodigoError <> "000" Then
                    MessageBox.Show("No existe registro en el servcio web", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Return False
                End If
                Book.ActiveSheet.PutObject("txtNombres", objCiudadano.Nombre)
                Book.ActiveSheet.PutObject("txtNacimiento", objCiudadano.FechaNacimiento)
                ' Any Sexo value other than "H", including an empty one, is shown as Femenino.
                Book.ActiveSheet.PutObject("txtSexo", IIf(objCiudadano.Sexo = "H", "Masculino", "Femenino"))

                ' The three address parts are joined with three spaces each, so Calle "Sucre",
                ' NumeroCasa "12" and Domicilio "Centro" give "Sucre   12   Centro".
                Book.ActiveSheet.PutObject("txtDireccion", objCiudadano.Calle & "   " & objCiudadano.NumeroCasa & "   " & objCiudadano.Domicilio)

                Book.ActiveSheet.PutObject("txtEscolaridad", objCiudadano.Instruccion)
                Book.ActiveSheet.PutObject("txtLugarNacimiento", objCiudadano.LugarNacimiento)
                Book.ActiveSheet.PutObject("txtEstadoCivil", objCiudadano.EstadoCivil)
                Book.ActiveSheet.PutObject("txtABTOcupacion", objCiudadano.Profesion)

            End If
            ' Reached when the registry knows the citizen (an unknown one returned False above);
            ' an exception ends with the Boolean default, False.
            Return True
        Catch ex As Exception
            ' After this message the function returns the Boolean default, False.
            MsgBox("Error Validacion Cedula Registraduria " & ex.Message)
        End Try
    End Function


#End Region


End Class
