using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using LORVAVEX.EVRERA;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Columns;
using LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using DevExpress.XtraRichEdit.Fields;

namespace AuditaNET.Forms
{
    /// <summary>
    /// Descripcion	    :	        Formulario para seleccionar las series y sucursales a la que
    ///                             pueden acceder los usuarios
    /// </summary>
    public partial class xANC220010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region Constructor

        public xANC220010()
        {
            InitializeComponent();
        }
        #endregion
        #region Field
        /// <summary>
        /// se crea variable para detectar si se pulso guardar o no
        /// </summary>
        private bool seGuardo;
        /// <summary>
        /// variable para almacenar el usuario seleccionado actualmente
        /// </summary>
        private string usuarioSeleccionado;
        /// <summary>
        /// variable que almacena el usuario del ultimo guardado
        /// </summary>
        private string ultimoUsuarioGuardado;
        #endregion Fields

        #region Dataset
        /// <summary>
        /// Dataset de usuarios, este se multiseleccionan
        /// </summary>
        private DataTable dtUsuarios = new DataTable();

        /// <summary>
        /// bandera para indicar si la aplicacion esta cargando
        /// </summary>
        private bool estaCargando = true;

        /// <summary>
        /// lista para guardar las sucursales activas desde la base de datos
        /// </summary>
        private List<CLS_SucursalInfo> SucursalesInfo = new List<CLS_SucursalInfo>();

        /// <summary>
        /// lista de series activas desde la base de datos
        /// </summary>
        private List<CLS_SerieInfo> SeriesInfo = new List<CLS_SerieInfo>();

        #endregion Dataset

        #region Métodos Privados y Funciones

        /// <summary>
        /// Indica si el usuario actual es administrador
        /// </summary>
        public bool UserIsAdmin()
        {
            CLS_User userBL = new CLS_User();
            CLS_UserInfo userInfo = new CLS_UserInfo();

            userInfo = userBL.GetUser(GLOBAL.gUsuario.Iniciales);

            if (userInfo != null)
            {
                // Only Level 1 counts as administrator. An unknown user gets false.
                if (userInfo.Level == 1)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }

            return false;
        }

        /// <summary>
        /// Método para listar los usuarios de la base de datos
        /// </summary>
        public void ListarUsuarios()
        {
            CLS_User tablaUsuario = new CLS_User();
            // The list shows the login column and uses it as the value, so the login is the value
            // stored with each assignment.
            dtUsuarios = tablaUsuario.GetSimpleHelpTable();
            if (dtUsuarios != null)
            {
                UsersListBoxControl.DataSource = dtUsuarios;
                UsersListBoxControl.DisplayMember = "login";
                UsersListBoxControl.ValueMember = "login";
            }
        }

        /// <summary>
        /// se listan los datos de series
        /// </summary>
        public void ListarSeries()
        {
            CLS_SerieBAL dboSeries = new CLS_SerieBAL();
            SeriesInfo = dboSeries.GetSeries();

            if (SeriesInfo != null)
            {
                foreach (CLS_SerieInfo item in SeriesInfo)
                {
                    // Only the series names go into the control. The item index is the only link
                    // back to SeriesInfo.
                    this.SeriesCheckedListBoxControl.Items.Add(item.Serie);
                }
            }
        }

        /// <summary>
        /// se listan los datos de sucursales
        /// </summary>
        public void ListarSucursales()
        {
            var dboSucursales = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.CLS_SucursalDAL();
            SucursalesInfo = dboSucursales.GetSucursales();
            if(SucursalesInfo != null)
            {
                foreach (CLS_SucursalInfo item in SucursalesInfo)
                {
                    // Only the branch names go into the control. The item index is the only link
                    // back to SucursalesInfo.
                    this.SucursalesCheckedListBoxControl.Items.Add(item.Nombre);
                }
            }
        }

        /// <summary>
        /// escapa las comillas simples de un valor usado en un filtro
        /// </summary>
        private static string EscaparValor(string valor)
        {
            // Single quotes are doubled because the value is placed inside a quoted filter. For
            // example, O'Neil becomes O''Neil. A null value stays null.
            return valor == null ? null : valor.Replace("'", "''");
        }

        #endregion

