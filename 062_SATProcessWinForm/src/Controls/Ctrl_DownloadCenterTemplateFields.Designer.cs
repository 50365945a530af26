namespace SATProcessWinForm.Controls
{
    partial class Ctrl_DownloadCenterTemplateFields
    {
        /// <summary>
        /// Variable del diseñador necesaria.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Limpiar los recursos que se estén usando.
        /// </summary>
        /// <param name="disposing">true si los recursos administrados se deben desechar; false en caso contrario.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Código generado por el Diseñador de componentes

        private void InitializeComponent()
        {
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.FechaFinalDateEdit = new DevExpress.XtraEditors.DateEdit();
            this.FechaInicialDateEdit = new DevExpress.XtraEditors.DateEdit();
            this.TipoComprobanteButtonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.EstatusButtonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.EjercicioTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.MesInicioButtonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.MesFinalButtonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.MotivoButtonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.TipoArchivoButtonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.ConsultaFacturaButtonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.PeriodicidadButtonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.PeriodoButtonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.TipoSolicitudButtonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.MostrarSolicitudButtonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.TipoDocumentoButtonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.TipoComplementoButtonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.Root = new DevExpress.XtraLayout.LayoutControlGroup();
            this.FechaInicialLayoutCI = new DevExpress.XtraLayout.LayoutControlItem();
            this.FechaFinalLayoutCI = new DevExpress.XtraLayout.LayoutControlItem();
            this.TipoComprobanteLayoutCI = new DevExpress.XtraLayout.LayoutControlItem();
            this.EstatusLayoutCI = new DevExpress.XtraLayout.LayoutControlItem();
            this.EjercicioLayoutCI = new DevExpress.XtraLayout.LayoutControlItem();
            this.MesInicioLayoutCI = new DevExpress.XtraLayout.LayoutControlItem();
            this.MesFinalLayoutCI = new DevExpress.XtraLayout.LayoutControlItem();
            this.MotivoLayoutCI = new DevExpress.XtraLayout.LayoutControlItem();
            this.TipoArchivoLayoutCI = new DevExpress.XtraLayout.LayoutControlItem();
            this.ConsultaFacturaLayoutCI = new DevExpress.XtraLayout.LayoutControlItem();
            this.PeriodicidadLayoutCI = new DevExpress.XtraLayout.LayoutControlItem();
            this.PeriodoLayoutCI = new DevExpress.XtraLayout.LayoutControlItem();
            this.TipoSolicitudLayoutCI = new DevExpress.XtraLayout.LayoutControlItem();
            this.MostrarSolicitudLayoutCI = new DevExpress.XtraLayout.LayoutControlItem();
            this.TipoDocumentoLayoutCI = new DevExpress.XtraLayout.LayoutControlItem();
            this.TipoComplementoLayoutCI = new DevExpress.XtraLayout.LayoutControlItem();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.FechaFinalDateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FechaFinalDateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FechaInicialDateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FechaInicialDateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoComprobanteButtonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EstatusButtonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EjercicioTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MesInicioButtonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MesFinalButtonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MotivoButtonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoArchivoButtonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ConsultaFacturaButtonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PeriodicidadButtonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PeriodoButtonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoSolicitudButtonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MostrarSolicitudButtonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoDocumentoButtonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoComplementoButtonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Root)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FechaInicialLayoutCI)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FechaFinalLayoutCI)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoComprobanteLayoutCI)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EstatusLayoutCI)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EjercicioLayoutCI)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MesInicioLayoutCI)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MesFinalLayoutCI)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MotivoLayoutCI)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoArchivoLayoutCI)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ConsultaFacturaLayoutCI)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PeriodicidadLayoutCI)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PeriodoLayoutCI)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoSolicitudLayoutCI)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MostrarSolicitudLayoutCI)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoDocumentoLayoutCI)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoComplementoLayoutCI)).BeginInit();
            this.SuspendLayout();
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.FechaFinalDateEdit);
            this.layoutControl1.Controls.Add(this.FechaInicialDateEdit);
            this.layoutControl1.Controls.Add(this.TipoComprobanteButtonEdit);
            this.layoutControl1.Controls.Add(this.EstatusButtonEdit);
            this.layoutControl1.Controls.Add(this.EjercicioTextEdit);
            this.layoutControl1.Controls.Add(this.MesInicioButtonEdit);
            this.layoutControl1.Controls.Add(this.MesFinalButtonEdit);
            this.layoutControl1.Controls.Add(this.MotivoButtonEdit);
            this.layoutControl1.Controls.Add(this.TipoArchivoButtonEdit);
            this.layoutControl1.Controls.Add(this.ConsultaFacturaButtonEdit);
            this.layoutControl1.Controls.Add(this.PeriodicidadButtonEdit);
            this.layoutControl1.Controls.Add(this.PeriodoButtonEdit);
            this.layoutControl1.Controls.Add(this.TipoSolicitudButtonEdit);
            this.layoutControl1.Controls.Add(this.MostrarSolicitudButtonEdit);
            this.layoutControl1.Controls.Add(this.TipoDocumentoButtonEdit);
            this.layoutControl1.Controls.Add(this.TipoComplementoButtonEdit);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.Root = this.Root;
            this.layoutControl1.Size = new System.Drawing.Size(717, 362);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // FechaFinalDateEdit
            // 
            this.FechaFinalDateEdit.EditValue = null;
            this.FechaFinalDateEdit.Location = new System.Drawing.Point(93, 26);
            this.FechaFinalDateEdit.Name = "FechaFinalDateEdit";
            this.FechaFinalDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FechaFinalDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FechaFinalDateEdit.Size = new System.Drawing.Size(605, 20);
            this.FechaFinalDateEdit.StyleController = this.layoutControl1;
            this.FechaFinalDateEdit.TabIndex = 5;
            // 
            // FechaInicialDateEdit
            // 
            this.FechaInicialDateEdit.EditValue = null;
            this.FechaInicialDateEdit.Location = new System.Drawing.Point(93, 2);
            this.FechaInicialDateEdit.Name = "FechaInicialDateEdit";
            this.FechaInicialDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FechaInicialDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FechaInicialDateEdit.Size = new System.Drawing.Size(605, 20);
            this.FechaInicialDateEdit.StyleController = this.layoutControl1;
            this.FechaInicialDateEdit.TabIndex = 4;
            // 
            // TipoComprobanteButtonEdit
            // 
            this.TipoComprobanteButtonEdit.Location = new System.Drawing.Point(93, 50);
            this.TipoComprobanteButtonEdit.Name = "TipoComprobanteButtonEdit";
            this.TipoComprobanteButtonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.TipoComprobanteButtonEdit.Size = new System.Drawing.Size(605, 20);
            this.TipoComprobanteButtonEdit.StyleController = this.layoutControl1;
            this.TipoComprobanteButtonEdit.TabIndex = 6;
            // 
            // EstatusButtonEdit
            // 
            this.EstatusButtonEdit.Location = new System.Drawing.Point(93, 74);
            this.EstatusButtonEdit.Name = "EstatusButtonEdit";
            this.EstatusButtonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.EstatusButtonEdit.Size = new System.Drawing.Size(605, 20);
            this.EstatusButtonEdit.StyleController = this.layoutControl1;
            this.EstatusButtonEdit.TabIndex = 7;
            // 
            // EjercicioTextEdit
            // 
            this.EjercicioTextEdit.Location = new System.Drawing.Point(93, 98);
            this.EjercicioTextEdit.Name = "EjercicioTextEdit";
            this.EjercicioTextEdit.Size = new System.Drawing.Size(605, 20);
            this.EjercicioTextEdit.StyleController = this.layoutControl1;
            this.EjercicioTextEdit.TabIndex = 8;
            // 
            // MesInicioButtonEdit
            // 
            this.MesInicioButtonEdit.Location = new System.Drawing.Point(93, 122);
            this.MesInicioButtonEdit.Name = "MesInicioButtonEdit";
            this.MesInicioButtonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.MesInicioButtonEdit.Size = new System.Drawing.Size(605, 20);
            this.MesInicioButtonEdit.StyleController = this.layoutControl1;
            this.MesInicioButtonEdit.TabIndex = 7;
            // 
            // MesFinalButtonEdit
            // 
            this.MesFinalButtonEdit.Location = new System.Drawing.Point(93, 146);
            this.MesFinalButtonEdit.Name = "MesFinalButtonEdit";
            this.MesFinalButtonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.MesFinalButtonEdit.Size = new System.Drawing.Size(605, 20);
            this.MesFinalButtonEdit.StyleController = this.layoutControl1;
            this.MesFinalButtonEdit.TabIndex = 7;
            // 
            // MotivoButtonEdit
            // 
            this.MotivoButtonEdit.Location = new System.Drawing.Point(93, 170);
            this.MotivoButtonEdit.Name = "MotivoButtonEdit";
            this.MotivoButtonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.MotivoButtonEdit.Size = new System.Drawing.Size(605, 20);
            this.MotivoButtonEdit.StyleController = this.layoutControl1;
            this.MotivoButtonEdit.TabIndex = 7;
            // 
            // TipoArchivoButtonEdit
            // 
            this.TipoArchivoButtonEdit.Location = new System.Drawing.Point(93, 194);
            this.TipoArchivoButtonEdit.Name = "TipoArchivoButtonEdit";
            this.TipoArchivoButtonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.TipoArchivoButtonEdit.Size = new System.Drawing.Size(605, 20);
            this.TipoArchivoButtonEdit.StyleController = this.layoutControl1;
            this.TipoArchivoButtonEdit.TabIndex = 7;
            // 
            // ConsultaFacturaButtonEdit
            // 
            this.ConsultaFacturaButtonEdit.Location = new System.Drawing.Point(93, 218);
            this.ConsultaFacturaButtonEdit.Name = "ConsultaFacturaButtonEdit";
            this.ConsultaFacturaButtonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.ConsultaFacturaButtonEdit.Size = new System.Drawing.Size(605, 20);
            this.ConsultaFacturaButtonEdit.StyleController = this.layoutControl1;
            this.ConsultaFacturaButtonEdit.TabIndex = 7;
            // 
            // PeriodicidadButtonEdit
            // 
            this.PeriodicidadButtonEdit.Location = new System.Drawing.Point(93, 242);
            this.PeriodicidadButtonEdit.Name = "PeriodicidadButtonEdit";
            this.PeriodicidadButtonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.PeriodicidadButtonEdit.Size = new System.Drawing.Size(605, 20);
            this.PeriodicidadButtonEdit.StyleController = this.layoutControl1;
            this.PeriodicidadButtonEdit.TabIndex = 7;
            // 
            // PeriodoButtonEdit
            // 
            this.PeriodoButtonEdit.Location = new System.Drawing.Point(93, 266);
            this.PeriodoButtonEdit.Name = "PeriodoButtonEdit";
            this.PeriodoButtonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.PeriodoButtonEdit.Size = new System.Drawing.Size(605, 20);
            this.PeriodoButtonEdit.StyleController = this.layoutControl1;
            this.PeriodoButtonEdit.TabIndex = 7;
            // 
            // TipoSolicitudButtonEdit
            // 
            this.TipoSolicitudButtonEdit.Location = new System.Drawing.Point(93, 290);
            this.TipoSolicitudButtonEdit.Name = "TipoSolicitudButtonEdit";
            this.TipoSolicitudButtonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.TipoSolicitudButtonEdit.Size = new System.Drawing.Size(605, 20);
            this.TipoSolicitudButtonEdit.StyleController = this.layoutControl1;
            this.TipoSolicitudButtonEdit.TabIndex = 7;
            // 
            // MostrarSolicitudButtonEdit
            // 
            this.MostrarSolicitudButtonEdit.Location = new System.Drawing.Point(93, 314);
            this.MostrarSolicitudButtonEdit.Name = "MostrarSolicitudButtonEdit";
            this.MostrarSolicitudButtonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.MostrarSolicitudButtonEdit.Size = new System.Drawing.Size(605, 20);
            this.MostrarSolicitudButtonEdit.StyleController = this.layoutControl1;
            this.MostrarSolicitudButtonEdit.TabIndex = 7;
            // 
            // TipoDocumentoButtonEdit
            // 
            this.TipoDocumentoButtonEdit.Location = new System.Drawing.Point(93, 338);
            this.TipoDocumentoButtonEdit.Name = "TipoDocumentoButtonEdit";
            this.TipoDocumentoButtonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.TipoDocumentoButtonEdit.Size = new System.Drawing.Size(605, 20);
            this.TipoDocumentoButtonEdit.StyleController = this.layoutControl1;
            this.TipoDocumentoButtonEdit.TabIndex = 7;
            // 
            // TipoComplementoButtonEdit
            // 
            this.TipoComplementoButtonEdit.Location = new System.Drawing.Point(93, 362);
            this.TipoComplementoButtonEdit.Name = "TipoComplementoButtonEdit";
            this.TipoComplementoButtonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.TipoComplementoButtonEdit.Size = new System.Drawing.Size(605, 20);
            this.TipoComplementoButtonEdit.StyleController = this.layoutControl1;
            this.TipoComplementoButtonEdit.TabIndex = 7;
            // 
            // Root
            // 
            this.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.Root.GroupBordersVisible = false;
            this.Root.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.FechaInicialLayoutCI,
            this.FechaFinalLayoutCI,
            this.TipoComprobanteLayoutCI,
            this.EstatusLayoutCI,
            this.EjercicioLayoutCI,
            this.MesInicioLayoutCI,
            this.MesFinalLayoutCI,
            this.MotivoLayoutCI,
            this.TipoArchivoLayoutCI,
            this.ConsultaFacturaLayoutCI,
            this.PeriodicidadLayoutCI,
            this.PeriodoLayoutCI,
            this.TipoSolicitudLayoutCI,
            this.MostrarSolicitudLayoutCI,
            this.TipoDocumentoLayoutCI,
            this.TipoComplementoLayoutCI});
            this.Root.Name = "Root";
            this.Root.Padding = new DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0);
            this.Root.Size = new System.Drawing.Size(700, 384);
            this.Root.TextVisible = false;
            // 
            // FechaInicialLayoutCI
            // 
            this.FechaInicialLayoutCI.AppearanceItemCaption.Options.UseTextOptions = true;
            this.FechaInicialLayoutCI.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.FechaInicialLayoutCI.Control = this.FechaInicialDateEdit;
            this.FechaInicialLayoutCI.Location = new System.Drawing.Point(0, 0);
            this.FechaInicialLayoutCI.Name = "FechaInicialLayoutCI";
            this.FechaInicialLayoutCI.Size = new System.Drawing.Size(700, 24);
            this.FechaInicialLayoutCI.Text = "Fecha Inicial";
            this.FechaInicialLayoutCI.TextSize = new System.Drawing.Size(88, 13);
            // 
            // FechaFinalLayoutCI
            // 
            this.FechaFinalLayoutCI.AppearanceItemCaption.Options.UseTextOptions = true;
            this.FechaFinalLayoutCI.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.FechaFinalLayoutCI.Control = this.FechaFinalDateEdit;
            this.FechaFinalLayoutCI.Location = new System.Drawing.Point(0, 24);
            this.FechaFinalLayoutCI.Name = "FechaFinalLayoutCI";
            this.FechaFinalLayoutCI.Size = new System.Drawing.Size(700, 24);
            this.FechaFinalLayoutCI.Text = "Fecha Final";
            this.FechaFinalLayoutCI.TextSize = new System.Drawing.Size(88, 13);
            // 
            // TipoComprobanteLayoutCI
            // 
            this.TipoComprobanteLayoutCI.AppearanceItemCaption.Options.UseTextOptions = true;
            this.TipoComprobanteLayoutCI.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.TipoComprobanteLayoutCI.Control = this.TipoComprobanteButtonEdit;
            this.TipoComprobanteLayoutCI.Location = new System.Drawing.Point(0, 48);
            this.TipoComprobanteLayoutCI.Name = "TipoComprobanteLayoutCI";
            this.TipoComprobanteLayoutCI.Size = new System.Drawing.Size(700, 24);
            this.TipoComprobanteLayoutCI.Text = "Tipo Comprobante";
            this.TipoComprobanteLayoutCI.TextSize = new System.Drawing.Size(88, 13);
            // 
            // EstatusLayoutCI
            // 
            this.EstatusLayoutCI.AppearanceItemCaption.Options.UseTextOptions = true;
            this.EstatusLayoutCI.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.EstatusLayoutCI.Control = this.EstatusButtonEdit;
            this.EstatusLayoutCI.Location = new System.Drawing.Point(0, 72);
            this.EstatusLayoutCI.Name = "EstatusLayoutCI";
            this.EstatusLayoutCI.Size = new System.Drawing.Size(700, 24);
            this.EstatusLayoutCI.Text = "Estatus";
            this.EstatusLayoutCI.TextSize = new System.Drawing.Size(88, 13);
            // 
            // EjercicioLayoutCI
            // 
            this.EjercicioLayoutCI.AppearanceItemCaption.Options.UseTextOptions = true;
            this.EjercicioLayoutCI.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.EjercicioLayoutCI.Control = this.EjercicioTextEdit;
            this.EjercicioLayoutCI.Location = new System.Drawing.Point(0, 96);
            this.EjercicioLayoutCI.Name = "EjercicioLayoutCI";
            this.EjercicioLayoutCI.Size = new System.Drawing.Size(700, 24);
            this.EjercicioLayoutCI.Text = "Ejercicio";
            this.EjercicioLayoutCI.TextSize = new System.Drawing.Size(88, 13);
            // 
            // MesInicioLayoutCI
            // 
            this.MesInicioLayoutCI.AppearanceItemCaption.Options.UseTextOptions = true;
            this.MesInicioLayoutCI.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.MesInicioLayoutCI.Control = this.MesInicioButtonEdit;
            this.MesInicioLayoutCI.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.MesInicioLayoutCI.CustomizationFormText = "layoutControlItem4";
            this.MesInicioLayoutCI.Location = new System.Drawing.Point(0, 120);
            this.MesInicioLayoutCI.Name = "MesInicioLayoutCI";
            this.MesInicioLayoutCI.Size = new System.Drawing.Size(700, 24);
            this.MesInicioLayoutCI.Text = "Mes Inicio";
            this.MesInicioLayoutCI.TextSize = new System.Drawing.Size(88, 13);
            // 
            // MesFinalLayoutCI
            // 
            this.MesFinalLayoutCI.AppearanceItemCaption.Options.UseTextOptions = true;
            this.MesFinalLayoutCI.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.MesFinalLayoutCI.Control = this.MesFinalButtonEdit;
            this.MesFinalLayoutCI.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.MesFinalLayoutCI.CustomizationFormText = "layoutControlItem4";
            this.MesFinalLayoutCI.Location = new System.Drawing.Point(0, 144);
            this.MesFinalLayoutCI.Name = "MesFinalLayoutCI";
            this.MesFinalLayoutCI.Size = new System.Drawing.Size(700, 24);
            this.MesFinalLayoutCI.Text = "Mes Final";
            this.MesFinalLayoutCI.TextSize = new System.Drawing.Size(88, 13);
            // 
            // MotivoLayoutCI
            // 
            this.MotivoLayoutCI.AppearanceItemCaption.Options.UseTextOptions = true;
            this.MotivoLayoutCI.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.MotivoLayoutCI.Control = this.MotivoButtonEdit;
            this.MotivoLayoutCI.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.MotivoLayoutCI.CustomizationFormText = "layoutControlItem4";
            this.MotivoLayoutCI.Location = new System.Drawing.Point(0, 168);
            this.MotivoLayoutCI.Name = "MotivoLayoutCI";
            this.MotivoLayoutCI.Size = new System.Drawing.Size(700, 24);
            this.MotivoLayoutCI.Text = "Motivo";
            this.MotivoLayoutCI.TextSize = new System.Drawing.Size(88, 13);
            // 
            // TipoArchivoLayoutCI
            // 
            this.TipoArchivoLayoutCI.AppearanceItemCaption.Options.UseTextOptions = true;
            this.TipoArchivoLayoutCI.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.TipoArchivoLayoutCI.Control = this.TipoArchivoButtonEdit;
            this.TipoArchivoLayoutCI.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.TipoArchivoLayoutCI.CustomizationFormText = "layoutControlItem4";
            this.TipoArchivoLayoutCI.Location = new System.Drawing.Point(0, 192);
            this.TipoArchivoLayoutCI.Name = "TipoArchivoLayoutCI";
            this.TipoArchivoLayoutCI.Size = new System.Drawing.Size(700, 24);
            this.TipoArchivoLayoutCI.Text = "Tipo Archivo";
            this.TipoArchivoLayoutCI.TextSize = new System.Drawing.Size(88, 13);
            // 
            // ConsultaFacturaLayoutCI
            // 
            this.ConsultaFacturaLayoutCI.AppearanceItemCaption.Options.UseTextOptions = true;
            this.ConsultaFacturaLayoutCI.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.ConsultaFacturaLayoutCI.Control = this.ConsultaFacturaButtonEdit;
            this.ConsultaFacturaLayoutCI.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.ConsultaFacturaLayoutCI.CustomizationFormText = "layoutControlItem4";
            this.ConsultaFacturaLayoutCI.Location = new System.Drawing.Point(0, 216);
            this.ConsultaFacturaLayoutCI.Name = "ConsultaFacturaLayoutCI";
            this.ConsultaFacturaLayoutCI.Size = new System.Drawing.Size(700, 24);
            this.ConsultaFacturaLayoutCI.Text = "Consulta Factura";
            this.ConsultaFacturaLayoutCI.TextSize = new System.Drawing.Size(88, 13);
            // 
            // PeriodicidadLayoutCI
            // 
            this.PeriodicidadLayoutCI.AppearanceItemCaption.Options.UseTextOptions = true;
            this.PeriodicidadLayoutCI.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.PeriodicidadLayoutCI.Control = this.PeriodicidadButtonEdit;
            this.PeriodicidadLayoutCI.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.PeriodicidadLayoutCI.CustomizationFormText = "layoutControlItem4";
            this.PeriodicidadLayoutCI.Location = new System.Drawing.Point(0, 240);
            this.PeriodicidadLayoutCI.Name = "PeriodicidadLayoutCI";
            this.PeriodicidadLayoutCI.Size = new System.Drawing.Size(700, 24);
            this.PeriodicidadLayoutCI.Text = "Periodicidad";
            this.PeriodicidadLayoutCI.TextSize = new System.Drawing.Size(88, 13);
            // 
            // PeriodoLayoutCI
            // 
            this.PeriodoLayoutCI.AppearanceItemCaption.Options.UseTextOptions = true;
            this.PeriodoLayoutCI.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.PeriodoLayoutCI.Control = this.PeriodoButtonEdit;
            this.PeriodoLayoutCI.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.PeriodoLayoutCI.CustomizationFormText = "layoutControlItem4";
            this.PeriodoLayoutCI.Location = new System.Drawing.Point(0, 264);
            this.PeriodoLayoutCI.Name = "PeriodoLayoutCI";
            this.PeriodoLayoutCI.Size = new System.Drawing.Size(700, 24);
            this.PeriodoLayoutCI.Text = "Periodo";
            this.PeriodoLayoutCI.TextSize = new System.Drawing.Size(88, 13);
            // 
            // TipoSolicitudLayoutCI
            // 
            this.TipoSolicitudLayoutCI.AppearanceItemCaption.Options.UseTextOptions = true;
            this.TipoSolicitudLayoutCI.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.TipoSolicitudLayoutCI.Control = this.TipoSolicitudButtonEdit;
            this.TipoSolicitudLayoutCI.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.TipoSolicitudLayoutCI.CustomizationFormText = "layoutControlItem4";
            this.TipoSolicitudLayoutCI.Location = new System.Drawing.Point(0, 288);
            this.TipoSolicitudLayoutCI.Name = "TipoSolicitudLayoutCI";
            this.TipoSolicitudLayoutCI.Size = new System.Drawing.Size(700, 24);
            this.TipoSolicitudLayoutCI.Text = "Tipo Solicitud";
            this.TipoSolicitudLayoutCI.TextSize = new System.Drawing.Size(88, 13);
            // 
            // MostrarSolicitudLayoutCI
            // 
            this.MostrarSolicitudLayoutCI.AppearanceItemCaption.Options.UseTextOptions = true;
            this.MostrarSolicitudLayoutCI.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.MostrarSolicitudLayoutCI.Control = this.MostrarSolicitudButtonEdit;
            this.MostrarSolicitudLayoutCI.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.MostrarSolicitudLayoutCI.CustomizationFormText = "layoutControlItem4";
            this.MostrarSolicitudLayoutCI.Location = new System.Drawing.Point(0, 312);
            this.MostrarSolicitudLayoutCI.Name = "MostrarSolicitudLayoutCI";
            this.MostrarSolicitudLayoutCI.Size = new System.Drawing.Size(700, 24);
            this.MostrarSolicitudLayoutCI.Text = "Mostrar Solicitud";
            this.MostrarSolicitudLayoutCI.TextSize = new System.Drawing.Size(88, 13);
            // 
            // TipoDocumentoLayoutCI
            // 
            this.TipoDocumentoLayoutCI.AppearanceItemCaption.Options.UseTextOptions = true;
            this.TipoDocumentoLayoutCI.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.TipoDocumentoLayoutCI.Control = this.TipoDocumentoButtonEdit;
            this.TipoDocumentoLayoutCI.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.TipoDocumentoLayoutCI.CustomizationFormText = "layoutControlItem4";
            this.TipoDocumentoLayoutCI.Location = new System.Drawing.Point(0, 336);
            this.TipoDocumentoLayoutCI.Name = "TipoDocumentoLayoutCI";
            this.TipoDocumentoLayoutCI.Size = new System.Drawing.Size(700, 24);
            this.TipoDocumentoLayoutCI.Text = "Tipo Documento";
            this.TipoDocumentoLayoutCI.TextSize = new System.Drawing.Size(88, 13);
            // 
            // TipoComplementoLayoutCI
            // 
            this.TipoComplementoLayoutCI.AppearanceItemCaption.Options.UseTextOptions = true;
            this.TipoComplementoLayoutCI.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.TipoComplementoLayoutCI.Control = this.TipoComplementoButtonEdit;
            this.TipoComplementoLayoutCI.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.TipoComplementoLayoutCI.CustomizationFormText = "layoutControlItem4";
            this.TipoComplementoLayoutCI.Location = new System.Drawing.Point(0, 360);
            this.TipoComplementoLayoutCI.Name = "TipoComplementoLayoutCI";
            this.TipoComplementoLayoutCI.Size = new System.Drawing.Size(700, 24);
            this.TipoComplementoLayoutCI.Text = "Tipo Complemento";
            this.TipoComplementoLayoutCI.TextSize = new System.Drawing.Size(88, 13);
            // 
            // Ctrl_DownloadCenterTemplateFields
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.layoutControl1);
            this.Name = "Ctrl_DownloadCenterTemplateFields";
            this.Size = new System.Drawing.Size(717, 362);
            this.Load += new System.EventHandler(this.Ctrl_DownloadCenterTemplateFields_Load);
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.FechaFinalDateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FechaFinalDateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FechaInicialDateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FechaInicialDateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoComprobanteButtonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EstatusButtonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EjercicioTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MesInicioButtonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MesFinalButtonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MotivoButtonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoArchivoButtonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ConsultaFacturaButtonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PeriodicidadButtonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PeriodoButtonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoSolicitudButtonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MostrarSolicitudButtonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoDocumentoButtonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoComplementoButtonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Root)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FechaInicialLayoutCI)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FechaFinalLayoutCI)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoComprobanteLayoutCI)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EstatusLayoutCI)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EjercicioLayoutCI)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MesInicioLayoutCI)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MesFinalLayoutCI)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MotivoLayoutCI)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoArchivoLayoutCI)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ConsultaFacturaLayoutCI)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PeriodicidadLayoutCI)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PeriodoLayoutCI)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoSolicitudLayoutCI)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MostrarSolicitudLayoutCI)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoDocumentoLayoutCI)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoComplementoLayoutCI)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup Root;
        private DevExpress.XtraEditors.DateEdit FechaFinalDateEdit;
        private DevExpress.XtraEditors.DateEdit FechaInicialDateEdit;
        private DevExpress.XtraLayout.LayoutControlItem FechaInicialLayoutCI;
        private DevExpress.XtraLayout.LayoutControlItem FechaFinalLayoutCI;
        private DevExpress.XtraEditors.ButtonEdit TipoComprobanteButtonEdit;
        private DevExpress.XtraEditors.ButtonEdit EstatusButtonEdit;
        private DevExpress.XtraEditors.TextEdit EjercicioTextEdit;
        private DevExpress.XtraLayout.LayoutControlItem TipoComprobanteLayoutCI;
        private DevExpress.XtraLayout.LayoutControlItem EstatusLayoutCI;
        private DevExpress.XtraLayout.LayoutControlItem EjercicioLayoutCI;
        private DevExpress.XtraEditors.ButtonEdit MesInicioButtonEdit;
        private DevExpress.XtraEditors.ButtonEdit MesFinalButtonEdit;
        private DevExpress.XtraEditors.ButtonEdit MotivoButtonEdit;
        private DevExpress.XtraEditors.ButtonEdit TipoArchivoButtonEdit;
        private DevExpress.XtraEditors.ButtonEdit ConsultaFacturaButtonEdit;
        private DevExpress.XtraEditors.ButtonEdit PeriodicidadButtonEdit;
        private DevExpress.XtraEditors.ButtonEdit PeriodoButtonEdit;
        private DevExpress.XtraEditors.ButtonEdit TipoSolicitudButtonEdit;
        private DevExpress.XtraEditors.ButtonEdit MostrarSolicitudButtonEdit;
        private DevExpress.XtraEditors.ButtonEdit TipoDocumentoButtonEdit;
        private DevExpress.XtraEditors.ButtonEdit TipoComplementoButtonEdit;
        private DevExpress.XtraLayout.LayoutControlItem MesInicioLayoutCI;
        private DevExpress.XtraLayout.LayoutControlItem MesFinalLayoutCI;
        private DevExpress.XtraLayout.LayoutControlItem MotivoLayoutCI;
        private DevExpress.XtraLayout.LayoutControlItem TipoArchivoLayoutCI;
        private DevExpress.XtraLayout.LayoutControlItem ConsultaFacturaLayoutCI;
        private DevExpress.XtraLayout.LayoutControlItem PeriodicidadLayoutCI;
        private DevExpress.XtraLayout.LayoutControlItem PeriodoLayoutCI;
        private DevExpress.XtraLayout.LayoutControlItem TipoSolicitudLayoutCI;
        private DevExpress.XtraLayout.LayoutControlItem MostrarSolicitudLayoutCI;
        private DevExpress.XtraLayout.LayoutControlItem TipoDocumentoLayoutCI;
        private DevExpress.XtraLayout.LayoutControlItem TipoComplementoLayoutCI;
    }
}
