' Edits or creates one grouping record: the caller passes in a record and optional origin and
' voucher-type values through the setters before the form loads. On load, a missing record means a
' new one; otherwise its fields fill the editors. The combo lists are then filled and the preset
' values applied. Saving validates the editors, finds the parent grouping among all stored
' groupings, copies the editor values into the record, saves it, writes a log entry and closes the
' form. Every error, including a failed validation, is shown as a message box.
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Configurations
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects

Public NotInheritable Class GroupingEditForm
    Inherits eBookGeneralRibbonForm
    ''' <summary>
    ''' Message written to the log after a successful save; load chooses it by whether a record was
    ''' supplied.
    ''' </summary>
    Private strSuccess As String = String.Empty
    '---------------------------------------------------------------------------------------------------------------
#Region " Metodos Heredados "
#End Region

#Region " Propiedades "

    ''' <summary>
    ''' Record being edited. It stays Nothing until load if SetGrouping was never called, and it is
    ''' the object that is saved and that GetGrouping returns.
    ''' </summary>
    Private StdRecord As CLS_AgrupacionesInfo
    Private strOrigin As String
    Private strTipoComprobante As String


    ''' <summary>
    '''     Devuelve la clase CLS_AgrupacionesInfo
    ''' </summary>
    Public Function GetGrouping() As CLS_AgrupacionesInfo
        Return StdRecord
    End Function

    Public Sub SetGrouping(ByVal Value As CLS_AgrupacionesInfo)
        StdRecord = Value
    End Sub

    Public Function GetOrigin() As String
        Return strOrigin
    End Function

    Public Sub SetOrigin(ByVal Value As String)
        strOrigin = Value
    End Sub

    Public Function GetTipoComprobante() As String
        Return strTipoComprobante
    End Function

    Public Sub SetTipoComprobante(ByVal Value As String)
        strTipoComprobante = Value
    End Sub
#End Region

#Region " Constructores "
#End Region

#Region " Metodos Privados "

    ''' <summary>
    '''    Metodo para llenar los Combos del Formulario
    ''' </summary>
    Private Sub FillCombos()
        Dim vRecords As String() = New String() {"Administradores",
                                                 "Gestores",
                                                 "Lectores"}
        ReferenceBranchCategoryId.Properties.DataSource = vRecords

        Dim vRefers As String() = New String() {"1) Razón social Emisor",
                                                "2) RFC Emisor",
                                                "3) Clasificación Resumen Grupo Concepto"}
        GroupTypeName.Properties.DataSource = vRefers

        ' On load these run after LoadEntityObject, so a non-empty preset replaces the record's
        ' own value: a record with origin Gestores opened after SetOrigin("Lectores") shows
        ' Lectores.
        If Not String.IsNullOrEmpty(GetOrigin()) Then ReferenceBranchCategoryId.EditValue = GetOrigin()
        If Not String.IsNullOrEmpty(GetTipoComprobante()) Then GroupTypeName.EditValue = GetTipoComprobante()
    End Sub


#End Region

#Region " Eventos del Formulario "

    Private Sub eBookFormLoad(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Both inherited flags are cleared while loading and set back to True in Finally, so the
        ' body runs only when both were True and cannot run again while it is still loading.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Try
                    Const METHOD_NAME As String = "eBookFormLoad"
                    SetProgramMessage(METHOD_NAME)
                    FormNameBarStaticItem.Caption = Name

                    If StdRecord Is Nothing Then
                        StdRecord = New CLS_AgrupacionesInfo()
                        strSuccess = "Se agregó la Agrupación"
                    Else
                        LoadEntityObject()
                        strSuccess = "Se actualizó la Agrupación"
                    End If

                    FillCombos()

                Catch ex As Exception
                    MessageBox.Show(ex.Message, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    bStart = True
                    bEnableEvents = True
                    SetProgramMessage(String.Empty)
                End Try
            End If
        End If
    End Sub

    Private Sub btnItemSaveItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles btnItemSave.ItemClick
        ' The same flag means a second click during a save is ignored until Finally restores it.
        If (bEnableEvents = True) Then
            bEnableEvents = False
            Try
                ' Validation never returns False; it throws, and the Catch below shows the
                ' message.
                If ValitadateCustomItems() Then
                    Dim myAgc As New CLS_AgrupacionesBAL()
                    ' The parent is the stored grouping whose origin equals the selected origin
                    ' and whose voucher type and name both equal the selected group-type text. For
                    ' example, origin Lectores with type "2) RFC Emisor" needs a stored grouping
                    ' named "2) RFC Emisor".
                    Dim eAgrupacion = myAgc.GetEntityObjects().Find(Function(x) x.Origen = ReferenceBranchCategoryId.EditValue And x.TipoComprobante = GroupTypeName.EditValue And x.Nombre = GroupTypeName.EditValue)
                    If (eAgrupacion IsNot Nothing AndAlso eAgrupacion.Id > 0) Then
                        With Me.StdRecord
                            .Descripcion = GroupLabelTextEdit.Text
                            .Nombre = GroupNameTextEdit.Text
                            ' Links the edited record to the found parent by the parent's Id.
                            .ParentId = eAgrupacion.Id
                            .Origen = ReferenceBranchCategoryId.EditValue
                            .TipoComprobante = GroupTypeName.EditValue
                        End With

                        ' A result of zero or less leaves the form open and shows no message.
                        If myAgc.Save(Me.StdRecord) > 0 Then
                            CLS_BitacoraBAL.PushBitacora(strSuccess, Me.StdRecord.Nombre, String.Empty, 0, "Agrupaciones", Me.StdRecord.Origen, String.Empty)
                            MessageBox.Show("Consulte sus Quejas o Sugerencias en la opcion Ayuda - Feedback UserVoice del menu Acerca De" & vbCrLf & "Gracias por preferirnos", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Me.Close()
                        End If
                    Else
                        ' Reached when no parent is found or its Id is not positive; the Catch
                        ' turns this into a message box.
                        Throw New Exception($"Es necesario primero Crear el o los Origenes de la Agrupación o Clasificación Padre-Hijo [{ReferenceBranchCategoryId.EditValue}-{GroupTypeName.EditValue}]")
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Checks the name first and then the origin, and moves focus to the first empty editor before
    ''' throwing its message.
    ''' </summary>
    Private Function ValitadateCustomItems() As Boolean
        Try
            If String.IsNullOrEmpty(GroupNameTextEdit.Text) Then
                GroupNameTextEdit.Focus()
                Throw New Exception("Es necesario asignar un nombre al Origen de la Agrupación o Clasificación")
            ElseIf String.IsNullOrEmpty(ReferenceBranchCategoryId.EditValue) Then
                ReferenceBranchCategoryId.Focus()
                Throw New Exception("Es necesario asignar un tipo de Origen")
            End If
            Return True
        Catch ex As Exception

            Throw
        End Try
    End Function

    ''' <summary>
    '''    Método para llenar los dataentry del formulario
    ''' </summary>
    Private Sub LoadEntityObject()
        ' Copies the record into the editors; ParentId has no editor and is set again from the
        ' parent lookup on save.
        With Me.StdRecord
            GroupNameTextEdit.Text = .Nombre
            GroupLabelTextEdit.Text = .Descripcion
            ReferenceBranchCategoryId.EditValue = .Origen
            GroupTypeName.EditValue = .TipoComprobante
        End With
    End Sub

#End Region

End Class