        #region Load
        /// <summary>
        /// Al cargar cargan los controles, listan series, sucursales y usuarios
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void xANC220010_Load(object sender, EventArgs e)
        {
            // Paso 1: Verificar que la tabla exista
            var verificarTablas = new CLS_MAESTRA();

            string verificarTablaAudaUserSerie = verificarTablas.GetHeaderTableName("Aud_UserSerie");
            string verificarTablaAudUserSucursal = verificarTablas.GetHeaderTableName("Aud_UserSucursal");

            // The screen opens for editing only if both table names are found. If either lookup
            // comes back empty, the buttons are disabled.
            if (!string.IsNullOrEmpty(verificarTablaAudaUserSerie) && (!string.IsNullOrEmpty(verificarTablaAudUserSucursal)))
            {
                //paso 2:Verificar que el usuario sea administrador
                if (UserIsAdmin())
                {
                    // Setting the DataSource here can change the selection, and the selection
                    // handler then triggers a reload of the ticks.
                    ListarUsuarios();
                    estaCargando = false;
                    ListarSeries();
                    ListarSucursales();
                    // This runs only after the series and branch lists are filled, because the
                    // select handler ticks items by index in those lists.
                    SelectBarButtonItem.PerformClick();
                }
                else
                {
                    // mostrar mensaje de error por no ser administrador
                    MessageBox.Show($"Este usuario ({GLOBAL.gUsuario.Login}) no es Administrador, no tiene permisos para configurar.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    // Deshabilitamos los Botones por ser un usuario no administrador
                    SelectBarButtonItem.Enabled = false;
                    GuardarBarButtonItem.Enabled = false;          
                }
            }
            else
            {
                // mostrar mensaje de error porque el sistema no cuenta con esta configuración, contacte al administrador
                MessageBox.Show($"El sistema no cuenta con esta configuración, contacte a su administrador de sistema para su actualización.", "Sin Configuración", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                // Deshabilitamos los Botones por si no cuenta con las tablas
                SelectBarButtonItem.Enabled = false;
                GuardarBarButtonItem.Enabled = false;
            }
        }
        #endregion
        #region Eventos CheckEdit y SimpleButton
        /// <summary>
        /// metodo de checked changed para check edit "all" de series
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void TodosSeriesCheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            // Checking or unchecking this box changes every series item, including ones the user
            // ticked by hand.
            if (TodosSeriesCheckEdit.Checked == true)
            {
                SeriesCheckedListBoxControl.CheckAll();
            }
            else
            {
                SeriesCheckedListBoxControl.UnCheckAll();
            }
        }

        /// <summary>
        /// metodo de check changed para check edit "all" de sucursales
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void TodosSucursalesCheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            // Checking or unchecking this box changes every branch item, including ones the user
            // ticked by hand.
            if (TodosSucursalesCheckEdit.Checked == true)
            {
                SucursalesCheckedListBoxControl.CheckAll();
            }
            else
            {
                SucursalesCheckedListBoxControl.UnCheckAll();
            }
        }
        #endregion

