' Lists import configurations in a ListView and lets the user edit, run or delete the selected
' one. On the first activation, loadBookItems fills the list from the help table of
' CLS_gConf_ImportVirtualBAL: the row's second column becomes the item caption and its first
' column becomes SubItems(1). Every action reads SubItems(1) back with CInt as the configuration
' id. The handlers share the bEnableEvents flag, clearing it while they run so overlapping clicks
' are ignored, and restoring it in Finally. Edit opens ConfigEditForm, import opens frmProgressBar
' modally, and delete calls Delete and then reloads the list.
Imports LORVAVEX.MINETRA.Satelites.Guardata
#Region "Referencias"
Imports System.Threading
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.GeneralLibrary
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
#End Region

Namespace Global.LORVAVEX.MINETRA.Satelites.Zalrevik.Forms
Public Class ImportConfigForm

#Region "Languaje"

#Region "Variables"
    'Es Splash
    Private Estatus_Splash                                  As Boolean = False

    'threads
    Private trdProgress                                     As Thread
    Private trdProcess                                      As Thread

    'timers
    Private Seconds                                         As Integer
    Private Minutes                                         As Integer
    Private Hours                                           As Integer

    'process flow
    Private bContinua                                       As Boolean = True
    Private bInicio                                         As Boolean = True

    'session id
    Private m_SessionId                                     As String = ""
#End Region

