' Selection form: choosing an entry in the list box copies its value into the option text box's
' Tag and into a status bar panel, and copies its display text into the text box. The shared
' bContinua flag keeps the handler from re-entering itself, and Cancel closes the form.
Namespace Forms.Generic
Public Class FRM_EBook_Seleccion1

    ''' <summary>
    ''' Re-entrancy guard for the selection handler; setting it to False from outside skips only the
    ''' next selection change, because the handler's Finally sets it back to True.
    ''' </summary>
    Public bContinua As Boolean = True

#Region " VARIABLES DE LA CLASE "


#End Region

#Region " CONSTRUCTOR DE LA CLASE "

    ' ***********************************************************************************************
    '                         CONSTRUCTOR DE LA CLASE
    '
    ' ***********************************************************************************************

    Public Sub New()
        MyBase.New()

        '
        ' Requerido por el Diseñador de Windows Forms
        '
        InitializeComponent()

    End Sub

    ' ***********************************************************************************************
    '                         FIN - CONSTRUCTOR DE LA CLASE
    '
    ' ***********************************************************************************************

#End Region

#Region " PROPIEDADES DE LA CLASE "


#End Region

#Region " VARIABLES DEL DISEÑADOR DE WINDOWS FORM "


#End Region

#Region " LECTURA Y ESCRITURA PARA PROPIEDADES "


#End Region

#Region " MÉTODOS DE CONSULTA PARA PROPIEDADES "

    Public Sub lsbOpciones_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsbOpciones.SelectedValueChanged
        Try

            If (bContinua) Then

                ' Cleared before the controls are updated, so any selection change raised during
                ' this work is ignored.
                bContinua = False

                If (lsbOpciones.DataSource IsNot Nothing) Then

                    If (lsbOpciones.SelectedValue IsNot Nothing) Then

                        ' Tag keeps the raw value, while Text gets the item's display text.
                        txtOpcion.Tag = lsbOpciones.SelectedValue

                        ' Panels(2) is the third panel; with fewer panels the exception lands in
                        ' the Catch below.
                        StaBar.Panels(2).Text = lsbOpciones.SelectedValue.ToString.Trim

                        txtOpcion.Text = lsbOpciones.GetItemText(lsbOpciones.SelectedItem).Trim

                    End If

                End If

            End If

        Catch ex As Exception

            MessageBox.Show("Ocurrió un problema al realizar la operación." & Chr(13) & "ORIGEN: " & ex.TargetSite.Name & Chr(13) & "DETALLES: " & ex.Message, "Heuristica Administradora - Cartera", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            ' Runs even when the guard skipped the body, so the flag always returns to True.
            bContinua = True

        End Try

    End Sub

#End Region

#Region " MÉTODOS PRIVADOS DE LA CLASE "


#End Region

#Region " MÉTODOS PROTECTEGOS DE LA CLASE "


#End Region

#Region " MÉTODOS PÚBLICOS DE LA CLASE "


#End Region

#Region " O B J E T O S   D E L   F O R M U L A R I O "

    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        ' Closes without reading the current selection.
        Me.Close()
    End Sub

#End Region


End Class
End Namespace
