' Lists the virtual import configurations and lets the user open, edit or delete the selected one.
' On the form's first activation, DisplayCategories fills ListView1 from the business layer's help
' table. Each item stores the record key as the text of its second sub-item. The three ribbon
' handlers read that key and either pass it to the business layer or to a modal edit form.
' Activated and all three handlers use the inherited bEnableEvents flag as a reentrancy guard:
' they clear it on entry and restore it in Finally.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects

Public NotInheritable Class VirtualImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    Dim bEscape As Boolean = False
#Region " Objetos privados "
    Private thLoading As System.Threading.Thread
    Private thAuxiliar As System.Threading.Thread

    Private iCurrentID As Integer
    Private iNextID As Integer
    Private iDisponible As Integer

    Private bAuxiliar As Boolean = True
    Private bAuxMax As Boolean = True
    Private sMessage As String = String.Empty
    Private iRecordsCount As Integer

    Private iCurrentIndex As Integer
    ''' <summary>
    ''' Only ever cleared, in the first activation after the list loads.
    ''' </summary>
    Private A As Boolean = False
#End Region


    ''' <summary>
    ''' Its body runs once, because bStart is cleared before anything else; later activations, such
    ''' as returning from a modal edit form, do not reload the list.
    ''' </summary>
    Private Sub ConningForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If bStart Then : bStart = False
            If bEnableEvents Then
                Try
                    bEnableEvents = False
                    FormNameBarStaticItem.Caption = Me.Name
                    Me.Cursor = Cursors.WaitCursor
                    Me.DisplayCategories()
                    If A Then
                        A = False
                    End If
                Catch exGeneric As Exception
                    ' TargetSite names the method that actually threw, which can be a
                    ' business-layer method rather than DisplayCategories.
                    MessageBox.Show("Error en el método: " & exGeneric.TargetSite.Name & vbCrLf & vbCrLf & exGeneric.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Finally
                    Me.Cursor = Cursors.Default
                    bEnableEvents = True
                    SetProgramMessage("")
                    Application.DoEvents()
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Bound to the Eliminar button. The confirmation is asked before the bEnableEvents guard is
    ''' checked. An edit form opens only when GetEntityObject finds a record for the key; an unknown
    ''' key ends silently.
    ''' </summary>
    Private Sub New_Click(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles Eliminar.ItemClick
        Dim Elemento As Integer
        Dim objImportVBal As New CLS_gConf_ImportVirtualBAL
        Dim objImportVInfo As New CLS_gConf_ImportVirtualInfo
        If MessageBox.Show("Desea Cancelar la Configuracion", "Editar", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
            If bEnableEvents Then
                bEnableEvents = False
                Try
                    If ListView1.SelectedItems.Count = 0 Then
                        MessageBox.Show("Necesita seleccionar un registro para poder continuar", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ' Exit Sub inside Try still runs Finally, so bEnableEvents is restored and
                        ' any visible wait form is closed.
                        Exit Sub
                    End If
                    ' The sub-item text is converted implicitly to Integer; non-numeric text
                    ' throws and is reported by the Catch below.
                    Dim iKey As Integer = ListView1.SelectedItems.Item(0).SubItems(1).Text
                    Elemento = iKey
                    If objImportVBal.GetEntityObject(Elemento) Is Nothing Then

                    Else
                        Dim ObjConf As New EntryEditForm
                        ObjConf.SaveFileIniDefault(Elemento)
                        ' A form shown with ShowDialog is not disposed when it closes, so Dispose
                        ' must follow to release it.
                        ObjConf.ShowDialog()
                        ObjConf.Dispose()
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    ' Runs on success, on error and on early exit, so no wait form is left open
                    ' after this handler.
                    If GeneralSplashScreenManager.IsSplashFormVisible Then
                        GeneralSplashScreenManager.CloseWaitForm()
                    End If
                    bEnableEvents = True
                End Try
            End If

        End If
    End Sub

    ''' <summary>
    ''' Bound to the Nuevo button. It passes the selected key to ImportEditForm as text, without
    ''' converting it to a number. Answering No shows a message instead of returning quietly.
    ''' </summary>
    Private Sub MDI_Click(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles Nuevo.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                If MessageBox.Show("Desea modificar el registro seleccionado?", "Editar", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then

                    Me.SetProgramMessage("Key ID")
                    If ListView1.SelectedItems.Count = 0 Then
                        MessageBox.Show("Necesita seleccionar un registro para poder continuar", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    Dim LstItmSelect As ListViewItem = ListView1.SelectedItems.Item(0)
                    Me.SetProgramMessage("Edicion")
                    Application.DoEvents()
                    bEnableEvents = False
                    Me.Cursor = Cursors.WaitCursor
                    Dim ObjEditar As New ImportEditForm
                    ObjEditar.DISPLAY_RECORDS(LstItmSelect.SubItems.Item(1).Text)
                    ObjEditar.ShowDialog()
                    ObjEditar.Dispose()
                Else
                    MessageBox.Show("No se a seleccionado nada", "Editar", MessageBoxButtons.OK)
                End If
            Catch exGeneric As Exception
                MessageBox.Show(exGeneric.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                Me.Cursor = Cursors.Default
                bEnableEvents = True
                Me.SetProgramMessage("")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Bound to the Editar button. It checks the selection before asking for confirmation, deletes
    ''' the record by key, then rebuilds the list.
    ''' </summary>
    Private Sub Delete_Click(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles Editar.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Dim objImportVBal As New CLS_gConf_ImportVirtualBAL
                If ListView1.SelectedItems.Count = 0 Then
                    MessageBox.Show("Necesita seleccionar un registro para poder continuar", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                Else : End If
                Dim iKey As Integer = ListView1.SelectedItems.Item(0).SubItems(1).Text
                If MessageBox.Show("¿Desea eliminar esta Configuracion?", String.Empty, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                Else
                    Exit Sub
                End If

                objImportVBal.Delete(iKey)
                ' DisplayCategories only appends items, so without this the remaining
                ' configurations would be listed twice.
                ListView1.Clear()
                Me.DisplayCategories()
                MessageBox.Show("! El registro ha sido eliminado con exito ¡", "Eliminar", MessageBoxButtons.OK)
            Catch exGeneric As Exception
                MessageBox.Show(exGeneric.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Me.SetProgramMessage("")
            End Try
        End If

    End Sub

#Region " Métodos privados "

    ''' <summary>
    ''' Adds one item per row returned by GetSimpleHelpTable. Column 1 becomes the trimmed display
    ''' text with image index 0, and column 0 becomes the sub-item that handlers read as the key.
    ''' For example, a row with 7 and " Ventas " shows "Ventas", and SubItems(1).Text is "7". Errors
    ''' are shown here and not rethrown, so callers carry on normally.
    ''' </summary>
    Private Sub DisplayCategories()
        Try
            Me.SetProgramMessage("Cargando Configuraciones...")
            System.Windows.Forms.Application.DoEvents()
            Dim objBookVBAL As New CLS_BookVirtual
            Dim objInfo As New CLS_gConf_ImportVirtualInfo
            Dim tblData As DataTable
            Dim BAL As New CLS_gConf_ImportVirtualBAL
            tblData = BAL.GetSimpleHelpTable
            ' A Nothing or empty table leaves the list unchanged and shows no message.
            If tblData IsNot Nothing AndAlso tblData.Rows.Count > 0 Then
                For Each MyRow As DataRow In tblData.Rows
                    Dim lviItem As ListViewItem
                    lviItem = New ListViewItem(MyRow.Item(1).ToString.Trim, 0)
                    lviItem.SubItems.Add(MyRow.Item(0))
                    ListView1.Items.Add(lviItem)
                    ' Lets the form repaint while rows are added. Both callers clear bEnableEvents
                    ' first, so ribbon clicks handled during this loop are ignored.
                    System.Windows.Forms.Application.DoEvents()
                Next MyRow
            End If
        Catch exGeneric As Exception
            MessageBox.Show("Error en el método: " & exGeneric.TargetSite.Name & vbCrLf & vbCrLf & exGeneric.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region " Manejo de Datatables "
    ''' <summary>
    ''' Builds a new table with the same column names as dt, in the same order, but copies no rows.
    ''' Each column is added by name only, so it gets the default String type instead of dt's type.
    ''' </summary>
    Private Function RemovePrivateColumns(ByVal dt As DataTable) As DataTable
        Dim dtGhost As New DataTable
        Dim dColumn As DataColumn
        For Each dColumn In dt.Columns
            dtGhost.Columns.Add(dColumn.ColumnName)
        Next dColumn
        Return dtGhost
    End Function
#End Region

End Class
