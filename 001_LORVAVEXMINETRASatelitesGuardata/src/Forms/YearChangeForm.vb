' Dialog that sets one month and year on a batch of master records. The caller fills gMaestraList
' before showing it. Load shows the first record's month and year. Accept validates the input,
' writes the chosen values into every record, saves each through CLS_gMaestraBAL and logs each
' save reported as successful. The bStart and bEnableEvents flags keep handlers from running while
' another is in progress.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Namespace Forms
Public Class YearChangeForm

#Region "Propertys"

    ''' <summary>
    ''' Records the dialog edits. It is read on load and overwritten on accept, and it is left as is
    ''' when empty or Nothing.
    ''' </summary>
    Private m_gMaestraList As List(Of CLS_gMaestraInfo)

#End Region

    ''' <summary>The codes the move writes to the log with each record (0, as the other logs' OK).</summary>
    Public Enum GDCodigosBitacora
        Actualizado = 0
    End Enum


#Region "Properties"

    Public Property gMaestraList As List(Of CLS_gMaestraInfo)
        Get
            Return m_gMaestraList
        End Get
        Set(ByVal value As List(Of CLS_gMaestraInfo))
            m_gMaestraList = value
        End Set
    End Property

#End Region

    Private Sub YearChangeForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The body runs only when both flags are set. Finally sets both back to True, even after
        ' an error.
        If (bStart) Then
            ' Marcar que el formulario ya entro por el evento
            bStart = False
            ' Validar si se habilitan los eventos
            If bEnableEvents Then
                ' Evitar todos los eventos
                bEnableEvents = False
                Try
                    FormNameBarStaticItem.Caption = Name

                    If m_gMaestraList IsNot Nothing Then
                        If m_gMaestraList.Count > 0 Then
                            ' Only the first record fills the controls. If the records differ,
                            ' Accept still gives them all the values shown.
                            MonthComboBoxEdit.SelectedItem = m_gMaestraList(0).Mes
                            AnioSpinEdit.EditValue = m_gMaestraList(0).Año
                        End If
                    End If

                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    ' Marcar que el formulario ya entro por el evento
                    bStart = True
                    ' Permitir todos los eventos
                    bEnableEvents = True
                End Try
            End If
        End If


    End Sub

    Private Sub AceptSimpleButton_Click(sender As Object, e As EventArgs) Handles AceptSimpleButton.Click
        ' Ignores clicks while a handler is running. Finally re-enables events and restores the
        ' cursor on every path.
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            If FormIsValid() Then
                If m_gMaestraList IsNot Nothing Then
                    If m_gMaestraList.Count > 0 Then
                        Dim methodOBJ As New CLS_gMaestraBAL
                        For Each account As CLS_gMaestraInfo In m_gMaestraList
                            account.Mes = MonthComboBoxEdit.SelectedItem
                            account.Año = AnioSpinEdit.EditValue
                            ' Only a result above zero is logged. For example, Serie "A" with
                            ' Folio 15 gives the file name "A15.xml" in the entry.
                            If methodOBJ.Save(account, Nothing, Nothing) > 0 Then
                                CLS_BitacoraBAL.PushBitacora("Cambiar de mes o año",
                                                             String.Format("{0}{1}.xml", account.Serie, account.Folio),
                                                             String.Format("ID: {0},  Archivo {1} ", account.ID, String.Format("{0}{1}.xml", account.Serie, account.Folio)),
                                                             YearChangeForm.GDCodigosBitacora.Actualizado, "Actualizado OK", account.Origen, "")
                            End If
                        Next
                        ' Runs after every record has been tried. If a Save throws, the loop stops
                        ' and the records saved before it stay saved. The message is shown and the
                        ' dialog stays open.
                        Me.Close()
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub CancelSimpleButton_Click(sender As Object, e As EventArgs) Handles CancelSimpleButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Never returns False. Every failed check throws, and the click handler shows that exception
    ''' as the message.
    ''' </summary>
    Private Function FormIsValid() As Boolean

        If String.IsNullOrEmpty(MonthComboBoxEdit.EditValue) Then
            MonthComboBoxEdit.Focus()
            Throw New Exception("Debe establecer un mes")
        End If

        If String.IsNullOrEmpty(AnioSpinEdit.EditValue) Then
            Throw New Exception("Debe establecer un año")
        End If

        ' The bound is inclusive: 2010 is rejected and 2011 passes.
        If AnioSpinEdit.EditValue < 2011 Then
            Throw New Exception("Debe establecer un año igual o superior al 2011")
        End If


        Return True
    End Function

End Class
End Namespace
