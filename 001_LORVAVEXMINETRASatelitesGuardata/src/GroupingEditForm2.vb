' A ribbon form that moves a batch of CLS_gMaestraInfo records, handed in by the caller, into one
' grouping chosen from a lookup. The caller sets the records with SetMaestraRecords before the
' form loads. Load fills the origin and document-type lookups, then fills the grouping lookup
' using the first record's origin and type. Save writes the chosen grouping id into every record,
' saves each one, logs the ones that saved, then closes. Opening the detail dialog reloads all
' lookups afterward.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.WinForms

Public NotInheritable Class GroupingEditForm2
    Inherits eBookGeneralRibbonForm

    ''' <summary>
    ''' Holds the caller's own list, not a copy, so Save changes the caller's objects in place.
    ''' </summary>
    Private _maestraRecords As List(Of CLS_gMaestraInfo)

    Public Function GetMaestraRecords() As List(Of CLS_gMaestraInfo)
        Return _maestraRecords
    End Function

    Public Sub SetMaestraRecords(value As List(Of CLS_gMaestraInfo))
        _maestraRecords = value
    End Sub

    ''' <summary>
    ''' The flags stop this body from running again while it runs; Finally sets both back to True
    ''' even after an error.
    ''' </summary>
    Private Sub GroupingEditForm2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If bStart Then
            bStart = False

            If bEnableEvents Then
                bEnableEvents = False

                Try
                    FormNameBarStaticItem.Caption = MyBase.Name

                    Me.LoadCatalogs()
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Atención", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    bStart = True
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    Private Sub SaveItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveItem.ItemClick
        Try
            ' An empty lookup goes to the Else branch, which focuses it and throws, and the Catch
            ' below turns that into an error message.
            If Not String.IsNullOrEmpty(GroupingLookUp.EditValue) Then
                Dim oBAL As New CLS_gMaestraBAL

                ' With no records nothing is saved, no message is shown and the form stays open.
                If _maestraRecords IsNot Nothing Then
                    For Each roCurrentInfo As CLS_gMaestraInfo In _maestraRecords
                        With roCurrentInfo
                            .AgrupacionId = GroupingLookUp.EditValue

                            ' A log entry is written only when Save returns more than zero; a
                            ' failed save is skipped silently and the loop goes on to the next
                            ' record.
                            If oBAL.Save(roCurrentInfo, Nothing, Nothing) > 0 Then
                                CLS_BitacoraBAL.PushBitacora(
                                                                "Actualización",
                                                                String.Format("Comprobante {0}-{1}", roCurrentInfo.Serie, roCurrentInfo.Folio),
                                                                String.Format("Se actualiza organización de {0} {1}.", roCurrentInfo.ID, String.Format("{0}-{1}", roCurrentInfo.Serie, roCurrentInfo.Folio)),
                                                                0,
                                                                "Organización",
                                                                roCurrentInfo.Origen,
                                                                String.Empty
                                                            )
                            End If
                        End With
                    Next

                    MessageBox.Show("Los cambios se han guardado correctamente.", "Atención", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    '-- Cerramos formulario ya que no es necesario mandar a llamar un eventode de cancelar
                    Me.Close()
                End If
            Else
                GroupingLookUp.Focus()
                Throw New Exception("Debe seleccionar un grupo (agrupación) válido para continuar.")
            End If
        Catch ex As Exception
            ' If Save throws partway, the records before it stay saved, the rest keep their old
            ' grouping, and the form stays open.
            MessageBox.Show("Ha ocurrido un error al intentar guardar los datos." & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub OpenDialogItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles OpenDialogItem.ItemClick
        Try
            Using oForm As New DetailDialogForm

                oForm.ShowDialog()
            End Using

            ' Rebuilds the lookups after the dialog closes, so the grouping list matches the
            ' catalog as it is now.
            Me.LoadCatalogs()

        Catch ex As Exception
            MessageBox.Show("Error al cancelar el movimiento de agrupaciones." & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub LoadCatalogs()
        ' The values set in LoadAgrupaciones must match these strings for the lookups to show
        ' them.
        Dim sOrigen As String() = {"SAT", "NOMINA", "SAAI"}

        OriginLookUp.Properties.DataSource = sOrigen

        Dim sTipoComprobante As String() = {"Ingreso", "Egreso", "Pago"}

        DocumentTypeLookUp.Properties.DataSource = sTipoComprobante

        Me.LoadAgrupaciones()
    End Sub

    Private Sub LoadAgrupaciones()
        ' Only the first record decides the origin, type and grouping list; the other records are
        ' assumed to share them and are not checked.
        If _maestraRecords IsNot Nothing AndAlso _maestraRecords.Count > 0 Then
            OriginLookUp.EditValue = _maestraRecords(0).Origen
            DocumentTypeLookUp.EditValue = _maestraRecords(0).TipoComprobante

            Dim bRules As New CLS_AgrupacionesBAL
            Dim rcCatalogo As List(Of CLS_AgrupacionesInfo) = bRules.GetEntityObjects()

            If rcCatalogo IsNot Nothing Then
                ' Default groupings are left out here, and the one unclassified grouping for this
                ' origin and type is then added at the end.
                Dim filteredList = rcCatalogo.FindAll(Function(c) c.Origen = _maestraRecords(0).Origen _
                                                              And c.TipoComprobante = _maestraRecords(0).TipoComprobante _
                                                              And c.IsDefault = False)

                Dim defaultAgrupacion As CLS_AgrupacionesInfo = bRules.GetAgrupacionSinClasificar(_maestraRecords(0).Origen, _maestraRecords(0).TipoComprobante)

                filteredList.Add(defaultAgrupacion)

                GroupingLookUp.Properties.DataSource = filteredList
                GroupingLookUp.Properties.DisplayMember = "Descripcion"
                ' AgrupacionID is the value Save copies into each record's AgrupacionId.
                GroupingLookUp.Properties.ValueMember = "AgrupacionID"
            End If
        End If
    End Sub

End Class
