' Builds a form for creating or editing one menu entry, held as a RecordPopup. On its first
' activation it loads the user's menu rows into a tree. If an entry was passed in through
' SetSelectedEntry, it fills the fields from it and selects the matching node. The user either
' picks a parent node in the tree (rbtConCategoria) or an image file (rbtSinCategoria). Accept
' validates, copies the fields into the RecordPopup and persists it; for a new entry it also
' builds a popup on the panel from SetParentPanel at the point from SetSavedLocation. After the
' form closes, GetResultId returns the id that Persist produced.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer

Public NotInheritable Class MenuPermissionForm

#Region "Attributes"
	''' <summary>
	''' True from the constructor until the first Activated run clears it, so the tree loads only
	''' once even though Activated fires each time the form regains focus.
	''' </summary>
	Private __bEventHandlerBusy As Boolean
	''' <summary>
	''' Permission rows for the current user; the code only checks whether the table is Nothing or
	''' empty, to decide whether the tree is shown at all.
	''' </summary>
	Private _menuPermitionsTable As DataTable
	''' <summary>
	''' Image id of the entry being edited, kept so that GetNode can find and select its node once
	''' the tree is built.
	''' </summary>
	Private iIDMenuIfSelected As Integer
	''' <summary>
	''' Id returned by Persist; zero or less is treated as a failed save. It stays 0 until Accept or
	''' SetResultId assigns it.
	''' </summary>
	Private IdOpcionActual As Integer
	''' <summary>
	''' Location supplied by the caller; its X and Y are stored as the record's secondary and
	''' tertiary ids, and the point is passed to BuildPopup.
	''' </summary>
	Private pointI As Point
	''' <summary>
	''' Panel on which a newly created popup is built; when it is Nothing, Accept saves without
	''' building anything.
	''' </summary>
	Private panelN As Panel
	''' <summary>
	''' Entry being edited, or Nothing while creating. Accept creates it on demand and sets it back
	''' to Nothing if a new entry is not saved.
	''' </summary>
	Private CLS_DatosMenu As RecordPopup
#End Region

#Region "Ciclo de vida de la clase - Constructores y dispositores de recursos"
	''' <summary>
	''' Inicializar
	''' </summary>
	Public Sub New()

		' Set before InitializeComponent so the first Activated event performs the load.
		__bEventHandlerBusy = True

		'La llamada requerida por el Diseñador de Windows Forms
		Me.InitializeComponent()

	End Sub
#End Region

#Region "Access Method"
	''' <summary>
	''' Utilizada para retornar la posición del Formulario Activo, util para crear otros formularios MDI en la misma posicion que se encuentre el padre.
	''' </summary>
	Public Function GetSavedLocation() As System.Drawing.Point
		' Read back by Accept and passed to BuildPopup for new entries.
		Return Me.pointI

	End Function

	''' <summary>
	''' Utilizada para Establcer la posición del Formulario Activo, util para crear otros formularios MDI en la misma posicion que se encuentre el padre.
	''' </summary>
	''' <param name="value">Posición del formulario.</param>
	Public Sub SetSavedLocation(ByVal value As System.Drawing.Point)
		Me.pointI = value

	End Sub

	''' <summary>
	''' Utilizada para establecer el Panel Activo, util para crear otros objetos en la misma posicion que se encuentre el padre.
	''' </summary>
	Public Sub SetParentPanel(ByVal value As Panel)
		' Must be set before Accept for a new entry to appear on a panel.
		Me.panelN = value

	End Sub

	''' <summary>
	''' Utilizada para retornar el identificador de la opción de menú agregada.
	''' </summary>
	Public Function GetResultId() As Integer
		' Meaningful only after a successful Accept; a value of 0 or less means nothing was saved.
		Return Me.IdOpcionActual

	End Function

	''' <summary>
	''' Utilizada para establecer el identificador de la opción de menú agregada.
	''' </summary>
	Public Sub SetResultId(ByVal value As Integer)
		Me.IdOpcionActual = value

	End Sub

	''' <summary>
	''' Utilizada para retornar los datos del menú a Editar
	''' </summary>
	Public Function GetSelectedEntry() As RecordPopup
		' After a successful Accept this is the same object with the saved fields; for a new entry
		' that was not saved it is Nothing again.
		Return Me.CLS_DatosMenu

	End Function

	''' <summary>
	''' Utilizada para Establcer los datos de menú EDITAR
	''' </summary>
	''' <param name="value">Datos del menú a editar.</param>
	Public Sub SetSelectedEntry(ByVal value As RecordPopup)
		' Must be set before the form's first activation, because the prefill happens only during
		' that first load.
		Me.CLS_DatosMenu = value

	End Sub

