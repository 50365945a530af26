Namespace Forms
Partial Class Preguntar
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpBotones = New System.Windows.Forms.GroupBox()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.btnEliminar = New System.Windows.Forms.Button()
        Me.btnAceptar = New System.Windows.Forms.Button()
        Me.grpRespuesta = New System.Windows.Forms.GroupBox()
        Me.chkCerrar = New System.Windows.Forms.CheckBox()
        Me.lblCerrar = New System.Windows.Forms.Label()
        Me.lblDescRespuesta = New System.Windows.Forms.Label()
        Me.lblNombreUsuario = New System.Windows.Forms.Label()
        Me.txtRespuesta = New System.Windows.Forms.TextBox()
        Me.txtTipoRespuesta = New System.Windows.Forms.TextBox()
        Me.txtIdRespuesta = New System.Windows.Forms.TextBox()
        Me.txtIniciales = New System.Windows.Forms.TextBox()
        Me.lblDetalleRespuesta = New System.Windows.Forms.Label()
        Me.lblTipoRespuesta = New System.Windows.Forms.Label()
        Me.lblIniciales = New System.Windows.Forms.Label()
        Me.lblIdRespuesta = New System.Windows.Forms.Label()
        Me.txtHora = New System.Windows.Forms.TextBox()
        Me.txtFecha = New System.Windows.Forms.TextBox()
        Me.lblHora = New System.Windows.Forms.Label()
        Me.lblFecha = New System.Windows.Forms.Label()
        Me.grpPregunta = New System.Windows.Forms.GroupBox()
        Me.rbnBuscar = New System.Windows.Forms.RadioButton()
        Me.rbnEliminar = New System.Windows.Forms.RadioButton()
        Me.rbnActualizar = New System.Windows.Forms.RadioButton()
        Me.rbnInsertar = New System.Windows.Forms.RadioButton()
        Me.lblDescPregunta = New System.Windows.Forms.Label()
        Me.txtDetalle = New System.Windows.Forms.TextBox()
        Me.txtTipo = New System.Windows.Forms.TextBox()
        Me.txtIdPregunta = New System.Windows.Forms.TextBox()
        Me.lblDetalle = New System.Windows.Forms.Label()
        Me.lblTipo = New System.Windows.Forms.Label()
        Me.lblOperacion = New System.Windows.Forms.Label()
        Me.lblIdPregunta = New System.Windows.Forms.Label()
        Me.lblFolio = New System.Windows.Forms.Label()
        Me.txtFolio = New System.Windows.Forms.TextBox()
        Me.lblAyuda = New System.Windows.Forms.Label()
        Me.lblCapturo = New System.Windows.Forms.Label()
        Me.lblUsuarioCaptura = New System.Windows.Forms.Label()
        Me.btnComentario = New System.Windows.Forms.Button()
        Me.grpBotones.SuspendLayout()
        Me.grpRespuesta.SuspendLayout()
        Me.grpPregunta.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpBotones
        '
        Me.grpBotones.Controls.Add(Me.btnCancelar)
        Me.grpBotones.Controls.Add(Me.btnEliminar)
        Me.grpBotones.Controls.Add(Me.btnAceptar)
        Me.grpBotones.Location = New System.Drawing.Point(379, 509)
        Me.grpBotones.Name = "grpBotones"
        Me.grpBotones.Size = New System.Drawing.Size(248, 44)
        Me.grpBotones.TabIndex = 2
        Me.grpBotones.TabStop = False
        '
        'btnCancelar
        '
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancelar.Location = New System.Drawing.Point(165, 12)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(80, 24)
        Me.btnCancelar.TabIndex = 2
        Me.btnCancelar.Text = "&Cancelar"
        '
        'btnEliminar
        '
        Me.btnEliminar.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEliminar.Location = New System.Drawing.Point(85, 12)
        Me.btnEliminar.Name = "btnEliminar"
        Me.btnEliminar.Size = New System.Drawing.Size(80, 24)
        Me.btnEliminar.TabIndex = 1
        Me.btnEliminar.Text = "&Eliminar"
        '
        'btnAceptar
        '
        Me.btnAceptar.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAceptar.Location = New System.Drawing.Point(5, 12)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Size = New System.Drawing.Size(80, 24)
        Me.btnAceptar.TabIndex = 0
        Me.btnAceptar.Text = "&Aceptar"
        '
        'grpRespuesta
        '
        Me.grpRespuesta.Controls.Add(Me.chkCerrar)
        Me.grpRespuesta.Controls.Add(Me.lblCerrar)
        Me.grpRespuesta.Controls.Add(Me.lblDescRespuesta)
        Me.grpRespuesta.Controls.Add(Me.lblNombreUsuario)
        Me.grpRespuesta.Controls.Add(Me.txtRespuesta)
        Me.grpRespuesta.Controls.Add(Me.txtTipoRespuesta)
        Me.grpRespuesta.Controls.Add(Me.txtIdRespuesta)
        Me.grpRespuesta.Controls.Add(Me.txtIniciales)
        Me.grpRespuesta.Controls.Add(Me.lblDetalleRespuesta)
        Me.grpRespuesta.Controls.Add(Me.lblTipoRespuesta)
        Me.grpRespuesta.Controls.Add(Me.lblIniciales)
        Me.grpRespuesta.Controls.Add(Me.lblIdRespuesta)
        Me.grpRespuesta.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpRespuesta.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpRespuesta.Location = New System.Drawing.Point(3, 270)
        Me.grpRespuesta.Name = "grpRespuesta"
        Me.grpRespuesta.Size = New System.Drawing.Size(624, 240)
        Me.grpRespuesta.TabIndex = 0
        Me.grpRespuesta.TabStop = False
        Me.grpRespuesta.Text = "Respuesta"
        '
        'chkCerrar
        '
        Me.chkCerrar.Location = New System.Drawing.Point(117, 206)
        Me.chkCerrar.Name = "chkCerrar"
        Me.chkCerrar.TabIndex = 21
        '
        'lblCerrar
        '
        Me.lblCerrar.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblCerrar.Location = New System.Drawing.Point(16, 200)
        Me.lblCerrar.Name = "lblCerrar"
        Me.lblCerrar.Size = New System.Drawing.Size(92, 32)
        Me.lblCerrar.TabIndex = 20
        Me.lblCerrar.Text = "Cerrar pregunta:"
        '
        'lblDescRespuesta
        '
        Me.lblDescRespuesta.AutoSize = True
        Me.lblDescRespuesta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblDescRespuesta.Location = New System.Drawing.Point(208, 56)
        Me.lblDescRespuesta.Name = "lblDescRespuesta"
        Me.lblDescRespuesta.Size = New System.Drawing.Size(11, 17)
        Me.lblDescRespuesta.TabIndex = 19
        Me.lblDescRespuesta.Text = "-"
        '
        'lblNombreUsuario
        '
        Me.lblNombreUsuario.AutoSize = True
        Me.lblNombreUsuario.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblNombreUsuario.Location = New System.Drawing.Point(208, 26)
        Me.lblNombreUsuario.Name = "lblNombreUsuario"
        Me.lblNombreUsuario.Size = New System.Drawing.Size(11, 17)
        Me.lblNombreUsuario.TabIndex = 18
        Me.lblNombreUsuario.Text = "-"
        '
        'txtRespuesta
        '
        Me.txtRespuesta.Location = New System.Drawing.Point(117, 111)
        Me.txtRespuesta.MaxLength = 1000
        Me.txtRespuesta.Multiline = True
        Me.txtRespuesta.Name = "txtRespuesta"
        Me.txtRespuesta.Size = New System.Drawing.Size(484, 89)
        Me.txtRespuesta.TabIndex = 2
        Me.txtRespuesta.Text = ""
        '
        'txtTipoRespuesta
        '
        Me.txtTipoRespuesta.Location = New System.Drawing.Point(117, 81)
        Me.txtTipoRespuesta.Name = "txtTipoRespuesta"
        Me.txtTipoRespuesta.Size = New System.Drawing.Size(484, 21)
        Me.txtTipoRespuesta.TabIndex = 1
        Me.txtTipoRespuesta.Text = ""
        '
        'txtIdRespuesta
        '
        Me.txtIdRespuesta.Location = New System.Drawing.Point(117, 54)
        Me.txtIdRespuesta.Name = "txtIdRespuesta"
        Me.txtIdRespuesta.Size = New System.Drawing.Size(80, 21)
        Me.txtIdRespuesta.TabIndex = 0
        Me.txtIdRespuesta.Text = ""
        '
        'txtIniciales
        '
        Me.txtIniciales.Location = New System.Drawing.Point(117, 24)
        Me.txtIniciales.Name = "txtIniciales"
        Me.txtIniciales.Size = New System.Drawing.Size(80, 21)
        Me.txtIniciales.TabIndex = 12
        Me.txtIniciales.Text = ""
        '
        'lblDetalleRespuesta
        '
        Me.lblDetalleRespuesta.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblDetalleRespuesta.Location = New System.Drawing.Point(12, 109)
        Me.lblDetalleRespuesta.Name = "lblDetalleRespuesta"
        Me.lblDetalleRespuesta.Size = New System.Drawing.Size(92, 20)
        Me.lblDetalleRespuesta.TabIndex = 7
        Me.lblDetalleRespuesta.Text = "Detalle:"
        '
        'lblTipoRespuesta
        '
        Me.lblTipoRespuesta.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblTipoRespuesta.Location = New System.Drawing.Point(12, 81)
        Me.lblTipoRespuesta.Name = "lblTipoRespuesta"
        Me.lblTipoRespuesta.Size = New System.Drawing.Size(92, 20)
        Me.lblTipoRespuesta.TabIndex = 6
        Me.lblTipoRespuesta.Text = "Tipo"
        '
        'lblIniciales
        '
        Me.lblIniciales.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblIniciales.Location = New System.Drawing.Point(12, 25)
        Me.lblIniciales.Name = "lblIniciales"
        Me.lblIniciales.Size = New System.Drawing.Size(91, 20)
        Me.lblIniciales.TabIndex = 5
        Me.lblIniciales.Text = "Iniciales:"
        '
        'lblIdRespuesta
        '
        Me.lblIdRespuesta.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblIdRespuesta.Location = New System.Drawing.Point(12, 53)
        Me.lblIdRespuesta.Name = "lblIdRespuesta"
        Me.lblIdRespuesta.Size = New System.Drawing.Size(92, 20)
        Me.lblIdRespuesta.TabIndex = 4
        Me.lblIdRespuesta.Text = "Clave:"
        '
        'txtHora
        '
        Me.txtHora.Location = New System.Drawing.Point(543, 207)
        Me.txtHora.Name = "txtHora"
        Me.txtHora.Size = New System.Drawing.Size(56, 21)
        Me.txtHora.TabIndex = 15
        Me.txtHora.Text = ""
        '
        'txtFecha
        '
        Me.txtFecha.Location = New System.Drawing.Point(407, 207)
        Me.txtFecha.Name = "txtFecha"
        Me.txtFecha.Size = New System.Drawing.Size(80, 21)
        Me.txtFecha.TabIndex = 14
        Me.txtFecha.Text = ""
        '
        'lblHora
        '
        Me.lblHora.AutoSize = True
        Me.lblHora.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblHora.Location = New System.Drawing.Point(504, 209)
        Me.lblHora.Name = "lblHora"
        Me.lblHora.Size = New System.Drawing.Size(33, 17)
        Me.lblHora.TabIndex = 9
        Me.lblHora.Text = "Hora:"
        '
        'lblFecha
        '
        Me.lblFecha.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblFecha.Location = New System.Drawing.Point(359, 207)
        Me.lblFecha.Name = "lblFecha"
        Me.lblFecha.Size = New System.Drawing.Size(46, 20)
        Me.lblFecha.TabIndex = 8
        Me.lblFecha.Text = "Fecha:"
        '
        'grpPregunta
        '
        Me.grpPregunta.Controls.Add(Me.rbnBuscar)
        Me.grpPregunta.Controls.Add(Me.rbnEliminar)
        Me.grpPregunta.Controls.Add(Me.rbnActualizar)
        Me.grpPregunta.Controls.Add(Me.rbnInsertar)
        Me.grpPregunta.Controls.Add(Me.lblDescPregunta)
        Me.grpPregunta.Controls.Add(Me.txtDetalle)
        Me.grpPregunta.Controls.Add(Me.txtTipo)
        Me.grpPregunta.Controls.Add(Me.txtIdPregunta)
        Me.grpPregunta.Controls.Add(Me.lblDetalle)
        Me.grpPregunta.Controls.Add(Me.lblTipo)
        Me.grpPregunta.Controls.Add(Me.lblOperacion)
        Me.grpPregunta.Controls.Add(Me.lblIdPregunta)
        Me.grpPregunta.Controls.Add(Me.lblFecha)
        Me.grpPregunta.Controls.Add(Me.lblHora)
        Me.grpPregunta.Controls.Add(Me.txtHora)
        Me.grpPregunta.Controls.Add(Me.txtFecha)
        Me.grpPregunta.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpPregunta.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpPregunta.Location = New System.Drawing.Point(4, 34)
        Me.grpPregunta.Name = "grpPregunta"
        Me.grpPregunta.Size = New System.Drawing.Size(623, 232)
        Me.grpPregunta.TabIndex = 2
        Me.grpPregunta.TabStop = False
        Me.grpPregunta.Text = "Pregunta"
        '
        'rbnBuscar
        '
        Me.rbnBuscar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnBuscar.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rbnBuscar.Location = New System.Drawing.Point(401, 52)
        Me.rbnBuscar.Name = "rbnBuscar"
        Me.rbnBuscar.Size = New System.Drawing.Size(175, 20)
        Me.rbnBuscar.TabIndex = 5
        Me.rbnBuscar.Text = "Búsqueda"
        '
        'rbnEliminar
        '
        Me.rbnEliminar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnEliminar.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rbnEliminar.Location = New System.Drawing.Point(301, 52)
        Me.rbnEliminar.Name = "rbnEliminar"
        Me.rbnEliminar.Size = New System.Drawing.Size(88, 20)
        Me.rbnEliminar.TabIndex = 4
        Me.rbnEliminar.Text = "Baja"
        '
        'rbnActualizar
        '
        Me.rbnActualizar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnActualizar.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rbnActualizar.Location = New System.Drawing.Point(204, 52)
        Me.rbnActualizar.Name = "rbnActualizar"
        Me.rbnActualizar.Size = New System.Drawing.Size(92, 20)
        Me.rbnActualizar.TabIndex = 2
        Me.rbnActualizar.Text = "Cambio"
        '
        'rbnInsertar
        '
        Me.rbnInsertar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbnInsertar.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rbnInsertar.Location = New System.Drawing.Point(120, 52)
        Me.rbnInsertar.Name = "rbnInsertar"
        Me.rbnInsertar.Size = New System.Drawing.Size(76, 20)
        Me.rbnInsertar.TabIndex = 1
        Me.rbnInsertar.Text = "Alta"
        '
        'lblDescPregunta
        '
        Me.lblDescPregunta.AutoSize = True
        Me.lblDescPregunta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblDescPregunta.Location = New System.Drawing.Point(208, 24)
        Me.lblDescPregunta.Name = "lblDescPregunta"
        Me.lblDescPregunta.Size = New System.Drawing.Size(11, 17)
        Me.lblDescPregunta.TabIndex = 17
        Me.lblDescPregunta.Text = "-"
        '
        'txtDetalle
        '
        Me.txtDetalle.Location = New System.Drawing.Point(117, 107)
        Me.txtDetalle.MaxLength = 1000
        Me.txtDetalle.Multiline = True
        Me.txtDetalle.Name = "txtDetalle"
        Me.txtDetalle.Size = New System.Drawing.Size(484, 89)
        Me.txtDetalle.TabIndex = 7
        Me.txtDetalle.Text = ""
        '
        'txtTipo
        '
        Me.txtTipo.Location = New System.Drawing.Point(117, 79)
        Me.txtTipo.Name = "txtTipo"
        Me.txtTipo.Size = New System.Drawing.Size(484, 21)
        Me.txtTipo.TabIndex = 6
        Me.txtTipo.Text = ""
        '
        'txtIdPregunta
        '
        Me.txtIdPregunta.Location = New System.Drawing.Point(117, 22)
        Me.txtIdPregunta.Name = "txtIdPregunta"
        Me.txtIdPregunta.Size = New System.Drawing.Size(80, 21)
        Me.txtIdPregunta.TabIndex = 0
        Me.txtIdPregunta.Text = ""
        '
        'lblDetalle
        '
        Me.lblDetalle.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblDetalle.Location = New System.Drawing.Point(12, 108)
        Me.lblDetalle.Name = "lblDetalle"
        Me.lblDetalle.Size = New System.Drawing.Size(92, 20)
        Me.lblDetalle.TabIndex = 3
        Me.lblDetalle.Text = "Detalle:"
        '
        'lblTipo
        '
        Me.lblTipo.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblTipo.Location = New System.Drawing.Point(12, 80)
        Me.lblTipo.Name = "lblTipo"
        Me.lblTipo.Size = New System.Drawing.Size(92, 20)
        Me.lblTipo.TabIndex = 2
        Me.lblTipo.Text = "Tipo"
        '
        'lblOperacion
        '
        Me.lblOperacion.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblOperacion.Location = New System.Drawing.Point(12, 52)
        Me.lblOperacion.Name = "lblOperacion"
        Me.lblOperacion.Size = New System.Drawing.Size(104, 20)
        Me.lblOperacion.TabIndex = 1
        Me.lblOperacion.Text = "Operación:"
        '
        'lblIdPregunta
        '
        Me.lblIdPregunta.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.lblIdPregunta.Location = New System.Drawing.Point(12, 24)
        Me.lblIdPregunta.Name = "lblIdPregunta"
        Me.lblIdPregunta.Size = New System.Drawing.Size(92, 20)
        Me.lblIdPregunta.TabIndex = 0
        Me.lblIdPregunta.Text = "Clave:"
        '
        'lblFolio
        '
        Me.lblFolio.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFolio.Location = New System.Drawing.Point(18, 12)
        Me.lblFolio.Name = "lblFolio"
        Me.lblFolio.Size = New System.Drawing.Size(44, 20)
        Me.lblFolio.TabIndex = 3
        Me.lblFolio.Text = "Folio:"
        '
        'txtFolio
        '
        Me.txtFolio.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFolio.Location = New System.Drawing.Point(120, 11)
        Me.txtFolio.Name = "txtFolio"
        Me.txtFolio.Size = New System.Drawing.Size(80, 21)
        Me.txtFolio.TabIndex = 11
        Me.txtFolio.Text = ""
        '
        'lblAyuda
        '
        Me.lblAyuda.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAyuda.Location = New System.Drawing.Point(7, 520)
        Me.lblAyuda.Name = "lblAyuda"
        Me.lblAyuda.Size = New System.Drawing.Size(263, 23)
        Me.lblAyuda.TabIndex = 12
        '
        'lblCapturo
        '
        Me.lblCapturo.AutoSize = True
        Me.lblCapturo.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCapturo.Location = New System.Drawing.Point(244, 12)
        Me.lblCapturo.Name = "lblCapturo"
        Me.lblCapturo.Size = New System.Drawing.Size(80, 17)
        Me.lblCapturo.TabIndex = 13
        Me.lblCapturo.Text = "Capturó:"
        '
        'lblUsuarioCaptura
        '
        Me.lblUsuarioCaptura.AutoSize = True
        Me.lblUsuarioCaptura.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUsuarioCaptura.Location = New System.Drawing.Point(328, 12)
        Me.lblUsuarioCaptura.Name = "lblUsuarioCaptura"
        Me.lblUsuarioCaptura.Size = New System.Drawing.Size(11, 17)
        Me.lblUsuarioCaptura.TabIndex = 14
        Me.lblUsuarioCaptura.Text = "-"
        '
        'btnComentario
        '
        Me.btnComentario.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnComentario.Location = New System.Drawing.Point(282, 515)
        Me.btnComentario.Name = "btnComentario"
        Me.btnComentario.Size = New System.Drawing.Size(94, 36)
        Me.btnComentario.TabIndex = 1
        Me.btnComentario.Text = "Comentarios"
        '
        'Preguntar
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(630, 556)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnComentario)
        Me.Controls.Add(Me.lblUsuarioCaptura)
        Me.Controls.Add(Me.lblCapturo)
        Me.Controls.Add(Me.lblAyuda)
        Me.Controls.Add(Me.lblFolio)
        Me.Controls.Add(Me.grpRespuesta)
        Me.Controls.Add(Me.grpBotones)
        Me.Controls.Add(Me.grpPregunta)
        Me.Controls.Add(Me.txtFolio)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Name = "Preguntar"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Preguntar"
        Me.grpBotones.ResumeLayout(False)
        Me.grpRespuesta.ResumeLayout(False)
        Me.grpPregunta.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grpBotones As System.Windows.Forms.GroupBox
    Friend WithEvents lblIdPregunta As System.Windows.Forms.Label
    Friend WithEvents lblOperacion As System.Windows.Forms.Label
    Friend WithEvents lblTipo As System.Windows.Forms.Label
    Friend WithEvents lblDetalle As System.Windows.Forms.Label
    Friend WithEvents lblDetalleRespuesta As System.Windows.Forms.Label
    Friend WithEvents lblTipoRespuesta As System.Windows.Forms.Label
    Friend WithEvents lblIniciales As System.Windows.Forms.Label
    Friend WithEvents lblIdRespuesta As System.Windows.Forms.Label
    Friend WithEvents lblFecha As System.Windows.Forms.Label
    Friend WithEvents lblHora As System.Windows.Forms.Label
    Friend WithEvents txtIdPregunta As System.Windows.Forms.TextBox
    Friend WithEvents txtFolio As System.Windows.Forms.TextBox
    Friend WithEvents rbnInsertar As System.Windows.Forms.RadioButton
    Friend WithEvents rbnActualizar As System.Windows.Forms.RadioButton
    Friend WithEvents rbnEliminar As System.Windows.Forms.RadioButton
    Friend WithEvents rbnBuscar As System.Windows.Forms.RadioButton
    Friend WithEvents btnAceptar As System.Windows.Forms.Button
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents txtIniciales As System.Windows.Forms.TextBox
    Friend WithEvents txtIdRespuesta As System.Windows.Forms.TextBox
    Friend WithEvents txtFecha As System.Windows.Forms.TextBox
    Friend WithEvents txtHora As System.Windows.Forms.TextBox
    Friend WithEvents txtTipo As System.Windows.Forms.TextBox
    Friend WithEvents txtDetalle As System.Windows.Forms.TextBox
    Friend WithEvents lblDescPregunta As System.Windows.Forms.Label
    Friend WithEvents lblNombreUsuario As System.Windows.Forms.Label
    Friend WithEvents lblDescRespuesta As System.Windows.Forms.Label
    Friend WithEvents grpRespuesta As System.Windows.Forms.GroupBox
    Friend WithEvents grpPregunta As System.Windows.Forms.GroupBox
    Friend WithEvents lblFolio As System.Windows.Forms.Label
    Friend WithEvents txtRespuesta As System.Windows.Forms.TextBox
    Friend WithEvents txtTipoRespuesta As System.Windows.Forms.TextBox
    Friend WithEvents lblAyuda As System.Windows.Forms.Label
    Friend WithEvents btnEliminar As System.Windows.Forms.Button
    Friend WithEvents lblCerrar As System.Windows.Forms.Label
    Friend WithEvents chkCerrar As System.Windows.Forms.CheckBox
    Friend WithEvents lblCapturo As System.Windows.Forms.Label
    Friend WithEvents lblUsuarioCaptura As System.Windows.Forms.Label
    Friend WithEvents btnComentario As System.Windows.Forms.Button
End Class
End Namespace
