' Shows a stored record as a desktop-style icon that can be dragged: a 40 by 40 picture above a
' bold caption 100 pixels wide, both placed directly on a host panel, with a right-click menu to
' open, delete or view properties. Callers fill the record fields through the setters and then
' call BuildPopup once. BuildPopup creates the picture, caption and menu, picks the image through
' LoadImage and wires every mouse handler. Persist writes the fields back, inserting through
' SaveRecord while the record id is not positive and updating through UpdateRecord once it is. The
' mouse handlers share a drag lock and an anchor point, so moving the mouse with the left button
' held shifts the picture and the caption together.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL

''' <summary>
''' The control itself only receives a location, a tag and a hand cursor. The visible caption and
''' picture are siblings of it on the same panel, not its children. Anything that moves or removes
''' the icon must therefore handle lblTitulo and pbIcono explicitly, as PlaceLabels and mnu_eliminar
''' do.
''' </summary>
Public NotInheritable Class RecordPopup
    Inherits Control

    'cerrojos
    Private b_CERROJO_RATON As Boolean = False
    'Panel donde se situara el icono 
    Private PANEL As Panel
    'almacen de posiciones x,y del raton
    Private mouse_xy As Point
    'submenuicono
    Private mnu_icono As ContextMenu = New ContextMenu()
    ''' <summary>
    ''' These two fields are declared but never assigned or read anywhere in this class.
    ''' </summary>
    Private lblAuxiliar As Label
    Private pbAuxiliar As PictureBox

    '-- eventos
    Public Delegate Sub ChangedHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Public Delegate Sub ClickedHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)

    Public Event AbrirProceso_Click As ClickedHandler
    Public Event AbrirProceso_DoubleClick As ChangedHandler

    'propiedades
    Private n_cod_icon_icono As Integer
    ''' <summary>
    ''' The text fields start as empty strings rather than Nothing, so SaveRecord, UpdateRecord and
    ''' LoadImage can call Replace or Trim on them even when no setter has run.
    ''' </summary>
    Private s_dsc_icon_icono As String = String.Empty
    Private s_tooltip_icono As String = String.Empty
    Private s_img_path_icono As String = String.Empty
    Private s_categoria_icono As String = String.Empty
    Private s_nota_icono As String = String.Empty
    ''' <summary>
    ''' This image id, not the record id, decides which branch LoadImage takes. A positive value
    ''' makes LoadImage look up the related row, and zero or less makes it fall back to the image
    ''' name.
    ''' </summary>
    Private n_cod_icon As Integer
    Private n_cod_secundario As Integer
    Private n_cod_terciario As Integer
    ''' <summary>
    ''' This is taken from the global user when the instance is built, so every record saved or
    ''' updated carries the current login unless SetLogin overrides it first.
    ''' </summary>
    Private sLoginUsuario As String = gUsuario.Login
    'objetos del control 
    Private lblTitulo As Label
    ''' <summary>
    ''' pbIcono and lblTitulo stay Nothing until BuildPopup runs. DisableControls, PlaceLabels and
    ''' the drag handlers all dereference them, so calling any of those first ends in the catch
    ''' block and a message box.
    ''' </summary>
    Private pbIcono As PictureBox
    ''' <summary>
    ''' A single ToolTip serves both the picture and the caption. toltip_key re-registers its text
    ''' on every hover.
    ''' </summary>
    Private m_toltip As ToolTip

    '-- propiedades

    Public Function GetRecordId() As Integer
        ' Zero means the record has not been stored yet. Persist replaces it with the id returned
        ' by SaveRecord.
        Return n_cod_icon_icono
    End Function

    ''' <summary>
    ''' Setting a positive id before Persist makes the next save an update of that row instead of an
    ''' insert, and it also enables deletion from the menu.
    ''' </summary>
    Public Sub SetRecordId(ByVal value As Integer)
        n_cod_icon_icono = value
    End Sub

    Public Function GetTitle() As String
        Return s_dsc_icon_icono
    End Function

    Public Sub SetTitle(ByVal value As String)
        s_dsc_icon_icono = value
    End Sub

    Public Function GetTooltip() As String
        Return s_tooltip_icono
    End Function

    Public Sub SetTooltip(ByVal value As String)
        s_tooltip_icono = value
    End Sub

    Public Function GetImageName() As String
        Return s_img_path_icono
    End Function

    ''' <summary>
    ''' LoadImage uses this name only when the image id is zero or negative. When the image id is
    ''' positive, the path comes from the looked-up row instead.
    ''' </summary>
    Public Sub SetImageName(ByVal value As String)
        s_img_path_icono = value
    End Sub

    Public Function GetCategory() As String
        Return s_categoria_icono
    End Function

    Public Sub SetCategory(ByVal value As String)
        s_categoria_icono = value
    End Sub

    Public Function GetNote() As String
        Return s_nota_icono
    End Function

    Public Sub SetNote(ByVal value As String)
        s_nota_icono = value
    End Sub

    Public Function GetImageId() As Integer
        Return n_cod_icon
    End Function

    ''' <summary>
    ''' LoadImage reads this value during BuildPopup, so it must be set before BuildPopup to affect
    ''' the picture shown. Changing it afterwards does not redraw the image.
    ''' </summary>
    Public Sub SetImageId(ByVal value As Integer)
        n_cod_icon = value
    End Sub

    Public Function GetSecondaryId() As Integer
        Return n_cod_secundario
    End Function

    Public Sub SetSecondaryId(ByVal value As Integer)
        n_cod_secundario = value
    End Sub

    Public Function GetTertiaryId() As Integer
        Return n_cod_terciario
    End Function

    Public Sub SetTertiaryId(ByVal value As Integer)
        n_cod_terciario = value
    End Sub

    Public Function GetLogin() As String
        Return Me.sLoginUsuario
    End Function

    ''' <summary>
    ''' This overrides the login captured from the global user; SaveRecord and UpdateRecord send
    ''' whatever value is held here at the time they run.
    ''' </summary>
    Public Sub SetLogin(ByVal value As String)
        Me.sLoginUsuario = value
    End Sub

#Region "Inicio de las Funciones"

    '--------------------------------------------------------------
    'funcion: BuildPopup
    'funcion que inicializa los elementos del control icono
    '--
    '-- parametros
    '--
    'refAs: panel que contendra los controles. de tipo panel
    'refBy: posición
    '----------------
    Public Sub BuildPopup(ByVal refAs As Object, ByVal refBy As Point)

        ' Any failure, including a refAs that is not a Panel and so fails the DirectCast, is
        ' reported in a message box and leaves the icon partly built rather than being rethrown to
        ' the caller.
        Try
            'pieza de contenerdor
            PANEL = DirectCast(refAs, Panel)
            'pieza principal
            Me.Tag = "pieza_icono"
            'pieza dentro de la pieza principal
            lblTitulo = New Label()
            ' Both child controls get identical handlers, so a click, drag or hover on either the
            ' picture or the caption behaves the same way.
            pbIcono = New PictureBox()
            m_toltip = New ToolTip()

            'eventos de un objeto
            AddHandler pbIcono.DoubleClick, AddressOf icono_aplicacion_DoubleClick
            ' A double-click calls the same routine as the default menu item, which clears the
            ' drag lock and raises AbrirProceso_Click.
            AddHandler lblTitulo.DoubleClick, AddressOf icono_aplicacion_DoubleClick

            AddHandler pbIcono.MouseDown, AddressOf icono_aplicacion_MouseDown
            AddHandler lblTitulo.MouseDown, AddressOf icono_aplicacion_MouseDown

            AddHandler pbIcono.MouseUp, AddressOf icono_aplicacion_MouseUp
            AddHandler lblTitulo.MouseUp, AddressOf icono_aplicacion_MouseUp

            AddHandler pbIcono.MouseMove, AddressOf icono_aplicacion_MouseMove
            AddHandler lblTitulo.MouseMove, AddressOf icono_aplicacion_MouseMove

            ' Click and DoubleClick are both wired. A double-click therefore also runs
            ' icono_aplicacion_Click for its first click before the open event is raised.
            AddHandler pbIcono.Click, AddressOf icono_aplicacion_Click
            AddHandler lblTitulo.Click, AddressOf icono_aplicacion_Click

            AddHandler pbIcono.MouseHover, AddressOf toltip_key
            AddHandler lblTitulo.MouseHover, AddressOf toltip_key

            'posicion del control
            Me.Location = refBy

            ' The picture is shifted 30 pixels right of refBy. A 40-pixel picture centred over the
            ' 100-pixel caption needs 30 pixels on each side, and 30 + 40 + 30 = 100.
            With pbIcono
                'icono
                .Location = New Point(refBy.X + 30, refBy.Y)
                .BackColor = Color.White
                .BorderStyle = BorderStyle.FixedSingle
                .Image = LoadImage()
                .Size = New Size(40, 40)
                .SizeMode = PictureBoxSizeMode.StretchImage
                '
                refBy.Y = refBy.Y + (pbIcono.Height + 4)
            End With

            With lblTitulo
                'titulo
                .Location = refBy
                .ForeColor = Color.White
                ' With a transparent background and white text, the caption shows the panel behind
                ' it, so it relies on a dark panel to stay readable.
                .BackColor = Color.FromKnownColor(KnownColor.Transparent)
                .Text = s_dsc_icon_icono
                .TextAlign = ContentAlignment.TopCenter
                .Size = New Size(100, 32)
                .Font = New Font("Arial", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
                'cursor
                Me.Cursor = Cursors.Hand
            End With

            ' refAs is late-bound here. The caption and picture are added before this control, so
            ' all three belong to the panel that mnu_eliminar later removes them from.
            refAs.Controls.Add(lblTitulo)
            refAs.Controls.Add(pbIcono)
            refAs.Controls.Add(Me)

            'creamos el submenu clickDerecho
            With mnu_icono.MenuItems
                ' The menu object is created with the instance, but its items are added here, so
                ' each further call to BuildPopup appends another set of four items. The first
                ' item is made the default and reuses the double-click handler.
                .Add("Abrir pantalla.", New System.EventHandler(AddressOf icono_aplicacion_DoubleClick))
                .Item(0).DefaultItem = True
                .Add("Eliminar icono.", New System.EventHandler(AddressOf mnu_eliminar))
                .Add("-")
                .Add("Ver propiedades.", New System.EventHandler(AddressOf mnu_ver_pripiedades))
            End With

        Catch ex As Exception
            MessageBox.Show(String.Format("Error en la función: {0}" & vbNewLine & " aviso:{1}", ex.TargetSite.Name, ex.Message), ResourceStrings.GetString(589868540), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' The insert command is built by joining text fragments from ResourceStrings with the field
    ''' values in a fixed order: title, tooltip, image name, category, note, image id, secondary id,
    ''' tertiary id, then login. Single quotes in text values are doubled so that each value stays
    ''' inside its quoted literal.
    ''' </summary>
    Public Function SaveRecord() As Integer

        Dim n_cod_fiel As Integer
        Try

            ' ExecuteScalar returns the first column of the first row. CInt turns a Nothing result
            ' into 0 and throws on DBNull, which sends the exception to the catch block.
            n_cod_fiel = CInt(DataAccess.SqlHelper.ExecuteScalar(ResourceStrings.GetString(589868945) & Replace(s_dsc_icon_icono, "'", "''") & _
                                                                 ResourceStrings.GetString(589868588) & Replace(s_tooltip_icono, "'", "''") & _
                                                                 ResourceStrings.GetString(589868588) & Replace(s_img_path_icono, "'", "''") & _
                                                                 ResourceStrings.GetString(589868588) & Replace(s_categoria_icono, "'", "''") & _
                                                                 ResourceStrings.GetString(589868588) & Replace(s_nota_icono, "'", "''") & _
                                                                 ResourceStrings.GetString(589868577) & CStr(n_cod_icon) & _
                                                                 ResourceStrings.GetString(589868599) & CStr(n_cod_secundario) & _
                                                                 ResourceStrings.GetString(589868599) & CStr(n_cod_terciario) & _
                                                                 ResourceStrings.GetString(589868622) & Replace(Me.sLoginUsuario, "'", "''") & _
                                                                 ResourceStrings.GetString(589868612), CONFIG.CONN_STRING_SIST))

        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589868666) & ex.Message, ResourceStrings.GetString(589868540), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' A failed insert returns 0. Persist stores that value, so the record id stays
        ' non-positive and the next Persist tries an insert again.
        Return n_cod_fiel
    End Function

    ''' <summary>
    ''' Sends the same nine values in the same order as SaveRecord, followed by the record id that
    ''' picks the row. Each value is separated by its own fragment from ResourceStrings.
    ''' </summary>
    Public Function UpdateRecord() As Integer

        Dim n_cod_fiel As Integer
        Try
            ' With a record id of zero or less, no command is sent and the method returns 0.
            If n_cod_icon_icono > 0 Then
                n_cod_fiel = CInt(DataAccess.SqlHelper.ExecuteScalar(ResourceStrings.GetString(589868696) & Replace(s_dsc_icon_icono, "'", "''") & _
                                                                     ResourceStrings.GetString(589868745) & Replace(s_tooltip_icono, "'", "''") & _
                                                                     ResourceStrings.GetString(589868752) & Replace(s_img_path_icono, "'", "''") & _
                                                                     ResourceStrings.GetString(589868795) & Replace(s_categoria_icono, "'", "''") & _
                                                                     ResourceStrings.GetString(589867269) & Replace(s_nota_icono, "'", "''") & _
                                                                     ResourceStrings.GetString(589867309) & CStr(n_cod_icon) & _
                                                                     ResourceStrings.GetString(589867322) & CStr(n_cod_secundario) & _
                                                                     ResourceStrings.GetString(589867336) & CStr(n_cod_terciario) & _
                                                                     ResourceStrings.GetString(589867350) & Replace(Me.sLoginUsuario, "'", "''") & _
                                                                     ResourceStrings.GetString(589867362) & CStr(n_cod_icon_icono), CONFIG.CONN_STRING_SIST))
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format(ResourceStrings.GetString(589867406), ex.Message), ResourceStrings.GetString(589868540), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return n_cod_fiel
    End Function

    Public Function DeleteRecord() As Integer

        Dim n_cod_fiel As Integer

        Try
            ' Deletion is keyed only on the record id; a record that was never saved cannot be
            ' deleted and the method returns 0.
            If n_cod_icon_icono > 0 Then
                n_cod_fiel = CInt(DataAccess.SqlHelper.ExecuteScalar(ResourceStrings.GetString(589867433) & CStr(n_cod_icon_icono), CONFIG.CONN_STRING_SIST))
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format(ResourceStrings.GetString(589867406), ex.Message), ResourceStrings.GetString(589868540), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return n_cod_fiel
    End Function


    ''' <summary>
    ''' Chooses insert or update from the record id alone. After an update the id is unchanged, and
    ''' after an insert it becomes the scalar returned by SaveRecord.
    ''' </summary>
    Public Function Persist() As Integer

        Try
            If n_cod_icon_icono > 0 Then
                ' The value returned by UpdateRecord is discarded. Only the existing record id is
                ' passed back.
                UpdateRecord()
            Else
                n_cod_icon_icono = SaveRecord()
            End If
            Return n_cod_icon_icono
        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589867485) & ex.TargetSite.Name & vbNewLine & "Mensaje: " & ex.Message, ResourceStrings.GetString(589868540), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    '--------------------------------------------------------------
    'funcion: DisableControls
    'funcion que desactiva el objeto desde alguna pantalla
    '--
    '-- parametros
    '--
    '----------------
    Public Sub DisableControls()
        Try
            ' Only the picture and caption are disabled. The host control is left enabled, and the
            ' right-click menu is reachable only through those two children.
            pbIcono.Enabled = False
            lblTitulo.Enabled = False
        Catch ex As Exception
            MessageBox.Show(String.Format(ResourceStrings.GetString(589867504), ex.TargetSite.Name, ex.Message), ResourceStrings.GetString(589868540), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Eventos que ocurren en los objetos"

    '----------------------------------
    '-- Eventos que ocurren en el Label
    '----------------------------------

    'Evento que ocurre al hacer doble click en la pbIcono o en el Label
    Private Sub icono_aplicacion_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        'a false el cerrojo
        b_CERROJO_RATON = False

        ' The open-screen request is published as AbrirProceso_Click with this control as sender,
        ' so subscribers can read the record fields through the getters.
        RaiseEvent AbrirProceso_Click(Me, e)

    End Sub

    'Evento que ocurre en la pbIcono o en el Label, (Movemos el botón a la posición del ratón
    Private Sub icono_aplicacion_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' A right-button press opens the context menu at the pointer and returns before the drag
        ' lock is set, so right-button movement never drags the icon.
        If Control.MouseButtons = MouseButtons.Right Then
            ' The pointer's screen position is converted by calling a member on the sender whose
            ' name comes from ResourceStrings. The result is cast to Point and used both as the
            ' menu position and, below, as the drag anchor.
            mnu_icono.Show(CType(sender, Control), CType(CallByName(sender, ResourceStrings.GetString(589867071), CallType.Get, Control.MousePosition), Point))
            Exit Sub
        End If

        'a true el cerrojo
        b_CERROJO_RATON = True
        ' The anchor is stored in the same coordinate form that icono_aplicacion_MouseMove
        ' computes, so their difference is the distance the pointer has moved.
        Me.mouse_xy = CType(CallByName(sender, ResourceStrings.GetString(589867071), CallType.Get, Control.MousePosition), Point)

    End Sub
    'envento que se produce cuando levantamos el raton despues de hacer click
    Private Sub icono_aplicacion_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        'a false el cerrojo
        b_CERROJO_RATON = False
    End Sub
    'envento que se produce cuando movemos el raton y el boton sigue pulsado
    Private Sub icono_aplicacion_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Only moves that happen while the lock is set, between a left-button press and its
        ' release, shift the icon. MouseUp and a double-click both clear the lock.
        If (b_CERROJO_RATON) Then
            Dim pos As Point = CType(CallByName(sender, ResourceStrings.GetString(589867071), CallType.Get, Control.MousePosition), Point)

            'calculamos el desplazamiento en x e y
            Dim incX As Integer = pos.X - mouse_xy.X
            ' The anchor is never updated during the drag, so each move is measured from the
            ' original press. For example, an anchor of (10, 10) and a position of (15, 12) give a
            ' shift of (5, 2).
            Dim incY As Integer = pos.Y - mouse_xy.Y

            'calculamos la nueva posicion del control
            'movemos tanto el titulo como el icono
            pos = pbIcono.Location
            pos.X = pos.X + incX
            pos.Y = pos.Y + incY
            pbIcono.Location = pos
            pos = lblTitulo.Location
            pos.X = pos.X + incX
            pos.Y = pos.Y + incY
            lblTitulo.Location = pos

        End If
    End Sub

    '----------------------------------------------------
    '-- Eventos que ocurren desde el submenu Clic derecho
    '----------------------------------------------------
    '
    Private Sub mnu_eliminar(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Records that were never stored skip both the confirmation and the removal, so the
            ' icon stays on the panel.
            If (Me.n_cod_icon_icono > 0) Then
                If MessageBox.Show("Seguro que quiere eliminar el icono ?", _
                                  "seccion de borrado", _
                                  System.Windows.Forms.MessageBoxButtons.YesNo, _
                                  System.Windows.Forms.MessageBoxIcon.Question) = DialogResult.Yes Then

                    '-- elimina en la base de datos
                    Call DeleteRecord()

                    ' The database row is deleted first. The three controls are then removed from
                    ' the panel recorded by BuildPopup, because the caption and picture are
                    ' siblings of this control rather than its children.
                    Me.PANEL.Controls.Remove(lblTitulo)
                    Me.PANEL.Controls.Remove(pbIcono)
                    Me.PANEL.Controls.Remove(Me)
                    ' The caption's font is kept in a variable before the caption is disposed, so
                    ' that the font created in BuildPopup can still be released afterwards.
                    Dim fntTitulo As Font = lblTitulo.Font
                    lblTitulo.Dispose()
                    fntTitulo.Dispose()
                    pbIcono.Dispose()
                    m_toltip.Dispose()

                    'eliminamos
                    MyBase.Dispose()

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589867139) & ex.TargetSite.Name & vbNewLine & "Mensaje: " & ex.Message, ResourceStrings.GetString(589868540), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub mnu_abrir_pdt(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589867139) & ex.TargetSite.Name & vbNewLine & "Mensaje: " & ex.Message, ResourceStrings.GetString(589868540), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    'evento que ocurre cuando hacemos click en el icono o en el titulo
    Private Sub icono_aplicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Selection is requested on the picture first and then on the caption, so the
            ' caption's request is the last one made.
            pbIcono.Select()
            lblTitulo.Select()

        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589867195) & ex.TargetSite.Name & vbNewLine & "Mensaje: " & ex.Message, ResourceStrings.GetString(589868540), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    'situa el icono y el titulo a partir de una posicion
    Public Sub PlaceLabels(ByVal refBy As Point)
        Try
            pbIcono.Location = New Point(refBy.X + 30, refBy.Y)
            refBy.Y = refBy.Y + (pbIcono.Height + 4)
            lblTitulo.Location = refBy

        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589867220) & ex.TargetSite.Name & vbNewLine & "Mensaje: " & ex.Message, ResourceStrings.GetString(589868540), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub mnu_ver_pripiedades(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            '-- mostramos propiedades
            Dim __form As New MenuPermissionForm
            ' The form receives this instance rather than a copy of its fields, so it can read and
            ' change the record through the public getters and setters.
            __form.SetSelectedEntry(Me)

            '-- mostramos dialogo
            __form.ShowDialog()
            ' The form is disposed as soon as the modal dialog closes. Dialog code that runs after
            ' that point cannot use it.
            __form.Dispose()

        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589867786) & ex.TargetSite.Name & vbNewLine & "Mensaje: " & ex.Message, ResourceStrings.GetString(589868540), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    '------------------------------------
    ' Evento para mostrar ToolTip
    '------------------------------------
    Private Sub toltip_key(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' ShowAlways lets the tip appear even when the owning form is not active. The text is
            ' set on each hover, so a tooltip changed through SetTooltip appears on the next
            ' hover.
            m_toltip.ShowAlways = True
            m_toltip.SetToolTip(CType(sender, Control), s_tooltip_icono)

        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589867833) & ex.TargetSite.Name & vbNewLine & "Mensaje: " & ex.Message, ResourceStrings.GetString(589868540), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Comprobar si un procedimiento alamcendo existe en base de datos"

    '--------------------------------------------------------------
    'funcion: LoadDataTable
    'funcion que comprueba el procedimiento almacendo
    '--
    '-- parametros
    '--
    's_proc: nombre del proceso
    '----------------
    Public Shared Function LoadDataTable(ByVal s_proc As String) As DataTable

        Dim dt_datatable As DataTable = Nothing
        Try

            dt_datatable = DataAccess.SqlHelper.ExecuteDatatable(String.Format("select name from sys.sysobjects where name = '{0}'", s_proc.Trim.Replace("'", "''")), CONFIG.EstuderConnectionString)

        Catch ex As Exception
            MessageBox.Show(String.Format(ResourceStrings.GetString(589867951), ex.TargetSite.Name, ex.Message))
        End Try

        Return dt_datatable

    End Function

#End Region

#Region "funcion que pinta el icono"

    '--------------------------------------------------------------
    'funcion: LoadImage()
    'funcion que pinta el icono desde los txt_path de la base_datos.
    '--
    '-- parametros
    '--
    '--
    '----------------
    Public Function LoadImage() As Image

        ' Every path that does not throw ends with an image assigned. Any step without usable data
        ' falls back to the embedded fichaICON.png resource, and an exception produces a message
        ' box and a Nothing return.
        Dim oImage As Image = Nothing
        Try


            ' With a positive image id, the first fetched row supplies a menu id in a column whose
            ' name comes from ResourceStrings. GetMenuNameById turns that id into a name, which is
            ' then trimmed and upper-cased so the Case labels can match it exactly.
            If n_cod_icon > 0 Then
                Dim ds As DataTable = ActivityRecord.FetchRecords(n_cod_icon)
                If ds IsNot Nothing AndAlso ds.Rows.Count > 0 Then
                    If IsDBNull(ds.Rows(0)(ResourceStrings.GetString(589867971))) = False Then
                        ' Each recognised name maps to a fixed image embedded in the running
                        ' assembly. Two of the names are read from ResourceStrings and share the
                        ' product image.
                        Select Case MenuItem2.GetMenuNameById(CInt(ds.Rows(0)(ResourceStrings.GetString(589867971)))).Trim.ToUpper
                            Case "ESTUDIO"
                                oImage = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("LORVAVEX.PROCNASA.ESTUDER.estudio.png"))
                            Case "PROYECTO"
                                oImage = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("LORVAVEX.PROCNASA.ESTUDER.proyecto.png"))
                            Case "ACTIVIDAD"
                                oImage = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("LORVAVEX.PROCNASA.ESTUDER.proyecto.png"))
                            Case "ACTIVIDAD-TAREA"
                                oImage = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("LORVAVEX.PROCNASA.ESTUDER.actividad.png"))
                            Case "TECNICO"
                                oImage = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("LORVAVEX.PROCNASA.ESTUDER.tecnico.png"))
                            Case "LOCALIZACION"
                                oImage = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("LORVAVEX.PROCNASA.ESTUDER.localizacion.png"))
                            Case "EMPRESA"
                                oImage = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("LORVAVEX.PROCNASA.ESTUDER.empresa.png"))
                            Case ResourceStrings.GetString(589867583), ResourceStrings.GetString(589867571)
                                oImage = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("LORVAVEX.PROCNASA.ESTUDER.producto.png"))
                            Case "CUADRANTE"
                                oImage = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("LORVAVEX.PROCNASA.ESTUDER.cuadrante.png"))
                            Case "PRESUPUESTO"
                                oImage = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("LORVAVEX.PROCNASA.ESTUDER.presupuesto.png"))
                            Case "PRESUPUESTO-PARTIDA"
                                oImage = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("LORVAVEX.PROCNASA.ESTUDER.presupuestoc.png"))
                            Case "FACTURA"
                                oImage = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("LORVAVEX.PROCNASA.ESTUDER.factura.png"))
                            Case "PLIEGO"
                                oImage = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("LORVAVEX.PROCNASA.ESTUDER.pliego.png"))
                            Case "APROBACION"
                                oImage = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("LORVAVEX.PROCNASA.ESTUDER.aprobacion.png"))
                            Case "OTROS"
                                oImage = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("LORVAVEX.PROCNASA.ESTUDER.otros.png"))
                            Case Else
                                ' When the name matches no label, the row's txt_path_image value
                                ' is tried through DatabaseHelpers.LoadIconImage. A blank path, or
                                ' a Nothing result from the loader, falls back to the default
                                ' icon.
                                If ds.Rows(0)("txt_path_image").ToString.Trim <> String.Empty Then
                                    Dim oimagen As Image = DatabaseHelpers.LoadIconImage(ds.Rows(0)("txt_path_image").ToString.Trim)
                                    If oimagen IsNot Nothing Then
                                        oImage = oimagen
                                    Else
                                        oImage = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("LORVAVEX.PROCNASA.ESTUDER.fichaICON.png"))
                                    End If
                                Else
                                    oImage = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("LORVAVEX.PROCNASA.ESTUDER.fichaICON.png"))
                                End If
                        End Select
                    Else
                        ' A DBNull menu column, or a lookup that returns no table or no rows, also
                        ' gives the default icon.
                        oImage = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("LORVAVEX.PROCNASA.ESTUDER.fichaICON.png"))
                    End If
                Else
                    oImage = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("LORVAVEX.PROCNASA.ESTUDER.fichaICON.png"))
                End If
            Else
                ' With an image id of zero or less, no lookup is made. The stored image name is
                ' tried directly, with the same fallback to the default icon as in the branch
                ' above.
                If Me.s_img_path_icono.Trim <> String.Empty Then
                    Dim oimagen As Image = DatabaseHelpers.LoadIconImage(s_img_path_icono)
                    If oimagen IsNot Nothing Then
                        oImage = oimagen
                    Else
                        oImage = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("LORVAVEX.PROCNASA.ESTUDER.fichaICON.png"))
                    End If
                Else
                    oImage = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("LORVAVEX.PROCNASA.ESTUDER.fichaICON.png"))
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589866017) & ex.TargetSite.Name & vbNewLine & "Mensaje: " & ex.Message, ResourceStrings.GetString(589868540), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return oImage

    End Function

#End Region

End Class