#End Region

#Region "Corazón de la clase"

	''' <summary>
	''' Función crucial. Carga el ArbolVista de los menus.
	''' </summary>
    Private Sub Configuracion_Estandar_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Any exception here shows its method name and message; the Finally block still restores
        ' the buttons and cursor.
        Try
            If _
             Me.__bEventHandlerBusy Then

                ' Cleared before any work so that an Activated event raised during the DoEvents
                ' calls below cannot start a second load.
                Me.__bEventHandlerBusy = False
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                ' Buttons stay disabled while loading; the Finally block re-enables them even when
                ' loading fails or the form is disposed.
                gbxBotones.Enabled = False
                ' Lets the wait cursor and the disabled buttons paint before the slow database
                ' calls.
                Application.DoEvents()

                Dim mPermitions As CLS_MenuPermitions = New CLS_MenuPermitions()
                ' Permissions are looked up by the user's initials, position code and group code.
                Me._menuPermitionsTable = mPermitions.GetAllUserPermitions(gUsuario.Iniciales, gUsuario.PositionCode, gUsuario.GroupCode)

                Dim cls As CLS_MENU = New CLS_MENU()
                ' Rows of the user's menu; GetAllTree reads them to build the tree.
                Dim oListaLinea As System.Data.DataTable = cls.GetMenuForUser(gUsuario)


                ' Edit mode: the controls are prefilled from the entry that was handed in.
                If Not CLS_DatosMenu Is Nothing Then

                    'Datos de menu seleccionado
                    With CLS_DatosMenu

                        ' The section group box is disabled while an existing entry is being
                        ' edited.
                        Me.groupBoxSection.Enabled = False
                        Me.txtMenuOpcionName.Text = .GetTitle()
                        Me.txtMenuOIcoFile_O_Desc.Text = .GetTooltip()

                        ' A positive image id means the entry hangs under a tree node. The id goes
                        ' into txtMenuSeleccionado.Tag, which Accept later saves, and into
                        ' iIDMenuIfSelected for the node lookup. Otherwise the entry uses an image
                        ' file, which is shown and previewed.
                        If .GetImageId() > 0 Then
                            Me.rbtConCategoria.Checked = True
                            Me.txtMenuSeleccionado.Tag = .GetImageId()
                            Me.iIDMenuIfSelected = .GetImageId()
                        Else
                            Me.rbtSinCategoria.Checked = True
                            Me.txtNombreImagen.Text = .GetImageName()
                            DatabaseHelpers.ApplyWindowIcon(.GetImageName(), Me.PicBox1)
                        End If

                    End With

                End If

                ' The tree is built only when at least one permission row exists; otherwise the
                ' user is warned and the form is disposed.
                If _
                 Not Me._menuPermitionsTable Is Nothing AndAlso Me._menuPermitionsTable.Rows.Count > 0 Then
                    ' Root node with image 0 and Tag 0. GetAllTree starts at parent id 0, so
                    ' top-level rows attach under this node.
                    Dim nRoot_ As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Menú", 0, 0)
                    nRoot_.Tag = 0
                    Me.arbolMenu.Nodes.Add(nRoot_)
                    Me.GetAllTree(0, oListaLinea, nRoot_)
                    ' TopNode is the root just added, because the tree is filled only on this
                    ' first load.
                    Me.arbolMenu.TopNode.Expand()

                    'Selección del nodo de árbol a editar
                    If (Not CLS_DatosMenu Is Nothing AndAlso Me.rbtConCategoria.Checked) Then
                        ' Searches below the root for the node whose Tag equals the edited entry's
                        ' image id.
                        Dim NodeToSelect_ As TreeNode = Me.GetNode(Me.arbolMenu.TopNode, Me.iIDMenuIfSelected)
                        If Not NodeToSelect_ Is Nothing Then
                            ' Focusing, expanding and then setting SelectedNode raises
                            ' AfterSelect, which copies the node's text and Tag into
                            ' txtMenuSeleccionado.
                            Me.arbolMenu.Select()
                            Me.arbolMenu.ExpandAll()
                            Me.arbolMenu.SelectedNode = NodeToSelect_
                        End If
                    End If
                Else
                    ' Shown when the permission table is Nothing or has no rows.
                    MessageBox.Show("Usted no tiene permisos para ver los menus del sistema.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    MyBase.Dispose()
                End If

            End If
        Catch ex As Exception
            ' TargetSite names the method that threw, which may be a nested call rather than this
            ' handler.
            MessageBox.Show("Función: " & ex.TargetSite.Name & vbCrLf & "Error: " & ex.Message, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every path, including after MyBase.Dispose.
            gbxBotones.Enabled = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Application.DoEvents()
        End Try
    End Sub


#Region "Manejo de Eventos"

	''' <summary>
	''' Buscar Imagen
	''' </summary>
    Private Sub btnAbrirFoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbrirFotoM.Click
        Try
            ' The Using block disposes the dialog whether or not a file was chosen.
            Using dlg_openFile As OpenFileDialog = New OpenFileDialog()
            dlg_openFile.Title = "Selecciones la imagen del ícono."
            ' Offers two filter entries: bitmap files and icon files.
            dlg_openFile.Filter = "Archivos Bitmap (*.bmp)|*.bmp|Iconos Microsoft (*.ico)|*.ico"
            If dlg_openFile.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Me.txtNombreImagen.Text = dlg_openFile.FileName
                ' Previews the chosen file in PicBox1 with the same helper the edit prefill uses.
                DatabaseHelpers.ApplyWindowIcon(Me.txtNombreImagen.Text, Me.PicBox1)
            End If
            End Using
        Catch ex As Exception
            ' Errors from the dialog or from the preview are only reported; txtNombreImagen may
            ' already hold the new path.
            MessageBox.Show(String.Format("Ha ocurrido un error en la selección de imagen. " & vbCrLf & "Error: {0}", ex.Message))
        End Try
    End Sub

	''' <summary>
	''' Aceptar cambios para agregar menú
	''' </summary>
    Private Sub btnAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        ' bEditing stays True unless a new RecordPopup is created below. bSaved becomes True only
        ' after Persist returns a positive id. The Finally block uses both flags.
        Dim bEditing As Boolean = True
        Dim bSaved As Boolean = False

        Try

            If CLS_DatosMenu Is Nothing Then
                'Creando nuevo Objeto de menú
                CLS_DatosMenu = New RecordPopup()
                ' A new record is being created; if it is not saved, the Finally block discards it
                ' so a later retry starts fresh.
                bEditing = False
            End If

            'Validación de datos.
            If Me.ValidacionDatosMenu() Then

                ' Every value written below goes into the same object that GetSelectedEntry
                ' returns.
                With CLS_DatosMenu

                    'Datos Básicos
                    .SetTitle(Me.txtMenuOpcionName.Text.Trim)
                    ' Title and tooltip are stored trimmed.
                    .SetTooltip(Me.txtMenuOIcoFile_O_Desc.Text.Trim)
                    ' The saved location is stored as two ids: X as the secondary id and Y as the
                    ' tertiary id.
                    .SetSecondaryId(Me.pointI.X)
                    .SetTertiaryId(Me.pointI.Y)

                    'Validando Tipo de Menú.
                    If Me.rbtSinCategoria.Checked Then

                        'Validar y asignar si no contiene ícono.
                        If Me.ValidacionMenus_SinCategoria() Then
                            ' For an image-file entry, the full trimmed path becomes the image
                            ' name.
                            .SetImageName(Me.txtNombreImagen.Text.Trim)
                            ' The category gets the part after the last backslash: for
                            ' "C:\img\a.ico", InStrRev returns 7 and Mid from 8 gives "a.ico".
                            ' With no backslash, InStrRev returns 0 and Mid from 1 keeps the whole
                            ' text.
                            .SetCategory(Mid(Me.txtNombreImagen.Text.Trim, InStrRev(Me.txtNombreImagen.Text.Trim, "\") + 1))
                        Else
                            ' Returning still runs the Finally block, which discards a new,
                            ' unsaved record.
                            Return
                        End If
                    Else

                        'Validar y asignar si contiene Menú Padre.
                        If Me.ValidacionMenus_ConCategoria() Then
                            ' The Tag was filled by AfterSelect or by the edit prefill; this is
                            ' the parent node id saved for the entry.
                            .SetImageId((CType(Me.txtMenuSeleccionado.Tag, Int32)))
                        Else
                            Return
                        End If
                    End If

                    'Creando identificador del menú
                    Me.IdOpcionActual = .Persist()

                    ' A non-positive id from Persist leaves bSaved False and keeps the form open.
                    If Me.IdOpcionActual <= 0 Then
                        MessageBox.Show("Ha ocurrido un error, el identificador del Nuevo menú no es posible crearlo.", "Atención", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else

                        'Proceso realizado satisfactoriamente.
                        If _
                         Not bEditing AndAlso Not Me.panelN Is Nothing Then
                            'Actualizar el panel de Listas.
                            .BuildPopup(Me.panelN, Me.GetSavedLocation())
                        End If

                        ' Marks success before the form is disposed, so the Finally block keeps
                        ' the record.
                        bSaved = True
                        MessageBox.Show("Proceso realizado satisfactoriamente.", "Atención", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' Closes the form after saving; the caller can still read GetResultId and
                        ' GetSelectedEntry.
                        MyBase.Dispose()
                    End If

                End With
            End If

        Catch ex As Exception
            ' Shows the failing method's name and message; a new record is then dropped by the
            ' Finally block.
            MessageBox.Show(String.Format("Función: {0}" & vbCrLf & "Error: {1}", ex.TargetSite.Name, ex.Message), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Only a new record that was not saved is cleared; an edited entry keeps whatever
            ' fields were already written to it.
            If Not bEditing AndAlso Not bSaved Then
                CLS_DatosMenu = Nothing
            End If
        End Try
    End Sub

	''' <summary>
	''' Evento producido para seleccionar un nuevo nodo en el arbol de menús
	''' </summary>
    Private Sub arbolMenu_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles arbolMenu.AfterSelect
        Try
            ' Selection can be cleared, so a Nothing node is ignored.
            If Not Me.arbolMenu.SelectedNode Is Nothing Then
                Me.txtMenuSeleccionado.Text = Me.arbolMenu.SelectedNode.Text
                ' The node text is used as a default title only while the title box is blank.
                If String.IsNullOrEmpty(Me.txtMenuOpcionName.Text.Trim) Then
                    Me.txtMenuOpcionName.Text = Me.arbolMenu.SelectedNode.Text
                End If

                ' This Tag is the value that Accept passes to SetImageId for entries placed under
                ' a tree node.
                Me.txtMenuSeleccionado.Tag = Me.arbolMenu.SelectedNode.Tag
                ' Image index 0 marks the root and the container nodes built by GetAllTree; every
                ' other index is labelled as a menu option.
                Me.txtIdMenuSelected.Text = IIf(Me.arbolMenu.SelectedNode.ImageIndex = 0, "Carpeta contenedora", "Opción de Menú")
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("Función: {0}" & vbCrLf & "Error: {1}", ex.TargetSite.Name, ex.Message), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

	''' <summary>
	''' Evento producido para seleccionar un tipo de menú
	''' </summary>
    Private Sub rbtSinCategoria_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtSinCategoria.CheckedChanged
        ' Brings the image-file panel forward when rbtSinCategoria is checked and the tree panel
        ' forward otherwise, so the panel matches the chosen type.
        If CType(sender, RadioButton).Checked Then
            Me.pnlMenu_Fotos.BringToFront()
        Else
            Me.pnlArbol.BringToFront()
        End If
    End Sub

#End Region

#Region "Funciones privadas"

	''' <summary>
	''' Obtener todos los nodos
	''' </summary>
	''' <param name="iIDPadre">Identificador del nodo padre.</param>
	''' <param name="oListaLinea">Tabla de elementos del menú.</param>
	''' <param name="oNodo">Nodo donde se agregan los hijos.</param>
    Private Sub GetAllTree(ByVal iIDPadre As Integer, ByVal oListaLinea As System.Data.DataTable, ByVal oNodo As System.Windows.Forms.TreeNode)
        ' An exception ends the walk at this level; nodes already added stay in the tree, and the
        ' error is shown and logged.
        Try
            Dim oNewNode As System.Windows.Forms.TreeNode

            If _
             Not oListaLinea Is Nothing Then

                ' Filters for rows whose parent column (named by ResourceStrings) equals iIDPadre,
                ' so each call adds only the direct children of oNodo.
                Dim filterParams_ As String = String.Format("{0} = {1}", ResourceStrings.GetString(589864265), iIDPadre)
                ' Children are sorted by the column that ResourceStrings names, and deleted rows
                ' are excluded.
                Dim rowsResult_ As DataRow() = oListaLinea.Select(filterParams_, ResourceStrings.GetString(589864281), DataViewRowState.CurrentRows)

                If _
                 Not rowsResult_ Is Nothing AndAlso rowsResult_.Length > 0 Then

                    For Each row_ As DataRow In rowsResult_

                        ' The row's id; it becomes the node Tag and the parent id for the
                        ' recursive call.
                        Dim idListElement_ As Integer = row_(ResourceStrings.GetString(589871614))

                        ' A True flag means a leaf, whose icon is chosen from its fetched record's
                        ' type. A False flag means a container with image 0, whose children are
                        ' loaded recursively.
                        If CType(row_(ResourceStrings.GetString(589859169)), Boolean) Then

                            ' Loads the leaf's own record by id, to read its type and icon.
                            Dim menuTable_ As DataTable = ActivityRecord.FetchRecords(idListElement_)

                            If _
                             Not menuTable_ Is Nothing AndAlso menuTable_.Rows.Count > 0 AndAlso Not IsDBNull(menuTable_.Rows(0)(ResourceStrings.GetString(589867971))) Then

                                ' The type name is looked up, trimmed and upper-cased before it is
                                ' compared with the Case values below.
                                Dim MType_S As String = MenuItem2.GetMenuNameById(menuTable_.Rows(0)(ResourceStrings.GetString(589867971))).Trim().ToUpper()

                                ' Each recognised type maps to a fixed image index, which is used
                                ' for both the normal and the selected state.
                                Select Case MType_S
                                    Case ResourceStrings.GetString(589867990)
                                        oNewNode = New System.Windows.Forms.TreeNode(row_(ResourceStrings.GetString(589864298)).ToString().Trim() & String.Empty, 2, 2)
                                        Exit Select

                                    ' Two type values share image index 9.
                                    Case ResourceStrings.GetString(589867583), ResourceStrings.GetString(589867571)
                                        oNewNode = New System.Windows.Forms.TreeNode(row_(ResourceStrings.GetString(589864298)).ToString().Trim() & String.Empty, 9, 9)
                                        Exit Select

                                    ' Image index 3 is used both here and in the next case.
                                    Case ResourceStrings.GetString(589868011)
                                        oNewNode = New System.Windows.Forms.TreeNode(row_(ResourceStrings.GetString(589864298)).ToString().Trim() & String.Empty, 3, 3)
                                        Exit Select

                                    Case ResourceStrings.GetString(589868029)
                                        oNewNode = New System.Windows.Forms.TreeNode(row_(ResourceStrings.GetString(589864298)).ToString().Trim() & String.Empty, 3, 3)
                                        Exit Select

                                    Case ResourceStrings.GetString(589868018)
                                        oNewNode = New System.Windows.Forms.TreeNode(row_(ResourceStrings.GetString(589864298)).ToString().Trim() & String.Empty, 4, 4)
                                        Exit Select

                                    Case ResourceStrings.GetString(589867526)
                                        oNewNode = New System.Windows.Forms.TreeNode(row_(ResourceStrings.GetString(589864298)).ToString().Trim() & String.Empty, 5, 5)
                                        Exit Select

                                    Case ResourceStrings.GetString(589867544)
                                        oNewNode = New System.Windows.Forms.TreeNode(row_(ResourceStrings.GetString(589864298)).ToString().Trim() & String.Empty, 7, 7)
                                        Exit Select

                                    Case ResourceStrings.GetString(589867566)
                                        oNewNode = New System.Windows.Forms.TreeNode(row_(ResourceStrings.GetString(589864298)).ToString().Trim() & String.Empty, 8, 8)
                                        Exit Select

                                    Case ResourceStrings.GetString(589867590)
                                        oNewNode = New System.Windows.Forms.TreeNode(row_(ResourceStrings.GetString(589864298)).ToString().Trim() & String.Empty, 10, 10)
                                        Exit Select

                                    Case ResourceStrings.GetString(589867610)
                                        oNewNode = New System.Windows.Forms.TreeNode(row_(ResourceStrings.GetString(589864298)).ToString().Trim() & String.Empty, 11, 11)
                                        Exit Select

                                    Case ResourceStrings.GetString(589867629)
                                        oNewNode = New System.Windows.Forms.TreeNode(row_(ResourceStrings.GetString(589864298)).ToString().Trim() & String.Empty, 12, 12)
                                        Exit Select

                                    Case ResourceStrings.GetString(589867616)
                                        oNewNode = New System.Windows.Forms.TreeNode(row_(ResourceStrings.GetString(589864298)).ToString().Trim() & String.Empty, 13, 13)
                                        Exit Select

                                    Case ResourceStrings.GetString(589867636)
                                        oNewNode = New System.Windows.Forms.TreeNode(row_(ResourceStrings.GetString(589864298)).ToString().Trim() & String.Empty, 14, 14)
                                        Exit Select

                                    Case ResourceStrings.GetString(589867655)
                                        oNewNode = New System.Windows.Forms.TreeNode(row_(ResourceStrings.GetString(589864298)).ToString().Trim() & String.Empty, 15, 15)
                                        Exit Select

                                    Case ResourceStrings.GetString(589867674)
                                        oNewNode = New System.Windows.Forms.TreeNode(row_(ResourceStrings.GetString(589864298)).ToString().Trim() & String.Empty, 16, 16)
                                        Exit Select

                                    ' An unrecognised type loads its own icon from the record into
                                    ' imlFotos and points the node at the last index.
                                    Case Else
                                        oNewNode = New System.Windows.Forms.TreeNode(row_(ResourceStrings.GetString(589864298)).ToString().Trim() & String.Empty)
                                        ' imlFotos grows by one image for each node that reaches
                                        ' this branch.
                                        Me.imlFotos.Images.Add(DatabaseHelpers.LoadIconImage(menuTable_.Rows(0)(ResourceStrings.GetString(589865992)).ToString.Trim))
                                        ' Only ImageIndex is set here; the selected image index
                                        ' keeps its default.
                                        oNewNode.ImageIndex = Me.imlFotos.Images.Count - 1
                                        Exit Select
                                End Select

                            Else
                                ' A leaf with no record or a null type value gets image index 6.
                                oNewNode = New System.Windows.Forms.TreeNode(row_(ResourceStrings.GetString(589864298)).ToString().Trim() & String.Empty, 6, 6)
                            End If

                        Else

                            oNewNode = New System.Windows.Forms.TreeNode(row_(ResourceStrings.GetString(589864298)).ToString().Trim() & String.Empty, 0, 0)
                            ' Recursion depth follows the depth of the menu's parent ids.
                            Me.GetAllTree(idListElement_, oListaLinea, oNewNode)
                        End If

                        ' The Tag holds the row id, which GetNode and AfterSelect rely on.
                        oNewNode.Tag = idListElement_
                        oNodo.Nodes.Add(oNewNode)
                        ' Pumps messages after each node, so the form stays responsive while large
                        ' menus load.
                        Application.DoEvents()
                    Next
                End If
            End If
        Catch ex As Exception
            ' The error is both shown and recorded through push_error_ for the current user.
            MessageBox.Show(ex.TargetSite.Name & "  -  " & ex.Message)
            Funciones.push_error_(gUsuario, ex)
        End Try
    End Sub

	''' <summary>
	''' Validar que exista un título para el menú
	''' </summary>
    Private Function ValidacionDatosMenu() As Boolean
        Try
            ' Trimming means a title of spaces only is rejected as empty.
            If String.Equals(Me.txtMenuOpcionName.Text.Trim, String.Empty) Then
                MessageBox.Show("No ha escrito ningún título de menú, verifique.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Focus returns to the title box so the user can type it.
                Me.txtMenuOpcionName.Focus()
                Return False
            End If

            Return True

        Catch ex As Exception
            MessageBox.Show("Función: " & ex.TargetSite.Name & vbCrLf & "Error: " & ex.Message, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

	''' <summary>
	''' Validaciones críticas para la consistencia del menu
	''' </summary>
    Private Function ValidacionMenus_ConCategoria() As Boolean
        Try

            'Validando que exista algún módulo donde guardar el menú
            If _
             Me.arbolMenu.SelectedNode Is Nothing Then
                MessageBox.Show("El menú no ha sido seleccionado para configurarse. Inténtelo nuevamente.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            'Validando que se seleccione un Carpeta
            If _
             Me.arbolMenu.SelectedNode.Tag Is Nothing Then
                MessageBox.Show("El menú no ha sido seleccionado para configurarse. Inténtelo nuevamente.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            'Validando que no se seleccione una opción del menú.
            If _
             Me.arbolMenu.SelectedNode.ImageIndex = 0 Then
                MessageBox.Show("No puede agregar la opción del menú debajo de una opción de menú, deberá seleccionar un menú padre.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            'Validar que sea una carpeta del menú la que tiene.
            If Not IsNumeric(Me.arbolMenu.SelectedNode.Tag) OrElse _
             Me.arbolMenu.SelectedNode.Tag <= 0 Then
                MessageBox.Show("El menú seleccionado no es válido para configurarse. Inténtelo nuevamente.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            Return True

        Catch ex As Exception
            MessageBox.Show("Función: " & ex.TargetSite.Name & vbCrLf & "Error: " & ex.Message, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

	''' <summary>
	''' Validar consistencia para asignar una imágen al menú.
	''' </summary>
    Private Function ValidacionMenus_SinCategoria() As Boolean
        Try

            'Validando que exista alguna imágen a cargar.
            If _
             Me.txtNombreImagen.Text.Trim = String.Empty Then
                MessageBox.Show("El menú no ha sido seleccionado para configurarse. Inténtelo nuevamente.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.txtNombreImagen.Focus()
                Return False
            End If

            'Validar que el archivo existe
            If Not IO.File.Exists(Me.txtNombreImagen.Text.Trim) Then
                MessageBox.Show("La ruta del archivo es incorrecta, la imágen no fué encontrada. Inténtelo nuevamente.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.txtNombreImagen.Focus()
                Return False
            End If

            Return True

        Catch ex As Exception
            MessageBox.Show("Función: " & ex.TargetSite.Name & vbCrLf & "Error: " & ex.Message, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

	''' <summary>
	''' Obtener un nodo en específico
	''' </summary>
	''' <param name="oNode">Nodo donde iniciar la búsqueda.</param>
	''' <param name="iIDNode">Identificador del nodo buscado.</param>
    Private Function GetNode(ByVal oNode As TreeNode, ByVal iIDNode As Integer) As TreeNode
        ' Stays Nothing when no node in the subtree has the requested Tag.
        GetNode = Nothing
        Try

            ' Depth-first search over the children in tree order; the first match wins.
            For Each oChild_Node As TreeNode In oNode.Nodes

                ' The check is made on the parent's Tag, which is non-null for the root (0) and
                ' for all nodes built by GetAllTree.
                If _
                 Not oNode.Tag Is Nothing Then

                    ' Compares the Tag object with the integer id through late binding.
                    If oChild_Node.Tag = iIDNode Then
                        GetNode = oChild_Node
                        Exit Function
                    Else

                        ' Searches the child's subtree when the child itself does not match.
                        Dim oNode_TMP As TreeNode = Me.GetNode(oChild_Node, iIDNode)

                        If _
                         Not oNode_TMP Is Nothing Then

                            ' On the way back up, each ancestor with a positive Tag is expanded so
                            ' the found node is visible; the root's Tag of 0 is skipped.
                            If _
                             Not oNode.Tag Is Nothing AndAlso oNode.Tag > 0 Then
                                oNode.Expand()
                            End If

                            GetNode = oNode_TMP
                            Exit Function
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            ' Errors are shown and the function returns Nothing.
            MessageBox.Show("Función: " & ex.TargetSite.Name & vbCrLf & "Error: " & ex.Message, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

#End Region

#End Region

End Class
