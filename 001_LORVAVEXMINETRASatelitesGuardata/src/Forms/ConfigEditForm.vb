' Edits an import configuration that maps fields of a virtual book (origin) to fields of the
' gMaestra book (destination). On load the form fills both book and field combos; when IdConf is
' above zero it reads the stored detail rows twice, into an editable table bound to the grid and
' into an untouched copy. Otherwise it starts from an empty three-column table. The Agregar and
' Remover buttons edit only that in-memory table. Guardar validates it, merges it into a
' CLS_gConf_ImportVirtualInfo, saves, and then deletes the stored details whose destination field
' no longer appears.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports SpreadsheetGear
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace Forms
Public Class ConfigEditForm

    ''' <summary>
    ''' Working table bound to GridControlFields; every add, remove and save reads the
    ''' Destination_Field and Origin_Field columns of this table.
    ''' </summary>
    Private dtFields As DataTable
    ''' <summary>
    ''' Second, independent read of the stored details taken at load and never edited, so at save
    ''' time it still holds the IdDet of mappings the user has since removed.
    ''' </summary>
    Private dtFieldsOrigen As DataTable
    Private dtgMaestraFields As DataTable

    ''' <summary>
    ''' Zero means a new configuration and any positive value an existing one; it must be set before
    ''' the form loads, because Load, loadDtFields and the save logic all branch on it.
    ''' </summary>
    Private m_IdConf As Integer

    Public Property IdConf() As Integer
        Get
            Return m_IdConf
        End Get
        Set(ByVal value As Integer)
            m_IdConf = value
        End Set
    End Property

    Private Sub ConfigEditForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' The book list is filled first so that, when editing, the stored Origin_Book can be
            ' located in it with IndexOf.
            GetBookVirtuales()
            If m_IdConf > 0 Then 'Editar
                Dim Ctrl As New CLS_gConf_ImportVirtualBAL
                ' Two separate calls give two distinct tables, so removing rows from dtFields
                ' leaves dtFieldsOrigen intact.
                dtFields = Ctrl.GetEntityObjectDETTable(m_IdConf)
                dtFieldsOrigen = Ctrl.GetEntityObjectDETTable(m_IdConf)
                ' In edit mode loadDtFields only appends an ID column to the fetched table, so
                ' rows added later through Agregar can set it.
                loadDtFields()
                Dim objInfo As New CLS_gConf_ImportVirtualInfo
                objInfo = Ctrl.GetEntityObject(m_IdConf)
                TextEditNombre.EditValue = objInfo.Procedure_Name
                ComboBoxEditBooksVirtuales.EditValue = objInfo.Origin_Book
                Dim pos As Integer = 0
                ' IndexOf gives -1 when the stored book is not in the list; assigning
                ' SelectedIndex raises SelectedIndexChanged, which reloads the virtual field combo
                ' for that book before the next line picks its first item.
                pos = Me.ComboBoxEditBooksVirtuales.Properties.Items.IndexOf(Me.ComboBoxEditBooksVirtuales.EditValue)
                ComboBoxEditBooksVirtuales.SelectedIndex = pos
                ComboBoxEditFieldsVirtuales.SelectedIndex = 0
            Else 'Nuevo
                loadDtFields()
                ' Selecting the first book raises SelectedIndexChanged, which loads that book's
                ' fields into the virtual field combo.
                ComboBoxEditBooksVirtuales.SelectedIndex = 0

            End If
            ' Bound after the branch so the grid shows whichever table the branch produced.
            GridControlFields.DataSource = dtFields
            FormNameBarStaticItem.Caption = Name
            GetFieldsgMaestra()
            ComboBoxEditFieldgMaestra.SelectedIndex = 0
            ' The check-mark helper is attached to GridViewFields only once; Remover reads the
            ' checked rows through it.
            If TempGridCheckMarksSelection Is Nothing Then
                TempGridCheckMarksSelection = New WinForms.Common.GridCheckMarksSelection(Me.GridViewFields)
            End If
        Catch ex As Exception
            ' Any failure during load is only shown in a message, and the form stays open.
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Adds one mapping row to dtFields; nothing is persisted until Guardar.
    ''' </summary>
    Private Sub SimpleButtonAgregar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SimpleButtonAgregar.Click
        Try
            If Not String.IsNullOrEmpty(ComboBoxEditFieldsVirtuales.EditValue) Then
                Dim drNew As DataRow
                Dim drs() As DataRow
                Dim FieldVirtual As String = String.Empty
                Dim FieldgMaestra As String = String.Empty
                FieldgMaestra = CType(ComboBoxEditFieldgMaestra.EditValue, String)
                FieldVirtual = CType(ComboBoxEditFieldsVirtuales.EditValue, String)
                ' The error check box overrides the gMaestra combo with the literal destination
                ' Errores and unchecks itself, so it applies to a single add; the duplicate test
                ' is then on destination, which allows only one Errores row.
                If ErrorCheckEdit.Checked Then
                    FieldgMaestra = "Errores"
                    ErrorCheckEdit.Checked = False
                    drs = dtFields.Select(String.Format("Destination_Field='{0}'", FieldgMaestra))
                Else
                    ' Otherwise duplicates are tested by origin only: with Total→UUID present,
                    ' adding Total again is rejected, while Folio→UUID is accepted.
                    drs = dtFields.Select(String.Format("Origin_Field='{0}'", FieldVirtual))
                End If

                If drs.Length = 0 Then
                    drNew = dtFields.NewRow
                    drNew("ID") = 0
                    drNew("Destination_Field") = FieldgMaestra
                    drNew("Origin_Field") = FieldVirtual
                    dtFields.Rows.Add(drNew)
                Else
                    MessageBox.Show("Ya existe la relacion", "Agregar", MessageBoxButtons.OK)
                End If
            Else
                MessageBox.Show("No ha selecionado campo virtual a relacionar", "Agregar", MessageBoxButtons.OK)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every checked grid row after confirmation, finding each one in dtFields by its
    ''' destination and origin pair.
    ''' </summary>
    Private Sub SimpleButtonRemover_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SimpleButtonRemover.Click
        Dim drs() As DataRow
        Try

            If MessageBox.Show("¿Desea Remover Relaciones Seleccionadas?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then

                For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                    drs = dtFields.Select(String.Format("Destination_Field='{0}' and Origin_Field='{1}'", TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("Destination_Field"), TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("Origin_Field")))
                    ' Only the first row matching the pair is removed.
                    dtFields.Rows.Remove(drs(0))
                Next i

                ' The grid is refreshed and the checks cleared so the helper keeps no marks for
                ' rows that were removed.
                GridControlFields.RefreshDataSource()

                TempGridCheckMarksSelection.ClearSelection()

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the virtual field list for the chosen book: the book is looked up by its displayed
    ''' name, its template fields are read with the "E" argument and sorted by tab index.
    ''' </summary>
    Private Sub ComboBoxEditBooksVirtuales_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxEditBooksVirtuales.SelectedIndexChanged
        Try
            Dim bookVirtsal As New CLS_BookInfo
            Dim bookctrl As New CLS_Book
            bookVirtsal = bookctrl.GetBook(ComboBoxEditBooksVirtuales.EditValue)
            Dim loadFields As CLS_Template_Field_Collection = CLS_Template_Field_Collection.getTemplateFields_SimpleHelp(bookVirtsal.TemplateId, "E")

            loadFields = CLS_Template_Field_Collection.SortFieldsByTabIndex(loadFields)

            ' Cleared first so fields of the previously selected book do not remain; when the new
            ' book has no fields the list stays empty and a message is shown.
            Me.ComboBoxEditFieldsVirtuales.Properties.Items.Clear()

            If IsNothing(loadFields) = False AndAlso loadFields.Count > 0 Then
                For Each campo As CLS_Template_Fields In loadFields

                    Me.ComboBoxEditFieldsVirtuales.Properties.Items.Add(campo.FieldName)

                Next
            Else
                MessageBox.Show("No existen datos para ser desplegados.")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    'Guardar Configuracion de importacion 
    Private Sub BarButtonItemGuardar_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemGuardar.ItemClick
        ' The outer Try exists only for its Finally, which restores bEnableEvents and the cursor
        ' even after the validation Exit Sub branches below.
        Try
            Try
                ' bEnableEvents is cleared for the duration of the save, so a click that arrives
                ' while it is False does nothing.
                If bEnableEvents Then
                    bEnableEvents = False
                    Cursor = Cursors.WaitCursor
                    Dim objInfo As New CLS_gConf_ImportVirtualInfo
                    Dim objBAL As New CLS_gConf_ImportVirtualBAL
                    Dim objDet As New CLS_gConf_ImportVirtualDETInfo
                    Dim bookVirtsal As New CLS_BookInfo
                    Dim bookctrl As New CLS_Book
                    Dim objCtrlImportVirtual As New CLS_gConf_ImportVirtualInfo
                    Dim objGeneralConfig As New CLS_GeneralConfigInfo
                    Dim objGeneralConfigCtrl As New CLS_GeneralConfigBAL
                    Dim objFieldgMaestra As New CLS_gMaestraInfo.FieldNames
                    Dim drs() As DataRow
                    Dim searchTypeDate As String = String.Empty
                    Dim validFechaTimbrado As Boolean = False
                    Dim validFechaFacturacion As Boolean = False
                    objGeneralConfig = objGeneralConfigCtrl.GetGeneralConfig
                    If String.IsNullOrEmpty(ComboBoxEditBooksVirtuales.EditValue) Then
                        MessageBox.Show("No existen Book Virtuales a Relacionar.")
                        Exit Sub
                    End If
                    If String.IsNullOrEmpty(TextEditNombre.EditValue) Then
                        MessageBox.Show("No a agregado el nombre de la configuracion.")
                        Exit Sub
                    End If
                    If GridViewFields.RowCount = 0 Then
                        MessageBox.Show("No se han agregado relaciones ala lista.")
                        Exit Sub
                    End If


                    ' And does not short-circuit, so ValidarNombreExistente runs in both modes,
                    ' but a name reported as taken blocks only new configurations.
                    If Not objBAL.ValidarNombreExistente(TextEditNombre.EditValue) And m_IdConf = 0 Then
                        MessageBox.Show("El Nombre de la Configuracion ya esta en uso.")

                        Exit Sub
                    End If
                    ' A mapping whose destination is UUID is mandatory whatever the date setting.
                    drs = dtFields.Select("Destination_Field='UUID'")

                    If drs.Length = 0 Then
                        MessageBox.Show("El campo UUID de la gMaestra es obligatorio, favor de capturarlo.")
                        Exit Sub
                    End If

                    ' The general configuration's date type decides which date destination is
                    ' required. A Destination_Field counts as mapped only when exactly one row has
                    ' it, so two FECHATIMBRADO rows count as missing. Example: with the Timbrado
                    ' setting and only UUID and FECHAFACTURACION mapped, validFechaFacturacion
                    ' becomes True and validFechaTimbrado stays False, so the first message
                    ' appears and nothing is saved.
                    If objGeneralConfig.TipoFecha = "Fecha de Timbrado" Then
                        drs = dtFields.Select("Destination_Field='FECHATIMBRADO'")
                        If drs.Length = 1 Then
                            validFechaTimbrado = True
                        Else
                            drs = dtFields.Select("Destination_Field='FECHAFACTURACION'")
                            If drs.Length = 1 Then
                                validFechaFacturacion = True
                            End If
                        End If
                        If validFechaFacturacion = True And validFechaTimbrado = False Then
                            MessageBox.Show("El campo Fecha de Timbrado de la gMaestra es obligatorio, favor de capturarlo de lo contrario cambiar a Fecha de Facturacion en la Configuracion de Guardata.")
                            Exit Sub
                        End If
                        If validFechaFacturacion = False And validFechaTimbrado = False Then
                            MessageBox.Show("No se ha encontrado Fecha de Timbrado o Fecha de Facturacion , favor de capturar el Tipo de Fecha Configurado de Guardata.")
                            Exit Sub
                        End If
                    Else
                        ' Mirror of the Timbrado branch: FECHAFACTURACION is required, and
                        ' FECHATIMBRADO is checked only to choose which message to show.
                        drs = dtFields.Select("Destination_Field='FECHAFACTURACION'")
                        If drs.Length = 1 Then
                            validFechaFacturacion = True
                        Else
                            drs = dtFields.Select("Destination_Field='FECHATIMBRADO'")
                            If drs.Length = 1 Then
                                validFechaTimbrado = True
                            End If
                        End If
                        If validFechaTimbrado = True And validFechaFacturacion = False Then
                            MessageBox.Show("El campo Fecha de Facturacion de la gMaestra es obligatorio, favor de capturarlo de lo contrario cambiar a Fecha de Timbrado en la Configuracion de Guardata.")
                            Exit Sub
                        End If
                        If validFechaTimbrado = False And validFechaFacturacion = False Then
                            MessageBox.Show("No se ha encontrado Fecha de Timbrado o Fecha de Facturacion , favor de capturar el Tipo de Fecha Configurado de Guardata.")
                            Exit Sub
                        End If
                    End If

                    ' New configuration: the destination is always the gMaestra book; both book
                    ' ids are looked up by name, and every row of dtFields becomes a detail.
                    If m_IdConf = 0 Then
                        bookVirtsal = bookctrl.GetBook("gMaestra")
                        objInfo.Destination_Book = "gMaestra"
                        objInfo.Book_ID_Destino = bookVirtsal.Id
                        bookVirtsal = bookctrl.GetBook(ComboBoxEditBooksVirtuales.EditValue)
                        objInfo.Origin_Book = ComboBoxEditBooksVirtuales.EditValue
                        objInfo.Book_ID_Origin = bookVirtsal.Id
                        objInfo.Procedure_Name = TextEditNombre.EditValue

                        objInfo.Detalle = New List(Of CLS_gConf_ImportVirtualDETInfo)
                        For Each rw As DataRow In dtFields.Rows
                            objDet = New CLS_gConf_ImportVirtualDETInfo
                            objDet.Destination_Field = rw("Destination_Field")
                            objDet.Origin_Field = rw("Origin_Field")
                            objInfo.Detalle.Add(objDet)
                        Next
                    Else
                        ' Editing starts from the stored entity, so the destination book and the
                        ' existing detail objects are kept and only the name and origin book are
                        ' replaced.
                        objInfo = objBAL.GetEntityObject(m_IdConf)
                        objInfo.Procedure_Name = TextEditNombre.EditValue
                        bookVirtsal = bookctrl.GetBook(ComboBoxEditBooksVirtuales.EditValue)
                        objInfo.Origin_Book = ComboBoxEditBooksVirtuales.EditValue
                        objInfo.Book_ID_Origin = bookVirtsal.Id
                        objCtrlImportVirtual.Detalle = New List(Of CLS_gConf_ImportVirtualDETInfo)
                        ' Each stored detail whose destination is still in the grid takes the
                        ' origin of the first matching row. The others are collected in
                        ' objCtrlImportVirtual.Detalle, which serves only as the delete list.
                        For Each ID As CLS_gConf_ImportVirtualDETInfo In objInfo.Detalle

                            drs = dtFields.Select(String.Format("Destination_Field='{0}'", ID.Destination_Field))

                            If drs.Length > 0 Then
                                ID.Origin_Field = drs(0)("Origin_Field").ToString

                            Else
                                objCtrlImportVirtual.Detalle.Add(ID)
                            End If
                        Next

                        ' Removal from objInfo.Detalle happens in a second loop because changing a
                        ' List during its own For Each raises an exception. The detail id is taken
                        ' from the IdDet column of the unedited copy so the later delete can
                        ' address it.
                        For Each dtl As CLS_gConf_ImportVirtualDETInfo In objCtrlImportVirtual.Detalle
                            objInfo.Detalle.Remove(dtl)
                            drs = dtFieldsOrigen.Select(String.Format("Destination_Field='{0}'", dtl.Destination_Field))
                            If drs.Length > 0 Then
                                dtl.Id = drs(0)("IdDet")
                            End If
                        Next
                        ' Grid rows for which GetEntityObjectDET finds no stored detail are
                        ' appended as new details. Example: stored UUID→A and FECHA→B, grid UUID→C
                        ' and TOTAL→D gives UUID updated to C, FECHA queued for deletion and TOTAL
                        ' added.
                        For Each rw As DataRow In dtFields.Rows
                            objDet = objBAL.GetEntityObjectDET(m_IdConf, rw("Destination_Field"))
                            If objDet Is Nothing Then
                                objDet = New CLS_gConf_ImportVirtualDETInfo
                                objDet.Destination_Field = rw("Destination_Field")
                                objDet.Origin_Field = rw("Origin_Field")
                                objInfo.Detalle.Add(objDet)
                            End If
                        Next
                    End If
                    ' A new configuration is saved with Id 0.
                    objInfo.Id = m_IdConf
                    objBAL.Save(objInfo)

                    ' Deletions run after Save, and only in edit mode; in new mode Detalle on this
                    ' object is never assigned.
                    If Not objCtrlImportVirtual.Detalle Is Nothing Then
                        If objCtrlImportVirtual.Detalle.Count > 0 Then

                            For Each ID As CLS_gConf_ImportVirtualDETInfo In objCtrlImportVirtual.Detalle
                                objBAL.DeleteDET(m_IdConf, ID.Id)
                            Next
                        End If

                    End If

                    MessageBox.Show("Datos Guardados.")
                    ' After a successful save the button stays disabled, so the same data cannot
                    ' be saved twice from this form.
                    BarButtonItemGuardar.Enabled = False
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        Finally
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Fills the destination field combo from the gMaestra book's template fields, sorted by tab
    ''' index; the list is not cleared first, and Load is the only caller shown.
    ''' </summary>
    Private Sub GetFieldsgMaestra()
        Try
            Dim bookVirtsal As New CLS_BookInfo
            Dim bookctrl As New CLS_Book
            bookVirtsal = bookctrl.GetBook("gMaestra")
            Dim loadFields As CLS_Template_Field_Collection = CLS_Template_Field_Collection.getTemplateFields_SimpleHelp(bookVirtsal.TemplateId, "E")

            loadFields = CLS_Template_Field_Collection.SortFieldsByTabIndex(loadFields)

            If IsNothing(loadFields) = False AndAlso loadFields.Count > 0 Then
                For Each campo As CLS_Template_Fields In loadFields
                    Me.ComboBoxEditFieldgMaestra.Properties.Items.Add(campo.FieldName)
                Next
            Else
                MessageBox.Show("No existen datos para ser desplegados.")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lists virtual book names from the second column of the simple help table; these names are
    ''' later passed to GetBook and stored as Origin_Book.
    ''' </summary>
    Private Sub GetBookVirtuales()
        Try
            Dim Ctrl As New CLS_BookVirtual
            Dim dtBooksVirtuales As DataTable = Ctrl.GetSimpleHelpTable
            If Not dtBooksVirtuales Is Nothing AndAlso dtBooksVirtuales.Rows.Count > 0 Then
                For Each dr As DataRow In dtBooksVirtuales.Rows
                    ComboBoxEditBooksVirtuales.Properties.Items.Add(dr.Item(1).ToString)
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' New mode builds the untyped Fields table that Agregar, Remover and Guardar expect; edit mode
    ''' keeps the fetched table and only adds the ID column.
    ''' </summary>
    Private Sub loadDtFields()
        If m_IdConf = 0 Then
            dtFields = New DataTable
            dtFields.TableName = "Fields"
            dtFields.Columns.Add("ID")
            dtFields.Columns.Add("Destination_Field")
            dtFields.Columns.Add("Origin_Field")
        Else
            dtFields.Columns.Add("ID")
        End If
    End Sub


End Class
End Namespace
