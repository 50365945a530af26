' Assigns one grouping to a caller-supplied list of master records. The gMaestraInfoList property
' must be set before the form loads, because loading reads the first record's origin and voucher
' type. Those two values select the grouping choices: the non-default groupings that match both,
' plus the unclassified grouping fetched on its own. Saving writes the chosen grouping Id onto
' every record and saves each one. It logs each successful save, then closes the form.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer

Namespace Forms
Public Class AgrupacionAssignForm

    ''' <summary>
    ''' Only the first element drives the lookups, but every element receives the chosen grouping on
    ''' save.
    ''' </summary>
    Private m_gMaestraInfoList As List(Of CLS_gMaestraInfo)

    Public Property gMaestraInfoList As List(Of CLS_gMaestraInfo)
        Get
            Return m_gMaestraInfoList
        End Get
        Set(value As List(Of CLS_gMaestraInfo))
            m_gMaestraInfoList = value
        End Set
    End Property

    Private Sub AgrupacionAssignForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The load body runs only when both flags are True. Finally sets both back to True, even
        ' after an error.
        If Me.bStart = True Then
            Me.bStart = False
            If Me.bEnableEvents = True Then
                Me.bEnableEvents = False
                Try
                    FormNameBarStaticItem.Caption = Me.Name
                    Call LoadOrigenTipoComprobante()
                Catch Ex As Exception
                    MessageBox.Show(Ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    Me.bStart = True
                    Me.bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        Try
            ' An empty selection moves focus to the lookup and throws, so the Catch below shows
            ' the message instead of saving.
            If Not String.IsNullOrEmpty(AgrupationLookUpEdit.EditValue) Then
                Dim bllgMaestra As New CLS_gMaestraBAL
                Dim r As Integer
                If m_gMaestraInfoList IsNot Nothing Then
                    For Each a As CLS_gMaestraInfo In m_gMaestraInfoList
                        ' Each record is changed before its Save call. If a later save throws, the
                        ' earlier records stay saved, and the list objects already hold the new
                        ' Id.
                        a.AgrupacionId = AgrupationLookUpEdit.EditValue
                        r = bllgMaestra.Save(a, Nothing, Nothing)
                        ' Only saves that return a positive count are logged. The logged file name
                        ' is Serie plus Folio plus ".xml", so serie A with folio 15 gives
                        ' "A15.xml".
                        If r > 0 Then
                            Call CLS_BitacoraBAL.PushBitacora("Cambiar agrupación",
                    String.Format("{0}{1}.xml", a.Serie, a.Folio),
                    String.Format("ID: {0},  Archivo {1} ", a.ID, String.Format("{0}{1}.xml", a.Serie, a.Folio)), 0,
                    "Actualizado OK", a.Origen, "")
                        End If
                    Next
                    ' When the list is Nothing, nothing is saved, no message appears and the form
                    ' stays open.
                    MessageBox.Show("Agrupaciones actualizadas", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                End If
            Else
                AgrupationLookUpEdit.Focus()
                Throw New Exception("Debe establecer una agrupacion")
            End If
        Catch ex As Exception
            MessageBox.Show("SaveBarButtonItem_ItemClick: " & ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub CrearBarButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles CrearBarButtonItem1.ItemClick
        Try
            Using frm As New ClassificationSettingsForm
                frm.ShowDialog()
            End Using
            ' Reloading after the dialog lets groupings created there show up in the lookup.
            Call LoadOrigenTipoComprobante()
        Catch ex As Exception
            MessageBox.Show("CrearBarButtonItem1_ItemClick: " & ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub LoadOrigenTipoComprobante()
        OrigenLookUpEdit.Properties.DataSource = {"Clientes", "Proveedores", "Recibos de Nómina"}
        TipoComprobanteLookUpEdit.Properties.DataSource = {"ingreso", "egreso", "traslado"}
        Call LoadAgrupaciones()
    End Sub

    Private Sub LoadAgrupaciones()
        If m_gMaestraInfoList IsNot Nothing Then
            If m_gMaestraInfoList.Count > 0 Then
                OrigenLookUpEdit.EditValue = m_gMaestraInfoList(0).Origen
                TipoComprobanteLookUpEdit.EditValue = m_gMaestraInfoList(0).TipoComprobante
                Dim AgrupacionesBAL As New CLS_AgrupacionesBAL
                Dim AgrupacionesInfoList = AgrupacionesBAL.GetEntityObjects()
                If AgrupacionesInfoList IsNot Nothing Then
                    ' A grouping qualifies only if its origin and voucher type both match the
                    ' first record and it is not a default grouping.
                    Dim LestAgr = AgrupacionesInfoList.FindAll(
                        Function(x) x.Origen = m_gMaestraInfoList(0).Origen And
                        x.TipoComprobante = m_gMaestraInfoList(0).TipoComprobante And
                        x.IsDefault = False)
                    Dim agrSinClasificar = AgrupacionesBAL.GetAgrupacionSinClasificar(m_gMaestraInfoList(0).Origen,
                                                                                      m_gMaestraInfoList(0).TipoComprobante)
                    ' The unclassified grouping is added after the filtered ones, so it appears
                    ' last in the lookup.
                    LestAgr.Add(agrSinClasificar)
                    AgrupationLookUpEdit.Properties.DataSource = LestAgr
                    AgrupationLookUpEdit.Properties.DisplayMember = "Nombre"
                    ' The Id column becomes EditValue, which Save copies into AgrupacionId.
                    AgrupationLookUpEdit.Properties.ValueMember = "Id"
                End If
            End If
        End If
    End Sub
End Class
End Namespace