#End Region

    '-- Exception text path --'
    Private Const ModuleName As String = "gMaestra."
    'Declaracion de Variables Generales
    Dim m_bookId As Integer
    Dim ID_Select As Integer
    ''' <summary>
    ''' Reset to False after the list loads on activation.
    ''' </summary>
    Dim FinishImport As Boolean = False


    ''' <summary>
    ''' Activated fires every time the form regains focus, including after a modal dialog closes,
    ''' but the bStart guard lets the body run only once. Because loadBookItems appends without
    ''' clearing, running it again would duplicate every row.
    ''' </summary>
    Private Sub ImportConfigForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        If bStart = False Then Exit Sub

        ' Cleared before loading, so a failure in the load still prevents a second attempt on the
        ' next activation.
        bStart = False

        If bEnableEvents = True Then

            Try

                bEnableEvents = False

                FormNameBarStaticItem.Caption = Me.Name

                Me.Cursor = Cursors.WaitCursor
                loadBookItems()

                If FinishImport Then
                    FinishImport = False
                End If

            Catch ex As Exception
                MessageBox.Show("Error en la función ImportConfigForm_Activated(" + ex.TargetSite.Name + "): " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally

                Me.Cursor = Cursors.Default

                bEnableEvents = True
                ' Clears the status text that loadBookItems set while it was reading.
                SetProgramMessage("")
                ' Lets the form repaint the restored cursor and the cleared message at once.
                Application.DoEvents()

            End Try

        End If

    End Sub


    ''' <summary>
    ''' Asks for confirmation before checking that a row is selected, so the user can confirm and
    ''' then get the selection warning.
    ''' </summary>
    Private Sub BarButtonItemModificar_ItemClick(ByVal sender As System.Object, _
                                                 ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemModificar.ItemClick

        Dim CLS_Imp As New LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gConf_ImportVirtualBAL
        Dim INFO_Imp As New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gConf_ImportVirtualInfo

        If MessageBox.Show("¿Desea Modificar la configuracion seleccionada?", _
                                           "Modificar", _
                                           MessageBoxButtons.YesNo, _
                                           MessageBoxIcon.Asterisk) = DialogResult.Yes Then


            If bEnableEvents Then

                bEnableEvents = False

                Try
                    If lsvVirtualBooks.SelectedItems.Count = 0 Then
                        MessageBox.Show("Debe seleccionar una Configuracion", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ' Exit Sub inside Try still runs Finally, so bEnableEvents is restored and
                        ' the wait form is closed.
                        Exit Sub
                    Else

                        Dim intConf As Integer

                        With lsvVirtualBooks.SelectedItems(0)
                            ' CInt throws if the id text is not numeric. The Catch below reports
                            ' it to the user.
                            intConf = CInt(.SubItems(1).Text)

                            ' Loads the entity only to check that the configuration exists. The
                            ' editor receives the id alone, and when the lookup returns Nothing
                            ' the click does nothing, with no message.
                            INFO_Imp = CLS_Imp.GetEntityObject(intConf)

                            If INFO_Imp IsNot Nothing Then

                                Using frmEdit As New ConfigEditForm
                                    With frmEdit

                                        ' The id must be set before ShowDialog so the editor can
                                        ' use it while the dialog is open.
                                        .IdConf = intConf

                                        .ShowDialog()
                                    End With
                                End Using

                            End If

                        End With

                    End If

            
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally

                    ' CloseWaitForm is called only when a wait form is visible, so this is
                    ' harmless when none was opened.
                    If Me.SplashScreenManager1.IsSplashFormVisible Then
                        Me.SplashScreenManager1.CloseWaitForm()
                    End If

                    bEnableEvents = True

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Order here is confirmation, then selection check. Declining shows the cancel message, and
    ''' both exits still pass through Finally.
    ''' </summary>
    Private Sub BarButtonItemImportar_ItemClick(ByVal sender As System.Object, _
                                                ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemImportar.ItemClick


        If bEnableEvents Then

            bEnableEvents = False

            Try

                If MessageBox.Show("¿Desea Iniciar el Proceso de Importacion?", _
                                   "Importar", _
                                   MessageBoxButtons.YesNo, _
                                   MessageBoxIcon.Asterisk) = DialogResult.Yes Then

                    SetProgramMessage("Actualizando  informacion ....")

                    If lsvVirtualBooks.SelectedItems.Count = 0 Then
                        MessageBox.Show("Debe seleccionar una Configuracion", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    Else

                        With lsvVirtualBooks.SelectedItems(0)

                            Dim frm As New frmProgressBar

                            SetProgramMessage("Actualizando el book virtual...")

                            Application.DoEvents()

                            bEnableEvents = False

                            Me.Cursor = Cursors.WaitCursor

                            frm = New frmProgressBar
                            ' SubItems(1) holds the id that loadBookItems copied from the first
                            ' column of the help table. Non-numeric text makes CInt throw, and the
                            ' Catch shows the error.
                            frm.ID_Select = CInt(.SubItems(1).Text)
                            ' ShowDialog blocks until the progress form closes, so the cursor and
                            ' flag in Finally are reset only after the import window is gone.
                            frm.ShowDialog()
                            frm.Dispose()
                        End With
                    End If
                Else
                    MessageBox.Show("Proceso Cancelado", "Importar", MessageBoxButtons.OK)
                    Exit Sub
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                Me.Cursor = Cursors.Default

                bEnableEvents = True
                SetProgramMessage("")
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Unlike the other actions, this checks the selection first and parses the id before asking,
    ''' so a bad id fails before any question is shown.
    ''' </summary>
    Private Sub BarButtonItemEliminar_ItemClick(ByVal sender As System.Object, _
                                          ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemEliminar.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Try

                Dim CLS_Imp As New LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gConf_ImportVirtualBAL

                If lsvVirtualBooks.SelectedItems.Count = 0 Then
                    MessageBox.Show("Debe seleccionar una Configuracion", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub

                Else
                    Dim intConf As Integer

                    With lsvVirtualBooks.SelectedItems(0)
                        intConf = CInt(.SubItems(1).Text)

                        If MessageBox.Show("¿Desea Elimar la Configuracion?", _
                        "", _
                        MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Asterisk) = DialogResult.Yes Then


                            ' The row is removed only after the user answers Yes.
                            CLS_Imp.Delete(intConf)


                            ' The list must be emptied first, because loadBookItems only appends.
                            ' Without this, every remaining configuration would appear twice.
                            Me.lsvVirtualBooks.Clear()

                            loadBookItems()

                            MessageBox.Show("COnfiguracion Eliminada", "Eliminar", MessageBoxButtons.OK)
                        End If

                    End With


                End If


            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                SetProgramMessage("")
            End Try


        End If
    End Sub


    ''' <summary>
    ''' Appends one item per row of the help table and never clears the list itself. When the table
    ''' is Nothing or has no rows, the list is left unchanged. Errors are shown in a message box and
    ''' are not rethrown.
    ''' </summary>
    Private Sub loadBookItems()

        Try

            SetProgramMessage("Obteniendo books virtuales...")

            Application.DoEvents()

            Dim objBookVirtual As New CLS_BookVirtual
            Dim infoBookVirtual As New CLS_gConf_ImportVirtualInfo
            Dim nodeItem As ListViewItem

            Dim clsConf_param As New CLS_gConf_ImportVirtualBAL
            Dim dtParam As DataTable = clsConf_param.GetSimpleHelpTable

            If dtParam Is Nothing Then Exit Sub

            If Not dtParam.Rows.Count > 0 Then Exit Sub

            For Each dr As DataRow In dtParam.Rows

                'agrega valor de nodo
                nodeItem = New ListViewItem(dr.Item(1).ToString.Trim, 0)


                'agrega valor 
                nodeItem.SubItems.Add(dr.Item(0))


                Me.lsvVirtualBooks.Items.Add(nodeItem)

                ' Yields to the message loop after each row so the form stays responsive while a
                ' long table loads.
                Application.DoEvents()

            Next

        Catch ex As Exception
            MessageBox.Show("Error en la función EC300013.loadBookItems(" + ex.TargetSite.Name + "): " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds an empty table with the same column names as dt, in the same order. No rows are
    ''' copied, and each column is added by name only, so it gets the default String type rather
    ''' than the source column's type.
    ''' </summary>
    Private Function GetStructTable(ByVal dt As System.Data.DataTable) As System.Data.DataTable

        Dim dtNw As New DataTable
        For Each dc As DataColumn In dt.Columns
            dtNw.Columns.Add(dc.ColumnName)
        Next

        Return dtNw

    End Function

End Class
End Namespace
