Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xSYSALIX370010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xSYSALIX370010))
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItemGuardar = New DevExpress.XtraBars.BarButtonItem()
        Me.PanelControlEstandar = New DevExpress.XtraEditors.PanelControl()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.TextEditSP = New DevExpress.XtraEditors.TextEdit()
        Me.TextEditFuncion = New DevExpress.XtraEditors.TextEdit()
        Me.TextEditPaquete = New DevExpress.XtraEditors.TextEdit()
        Me.txtUsuario = New DevExpress.XtraEditors.TextEdit()
        Me.txtNombreServicio = New DevExpress.XtraEditors.TextEdit()
        Me.txtPuerto = New DevExpress.XtraEditors.TextEdit()
        Me.txtservidor = New DevExpress.XtraEditors.TextEdit()
        Me.txtpassword = New DevExpress.XtraEditors.TextEdit()
        Me.DBComboBoxEdit = New DevExpress.XtraEditors.TextEdit()
        Me.txtProtocolo = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.TipoComprobanteComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItemServidor1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemPassword1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemPuerto = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemServicio = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemBasedeDatos1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItemProtocolo = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.btnvalidar = New DevExpress.XtraEditors.SimpleButton()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.LayoutControl2 = New DevExpress.XtraLayout.LayoutControl()
        Me.ProyectosLookUpEdit1 = New DevExpress.XtraEditors.LookUpEdit()
        Me.TextEditLicencia = New DevExpress.XtraEditors.TextEdit()
        Me.CheckEditMultiEmpresa = New DevExpress.XtraEditors.CheckEdit()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem8 = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControlEstandar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControlEstandar.SuspendLayout()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.TextEditSP.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditFuncion.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditPaquete.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtUsuario.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNombreServicio.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPuerto.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtservidor.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtpassword.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DBComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtProtocolo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TipoComprobanteComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemServidor1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemPassword1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemPuerto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemServicio, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemBasedeDatos1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemProtocolo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl2.SuspendLayout()
        CType(Me.ProyectosLookUpEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEditLicencia.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEditMultiEmpresa.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarButtonItemGuardar})
        Me.RibbonControl.LargeImages = Me.ImageCollection1
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(693, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.PanelControl1)
        Me.ClientPanel.Controls.Add(Me.btnvalidar)
        Me.ClientPanel.Controls.Add(Me.PanelControlEstandar)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(693, 347)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png")
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Herramientas"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItemGuardar)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Opciones"
        '
        'BarButtonItemGuardar
        '
        Me.BarButtonItemGuardar.Caption = "Guardar"
        Me.BarButtonItemGuardar.Id = 9
        Me.BarButtonItemGuardar.ImageOptions.LargeImageIndex = 0
        Me.BarButtonItemGuardar.Name = "BarButtonItemGuardar"
        Me.BarButtonItemGuardar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'PanelControlEstandar
        '
        Me.PanelControlEstandar.Controls.Add(Me.LayoutControl1)
        Me.PanelControlEstandar.Location = New System.Drawing.Point(4, 10)
        Me.PanelControlEstandar.Name = "PanelControlEstandar"
        Me.PanelControlEstandar.Size = New System.Drawing.Size(350, 285)
        Me.PanelControlEstandar.TabIndex = 73
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.TextEditSP)
        Me.LayoutControl1.Controls.Add(Me.TextEditFuncion)
        Me.LayoutControl1.Controls.Add(Me.TextEditPaquete)
        Me.LayoutControl1.Controls.Add(Me.txtUsuario)
        Me.LayoutControl1.Controls.Add(Me.txtNombreServicio)
        Me.LayoutControl1.Controls.Add(Me.txtPuerto)
        Me.LayoutControl1.Controls.Add(Me.txtservidor)
        Me.LayoutControl1.Controls.Add(Me.txtpassword)
        Me.LayoutControl1.Controls.Add(Me.DBComboBoxEdit)
        Me.LayoutControl1.Controls.Add(Me.txtProtocolo)
        Me.LayoutControl1.Controls.Add(Me.TipoComprobanteComboBoxEdit)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(2, 2)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(346, 281)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'TextEditSP
        '
        Me.TextEditSP.Location = New System.Drawing.Point(125, 247)
        Me.TextEditSP.MenuManager = Me.RibbonControl
        Me.TextEditSP.Name = "TextEditSP"
        Me.TextEditSP.Size = New System.Drawing.Size(214, 20)
        Me.TextEditSP.StyleController = Me.LayoutControl1
        Me.TextEditSP.TabIndex = 12
        '
        'TextEditFuncion
        '
        Me.TextEditFuncion.Location = New System.Drawing.Point(125, 223)
        Me.TextEditFuncion.MenuManager = Me.RibbonControl
        Me.TextEditFuncion.Name = "TextEditFuncion"
        Me.TextEditFuncion.Size = New System.Drawing.Size(214, 20)
        Me.TextEditFuncion.StyleController = Me.LayoutControl1
        Me.TextEditFuncion.TabIndex = 11
        '
        'TextEditPaquete
        '
        Me.TextEditPaquete.Location = New System.Drawing.Point(125, 199)
        Me.TextEditPaquete.MenuManager = Me.RibbonControl
        Me.TextEditPaquete.Name = "TextEditPaquete"
        Me.TextEditPaquete.Size = New System.Drawing.Size(214, 20)
        Me.TextEditPaquete.StyleController = Me.LayoutControl1
        Me.TextEditPaquete.TabIndex = 10
        '
        'txtUsuario
        '
        Me.txtUsuario.Location = New System.Drawing.Point(125, 127)
        Me.txtUsuario.MenuManager = Me.RibbonControl
        Me.txtUsuario.Name = "txtUsuario"
        Me.txtUsuario.Size = New System.Drawing.Size(214, 20)
        Me.txtUsuario.StyleController = Me.LayoutControl1
        Me.txtUsuario.TabIndex = 6
        '
        'txtNombreServicio
        '
        Me.txtNombreServicio.Location = New System.Drawing.Point(125, 79)
        Me.txtNombreServicio.MenuManager = Me.RibbonControl
        Me.txtNombreServicio.Name = "txtNombreServicio"
        Me.txtNombreServicio.Size = New System.Drawing.Size(214, 20)
        Me.txtNombreServicio.StyleController = Me.LayoutControl1
        Me.txtNombreServicio.TabIndex = 3
        '
        'txtPuerto
        '
        Me.txtPuerto.Location = New System.Drawing.Point(125, 55)
        Me.txtPuerto.Name = "txtPuerto"
        Me.txtPuerto.Size = New System.Drawing.Size(214, 20)
        Me.txtPuerto.StyleController = Me.LayoutControl1
        Me.txtPuerto.TabIndex = 2
        '
        'txtservidor
        '
        Me.txtservidor.Location = New System.Drawing.Point(125, 7)
        Me.txtservidor.Name = "txtservidor"
        Me.txtservidor.Size = New System.Drawing.Size(214, 20)
        Me.txtservidor.StyleController = Me.LayoutControl1
        Me.txtservidor.TabIndex = 0
        '
        'txtpassword
        '
        Me.txtpassword.Location = New System.Drawing.Point(125, 151)
        Me.txtpassword.Name = "txtpassword"
        Me.txtpassword.Properties.UseSystemPasswordChar = True
        Me.txtpassword.Size = New System.Drawing.Size(214, 20)
        Me.txtpassword.StyleController = Me.LayoutControl1
        Me.txtpassword.TabIndex = 7
        '
        'DBComboBoxEdit
        '
        Me.DBComboBoxEdit.Location = New System.Drawing.Point(125, 103)
        Me.DBComboBoxEdit.MenuManager = Me.RibbonControl
        Me.DBComboBoxEdit.Name = "DBComboBoxEdit"
        Me.DBComboBoxEdit.Size = New System.Drawing.Size(214, 20)
        Me.DBComboBoxEdit.StyleController = Me.LayoutControl1
        Me.DBComboBoxEdit.TabIndex = 4
        '
        'txtProtocolo
        '
        Me.txtProtocolo.EditValue = "TCP"
        Me.txtProtocolo.Location = New System.Drawing.Point(125, 31)
        Me.txtProtocolo.Name = "txtProtocolo"
        Me.txtProtocolo.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.txtProtocolo.Properties.Items.AddRange(New Object() {"TCP", "TCPS", "IPC", "NMP"})
        Me.txtProtocolo.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.txtProtocolo.Size = New System.Drawing.Size(214, 20)
        Me.txtProtocolo.StyleController = Me.LayoutControl1
        Me.txtProtocolo.TabIndex = 1
        '
        'TipoComprobanteComboBoxEdit
        '
        Me.TipoComprobanteComboBoxEdit.EditValue = "PROVEEDOR"
        Me.TipoComprobanteComboBoxEdit.Location = New System.Drawing.Point(125, 175)
        Me.TipoComprobanteComboBoxEdit.MenuManager = Me.RibbonControl
        Me.TipoComprobanteComboBoxEdit.Name = "TipoComprobanteComboBoxEdit"
        Me.TipoComprobanteComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.TipoComprobanteComboBoxEdit.Properties.Items.AddRange(New Object() {"PROVEEDOR", "ACREEDOR", "CLIENTE"})
        Me.TipoComprobanteComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.TipoComprobanteComboBoxEdit.Size = New System.Drawing.Size(214, 20)
        Me.TipoComprobanteComboBoxEdit.StyleController = Me.LayoutControl1
        Me.TipoComprobanteComboBoxEdit.TabIndex = 9
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItemServidor1, Me.LayoutControlItemPassword1, Me.LayoutControlItemPuerto, Me.LayoutControlItemServicio, Me.LayoutControlItemBasedeDatos1, Me.LayoutControlItemProtocolo, Me.LayoutControlItem4, Me.LayoutControlItem2, Me.LayoutControlItem1, Me.LayoutControlItem3, Me.LayoutControlItem5})
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.Padding = New DevExpress.XtraLayout.Utils.Padding(5, 5, 5, 5)
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(346, 281)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItemServidor1
        '
        Me.LayoutControlItemServidor1.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItemServidor1.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItemServidor1.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItemServidor1.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItemServidor1.Control = Me.txtservidor
        Me.LayoutControlItemServidor1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItemServidor1.Name = "LayoutControlItemServidor1"
        Me.LayoutControlItemServidor1.Size = New System.Drawing.Size(336, 24)
        Me.LayoutControlItemServidor1.Text = "Servidor:"
        Me.LayoutControlItemServidor1.TextSize = New System.Drawing.Size(115, 13)
        '
        'LayoutControlItemPassword1
        '
        Me.LayoutControlItemPassword1.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItemPassword1.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItemPassword1.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItemPassword1.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItemPassword1.Control = Me.txtpassword
        Me.LayoutControlItemPassword1.Location = New System.Drawing.Point(0, 144)
        Me.LayoutControlItemPassword1.Name = "LayoutControlItemPassword1"
        Me.LayoutControlItemPassword1.Size = New System.Drawing.Size(336, 24)
        Me.LayoutControlItemPassword1.Text = "Password:"
        Me.LayoutControlItemPassword1.TextSize = New System.Drawing.Size(115, 13)
        '
        'LayoutControlItemPuerto
        '
        Me.LayoutControlItemPuerto.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItemPuerto.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItemPuerto.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItemPuerto.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItemPuerto.Control = Me.txtPuerto
        Me.LayoutControlItemPuerto.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItemPuerto.Name = "LayoutControlItemPuerto"
        Me.LayoutControlItemPuerto.Size = New System.Drawing.Size(336, 24)
        Me.LayoutControlItemPuerto.Text = "Puerto:"
        Me.LayoutControlItemPuerto.TextSize = New System.Drawing.Size(115, 13)
        '
        'LayoutControlItemServicio
        '
        Me.LayoutControlItemServicio.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItemServicio.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItemServicio.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItemServicio.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItemServicio.Control = Me.txtNombreServicio
        Me.LayoutControlItemServicio.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItemServicio.Name = "LayoutControlItemServicio"
        Me.LayoutControlItemServicio.Size = New System.Drawing.Size(336, 24)
        Me.LayoutControlItemServicio.Text = "Nombre del Servicio:"
        Me.LayoutControlItemServicio.TextSize = New System.Drawing.Size(115, 13)
        '
        'LayoutControlItemBasedeDatos1
        '
        Me.LayoutControlItemBasedeDatos1.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItemBasedeDatos1.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItemBasedeDatos1.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItemBasedeDatos1.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItemBasedeDatos1.Control = Me.DBComboBoxEdit
        Me.LayoutControlItemBasedeDatos1.Location = New System.Drawing.Point(0, 96)
        Me.LayoutControlItemBasedeDatos1.Name = "LayoutControlItemBasedeDatos1"
        Me.LayoutControlItemBasedeDatos1.Size = New System.Drawing.Size(336, 24)
        Me.LayoutControlItemBasedeDatos1.Text = "Base de datos:"
        Me.LayoutControlItemBasedeDatos1.TextSize = New System.Drawing.Size(115, 13)
        '
        'LayoutControlItemProtocolo
        '
        Me.LayoutControlItemProtocolo.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItemProtocolo.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItemProtocolo.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItemProtocolo.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItemProtocolo.Control = Me.txtProtocolo
        Me.LayoutControlItemProtocolo.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItemProtocolo.Name = "LayoutControlItemProtocolo"
        Me.LayoutControlItemProtocolo.Size = New System.Drawing.Size(336, 24)
        Me.LayoutControlItemProtocolo.Text = "Protocolo:"
        Me.LayoutControlItemProtocolo.TextSize = New System.Drawing.Size(115, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItem4.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem4.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem4.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem4.Control = Me.txtUsuario
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 120)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(336, 24)
        Me.LayoutControlItem4.Text = "Usuario:"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(115, 13)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItem2.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem2.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem2.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem2.Control = Me.TipoComprobanteComboBoxEdit
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 168)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(336, 24)
        Me.LayoutControlItem2.Text = "Tipo Comprobante:"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(115, 13)
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItem1.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem1.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem1.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem1.Control = Me.TextEditPaquete
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 192)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(336, 24)
        Me.LayoutControlItem1.Text = "Paquete:"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(115, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItem3.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem3.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem3.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem3.Control = Me.TextEditFuncion
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 216)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(336, 24)
        Me.LayoutControlItem3.Text = "Funcion Principal:"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(115, 13)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItem5.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem5.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem5.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem5.Control = Me.TextEditSP
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 240)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(336, 31)
        Me.LayoutControlItem5.Text = "Procedimiento:"
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(115, 13)
        '
        'btnvalidar
        '
        Me.btnvalidar.Appearance.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnvalidar.Appearance.Options.UseFont = True
        Me.btnvalidar.ImageOptions.Image = CType(resources.GetObject("btnvalidar.ImageOptions.Image"), System.Drawing.Image)
        Me.btnvalidar.Location = New System.Drawing.Point(220, 301)
        Me.btnvalidar.Name = "btnvalidar"
        Me.btnvalidar.Size = New System.Drawing.Size(136, 40)
        Me.btnvalidar.TabIndex = 74
        Me.btnvalidar.Text = "Probar Conexion"
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "save_32x32.png")
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.LayoutControl2)
        Me.PanelControl1.Location = New System.Drawing.Point(369, 11)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(313, 148)
        Me.PanelControl1.TabIndex = 75
        '
        'LayoutControl2
        '
        Me.LayoutControl2.Controls.Add(Me.ProyectosLookUpEdit1)
        Me.LayoutControl2.Controls.Add(Me.TextEditLicencia)
        Me.LayoutControl2.Controls.Add(Me.CheckEditMultiEmpresa)
        Me.LayoutControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl2.Location = New System.Drawing.Point(2, 2)
        Me.LayoutControl2.Name = "LayoutControl2"
        Me.LayoutControl2.Root = Me.LayoutControlGroup2
        Me.LayoutControl2.Size = New System.Drawing.Size(309, 144)
        Me.LayoutControl2.TabIndex = 0
        Me.LayoutControl2.Text = "LayoutControl2"
        '
        'ProyectosLookUpEdit1
        '
        Me.ProyectosLookUpEdit1.Location = New System.Drawing.Point(12, 59)
        Me.ProyectosLookUpEdit1.MenuManager = Me.RibbonControl
        Me.ProyectosLookUpEdit1.Name = "ProyectosLookUpEdit1"
        Me.ProyectosLookUpEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ProyectosLookUpEdit1.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("Id", "IdProyecto", 15, DevExpress.Utils.FormatType.None, "", True, DevExpress.Utils.HorzAlignment.[Default], DevExpress.Data.ColumnSortOrder.None, DevExpress.Utils.DefaultBoolean.[Default]), New DevExpress.XtraEditors.Controls.LookUpColumnInfo("ConfigurationName", "Proyecto", 50, DevExpress.Utils.FormatType.None, "", True, DevExpress.Utils.HorzAlignment.[Default], DevExpress.Data.ColumnSortOrder.None, DevExpress.Utils.DefaultBoolean.[Default])})
        Me.ProyectosLookUpEdit1.Size = New System.Drawing.Size(285, 20)
        Me.ProyectosLookUpEdit1.StyleController = Me.LayoutControl2
        Me.ProyectosLookUpEdit1.TabIndex = 76
        '
        'TextEditLicencia
        '
        Me.TextEditLicencia.Location = New System.Drawing.Point(63, 35)
        Me.TextEditLicencia.MenuManager = Me.RibbonControl
        Me.TextEditLicencia.Name = "TextEditLicencia"
        Me.TextEditLicencia.Properties.Mask.EditMask = "[0-9A-Z]{4}-[0-9A-Z]{4}-[0-9A-Z]{4}-[0-9A-Z]{4}"
        Me.TextEditLicencia.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx
        Me.TextEditLicencia.Size = New System.Drawing.Size(234, 20)
        Me.TextEditLicencia.StyleController = Me.LayoutControl2
        Me.TextEditLicencia.TabIndex = 5
        '
        'CheckEditMultiEmpresa
        '
        Me.CheckEditMultiEmpresa.Location = New System.Drawing.Point(12, 12)
        Me.CheckEditMultiEmpresa.MenuManager = Me.RibbonControl
        Me.CheckEditMultiEmpresa.Name = "CheckEditMultiEmpresa"
        Me.CheckEditMultiEmpresa.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckEditMultiEmpresa.Properties.Appearance.Options.UseFont = True
        Me.CheckEditMultiEmpresa.Properties.Caption = "MultiEmpresa"
        Me.CheckEditMultiEmpresa.Properties.ReadOnly = True
        Me.CheckEditMultiEmpresa.Size = New System.Drawing.Size(285, 19)
        Me.CheckEditMultiEmpresa.StyleController = Me.LayoutControl2
        Me.CheckEditMultiEmpresa.TabIndex = 4
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup2.GroupBordersVisible = False
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.EmptySpaceItem1, Me.LayoutControlItem6, Me.LayoutControlItem7, Me.LayoutControlItem8})
        Me.LayoutControlGroup2.Name = "LayoutControlGroup2"
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(309, 144)
        Me.LayoutControlGroup2.TextVisible = False
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(0, 71)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(289, 53)
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.CheckEditMultiEmpresa
        Me.LayoutControlItem6.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(289, 23)
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextVisible = False
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItem7.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem7.Control = Me.TextEditLicencia
        Me.LayoutControlItem7.Location = New System.Drawing.Point(0, 23)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(289, 24)
        Me.LayoutControlItem7.Text = "Licencia:"
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(48, 13)
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.Control = Me.ProyectosLookUpEdit1
        Me.LayoutControlItem8.Location = New System.Drawing.Point(0, 47)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(289, 24)
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem8.TextVisible = False
        '
        'xSYSALIX370010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(693, 508)
        Me.DescripcionFormulario = "Formulario que permite la configuración de la conexión al ERP de Mercados Ejemplo"
        Me.FechaCreacionFormulario = New Date(2019, 5, 13, 18, 8, 51, 0)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "xSYSALIX370010"
        Me.ProgramadorAutor = "Ing. Pedro Ruiz"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configuracón Conexion Mercados Ejemplo"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControlEstandar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControlEstandar.ResumeLayout(False)
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.TextEditSP.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditFuncion.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditPaquete.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtUsuario.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNombreServicio.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPuerto.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtservidor.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtpassword.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DBComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtProtocolo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TipoComprobanteComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemServidor1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemPassword1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemPuerto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemServicio, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemBasedeDatos1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemProtocolo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl2.ResumeLayout(False)
        CType(Me.ProyectosLookUpEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEditLicencia.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEditMultiEmpresa.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents BarButtonItemGuardar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents btnvalidar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PanelControlEstandar As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents txtUsuario As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtNombreServicio As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtPuerto As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtservidor As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtpassword As DevExpress.XtraEditors.TextEdit
    Friend WithEvents DBComboBoxEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtProtocolo As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItemServidor1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemPassword1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemPuerto As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemServicio As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemBasedeDatos1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItemProtocolo As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Friend WithEvents TipoComprobanteComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents TextEditSP As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TextEditFuncion As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TextEditPaquete As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LayoutControl2 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents CheckEditMultiEmpresa As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ProyectosLookUpEdit1 As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents TextEditLicencia As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem
End Class
End Namespace
