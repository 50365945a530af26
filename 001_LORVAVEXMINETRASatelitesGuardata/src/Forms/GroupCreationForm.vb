' A WinForms dialog that puts a caller-supplied list of gMaestra receipts into a named group for
' one month and year. The caller sets gMaestraList, MesProceso and AnioProceso before showing it.
' Load binds the list to the grid and fills the name lookup with group names for that period. Rows
' removed in the grid are held in BorradosgMaestra until Save writes a group entry for each
' remaining row, then removes the deleted rows from the chosen group and closes the form.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports DevExpress.XtraBars
Imports System.Windows.Forms
Namespace Forms
  Public Class GroupCreationForm
    Private GruposNombreId As Integer = 0

    ''' <summary>
    ''' Rows the user removed from the grid in this session. The list is created in Load and is only
    ''' read by Delete after a successful save.
    ''' </summary>
    Private BorradosgMaestra As List(Of Facturak.Entity.CLS_gMaestraInfo)
    ''' <summary>
    ''' Save writes rows only when this is Nothing on entry, then reuses it as a fresh object per
    ''' row. If a caller sets it beforehand, Save validates but writes nothing and leaves the form
    ''' open.
    ''' </summary>
    Private m_GrupoComprobanteInfo As Facturak.Entity.CLS_GruposComprobantesInfo
    Public Property GruposComprobantesInfo() As Facturak.Entity.CLS_GruposComprobantesInfo
      Get
        Return m_GrupoComprobanteInfo
      End Get
      Set(ByVal value As Facturak.Entity.CLS_GruposComprobantesInfo)
        m_GrupoComprobanteInfo = value
      End Set
    End Property

    ''' <summary>
    ''' The same list instance becomes the grid's data source, so removing an item from it changes
    ''' what the grid shows once the grid is refreshed.
    ''' </summary>
    Private m_gMaestraList As List(Of Facturak.Entity.CLS_gMaestraInfo)
    Public Property gMaestraList() As List(Of Facturak.Entity.CLS_gMaestraInfo)
      Get
        Return m_gMaestraList
      End Get
      Set(ByVal value As List(Of Facturak.Entity.CLS_gMaestraInfo))
        m_gMaestraList = value
      End Set
    End Property

    Private m_mesProceso As Integer
    Public Property MesProceso() As Integer
      Get
        Return m_mesProceso
      End Get
      Set(ByVal value As Integer)
        m_mesProceso = value
      End Set
    End Property

    Private m_AnioProceso As Integer
    Public Property AnioProceso() As Integer
      Get
        Return m_AnioProceso
      End Get
      Set(ByVal value As Integer)
        m_AnioProceso = value
      End Set
    End Property

    ''' <summary>
    ''' BorradosgMaestra must exist before any row can be deleted. LoadNombres filters by MesProceso
    ''' and AnioProceso, so both must be set before the form is shown.
    ''' </summary>
    Private Sub GroupCreationForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
      Try
        FormNameBarStaticItem.Caption = Me.Name
        BorradosgMaestra = New List(Of Facturak.Entity.CLS_gMaestraInfo)
        LoadData()
        LoadNombres()
        PeriodoLabelControl.Text = "Grupos del Periodo:   Mes: " & MesProceso & " Anio: " & AnioProceso
      Catch ex As Exception
        System.Windows.Forms.MessageBox.Show(ex.Message, "Informacion", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
      End Try
    End Sub
    Private Sub SaveBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
      Try
        Save()
      Catch ex As Exception
        System.Windows.Forms.MessageBox.Show(ex.Message, "Informacion", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
      End Try
    End Sub

    ''' <summary>
    ''' Opens the book dialog for "gGruposNombre" so the user can create a group name, then treats
    ''' that book's last assigned document number as the new name's id. If the name has no period
    ''' yet, it is stamped with the form's month and year before the lookup list is reloaded for
    ''' that period.
    ''' </summary>
    Private Sub AddSimpleButton_Click(sender As System.Object, e As System.EventArgs) Handles AddSimpleButton.Click
      Try
        Dim BusinessBAL As New CoreFoundation.eBook.BusinessLayer.CLS_Book
        Dim bi As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = BusinessBAL.GetBook("gGruposNombre")

        Using Form As New WinForms.eBook.xEBC110014
          Form.BookId = bi.Id
          Form.ShowDialog(Me)
        End Using

        Dim LastDocumentId As Integer = BusinessBAL.GetLastAssignedDocumentNumber("gGruposNombre")

        Dim GruposNombresBAL As New CLS_GruposNombresBAL
        Dim GruposNombresInfo As New Facturak.Entity.CLS_GruposNombresInfo
        GruposNombresInfo = GruposNombresBAL.GetEntityObjects(LastDocumentId)

        If GruposNombresInfo IsNot Nothing Then
          ' Or evaluates both sides, and a zero in either the month or the year triggers the
          ' stamp.
          If GruposNombresInfo.MesGrupo = 0 Or GruposNombresInfo.AnioGrupo = 0 Then
            GruposNombresBAL.GrabaMesAnioGrupo(LastDocumentId, Me.MesProceso, Me.AnioProceso)
          End If
        End If
        LoadNombres()

      Catch ex As Exception
        MessageBox.Show(ex.Message, "")
      End Try
    End Sub

    ''' <summary>
    ''' When the selection clears, the memo keeps the previous description.
    ''' </summary>
    Private Sub NombreTextEdit_EditValueChanged(sender As System.Object, e As System.EventArgs) Handles NombreTextEdit.EditValueChanged
      If NombreTextEdit.GetSelectedDataRow IsNot Nothing Then
        Dim GruposNombresInfo As Facturak.Entity.CLS_GruposNombresInfo
        GruposNombresInfo = NombreTextEdit.GetSelectedDataRow
        DescripcionMemoEdit.Text = GruposNombresInfo.Descripcion
      End If
    End Sub

    ''' <summary>
    ''' The deletion is held in memory only. The database is touched only when Save succeeds and
    ''' calls Delete.
    ''' </summary>
    Private Sub DeleteRepositoryItemButtonEdit_ButtonClick(sender As System.Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles DeleteRepositoryItemButtonEdit.ButtonClick
      If Me.GridView1.GetFocusedRow IsNot Nothing Then
        Dim gMaestra As Facturak.Entity.CLS_gMaestraInfo = Me.GridView1.GetFocusedRow
        BorradosgMaestra.Add(gMaestra)
        m_gMaestraList.Remove(gMaestra)
        Me.GridControl1.RefreshDataSource()
      End If
    End Sub

    Private Sub LoadNombres()
      Dim GruposNombres As New CLS_GruposNombresBAL
      Dim ListGruposNombres As List(Of Facturak.Entity.CLS_GruposNombresInfo) = GruposNombres.GetEntityObjects(Me.MesProceso, Me.AnioProceso)
      Me.NombreTextEdit.Properties.DataSource = ListGruposNombres
    End Sub

    Private Sub LoadData()
      ' A Nothing or empty list leaves the grid without a data source.
      If m_gMaestraList IsNot Nothing AndAlso m_gMaestraList.Count > 0 Then
        Me.GridControl1.DataSource = m_gMaestraList
        Me.UUIDGridColumn.BestFit()
        Me.GridView1.ExpandAllGroups()
      End If
    End Sub

    Private Sub Save()
      Try
        ' EditValue holds the selected group name's id, and it must be positive.
        If Me.NombreTextEdit.GetSelectedDataRow IsNot Nothing AndAlso Me.NombreTextEdit.EditValue > 0 Then
          Dim BGrupoComprobante As New Facturak.Business.CLS_GruposComprobantesBAL
          Dim CGrupoComprobantes As List(Of Facturak.Entity.CLS_GruposComprobantesInfo) = BGrupoComprobante.GetEntityObjectByGroupId(Me.NombreTextEdit.EditValue)
          ' Only the first stored entry is compared with the first receipt in the list. For
          ' example, a group stored with Mes 3 rejects a list whose first row has Mes 4, even if
          ' the years match.
          If CGrupoComprobantes IsNot Nothing AndAlso (CGrupoComprobantes(0).Año <> Me.m_gMaestraList(0).Año OrElse CGrupoComprobantes(0).Mes <> Me.m_gMaestraList(0).Mes) Then
            Throw New Exception("Este grupo solo acepta comprobantes del mes " & CGrupoComprobantes(0).Mes & " y año " & CGrupoComprobantes(0).Año & "")
          End If
          If m_GrupoComprobanteInfo Is Nothing Then
            ' ExistInGroup skips uuids already in this group, so saving the same rows twice does
            ' not insert duplicates.
            For Each gMaestra As Facturak.Entity.CLS_gMaestraInfo In GridControl1.DataSource
              If Not BGrupoComprobante.ExistInGroup(gMaestra.uuid, Me.NombreTextEdit.EditValue) Then
                m_GrupoComprobanteInfo = New Facturak.Entity.CLS_GruposComprobantesInfo
                With m_GrupoComprobanteInfo
                  .GruposNombreId = Me.NombreTextEdit.EditValue
                  .gMaestraId = gMaestra.ID
                  .UUID = gMaestra.uuid
                  .Mes = gMaestra.Mes
                  .Año = gMaestra.Año
                  ' For rows whose Origen is "Clientes", the receiver's RFC is stored; for all
                  ' other rows, the issuer's RFC is stored.
                  .RFC = IIf(gMaestra.Origen.ToString.Trim = "Clientes", gMaestra.RFCReceptor, gMaestra.RFCEmisor)
                  .Monto = gMaestra.Total
                End With
                BGrupoComprobante.Save(m_GrupoComprobanteInfo)
              End If
            Next
            MessageBox.Show("Grupo grabado correctamente.", "", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
            ' Delete reads the group id from NombreTextEdit, so it runs after the inserts and
            ' before Close.
            Me.Delete()
            Me.Close()
          End If
        Else
          Throw New Exception("Debe de establecer un nombre para el grupo")
        End If
      Catch ex As Exception
        ' Only the message is carried on, and the click handler shows it in a message box.
        Throw New Exception(ex.Message)
      End Try
    End Sub

    ''' <summary>
    ''' Calls the business Delete with each removed row's ID and the selected group id. It does
    ''' nothing when no rows were removed.
    ''' </summary>
    Private Sub Delete()
      If Me.BorradosgMaestra IsNot Nothing AndAlso Me.BorradosgMaestra.Count > 0 Then
        Dim BGrupoComprobante As New Facturak.Business.CLS_GruposComprobantesBAL
        For Each gMaestra As Facturak.Entity.CLS_gMaestraInfo In Me.BorradosgMaestra
          BGrupoComprobante.Delete(gMaestra.ID, Me.NombreTextEdit.EditValue)
        Next
      End If

    End Sub

  End Class

End Namespace