        #region Eventos clickeo de botones
        /// <summary>
        /// evento para guardar las series y sucursales asociadas al usuario
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void GuardarBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // Saving goes ahead when a user is selected or the series list is visible.
                if(!string.IsNullOrEmpty(usuarioSeleccionado) || SeriesCheckedListBoxControl.Visible)
                {
                    // instancia de las BAL a utilizar
                    CLS_UserSerieBAL userSeB = new CLS_UserSerieBAL();

                    // Se elimina la relacion previa de series con el usuario seleccionado
                    // se guarda indicando el usuario y las series en las que tendra acceso
                    userSeB.DeleteByUser("AsignadoAUsuario='" + EscaparValor(this.usuarioSeleccionado) + "'");
                    foreach (CheckedListBoxItem item in this.SeriesCheckedListBoxControl.CheckedItems)
                    {
                        var userSerieInfo = new CLS_UserSerieInfo();
                        {
                            userSerieInfo.Usuario = this.usuarioSeleccionado;
                            // The saved series is the item's text, which comes from
                            // CLS_SerieInfo.Serie.
                            userSerieInfo.Serie = item.Value.ToString();
                        }
                        userSeB.Save(userSerieInfo);
                    }

                    // Se elimina la relacion previa de sucursales con el usuario seleccionado
                    // se guarda indicando el usuario y las sucursales en las que tendra acceso
                    CLS_UserSucursalBAL userSucB = new CLS_UserSucursalBAL();
                    // The branch rows are replaced the same way as the series rows. The two
                    // replacements are separate calls, so a failure after this point can leave the
                    // new series saved next to the old branches.
                    userSucB.DeleteByUser("AsignadoAUsuario='" + EscaparValor(this.usuarioSeleccionado) + "'");
                    List<string> lstSucursalesSeleccionadas = new List<string>();
                    foreach (CheckedListBoxItem item in SucursalesCheckedListBoxControl.CheckedItems)
                    {
                        var userSucursalInfo = new CLS_UserSucursalInfo();
                        {
                            userSucursalInfo.Usuario = this.usuarioSeleccionado;
                            // The saved branch is the item's text, which comes from
                            // CLS_SucursalInfo.Nombre.
                            userSucursalInfo.Sucursal = item.Value.ToString();
                        }
                        userSucB.Save(userSucursalInfo);

                        // Lista de las sucursales guardadas
                        lstSucursalesSeleccionadas.Add(item.Value.ToString());
                    }

                    MessageBox.Show("La información se guardó correctamente para el usuario " + usuarioSeleccionado, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                else
                {
                    MessageBox.Show("Debe seleccionar algún usuario antes de guardar", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
            catch (Exception err)
            {
                MessageBox.Show("Error al Guardar: " + err.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                // This block runs whether the save worked or failed. Clicking Editar again reloads
                // the ticks from the database, so the screen shows what was actually stored.
                seGuardo = true;
                ultimoUsuarioGuardado = this.usuarioSeleccionado;
                SelectBarButtonItem.PerformClick();
            }
        }

        /// <summary>
        /// Evento para obtener la informacion de los checked seleccionados, dependiendo de los asociados a cada usuario
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SelectBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;

            seGuardo = false;
            // The selected login is the key for reading and for later saving. Save uses this
            // value, not the current list selection.
            this.usuarioSeleccionado = UsersListBoxControl.SelectedValue.ToString();
            // The check lists and the select-all boxes are made visible here. Save checks that the
            // series list is visible.
            SeriesCheckedListBoxControl.Visible = true;
            SucursalesCheckedListBoxControl.Visible = true;
            TodosSeriesCheckEdit.Visible = true;
            TodosSucursalesCheckEdit.Visible = true;

            CLS_UserSerieBAL userSerieBAL = new CLS_UserSerieBAL();
            CLS_UserSucursalBAL userSucursalBAL = new CLS_UserSucursalBAL();
            List<CLS_UserSerieInfo> userSeries = new List<CLS_UserSerieInfo>();

            userSeries = userSerieBAL.GetUserSerie("AsignadoAUsuario='" + EscaparValor(this.usuarioSeleccionado) + "'");

            int indexUsSe = 0;
            int siguienteSerie = 0;
            foreach (var item in this.SeriesInfo)
            {
                foreach (var itemG in userSeries)
                {
                    if (item.Serie == itemG.Serie)
                    {
                        // Each series row is checked when any assigned series matches its name.
                        // This works because ListarSeries added the items in the same order as
                        // SeriesInfo, so indexUsSe is both the list position and the control's
                        // item index.
                        SeriesCheckedListBoxControl.SetItemChecked(indexUsSe, true);
                    }
                    else
                    {
                        siguienteSerie++;
                    }
                }
                // siguienteSerie counts the assigned series that did not match this row. If it
                // equals the number assigned, nothing matched and the row is unchecked. For
                // example, with three assigned series and none matching, the count is 3 == 3 and
                // the row is cleared. If the user has no series, 0 == 0, so every row is
                // unchecked.
                if (userSeries.Count == siguienteSerie)
                {
                    SeriesCheckedListBoxControl.SetItemChecked(indexUsSe, false);
                }
                indexUsSe++;
                // The mismatch count must be reset for each row, or the rows after the first would
                // never reach the count that clears them.
                siguienteSerie = 0;
            }

            List<CLS_UserSucursalInfo> userSucursales = new List<CLS_UserSucursalInfo>();
            userSucursales = userSucursalBAL.GetUserSucursal("AsignadoAUsuario='" + EscaparValor(this.usuarioSeleccionado) + "'");

            int indexUsSu = 0;
            int siguienteSucursal = 0;
            foreach (var item in this.SucursalesInfo)
            {
                foreach (var itemG in userSucursales)
                {
                    if (item.Nombre == itemG.Sucursal)
                    {
                        // The same index rule as for series applies: ListarSucursales added the
                        // names in SucursalesInfo order. Assigned branches are matched by Nombre,
                        // because Nombre is the text that is saved as Sucursal.
                        SucursalesCheckedListBoxControl.SetItemChecked(indexUsSu, true);
                    }
                    else
                    {
                        siguienteSucursal++;
                    }
                }
                // A branch row with no match among the assigned branches is unchecked. A user with
                // no branches gets every row cleared, because 0 == 0.
                if (userSucursales.Count == siguienteSucursal)
                {
                    SucursalesCheckedListBoxControl.SetItemChecked(indexUsSu, false);
                }
                indexUsSu++;
                siguienteSucursal = 0;
            }
            
            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// evento para cuando ocurre el cambio en la lista de usuarios
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void UsersListBoxControl_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Each change of user reloads that user's stored ticks, so unsaved ticks for the
            // previous user are dropped.
            SelectBarButtonItem.PerformClick();
        }

        #endregion
    }
}
