' Dialog for registering a new question in grilla72, or for viewing or answering an existing one,
' with the mode chosen at load time from Editar and AllowAnswerEdit. In new-question mode Load
' opens a connection, fills dsPreguntas from grilla72 and collapses the answer area. btnAceptar
' then builds a row in GuardarPregunta, pushes it through daPreguntas and a SqlCommandBuilder, and
' clears the form for the next entry. Otherwise the caller must set Fila and Columnas before
' showing the form; CargarDatos copies that row into the controls, and either BloquearPregunta
' locks every field or HabilitarRespuesta opens only the answer fields, which GuardarRespuesta
' writes with an UPDATE on plantrabajoc. The ID boxes resolve descriptions from DATOSoficios when
' they lose focus, or through a lookup on F4 or double-click, and the radio buttons map through
' rbnTipos and indiceTipo to the Record text.
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Classes
Namespace Forms
Partial Public Class Preguntar
    'Variables
    Public Fila As System.Data.DataRow 'DataRow actual  - Set por parametro
    ''' <summary>
    ''' Last DATOSoficios row read by either LostFocus handler; it is overwritten on each lookup.
    ''' </summary>
    Private filaDato As DataRow
    ''' <summary>
    ''' Column set describing Fila; CargarDatos walks it by index to pick a default for each null
    ''' field, so it must match Fila's table.
    ''' </summary>
    Public Columnas As DataColumnCollection
    ''' <summary>
    ''' True selects new-question mode in Load; False shows the existing row in Fila.
    ''' </summary>
    Public Editar As Boolean
    ''' <summary>
    ''' Opened in Load only in new-question mode and closed in Preguntar_Disposed; it stays Nothing
    ''' in the other modes.
    ''' </summary>
    Public oConn2 As SqlConnection
    Private daPreguntas As SqlDataAdapter
    ''' <summary>
    ''' Used only to hold SQL text between building a query and passing it to SqlHelper or the
    ''' adapter.
    ''' </summary>
    Private cmdSql As New SqlCommand
    ''' <summary>
    ''' Attached to daPreguntas just before Update in GuardarPregunta, so the adapter gets an INSERT
    ''' for the added row.
    ''' </summary>
    Private cbPreguntas As New SqlCommandBuilder
    ''' <summary>
    ''' Filled only in new-question mode; ObtenerUltimoFolio returns 0 while it is Nothing.
    ''' </summary>
    Private dsPreguntas As DataSet
    Private dtPreguntas As DataTable
    ''' <summary>
    ''' Indexed by the same order GuardarPregunta maps to Record text: 0 Insert, 1 Update, 3 Delete,
    ''' 4 Search. Slots 2 and 5 stay Nothing and are skipped by rbnTipo_CheckedChanged.
    ''' </summary>
    Private rbnTipos(5) As RadioButton
    ''' <summary>
    ''' Default 0 makes a question saved without touching the radio buttons read rbnInsertar's name
    ''' and get Record "Insert".
    ''' </summary>
    Private indiceTipo As Integer = 0 'índice del radio button seleccionado
    ''' <summary>
    ''' Chooses, for an existing row, between the answer-editing layout and the fully locked view,
    ''' and in btnAceptar between GuardarRespuesta and GuardarPregunta.
    ''' </summary>
    Public AllowAnswerEdit As Boolean
    Public userInitials As String
    Public userName As String
    ''' <summary>
    ''' Compared with the exact text "Administrator" in CargarDatos and btnEliminar_Click.
    ''' </summary>
    Public userLevel As String
    ''' <summary>
    ''' Lets Preguntar_Activated run its focus step only on the first activation.
    ''' </summary>
    Dim primeraActivacion As Boolean = True
    ''' <summary>
    ''' Set from Fila("iduser") in CargarDatos and only stored.
    ''' </summary>
    Private idUsuarioPregunta As String
    ''' <summary>
    ''' Initials of the user who registered the question (Fila("cosumer")); btnEliminar_Click
    ''' compares an administrator's initials with it.
    ''' </summary>
    Private inicialesPregunta As String

    Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        rbnTipos(0) = Me.rbnInsertar
        ' Each slot's index equals the value rbnTipo_CheckedChanged stores in indiceTipo.
        rbnTipos(1) = Me.rbnActualizar
        rbnTipos(2) = Nothing
        rbnTipos(3) = Me.rbnEliminar
        rbnTipos(4) = Me.rbnBuscar

    End Sub

    ''' <summary>
    ''' Sets the layout for one of three modes: new question (Editar), locked view, or answer
    ''' editing. The last two also load Fila into the controls.
    ''' </summary>
    Private Sub Preguntar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objFila As New TextBox
        lblDescPregunta.Text = String.Empty
        lblNombreUsuario.Text = String.Empty
        lblDescRespuesta.Text = String.Empty
        If Editar Then
            'Actualizar Elementos del formulario
            oConn2 = New SqlConnection
            oConn2.ConnectionString = [GLOBAL].CONFIG.CONN_STRING_PASS
            oConn2.Open()
            ' Reads all of grilla72 so dsPreguntas.Tables(0) carries its schema for NewRow and
            ' Update in GuardarPregunta.
            cmdSql.CommandText = "Select * from grilla72"
            daPreguntas = New SqlDataAdapter(cmdSql.CommandText, [GLOBAL].CONFIG.CONN_STRING_PASS)
            Try
                dsPreguntas = New DataSet
                ' AddWithKey also brings key and AutoIncrement information into the schema;
                ' GuardarPregunta reads AutoIncrement to skip identity columns when filling
                ' defaults.
                daPreguntas.MissingSchemaAction = MissingSchemaAction.AddWithKey
                daPreguntas.Fill(dsPreguntas)

            Catch ex As Exception
                ' On a failed fill dsPreguntas holds an empty DataSet, so Tables(0) in
                ' GuardarPregunta has no table to index.
                MessageBox.Show(ex.Message)
            End Try
            ' Moves the question group up by the hidden folio label's height, then lifts the
            ' buttons over the hidden answer group and folio label.
            Me.grpPregunta.Top -= Me.lblFolio.Height
            Me.grpBotones.Top = Me.grpBotones.Top - Me.grpRespuesta.Height - Me.lblFolio.Height
            Me.lblAyuda.Top = Me.grpBotones.Top
            Dim Heant As Integer = Me.Height
            ' Shrinks the form to the two visible groups plus 45 pixels. Shifting Top by half the
            ' lost height keeps it centred; for example 600 to 400 moves Top down 100.
            Me.Height = Me.grpPregunta.Height + Me.grpBotones.Height + 45
            Me.Top = Me.Top + (Heant - Me.Height) / 2
            Me.grpRespuesta.Visible = False
            Me.txtFolio.Visible = False
            Me.lblFolio.Visible = False
            Me.rbnInsertar.Select()
            Me.txtIdPregunta.Select()
            Me.txtFecha.Visible = False
            Me.txtHora.Visible = False
            Me.lblFecha.Visible = False
            Me.lblHora.Visible = False
            Me.lblCapturo.Visible = False
            Me.lblUsuarioCaptura.Visible = False
            Me.btnEliminar.Enabled = False
        Else
            ' An existing row opens read-only unless answers are allowed; both paths lock the
            ' controls before CargarDatos fills them.
            If Not AllowAnswerEdit Then
                Me.BloquearPregunta()
                Me.CargarDatos()
            Else
                Me.HabilitarRespuesta()
                Me.CargarDatos()
            End If
        End If

    End Sub

    Private Sub btnAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        ' A new question saves and keeps the form open (GuardarPregunta clears it). An answer
        ' closes the form only when GuardarRespuesta reports success.
        If Not Me.AllowAnswerEdit Then
            Me.GuardarPregunta()
            Exit Sub
        End If
        If Me.GuardarRespuesta() Then
            MyBase.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Next folio base: the largest foliofdc in grilla72 read as an integer, 0 when the table is
    ''' empty. On an exception the message is shown and the function returns the Integer default 0.
    ''' </summary>
    Private Function ObtenerUltimoFolio() As Integer
        Dim uintIndice As Integer = 0
        Try
            If Not dsPreguntas Is Nothing Then
                ' The cast makes the maximum numeric, so "10" ranks above "9"; isnull turns an
                ' empty table into 0, giving folio 1 for the first row.
                Dim tblFolio As DataTable = SqlHelper.ExecuteDatatable("Select isnull(max(cast(foliofdc as int)), 0) from grilla72", [GLOBAL].CONFIG.CONN_STRING_PASS)
                uintIndice = CInt(tblFolio.Rows(0)(0))
            Else
                uintIndice = 0
            End If
            Return uintIndice
        Catch ex As Exception
            MessageBox.Show("Anservectvdysu" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Scans rbnTipos for the first checked button rather than trusting the sender, so the result
    ''' is the same whichever button raised the event; if none is checked, indiceTipo keeps its old
    ''' value.
    ''' </summary>
    Private Sub rbnTipo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnInsertar.CheckedChanged, rbnActualizar.CheckedChanged, rbnEliminar.CheckedChanged, rbnBuscar.CheckedChanged
        Dim blnResp As Boolean = False
        Dim intCntador As Integer = 0

        Do Until blnResp = True Or intCntador >= Me.rbnTipos.GetLength(0)
            If Me.rbnTipos(intCntador) IsNot Nothing Then
                If Me.rbnTipos(intCntador).Checked Then
                    blnResp = True
                    indiceTipo = intCntador
                End If
            End If
            intCntador = intCntador + 1
        Loop

    End Sub

    ''' <summary>
    ''' Opens the lookup with the typed text; BuscarPregunta overwrites both ByRef copies only when
    ''' a row is chosen, so a cancelled lookup writes back the same values.
    ''' </summary>
    Private Sub txtIdPregunta_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtIdPregunta.DoubleClick
        Dim texto As TextBox
        Dim tA As String
        Dim tB As String
        texto = Me.txtIdPregunta
        tA = texto.Text
        tB = Me.lblDescPregunta.Text
        Call Me.BuscarPregunta(tA, tB)
        Me.lblDescPregunta.Text = tB
        texto.Text = tA
    End Sub

    ''' <summary>
    ''' F4 runs the same lookup as a double-click.
    ''' </summary>
    Private Sub txtIdPregunta_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtIdPregunta.KeyDown
        Dim texto As TextBox
        Dim tA As String
        Dim tB As String

        If e.KeyCode = Keys.F4 Then
            texto = Me.txtIdPregunta
            tA = texto.Text
            tB = Me.lblDescPregunta.Text
            Call Me.BuscarPregunta(tA, tB)
            Me.lblDescPregunta.Text = tB
            texto.Text = tA
        End If
    End Sub

    ''' <summary>
    ''' Enter is turned into a Tab keystroke so it moves to the next control.
    ''' </summary>
    Private Sub Preguntar_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim tecla As String = "{TAB}"
            Call LORVAVEX.EVRERA.Components.Keysend.Sendkey(tecla, 0)
        End If
    End Sub

    ''' <summary>
    ''' Resolves a typed ID to its DATOSoficios row and shows its description. A non-numeric ID only
    ''' clears the description, which then fails the check in GuardarPregunta.
    ''' </summary>
    Private Sub txtIdPregunta_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIdPregunta.LostFocus
        'cargar descripcion de control
        Me.lblAyuda.Text = String.Empty
        ' This check comes before the ReadOnly test, so even a locked ID box clears its
        ' description when its text is not numeric.
        If IsNumeric(Me.txtIdPregunta.Text.Trim) = False Then
            Me.lblDescPregunta.Text = String.Empty
            Exit Sub
        End If
        ' In the locked view the box is read-only and the description loaded by CargarDatos is
        ' kept.
        If Not Me.txtIdPregunta.ReadOnly Then
            If Trim(Me.txtIdPregunta.Text) <> String.Empty Then
                cmdSql.CommandText = "Select *  from DATOSoficios Where iddato = " & Trim(Me.txtIdPregunta.Text.Trim)
                Dim Tabla As DataTable = SqlHelper.ExecuteDatatable(cmdSql.CommandText, [GLOBAL].CONFIG.CONN_STRING_PASS)
                Try
                    ' Rows(0) throws when no row matches, which sets the "* Anser not found"
                    ' marker that GuardarPregunta rejects.
                    filaDato = Tabla.Rows(0)
                    ' Replaces the typed value with the row's idproblema, so the box shows the
                    ' stored form of the ID.
                    Me.txtIdPregunta.Text = filaDato("idproblema")
                    Me.lblDescPregunta.Text = filaDato("Descripción del problema")
                Catch ex As Exception
                    Me.lblDescPregunta.Text = "* Anser not found"
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows a lookup hint in the two ID boxes. In the locked view (txtFolio set read-only by
    ''' BloquearPregunta) it moves focus to btnCancelar so no field can be entered.
    ''' </summary>
    Private Sub TextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIdPregunta.GotFocus, txtFolio.GotFocus, txtIniciales.GotFocus, txtIdRespuesta.GotFocus, txtFecha.GotFocus, txtHora.GotFocus, txtTipo.GotFocus, txtDetalle.GotFocus, txtRespuesta.GotFocus, txtTipoRespuesta.GotFocus
        If TypeOf sender Is TextBox Then
            Dim t As String = CType(sender, TextBox).Name
            If t = "txtIdPregunta" Or t = "txtIdRespuesta" Then
                Me.lblAyuda.Text = "space to Consulting ..."
            End If
        End If
        If Me.AllowAnswerEdit = False Then
            If Me.txtFolio.ReadOnly Then
                Me.btnCancelar.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows the lookup list over CLS_TEMA.GetAllSubjects_(), seeded with sql. Both ByRef arguments
    ''' change only when a row comes back; on an exception they stay as they were.
    ''' </summary>
    Private Sub BuscarPregunta(ByRef sql As String, ByRef strField2 As String)
        Try
            Dim filaAyuda As DataRow
            filaAyuda = Funciones.ayudaF4x_(CLS_TEMA.GetAllSubjects_(), sql, "Cliente", "idproblema", "Teléfono", "Descripción del problema", "Tipo", String.Empty, String.Empty, String.Empty, String.Empty)
            If Not filaAyuda Is Nothing Then
                sql = filaAyuda("idproblema")
                strField2 = filaAyuda("Descripción del problema")
            End If
        Catch ex As Exception
            MessageBox.Show("Anservectvdysu" & ex.Message)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Empties every direct TextBox child of both groups and resets the labels and the Insert radio
    ''' for the next question.
    ''' </summary>
    Private Sub LimpiarControles()
        Dim intCont As Integer
        For intCont = 0 To Me.grpPregunta.Controls.Count - 1
            ' The exact type-name match excludes controls of other types, including TextBox
            ' subclasses, and controls nested deeper inside the groups.
            If Me.grpPregunta.Controls(intCont).GetType.ToString = "System.Windows.Forms.TextBox" Then
                Me.grpPregunta.Controls(intCont).Text = String.Empty
            End If
        Next

        For intCont = 0 To Me.grpRespuesta.Controls.Count - 1
            If Me.grpRespuesta.Controls(intCont).GetType.ToString = "System.Windows.Forms.TextBox" Then
                Me.grpRespuesta.Controls(intCont).Text = String.Empty
            End If
        Next
        Me.lblDescPregunta.Text = String.Empty
        Me.lblNombreUsuario.Text = String.Empty
        Me.lblDescRespuesta.Text = String.Empty
        Me.rbnInsertar.Select()
        Me.txtIdPregunta.Select()

    End Sub

    ''' <summary>
    ''' Fills null fields of Fila with type defaults, then copies the row into the controls and
    ''' adjusts the buttons for the record type and user level. Any failure is shown with its stack
    ''' trace and the rest of the loading is skipped.
    ''' </summary>
    Private Sub CargarDatos()

        Dim fget As Integer
        Dim uinttipo As String
        Dim datgexcD As Object
        Try
            ' The defaults let the later Fila(...) reads go straight into Text properties; they
            ' are written into the caller's row itself.
            For fget = 0 To Me.Columnas.Count - 1

                If Me.Fila.IsNull(fget) Then
                    uinttipo = Me.Columnas(fget).DataType.ToString
                    Select Case uinttipo
                        Case "System.Boolean"
                            Me.Fila(fget) = False
                        Case "System.Byte", "System.Int16"
                            ' Int16 columns also get a Byte zero, which the DataRow converts to
                            ' the column type.
                            Me.Fila(fget) = CByte(0)
                        Case "System.Char"
                            Me.Fila(fget) = " "c
                        Case "System.DateTime", "System.TimeSpan"
                            ' Date columns named Date get today's date, Hours gets the current
                            ' time of day, and any other date column gets the full current moment.
                            If Me.Columnas(fget).ColumnName = "Date" Then
                                Me.Fila(fget) = Now.Date
                            ElseIf Me.Columnas(fget).ColumnName = "Hours" Then
                                Me.Fila(fget) = Now.TimeOfDay
                            Else
                                Me.Fila(fget) = Now
                            End If

                        Case "System.Decimal", "System.Double", "System.Int32"
                            Me.Fila(fget) = 0
                        Case "System.String"
                            ' Strings get one space rather than empty text, so a trimmed length of
                            ' 0 still marks them blank in the checks below.
                            Me.Fila(fget) = " "
                    End Select
                End If

            Next


            ' Record text picks the radio button. "adjunto" has no button and selects nothing;
            ' unknown values fall back to Insert.
            datgexcD = Me.Fila("Record")
            If datgexcD = "Insert" Then
                Me.rbnInsertar.Select()
            ElseIf datgexcD = "Update" Then
                Me.rbnActualizar.Select()
            ElseIf datgexcD = "adjunto" Then
            ElseIf datgexcD = "Delete" Then
                Me.rbnEliminar.Select()
            ElseIf datgexcD = "Search" Then
                Me.rbnBuscar.Select()
            Else
                Me.rbnInsertar.Select()
            End If

            Me.txtFolio.Text = Me.Fila("foliofdc")
            Me.txtTipo.Text = Me.Fila("solution")
            Me.txtIdPregunta.Text = Me.Fila("field3")
            Me.lblDescPregunta.Text = Me.Fila("cargaproyecto")
            Me.txtTipo.Text = Me.Fila("solution")
            Me.txtDetalle.Text = Me.Fila("cte")
            Me.txtFecha.Text = Me.Fila("Date")
            Me.txtHora.Text = Me.Fila("Hours")
            Me.txtIniciales.Text = Me.Fila("initialesdeusuario")
            Me.lblNombreUsuario.Text = Me.Fila("nombredeusuario")
            Me.lblUsuarioCaptura.Text = Me.Fila("actualvalidar")


            ' When answering, blank initials and name default to the current user, who becomes the
            ' responder written by GuardarRespuesta.
            If Me.txtIniciales.Text.Trim.Length = 0 AndAlso Me.AllowAnswerEdit Then
                Me.txtIniciales.Text = Me.userInitials
            End If
            If Me.lblNombreUsuario.Text.Trim.Length = 0 AndAlso Me.AllowAnswerEdit Then
                Me.lblNombreUsuario.Text = Me.userName
            End If
            Me.txtIdRespuesta.Text = Me.Fila("idserviciotarea")
            Me.lblDescRespuesta.Text = Me.Fila("actividad")
            ' An answer ID of "0" or blank is seeded with the question's ID and description as a
            ' starting point.
            If (Me.txtIdRespuesta.Text.Trim = "0" Or Me.txtIdRespuesta.Text.Trim.Length = 0) AndAlso Me.AllowAnswerEdit Then
                Me.txtIdRespuesta.Text = Me.txtIdPregunta.Text
                Me.lblDescRespuesta.Text = Me.lblDescPregunta.Text
            End If

            Me.txtRespuesta.Text = Me.Fila("descripciondelproblema")
            Me.txtTipoRespuesta.Text = Me.Fila("nombredelproblema")

            Me.idUsuarioPregunta = Me.Fila("iduser")
            Me.inicialesPregunta = Me.Fila("cosumer")
            ' A Search record always closes when answered: the checkbox is forced on and locked,
            ' so GuardarRespuesta appends cerrada = 1.
            If Me.rbnBuscar.Checked Then
                Me.chkCerrar.Checked = True
                Me.chkCerrar.Enabled = False
                Me.lblCerrar.Enabled = False
            End If

            If Me.AllowAnswerEdit Then
                Me.txtTipoRespuesta.Focus()
            End If

            ' Non-administrators cannot save or delete a Search record.
            If Me.userLevel <> "Administrator" And Me.Fila("Record") = "Search" Then
                Me.btnAceptar.Enabled = False
                Me.btnEliminar.Enabled = False
            End If

        Catch ex As Exception
            MessageBox.Show("Anservectvdysu" & ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Makes every field read-only, disables the type radios and disables Accept, so the form only
    ''' displays the row.
    ''' </summary>
    Private Sub BloquearPregunta()

        Me.txtIdPregunta.ReadOnly = True
        'radiobutton
        Me.rbnInsertar.Enabled = False
        Me.rbnActualizar.Enabled = False
        Me.rbnEliminar.Enabled = False
        Me.rbnBuscar.Enabled = False

        Me.txtTipo.ReadOnly = True
        Me.txtDetalle.ReadOnly = True
        Me.txtFecha.ReadOnly = True
        Me.txtHora.ReadOnly = True
        Me.txtIniciales.ReadOnly = True
        Me.txtIdRespuesta.ReadOnly = True
        Me.txtTipoRespuesta.ReadOnly = True
        Me.txtRespuesta.ReadOnly = True
        Me.txtFolio.ReadOnly = True
        Me.btnAceptar.Enabled = False
    End Sub

    ''' <summary>
    ''' Disables the question fields and removes them from the tab order, and leaves only the answer
    ''' ID, answer type and answer text editable.
    ''' </summary>
    Private Sub HabilitarRespuesta()

        Me.txtIdPregunta.Enabled = False
        Me.txtIdPregunta.TabStop = False

        Me.rbnInsertar.Enabled = False
        Me.rbnActualizar.Enabled = False
        Me.rbnEliminar.Enabled = False
        Me.rbnBuscar.Enabled = False

        Me.txtTipo.Enabled = False
        Me.txtTipo.TabStop = False
        Me.txtDetalle.Enabled = False
        Me.txtDetalle.TabStop = False

        Me.txtFecha.ReadOnly = True
        Me.txtFecha.TabStop = False
        Me.txtHora.ReadOnly = True
        Me.txtHora.TabStop = False

        Me.txtIniciales.ReadOnly = True
        Me.txtIniciales.TabStop = False

        Me.txtIdRespuesta.ReadOnly = False
        Me.txtIdRespuesta.Enabled = True

        Me.txtTipoRespuesta.ReadOnly = False
        Me.txtTipoRespuesta.Enabled = True

        Me.txtRespuesta.ReadOnly = False
        Me.txtRespuesta.Enabled = True

        Me.txtFolio.ReadOnly = True
        Me.txtFolio.TabStop = False

        Me.btnAceptar.Enabled = True
    End Sub

    ''' <summary>
    ''' F4 on the answer ID uses the same lookup as the question ID and writes into the answer
    ''' controls.
    ''' </summary>
    Private Sub txtIdRespuesta_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtIdRespuesta.KeyDown

        Dim texto As TextBox
        Dim tA As String
        Dim tB As String

        If e.KeyCode = Keys.F4 Then
            texto = Me.txtIdRespuesta
            tA = texto.Text
            tB = Me.lblDescRespuesta.Text
            Call Me.BuscarPregunta(tA, tB)
            Me.lblDescRespuesta.Text = tB
            texto.Text = tA
        End If
    End Sub

    Private Sub txtIdRespuesta_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIdRespuesta.DoubleClick

        Dim texto As TextBox
        Dim tA As String
        Dim tB As String
        texto = Me.txtIdRespuesta
        tA = texto.Text
        tB = Me.lblDescRespuesta.Text
        Call Me.BuscarPregunta(tA, tB)
        Me.lblDescRespuesta.Text = tB
        texto.Text = tA
    End Sub

    ''' <summary>
    ''' Validates the question, builds a new grilla72 row with defaults, folio, user and timestamp,
    ''' inserts it through the adapter and clears the form.
    ''' </summary>
    Private Sub GuardarPregunta()

        Dim ugndbgvd, sobrer As String
        Dim Nuevoc As String = String.Empty
        Dim nuevoc0 As String = String.Empty
        Dim segundos As String = String.Empty

        ' The new row is detached until Rows.Add, so leaving on a failed validation simply drops
        ' it.
        Me.Fila = Me.dsPreguntas.Tables(0).NewRow
        Me.Fila.BeginEdit()

        ' The description label stands for a resolved ID: empty or the not-found marker means the
        ' ID did not match DATOSoficios.
        If Me.lblDescPregunta.Text = "* Anser not found" Or Me.lblDescPregunta.Text = String.Empty Then
            MessageBox.Show(" must be cargaproyecto", "required field!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.txtIdPregunta.Focus()
            Exit Sub
        End If
        If Trim(Me.txtIdPregunta.Text) = String.Empty OrElse Trim(Me.txtTipo.Text) = String.Empty Then
            MessageBox.Show(" must be idproblema", "required field!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.txtIdPregunta.Focus()
            Exit Sub
        End If
        Dim intCont As Integer
        Dim intCampo As String

        ' Only Boolean and numeric nulls get defaults here; identity columns are skipped so the
        ' database assigns them, and string and date nulls stay null.
        For intCont = 0 To Me.dsPreguntas.Tables(0).Columns.Count - 1

            If Me.Fila.IsNull(intCont) AndAlso Not Me.dsPreguntas.Tables(0).Columns(intCont).AutoIncrement Then
                intCampo = Me.dsPreguntas.Tables(0).Columns(intCont).DataType.ToString

                Select Case intCampo
                    Case "System.Boolean"
                        Me.Fila(intCont) = False
                    Case "System.Byte", "System.Int16"
                        Me.Fila(intCont) = CByte(0)
                    Case "System.Decimal", "System.Double", "System.Int32"
                        Me.Fila(intCont) = 0
                End Select

            End If
        Next

        Me.Fila("cosumer") = Me.userInitials
        Me.Fila("actualvalidar") = Me.userName
        ' Folio is the current maximum plus one; for example a maximum of 41 gives 42.
        Me.Fila("foliofdc") = Me.ObtenerUltimoFolio() + 1
        Me.Fila("field3") = Trim(Me.txtIdPregunta.Text)
        Me.Fila("cargaproyecto") = Trim(Me.lblDescPregunta.Text)
        Me.Fila("solution") = Trim(Me.txtTipo.Text)
        Me.Fila("cte") = Trim(Me.txtDetalle.Text)
        Me.Fila("iduser") = 1
        Me.Fila("Date") = Now.Date

        ' Pads each time part to two digits; for example 9:05:07 becomes "09:05:07".
        If Now.Hour.ToString.Length = 1 Then
            Nuevoc &= "0"
        End If
        If Now.Minute.ToString.Length = 1 Then
            nuevoc0 &= "0"
        End If
        If Now.Second.ToString.Length = 1 Then
            segundos &= "0"
        End If
        Nuevoc = Nuevoc & Now.Hour.ToString
        nuevoc0 = nuevoc0 & Now.Minute.ToString
        segundos = segundos & Now.Second.ToString

        Me.Fila("Hours") = Nuevoc & ":" & nuevoc0 & ":" & segundos

        ' The checked button's name becomes the Record text that CargarDatos later maps back to a
        ' radio button.
        sobrer = Me.rbnTipos(Me.indiceTipo).Name
        Select Case sobrer
            Case "rbnInsertar"
                ugndbgvd = "Insert"
            Case "rbnActualizar"
                ugndbgvd = "Update"
            Case "rbnAdjunto"
                ugndbgvd = "adjunto"
            Case "rbnEliminar"
                ugndbgvd = "Delete"
            Case "rbnBuscar"
                ugndbgvd = "Search"
            Case Else
                ugndbgvd = "Insert"
        End Select


        Me.Fila("Record") = ugndbgvd
        Me.Fila.EndEdit()

        Me.cbPreguntas.DataAdapter = daPreguntas
        Me.dsPreguntas.Tables(0).Rows.Add(Fila)
        ' Update sends the added row with the builder's INSERT; AcceptChanges then marks it
        ' unchanged so a later Update does not send it again.
        daPreguntas.Update(dsPreguntas)

        dsPreguntas.AcceptChanges()

        MessageBox.Show("Saved register! Folio is " & CStr(Me.Fila("foliofdc")))
        Call Me.LimpiarControles()

    End Sub

    ''' <summary>
    ''' Validates the answer and writes it with one UPDATE on plantrabajoc keyed by folio. Returns
    ''' True only when at least one row changed, which lets btnAceptar close the form.
    ''' </summary>
    Private Function GuardarRespuesta() As Boolean

        Dim consulta As String
        Try
            If Me.lblDescRespuesta.Text = "* Anser not found" Or Me.lblDescRespuesta.Text = String.Empty Then
                MessageBox.Show(" must be cargaproyecto", "required field!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.txtIdRespuesta.Focus()
                Return False
            End If

            If Trim(Me.txtIdRespuesta.Text) = String.Empty OrElse Trim(Me.txtTipoRespuesta.Text) = String.Empty Then
                MessageBox.Show(" must be fechatermino", "required field!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.txtIdRespuesta.Focus()
                Return False
            End If

            ' Doubling single quotes keeps text such as O'Neil inside its literal as O''Neil. The
            ' digits in the date pattern are literal, so fechaterminox always gets today's date at
            ' 22:00:00, with separators from the current culture.
            consulta = "update plantrabajoc set   horaterminot = '" & Me.txtIdRespuesta.Text.Trim.Replace("'", "''") & "',fechatermino = '" & Me.lblDescRespuesta.Text.Trim.Replace("'", "''") & "',horaterminox = '" & Me.txtIniciales.Text.Trim.Replace("'", "''") & "',cardiafieste = '" & Me.lblNombreUsuario.Text.Trim.Replace("'", "''") & "',fechaterminox = '" & Format(Now, "yyyy/MM/dd 22:00:00") & "',asuntorespuesta = '" & Me.txtTipoRespuesta.Text.Trim.Replace("'", "''") & "',respuesta = '" & Me.txtRespuesta.Text.Trim.Replace("'", "''") & "'"
            If Me.chkCerrar.Checked Then
                consulta = consulta & ",cerrada = 1"
            End If
            consulta = consulta & " where foliofdc = '" & Me.txtFolio.Text.Trim.Replace("'", "''") & "'"

            ' Zero affected rows means no plantrabajoc row has this folio.
            If SqlHelper.ExecuteNonQuery(consulta, [GLOBAL].CONFIG.CONN_STRING_PASS) = 0 Then
                MessageBox.Show("Register not updated!")
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show("Anservectvdysu" & ex.Message & vbCrLf & ex.StackTrace)
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Repeats the answer-field focus once the form is shown, since focusing a control before the
    ''' form is visible has no effect.
    ''' </summary>
    Private Sub Preguntar_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If Me.primeraActivacion Then
            Me.primeraActivacion = False
            If Me.AllowAnswerEdit Then
                Me.txtTipoRespuesta.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as the question ID, but with no ReadOnly check, because this box is editable
    ''' whenever answers are.
    ''' </summary>
    Private Sub txtIdRespuesta_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIdRespuesta.LostFocus
        Me.lblAyuda.Text = String.Empty
        If IsNumeric(Me.txtIdRespuesta.Text.Trim) = False Then
            Me.lblDescRespuesta.Text = String.Empty
            Exit Sub
        End If
        cmdSql.CommandText = "Select *  from DATOSoficios Where iddato = " & Trim(Me.txtIdRespuesta.Text.Trim)

        Dim Tabla As DataTable = SqlHelper.ExecuteDatatable(cmdSql.CommandText, [GLOBAL].CONFIG.CONN_STRING_PASS)
        Try
            filaDato = Tabla.Rows(0)
            Me.txtIdRespuesta.Text = filaDato("idproblema")
            Me.lblDescRespuesta.Text = filaDato("Descripción del problema")
        Catch ex As Exception
            Me.lblDescRespuesta.Text = "* Anser not found"
        End Try

    End Sub

    ''' <summary>
    ''' Ownership is checked only for Search records: an administrator must be the one who
    ''' registered the question, and anyone else must match the answer's initials.
    ''' </summary>
    Private Sub btnEliminar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEliminar.Click
        If Me.rbnBuscar.Checked Then
            If Me.userLevel = "Administrator" Then
                If Me.userInitials <> Me.inicialesPregunta Then
                    MessageBox.Show("Only the user who registered the question can delete it")
                    Exit Sub
                End If
            ElseIf Me.userInitials <> Me.txtIniciales.Text.Trim Then
                MessageBox.Show("Only the user who answered the question can delete it")
                Exit Sub
            End If
        End If

        ' Any choice other than Cancel deletes the grilla72 row by folio through a parameter on
        ' its own connection.
        If MessageBox.Show("Delete this register?", "Delete", MessageBoxButtons.OKCancel) <> DialogResult.Cancel Then
            Try
                Me.Cursor = Cursors.WaitCursor
                Dim registros As Integer
                Using connBorrar As New SqlConnection([GLOBAL].CONFIG.CONN_STRING_PASS)
                    Using cmdBorrar As New SqlCommand("delete from grilla72 where foliofdc = @foliofdc", connBorrar)
                        cmdBorrar.Parameters.AddWithValue("@foliofdc", Me.txtFolio.Text.Trim)
                        connBorrar.Open()
                        registros = cmdBorrar.ExecuteNonQuery()
                    End Using
                End Using
                ' The cursor is restored on both paths. A zero count only shows a message and the
                ' form still closes; an exception keeps it open.
                Me.Cursor = Cursors.Default
                If registros = 0 Then
                    MessageBox.Show("Register not deleted!")
                End If
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                MessageBox.Show("Anservectvdysu" & ex.Message & vbCrLf & ex.StackTrace)
                Exit Sub
            End Try
            MyBase.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Copies the visible question and answer texts into a Comment dialog and shows it modally.
    ''' CInt needs txtFolio to hold a number, as it does after CargarDatos.
    ''' </summary>
    Private Sub btnComentario_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnComentario.Click

        Dim frmas As Comment = New Comment
        frmas.lblDescPregunta.Text = Me.lblDescPregunta.Text.Trim
        frmas.lblTipo.Text = Me.txtTipo.Text.Trim
        frmas.lblDetalle.Text = Me.txtDetalle.Text.Trim
        frmas.lblDescRespuesta.Text = Me.lblDescRespuesta.Text.Trim
        frmas.lblTipoRespuesta.Text = Me.txtTipoRespuesta.Text.Trim
        frmas.lblRespuesta.Text = Me.txtRespuesta.Text.Trim
        frmas.qFolio = CInt(Me.txtFolio.Text)
        frmas.userInitials = Me.userInitials
        frmas.ShowDialog()
        frmas.Dispose()
    End Sub

    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        ' Disposing the form raises Disposed, which closes oConn2.
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' oConn2 exists only when Load ran in new-question mode, hence the Nothing check.
    ''' </summary>
    Private Sub Preguntar_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oConn2 IsNot Nothing Then
            oConn2.Close()
        End If
    End Sub
End Class
End Namespace
