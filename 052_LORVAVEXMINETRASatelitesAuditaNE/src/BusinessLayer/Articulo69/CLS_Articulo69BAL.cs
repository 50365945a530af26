/*
 * Checks RFC values against the Article 69 lists and builds the reports and mail that go with
 * those checks. Most public members forward to one data-access object (`_Articulo69DAO`). The
 * others call a remote validation service, fill DataTables that follow fixed column layouts, and
 * turn results into HTML bodies, email templates, a book definition and SpreadsheetGear workbooks.
 * `SendEmailResult` drives the batch path: `GetEmpresasAuditaNET` fills the `DsConcentrado`,
 * `DsFacturas` and `dtConcentrado` fields, the exporters read those sets, and the mail is sent
 * afterwards. `ValidateRFCProveedor` builds up `dsVALIDATIONS` across calls. These fields live on
 * the instance, so they keep what earlier calls added.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Resources;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;
using LORVAVEX.MINETRA.Core.LiveCodeServices.WebServices;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.InvoicesChecker;
using System.Linq;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.EVRERA.DataAccessLayer;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.mx.com.facturak.www;
using System.Text;
using LORVAVEX.Satelites.AuditaNET.Core.BusinessLayer.OrdenPago;
using LORVAVEX.MINETRA.CoreFoundation.ConfigSatelites.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.ConfigSatelites.EntityObjects;
using SpreadsheetGear;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69
{
    // these names stand in two of the referenced namespaces: the one this file means
    using CLS_ClientInfo = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ClientInfo;

	/// <summary>
	/// Business layer for Article 69 checks. It keeps per-instance state between calls, so the
	/// order of calls on one instance matters.
	/// </summary>
	public class CLS_Articulo69BAL
	{
        #region Variables
        /// <summary>
        /// Data-access object that the pass-through methods use. `GetSuppliers`,
        /// `GetSuppliersAndClient` and `GetSuppliersOrClient` replace it with a new instance, so a
        /// connection string set earlier through `ConnectionString` is not on the object used
        /// afterwards.
        /// </summary>
        private CLS_Articulo69DAL _Articulo69DAO = new CLS_Articulo69DAL();
        /// <summary>
        /// Used by `GetBookStructure` as the book name, the header table name and the template
        /// description.
        /// </summary>
        public const string BookName = "RFCArticulo69";
        /// <summary>
        /// Version stamped on the template that `GetBookStructure` builds.
        /// </summary>
        public const string TemplateVersion = "4.2.1.8";
        /// <summary>
        /// Name under which `GetOrCreateTemplateArticulo69` looks up or creates its email template.
        /// </summary>
        public const string PlantillaArticulo69 = "Notificacion De Estatus Articulo69";
        /// <summary>
        /// Name under which `GetOrCreateTemplateArticulo69Incidencias` looks up or creates its
        /// email template.
        /// </summary>
        public const string PlantillaArticulo69Incidencias = "Notificacion de Incidencias De Estatus Articulo69";
        /// <summary>
        /// Filled by `SendEmailResult`, which only checks it for null before going on.
        /// </summary>
        private CLS_CompaniaInfo CompanyInfo;
        /// <summary>
        /// Starts false. The first `ValidateRFCProveedor` call sets it, and from then on later
        /// calls take the branch that removes earlier tables from `dsVALIDATIONS` before adding new
        /// ones.
        /// </summary>
        private bool ValidarDatatable;
        /// <summary>
        /// Rebuilt on each `ValidateRFCProveedor` call. It holds at most one row, for the RFC that
        /// was just checked.
        /// </summary>
        private DataTable dtBOLETINADOSIndividual;
        /// <summary>
        /// Read by `GuardarBitacoraVerificacion`, which counts RFCs by Origen in it; the table
        /// needs RFC and Origen columns.
        /// </summary>
        DataTable dtRFCsInternos;
        /// <summary>
        /// Starts without columns and gets its schema from the first Merge in
        /// `GetEmpresasAuditaNET`. After that it holds every branch's RFC rows plus the placeholder
        /// rows from `InsertarRegistroVacio`.
        /// </summary>
        private DataTable dtConcentrado = new DataTable();
        /// <summary>
        /// One table per company, named after the company RFC. `ExportarExcel` and
        /// `ExportExcelDetails` write one worksheet per table.
        /// </summary>
        private DataSet DsConcentrado = new DataSet();
        /// <summary>
        /// Reassigned in several places: per branch in `GetEmpresasAuditaNET`, in
        /// `ValidateRFCProveedor`, and read by `GuardarBitacoraVerificacion`. It holds only the
        /// last table assigned.
        /// </summary>
        private DataTable dtFACTURAS = new DataTable();
        /// <summary>
        /// Invoice tables named like the matching tables in `DsConcentrado`. `ExportExcelDetails`
        /// finds a company's invoices by that shared name.
        /// </summary>
        private DataSet DsFacturas = new DataSet();
        /// <summary>
        /// Collects the "RFCExternos" table and the invoice table from `ValidateRFCProveedor`.
        /// </summary>
        private DataSet dsVALIDATIONS = new DataSet("ARTICULO69");
        /// <summary>
        /// Reset to empty at the start of `ValidateRFCProveedor`.
        /// </summary>
        private string Lista_RFCs = string.Empty;
        /// <summary>
        /// Set to "OK" at the start of `ValidateRFCProveedor`.
        /// </summary>
        private string MensajeVerificacion = string.Empty;


        #endregion
        #region PublicMethods
        #region Basicos
        /// <summary>
        /// Connectionstring a base de datos de RFCArtículo69
        /// </summary>
        public string ConnectionString
        {
            get
            {
                // Reads from whatever DAL instance is current, which may be one created after the
                // setter last ran.
                return _Articulo69DAO.ConnectionString;
            }
            set
            {
                // Only reaches the current DAL instance; replacing `_Articulo69DAO` later discards
                // this value.
                _Articulo69DAO.ConnectionString = value;
            }
        }

        /// <summary>
        /// Maps a raw row to an entity through the DAL. A failure is rethrown as a plain Exception
        /// that carries only the message, so callers cannot catch by the original exception type.
        /// </summary>
        public CLS_Articulo69Info GetEntityObject(DataRow row)
        {
            try
            {
                return _Articulo69DAO.GetEntityObject(row);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }


        }
        /// <summary>
        /// Returns 0 for a null row without calling the data layer; otherwise returns whatever the
        /// DAL Insert returns.
        /// </summary>
        public int Insertar(DataRow Dr)
        {
            if (Dr != null)
            {
                return _Articulo69DAO.Insert(Dr);
            }
            return 0;
        }

        /// <summary>
        /// Loads an entity by id through the DAL. Failures are rethrown as plain Exceptions with
        /// the original message.
        /// </summary>
        public CLS_Articulo69Info GetEntityObject(int id)
        {
            try
            {
                return _Articulo69DAO.GetEntityObject(id);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Saves by id. An Id above 0 updates and returns the DAL Update result; an Id of 0 or
        /// below inserts. A null argument returns 0 without touching the database.
        /// </summary>
        public int Save(CLS_Articulo69Info Articulo69Info)
        {
            try
            {
                if (Articulo69Info != null)
                {
                    // Example: Id 15 goes to Update; Id 0 (a new entity) goes to Insert.
                    if (Articulo69Info.Id > 0)
                    {
                        return _Articulo69DAO.Update(Articulo69Info);
                    }
                    else
                    {
                        return _Articulo69DAO.Insert(Articulo69Info);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            return 0;
        }

        #endregion

        /// <summary>
        /// Obtiene los proveedores para su verificación en el Articulo 69
        /// </summary>
        /// <returns></returns>
        public DataTable GetSuppliers()
        {
            try
            {
                // Uses the Article 69 result layout, so the table has all 15 columns, but only ID,
                // RFC and RazonSocial are filled; the other columns stay DBNull.
                DataTable dtSuppliers = CreateDefaultResultTableStructureArticulo69();

                // New DAL instance here; see the note on `_Articulo69DAO` about the connection
                // string.
                _Articulo69DAO = new CLS_Articulo69DAL();

                List<CLS_SupplierInfo> lstSupplierInfo = _Articulo69DAO.GetSuppliers();

                DataRow dr;

                // A null or empty supplier list returns an empty table that still has the full
                // column set.
                if (lstSupplierInfo != null && lstSupplierInfo.Count > 0)
                {
                    foreach (CLS_SupplierInfo Supplier in lstSupplierInfo)
                    {
                        dr = dtSuppliers.NewRow();
                        dr["ID"] = Supplier.Id;
                        dr["RFC"] = Supplier.RFC;
                        dr["RazonSocial"] = Supplier.RazonSocial;
                        dtSuppliers.Rows.Add(dr);
                    }
                }

                return dtSuppliers;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_Articulo69BAL.GetSuppliers: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Verifica si el RFC está bajo el Artículo 69
        /// </summary>
        /// <param name="DtProveedores">Proveedores</param>
        /// <returns></returns>
        public void ValidateArticulo69B(DataTable DtProveedores)
        {
            // Checks each row in place, with one remote call per row. A null table does nothing.
            // Rows need an RFC column and an IsArticulo69B column to write into.
            if (DtProveedores != null)
            {
                foreach (DataRow row in DtProveedores.Rows)
                {
                    ValidateArticulo69B(row);
                }
            }
        }
        /// <summary>
        /// Verifica si el RFC está bajo el Artículo 69
        /// </summary>
        /// <param name="row">Proveedor</param>
        /// <returns></returns>
        public void ValidateArticulo69B(DataRow row)
        {
            if (row != null)
            {
                // A new service proxy is created for each row checked.
                FacturakService fs = new FacturakService();
                // A DBNull RFC turns into an empty string before it is sent.
                Articulo69Bresponse response = fs.ValidateArticulo69BEx(row["RFC"].ToString());

                if (response != null && response.IsArticulo69)
                {
                    row["IsArticulo69B"] = false;
                    return;
                }
                else
                {
                    row["IsArticulo69B"] = true;
                    return;
                }
            }
        }

        /// <summary>
        /// Obtiene las facturas que no están cancelados
        /// </summary>
        /// <returns></returns>
        public DataTable GetRelatedInvoices()
        {
            // Forwards to the DAL; the rows returned depend on the query there.
            return _Articulo69DAO.GetRelatedInvoices();
        }
        /// <summary>
        /// Obtiene las facturas que no están cancelados
        /// </summary>
        /// <param name="RFC"></param>
        /// <returns></returns>
        public DataTable GetRelatedInvoicesByRFC(string RFC)
        {
            // The RFC string is passed to the DAL unchanged.
            return _Articulo69DAO.GetRelatedInvoicesByRFC(RFC);
        }

        /// <summary>
        /// Obtiene las facturas rechazadas, aceptadas y pendientes
        /// </summary>
        /// <param name="CurrentArticle">69 o 69B</param>
        /// <param name="Origin">Origen: Clientes / Proveedores</param>
        /// <returns></returns>
        public DataTable GetRelatedInvoicesCallBack(int CurrentArticle, int Origin, bool JustNew = false)
        {
            // `GetEmpresasAuditaNET` and `ValidateRFCProveedor` both call this with 0, 0 and no
            // `JustNew` flag.
            return _Articulo69DAO.GetRelatedInvoicesCallBack(CurrentArticle, Origin, JustNew);
        }


        /// <summary>
        /// Parameterless query, separate from `GetLista_RFC` below; the two use different DAL
        /// methods.
        /// </summary>
        public DataTable GetListaRFC()
        {
            return _Articulo69DAO.GetListaRFC();
        }
        /// <summary>
        /// Parameterless query, separate from `GetListaRFC()` above.
        /// </summary>
        public DataTable GetLista_RFC()
        {
            return _Articulo69DAO.GetLista_RFC();
        }
        /// <summary>
        /// `JustNew` is passed through to the DAL, which decides what counts as new.
        /// </summary>
        public DataTable GetListaRFC2(bool JustNew = false)
        {
            return _Articulo69DAO.GetListaRFC2(JustNew);
        }
        /// <summary>
        /// The date bounds are passed as unparsed strings, so their format has to be one the DAL
        /// query accepts.
        /// </summary>
        public DataTable GetListaRFC(string FHAINI, string FHAFIN, string Campo, string Origen)
        {
            return _Articulo69DAO.GetListaRFC(FHAINI, FHAFIN, Campo, Origen);
        }

        /// <summary>
        /// The RFC list is forwarded as one string, in whatever separator format the DAL expects.
        /// </summary>
        public DataTable GetListaRFC(string ListaRFCs)
        {
            return _Articulo69DAO.GetListaRFC(ListaRFCs);
        }
        /// <summary>
        /// Same shape as the list overload, but forwarded to the id-based DAL query.
        /// </summary>
        public DataTable GetListaRFCById(string ListaRFCs)
        {
            return _Articulo69DAO.GetListaRFCById(ListaRFCs);

        }

        /// <summary>
        /// Valida si un RFC está bajo el Artículo 69
        /// </summary>
        /// <param name="RFC"></param>
        /// <param name="Tipo"></param>
        /// <returns></returns>
        public int ValidarRFC(string RFC, string Tipo)
        {
            // The returned int is stored as the ID of the result row in `ValidateRFCProveedor`.
            return _Articulo69DAO.ValidarRFC(RFC, Tipo);
        }

        /// <summary>
        /// Validar si el Consolidado ya está almacenado en la base de datos
        /// </summary>
        /// <param name="RFC"></param>
        /// <param name="Tipo"></param>
        /// <param name="FechaInicial"></param>
        /// <returns></returns>
        public int ValidarRFC(string RFC, string Tipo, DateTime FechaInicial)
        {
            // The DAL also receives the start date, so the lookup can tell records apart by date
            // as well as by RFC and type.
            return _Articulo69DAO.ValidarRFC(RFC, Tipo, FechaInicial);
        }
        /// <summary>
        /// Actualizar el consolidado
        /// </summary>
        /// <param name="nRow"></param>
        /// <returns></returns>
        public int Update(DataRow nRow)
        {
            // Writes the row's current values through the DAL and returns its result.
            return _Articulo69DAO.Update(nRow);
        }
        /// <summary>
        /// Cambia el estatus de investigación que realizan los auditores
        /// </summary>
        /// <param name="ListaID"></param>
        /// <param name="Estatus"></param>
        /// <returns></returns>
        public int CambiarEstatusInvestigacion(string ListaID, string Estatus)
        {
            // Both the id list and the status are passed as strings; the DAL parses the list.
            return _Articulo69DAO.CambiarEstatusInvestigacion(ListaID, Estatus);
        }

        /// <summary>
        /// Valida el estatus del RFC
        /// </summary>
        /// <param name="RFC"></param>
        /// <returns></returns>
        public DataTable ValidarEstatusRFC(string RFC)
        {
            // `ValidateRFCProveedor` reads only the EstatusInvestigacion column of the first row
            // returned.
            return _Articulo69DAO.ValidarEstatusRFC(RFC);
        }

        /// <summary>
        /// Valida el estatus del RFC por origen
        /// </summary>
        /// <param name="RFC"></param>
        /// <returns></returns>
        public DataTable ValidarEstatusRFC(string RFC, int Origen)
        {
            // Same lookup, narrowed by the numeric origin.
            return _Articulo69DAO.ValidarEstatusRFC(RFC, Origen);
        }

        /// <summary>
        /// Builds an HTML report with a title, a total taken from `dt.Rows.Count`, and one table
        /// row per data row. The table must have the Article 69 result columns used below. Cell
        /// values go into the markup as they are.
        /// </summary>
        public string GetPlantillaArticulo69(DataTable dt)
        {
            StringBuilder s = new StringBuilder();

            s.AppendLine("<p align='center'><strong>Listado de RFC bajo el Articulo 69</strong></p>");
            // The total counts every row in `dt`, whatever each row's state.
            s.AppendLine(string.Format("<p>  <strong>Total de RFC: {0}</strong></p>", dt.Rows.Count));
            s.AppendLine("<center><table width='1582' border='1' style='font-size:13px'>");
            s.AppendLine("  <tr bgcolor='#33CCFF'>");
            s.AppendLine("    <td width='70' height='23'><b>ID</b></td>");
            s.AppendLine("    <td width='145'><b>RFC</b></td>");
            s.AppendLine("    <td width='187'><b>Razon Social</b></td>");
            s.AppendLine("    <td width='153'><b>Tipo</b></td>");
            s.AppendLine("    <td width='46'><b>Estado</b></td>");
            s.AppendLine("    <td width='192'><b>Mensaje</b></td>");
            s.AppendLine("    <td width='192'><b><p>Persona</b></p></td>");
            s.AppendLine("    <td width='192'><b>Fecha Inicial</b></td>");
            s.AppendLine("    <td width='190'><b>Fecha Publicación</b></td>");
            s.AppendLine("    <td width='151'><b>EstatusInvestigacion</b></td>");
            s.AppendLine("  </tr>");
            foreach (DataRow row in dt.Rows)
            {
                s.AppendLine("  <tr>");
                s.AppendLine(string.Format("    <td width='70' height='23'>{0}</td>", row["ID"].ToString()));
                s.AppendLine(string.Format("    <td width='145'>{0}</td>", row["RFC"].ToString()));
                s.AppendLine(string.Format("    <td width='187'>{0}</td>", row["RazonSocial"].ToString()));
                s.AppendLine(string.Format("    <td width='153'>{0}</td>", row["Tipo"].ToString()));
                // A true bool becomes "True" through ToString and is shown as a check mark. False,
                // or DBNull (empty string), shows as X.
                s.AppendLine(string.Format("    <td width='46'>{0}</td>", row["IsArticulo69"].ToString() == "True" ? "&#10003;" : "X"));
                s.AppendLine(string.Format("    <td width='192'>{0}</td>", row["Message"].ToString()));
                s.AppendLine(string.Format("    <td width='192'>{0}</td>", row["Persona"].ToString()));
                // An empty or DBNull value leaves the cell blank. Otherwise the stored string is
                // parsed with the current culture and cut to yyyy-MM-dd; the "yyyy-MM-dd H:mm:ss"
                // text from `ValidateRFCProveedor` keeps only its date part.
                s.AppendLine(string.Format("    <td width='192'>{0}</td>", string.IsNullOrEmpty(row["FechaInicial"].ToString()) ? "" : Convert.ToDateTime(row["FechaInicial"]).ToString("yyyy-MM-dd")));
                // Same blank-or-reformat rule as FechaInicial.
                s.AppendLine(string.Format("    <td width='190'>{0}</td>", string.IsNullOrEmpty(row["FechaPublicacion"].ToString()) ? "" : Convert.ToDateTime(row["FechaPublicacion"]).ToString("yyyy-MM-dd")));
                s.AppendLine(string.Format("    <td width='151'>{0}</td>", row["EstatusInvestigacion"].ToString()));
                s.AppendLine("  </tr>");
            }
            s.AppendLine("</table>");
            s.AppendLine("</center>");
            return s.ToString();
        }


        /// <summary>
        /// Reads the company/branch XML, turns it into branch rows, and then for each branch
        /// fetches that branch's RFC list and invoices from its own database. The results go into
        /// `DsConcentrado`, `DsFacturas` and the merged `dtConcentrado`, which is what the method
        /// returns.
        /// </summary>
        private DataTable GetEmpresasAuditaNET()
        {
            DataSet dsSucursalesAuditaNET;
            // Only a placeholder; each branch replaces it with the table from
            // `GetListaRFCSucursales`.
            DataTable dtConcentrado2 = new DataTable();
            string strPath = string.Empty;
            dtConcentrado2 = CreateTableConcentrado();
            // Recreates `dtSucursales`, so each call starts from an empty branch list.
            CreateTableSucursales();

            try
            {
                // A relative path, resolved against the process's current working directory.
                strPath = @"EmpresasAuditaNETConfig.xml";
                System.IO.File.Exists(strPath);

                dsSucursalesAuditaNET = new DataSet();

                // With no schema, ReadXml infers nested Empresa and Sucursal elements as two
                // tables linked by a generated integer Empresa_Id column, which the casts below
                // depend on.
                dsSucursalesAuditaNET.ReadXml(strPath);

                DataRow Drow;
                // Counts branches already added for the current company. The first matching branch
                // reuses the row created for the company; later ones start a new row.
                int numFila = 1;

                if (dsSucursalesAuditaNET != null && dsSucursalesAuditaNET.Tables.Count > 0)
                {
                    if (dsSucursalesAuditaNET.Tables.Contains("Empresa"))
                    {
                        foreach (DataRow dr in dsSucursalesAuditaNET.Tables["Empresa"].Rows)
                        {
                            // Created for every company. If no branch matches, or there is no
                            // Sucursal table, this row is never added, so that company does not
                            // appear in `dtSucursales`.
                            Drow = dtSucursales.NewRow();
                            if (dsSucursalesAuditaNET.Tables["Empresa"].Columns.Contains("Descripcion"))
                            {
                                Drow["Empresa"] = dr["Descripcion"];
                            }

                            if (dsSucursalesAuditaNET.Tables.Contains("Sucursal") && dsSucursalesAuditaNET.Tables["Sucursal"].Rows.Count > 0)
                            {
                                // Branches belong to this company when their generated Empresa_Id
                                // matches this value.
                                int IdEmpresa = (int)dr["Empresa_Id"];

                                foreach (DataRow drSucursal in dsSucursalesAuditaNET.Tables["Sucursal"].Rows)
                                {
                                    if (numFila > 1)
                                    {
                                        Drow = dtSucursales.NewRow();
                                        Drow["Empresa"] = dr["Descripcion"];
                                    }

                                    if ((int)drSucursal["Empresa_Id"] == IdEmpresa)
                                    {
                                        if (dsSucursalesAuditaNET.Tables["Sucursal"].Columns.Contains("Descripcion"))
                                        {
                                            Drow["Sucursal"] = drSucursal["Descripcion"];
                                        }
                                        if (dsSucursalesAuditaNET.Tables["Sucursal"].Columns.Contains("Proyecto"))
                                        {
                                            Drow["IdProyect"] = drSucursal["Proyecto"];
                                        }
                                        if (dsSucursalesAuditaNET.Tables["Sucursal"].Columns.Contains("Division"))
                                        {
                                            Drow["Division"] = drSucursal["Division"];
                                        }

                                        dtSucursales.Rows.Add(Drow);
                                        numFila++;
                                    }
                                }
                                // Reset so the next company's first branch again reuses its own
                                // company row.
                                numFila = 1;
                            }
                        }
                    }

                    string ConnectionString;
                    // Each flattened branch row leads to one project lookup and one set of
                    // database reads.
                    if (dtSucursales != null && dtSucursales.Rows.Count > 0)
                    {
                        foreach (DataRow drBABD in dtSucursales.Rows)
                        {
                            // Obtenemos la cadena de conexión de Chk Net
                            ConnectionString = string.Empty;
                            // These steps sit outside the per-branch try below. A failure here,
                            // such as a DBNull IdProyect, leaves the loop, and the method returns
                            // what has been merged so far.
                            CLS_LicenseServiceProxy ProxyLicensing = new CLS_LicenseServiceProxy();
                            // Called on each new proxy before GetProject.
                            ProxyLicensing.LicenseServiceActive();

                            // Obtenemos la cadena de conexi█n
                            CLS_ProjectInfo ProjectInfo = new CLS_ProjectInfo();
                            int IdProy = (int)drBABD["IdProyect"];
                            // The project record supplies the server, database, user and password
                            // for this branch's database.
                            ProjectInfo = ProxyLicensing.GetProject(IdProy);

                            // Construimos la cadena de conexión
                            ConnectionString = string.Format("Server = {0}; Database = {1}; User Id = {2}; Password = {3};", ProjectInfo.EbookServer, ProjectInfo.EbookDatabase, ProjectInfo.EbookUser, ProjectInfo.EbookPassword);

                            try
                            {
                                // Obtenemos los datos de la empresa
                                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
                                CompaniaBAL.ConnectionString = ConnectionString;
                                // The company's Rfc is used as the table name for both this
                                // branch's RFC list and its invoices.
                                CLS_CompaniaInfo CompaniaInfo = CompaniaBAL.GetCompaniaInfo();

                                //Obtenemos la lista de RFC de la sucursal
                                dtConcentrado2 = GetListaRFCSucursales(ConnectionString, drBABD["Empresa"].ToString(), drBABD["Division"].ToString());
                                // If two branches resolve to the same company Rfc, adding the
                                // second table throws a DuplicateNameException. That branch's
                                // tables are then left out, and its empty-placeholder check does
                                // not run.
                                dtConcentrado2.TableName = CompaniaInfo.Rfc;
                                DsConcentrado.Tables.Add(dtConcentrado2);

                                // Merge appends this branch's rows to the combined table and adds
                                // any columns it does not have yet.
                                dtConcentrado.Merge(dtConcentrado2);

                                //Obtenemos las facturas
                                CLS_Articulo69DAL Articulo69DataAccess = new CLS_Articulo69DAL();
                                Articulo69DataAccess.ConnectionString = ConnectionString;
                                dtFACTURAS = Articulo69DataAccess.GetRelatedInvoicesCallBack(0, 0);
                                // Named the same as the RFC table so `ExportExcelDetails` can look
                                // up a company's invoices by sheet name.
                                dtFACTURAS.TableName = CompaniaInfo.Rfc;
                                DsFacturas.Tables.Add(dtFACTURAS);


                                // A branch with no RFCs still gets a row in the combined table, so
                                // it shows up in the report with blank values.
                                if (dtConcentrado2 == null || dtConcentrado2.Rows.Count == 0)
                                {
                                    InsertarRegistroVacio(drBABD["Empresa"].ToString(), drBABD["Division"].ToString());
                                }
                            }
                            catch (Exception ex)
                            {

                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {

            }
            // Returns the combined table, not the last branch's table.
            return dtConcentrado;
        }

        /// <summary>
        /// Tabla de respaldo para las sucursales
        /// </summary>
        private DataTable dtSucursales = new DataTable();
        /// <summary>
        /// Columns hold the company description, the branch description, the project id used for
        /// the license lookup, and the division used to filter RFCs.
        /// </summary>
        private void CreateTableSucursales()
        {
            dtSucursales = new DataTable("Sucursales");
            dtSucursales.Columns.Add("Empresa", typeof(string));
            dtSucursales.Columns.Add("Sucursal", typeof(string));
            dtSucursales.Columns.Add("IdProyect", typeof(int));
            dtSucursales.Columns.Add("Division", typeof(string));
        }
        /// <summary>
        /// Crea la estructura de una tabla que funcionará como respuesta de validacion y almacenamiento
        /// </summary>
        /// <returns></returns>
        private DataTable CreateTableConcentrado()
        {
            // Builds a 10-column layout. It is only the starting value of the per-branch table;
            // the real branch tables come from the DAL.
            DataTable dtConcentrado = new DataTable();
            dtConcentrado = new DataTable("Concentrado");
            dtConcentrado.Columns.Add("ID", typeof(int));
            dtConcentrado.Columns.Add("RFC", typeof(string));
            dtConcentrado.Columns.Add("RazonSocial", typeof(string));
            dtConcentrado.Columns.Add("Tipo", typeof(string));
            dtConcentrado.Columns.Add("Origen", typeof(string));
            dtConcentrado.Columns.Add("Empresa", typeof(string));
            dtConcentrado.Columns.Add("EstatusInvestigacion", typeof(string));
            dtConcentrado.Columns.Add("Usuario", typeof(string));
            dtConcentrado.Columns.Add("FechaCambio", typeof(DateTime));
            dtConcentrado.Columns.Add("Division", typeof(string));

            return dtConcentrado;
        }
        /// <summary>
        /// Inserta registro vacío
        /// </summary>
        /// <param name="empresa"></param>
        /// <param name="division"></param>
        private void InsertarRegistroVacio(string empresa, string division)
        {
            // Leaves ID and FechaCambio as DBNull and fills the text columns with empty strings,
            // so only Empresa and Division carry values. The row is written to the shared combined
            // table.
            DataRow dr = dtConcentrado.NewRow();
            dr["RFC"] = "";
            dr["RazonSocial"] = "";
            dr["Tipo"] = "";
            dr["Origen"] = "";
            dr["Empresa"] = empresa;
            dr["EstatusInvestigacion"] = "";
            dr["Usuario"] = "";
            dr["Division"] = division;

            dtConcentrado.Rows.Add(dr);
        }


        /// <summary>
        /// Envía el correo con el resultado de la verificacion
        /// </summary>
        /// <param name="WithDetails">[0 = Sí/1 = No] Excel con detalle de documentos</param>
        /// <param name="SendMail">[0 = No/1 = Sí] Envía el correo</param>
        /// <param name="DeleteFile">[0 = No/1 = Sí] Borra el archivo</param>
        public void SendEmailResult(string WithDetails, string SendMail, string DeleteFile)
        {
            // Runs the batch: checks company and SMTP settings, collects every branch's data,
            // writes one workbook, works out recipients, and optionally sends and deletes the
            // file. Each flag is compared against the exact strings "0" or "1".
            try
            {
                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
                // Uses the default connection of `CLS_CompaniaBAL`, not a branch connection.
                CompanyInfo = CompaniaBAL.GetCompaniaInfo();

                if (CompanyInfo == null)
                {
                    throw new Exception("No se ha configurado los datos de la compañia.");
                }

                CLS_ClientConfiguration bll = new CLS_ClientConfiguration();
                CLS_EstuderConfigurationInfo Config = bll.GetConfig();

                if (Config == null)
                {
                    throw new Exception("No se encontró la configuración general de MINETRA (F5).");
                }

                // The SMTP login is also the sender address below, so it must be present and pass
                // `IsValidEmailAddress`.
                if (string.IsNullOrWhiteSpace(Config.SmtpLogin) || !CLS_Email.IsValidEmailAddress(Config.SmtpLogin))
                {
                    throw new Exception("No se ha configurado el correo de salida (F5).");
                }

                // Must run before the export, because it fills the `DsConcentrado` and
                // `DsFacturas` fields the exporters read.
                DataTable ListaSucursales = GetEmpresasAuditaNET();

                // With nothing collected, the method returns quietly: no file and no mail.
                if (ListaSucursales == null || ListaSucursales.Rows.Count <= 0)
                {
                    return;
                }

                // Plantilla de correo
                CLS_EmailTemplate MailTemplateBAL = new CLS_EmailTemplate();

                // `VerifyMailTemplate` creates this template when it is missing; without it the
                // run stops here.
                CLS_EmailTemplateInfo EmailInfo = MailTemplateBAL.GetEmailTemplate(EmailTemplateNames.EnvioCorreoListaNegra);

                if (EmailInfo == null)
                {
                    throw new Exception(string.Format("No se encontró la plantilla de correo: {0}", EmailTemplateNames.EnvioCorreoListaNegra));
                }

                //Excel
                DataSet XlsData = new DataSet();
                XlsData.Tables.Add(ListaSucursales);

                // The Temp folder sits under the current working directory and is created on first
                // use.
                string FolderPath = Path.Combine(Environment.CurrentDirectory, "Temp");

                if (!Directory.Exists(FolderPath))
                {
                    Directory.CreateDirectory(FolderPath);
                }

                // Nombre del archivo
                string File_Name = string.Format("LN69_{0}_{1}.xls", WithDetails == "0" ? "D" : "C", DateTime.Now.ToString("yyyyMMddHHmmssfff"));

                string FilePath = Path.Combine(FolderPath, File_Name);

                try
                {
                    List<string> FilesPath = new List<string>();

                    if (WithDetails == "0")
                    {
                        // The file path is attached only when the export reports success. A failed
                        // export still sends the mail, just without an attachment.
                        if (ExportExcelDetails(DsConcentrado, DsFacturas, FolderPath, Path.GetFileNameWithoutExtension(File_Name)))
                        {
                            FilesPath.Add(FilePath);
                        }
                    }
                    else
                    {
                        if (ExportarExcel(DsConcentrado, FolderPath, Path.GetFileNameWithoutExtension(File_Name)))
                        {
                            FilesPath.Add(FilePath);
                        }
                    }

                    #region EMAIL RECEPTOR
                    // The recipient list file is read from the working directory, one address per
                    // line.
                    string _FilePath = "Correos_ANEK.txt";
                    string content = string.Empty;
                    List<string> ListaCorreosSalida = new List<string>();
                    // Three sources are tried in order: the file if it has text, else
                    // AdministratorEmail split on ";", else the SMTP login.
                    if (File.Exists(_FilePath) && !string.IsNullOrEmpty(File.ReadAllText(_FilePath)))
                    {
                        // Lines are split on `Environment.NewLine`, and lines that fail address
                        // validation are dropped. Example: three lines, one blank and one invalid,
                        // give one recipient.
                        foreach (string _content in File.ReadAllText(_FilePath).Split(new string[] { Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries))
                        {
                            if (!string.IsNullOrWhiteSpace(_content))
                            {
                                if (CLS_Email.IsValidEmailAddress(_content))
                                {
                                    ListaCorreosSalida.Add(_content.Trim());
                            }
                         }
                      }
                            // If the file had text but no valid address, the mail falls back to
                            // the SMTP login.
                            if (ListaCorreosSalida.Count == 0)
                            {
                                ListaCorreosSalida.Add(Config.SmtpLogin.ToString());
                          }
                    }
                    else if (!string.IsNullOrEmpty(Config.AdministratorEmail.ToString()))
                    {
                        // Here an AdministratorEmail with entries but no valid address leaves the
                        // list empty; this branch has no fallback to the SMTP login.
                        foreach (string _content in Config.AdministratorEmail.ToString().Split(new string[] { ";" }, StringSplitOptions.RemoveEmptyEntries))
                        {
                            if (!string.IsNullOrWhiteSpace(_content))
                            {
                                if (CLS_Email.IsValidEmailAddress(_content))
                                {
                                    ListaCorreosSalida.Add(_content.Trim());
                                }
                            }
                        }
                    }
                    else
                    {
                        ListaCorreosSalida.Add(Config.SmtpLogin.ToString());
                    }

                    #endregion

                    // Only "1" sends. With any other value the workbook is still written, and it
                    // is kept unless DeleteFile is "1".
                    if (SendMail == "1")
                    {
                        // The SMTP login is both the authentication user and the sender. The
                        // template subject is passed in two argument positions and the template
                        // body is the message.
                        CLS_Email.SendEmailMessage(Config.SmtpServer,
                        Config.SmtpPort,
                        Config.SmtpLogin,
                        Config.SmtpPass,
                        Config.SmtpLogin,
                        EmailInfo.Subject,
                        ListaCorreosSalida,
                        EmailInfo.Subject,
                        EmailInfo.Body,
                        false,
                        true,
                        FilesPath,
                        Config.SmtpSSL);
                    }
                }
                finally
                {
                    try
                    {
                        // The finally block runs after a send or a send failure, so with
                        // DeleteFile "1" the workbook is removed in either case.
                        if (File.Exists(FilePath) && DeleteFile == "1")
                        {
                            File.Delete(FilePath);
                        }
                    }
                    catch
                    {
                    }



                }


            }
            catch (Exception ex)
            {
                // Adds the method name in front, so messages from inner steps nest as
                // "SendEmailResult: ...".
                throw new Exception(string.Format("SendEmailResult: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Validar si la plantilla de correo ya está agregada, si no lo está, se agrega
        /// </summary>
        public void VerifyMailTemplate()
        {
            // Creates the batch-mail template with fixed sender, display name, subject and body
            // only when none exists. An existing template is left exactly as it is.
            try
            {
                CLS_EmailTemplate EmailTemplateBAL = new CLS_EmailTemplate();
                CLS_EmailTemplateInfo EmailInfo = EmailTemplateBAL.GetEmailTemplate(EmailTemplateNames.EnvioCorreoListaNegra);

                if (EmailInfo == null)
                {
                    EmailInfo = new CLS_EmailTemplateInfo();
                    EmailInfo.Name = EmailTemplateNames.EnvioCorreoListaNegra;
                    EmailInfo.EmailSender = "notificaciones@empresa.example";
                    EmailInfo.DisplayName = "FACTURAK";
                    EmailInfo.Subject = "Resumen Consolidado Lista Negra";
                    EmailInfo.Body = "<P><FONT face=Arial>El proceso autómatico para la verificación del Art. 69 se ha ejecutado. El resultado lo puede ver en el archivo adjunto.</FONT></P>";
                    EmailTemplateBAL.Save(EmailInfo);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("VerifyMailTemplate: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Valida el RFC del Proveedor
        /// </summary>
        /// <param name="RFCProveedor"></param>
        public void ValidateRFCProveedor(string RFCProveedor)
        {
            // Checks one RFC through the remote service. On a hit it builds a one-row result and
            // fetches invoices; otherwise it deletes stored records for that RFC. It then places
            // the result and invoice tables into `dsVALIDATIONS`.
            DataRow Drow;
            DataTable dtBoletinadosActualización69 = new DataTable();
            Lista_RFCs = string.Empty;
            int IdRegistroConsolidado;
            MensajeVerificacion = "OK";
            int CantidadEncontrados = 0;

            String RFCString = RFCProveedor;

            //Llamada al método web del Article69
            FacturakService wFacturaK = new FacturakService();
            Articulo69response responser = new Articulo69response();

            try
            {
                if (dtFACTURAS != null)
                {
                    // Clear empties this same table object wherever it is referenced, including a
                    // copy already placed in `dsVALIDATIONS` or `DsFacturas`.
                    dtFACTURAS.Clear();
                }
                // Creamos la estructura de la tabla
                dtBOLETINADOSIndividual = CreateDefaultResultTableStructureArticulo69();

                if (dtBOLETINADOSIndividual != null)
                {
                    dtBOLETINADOSIndividual.Clear();
                }

                // A single remote call; a null response is treated the same as "not listed".
                responser = wFacturaK.ValidateArticulo69Ex(RFCString);

                if (responser != null && responser.IsArticulo69) //69
                {
                    CantidadEncontrados++;

                    // The consolidated record id from the DAL becomes the row's ID.
                    IdRegistroConsolidado = ValidarRFC(responser.RFC, responser.Tipo);

                    // Only the first status row is used; with no rows the status is an empty
                    // string.
                    DataTable dtEstatusInvestigacion = ValidarEstatusRFC(responser.RFC);

                    Drow = dtBOLETINADOSIndividual.NewRow();
                    Drow["ID"] = IdRegistroConsolidado;
                    Drow["RFC"] = responser.RFC;
                    Drow["RazonSocial"] = responser.RazonSocial;
                    Drow["Tipo"] = responser.Tipo;
                    Drow["Message"] = responser.Message;
                    Drow["Persona"] = responser.Persona;
                    // Dates in year 2000 or earlier, including `DateTime.MinValue`, are treated as
                    // missing and left DBNull. The HTML builders show DBNull as a blank cell.
                    if (responser.FechaInicial.Year > 2000)
                    {
                        // Stored as text in 24-hour time without a leading zero on the hour, and
                        // parsed back with `Convert.ToDateTime` by the HTML builders.
                        Drow["FechaInicial"] = responser.FechaInicial.ToString("yyyy-MM-dd H:mm:ss");
                    }
                    if (responser.FechaPublicacion.Year > 2000)
                    {
                        Drow["FechaPublicacion"] = responser.FechaPublicacion.ToString("yyyy-MM-dd H:mm:ss");
                    }
                    Drow["IsArticulo69"] = responser.IsArticulo69;
                    Drow["EstatusInvestigacion"] = dtEstatusInvestigacion != null && dtEstatusInvestigacion.Rows.Count > 0 ? dtEstatusInvestigacion.Rows[0]["EstatusInvestigacion"].ToString() : "";
                    // The origin comes from the DAL for the RFC as it was passed in, not the RFC
                    // the service returned.
                    Drow["Origen"] = ValidarOrigenRFC(RFCString);
                    dtBOLETINADOSIndividual.Rows.Add(Drow);
                }
                else // No es 69
                {
                    	// An RFC that is not listed has its stored records deleted, and the result
                    	// table stays empty.
                    	DeleteByRFC(RFCString);                   
                }
                // Se obtienen las Facturas en caso de estar en el proceso 69
                if (dtBOLETINADOSIndividual != null && dtBOLETINADOSIndividual.Rows.Count > 0)
                {
                    // The call uses 0, 0, the same arguments as the batch path; this line does not
                    // filter by the checked RFC.
                    dtFACTURAS = GetRelatedInvoicesCallBack(0, 0);
                }

                // After the first call, existing "RFCExternos" and "Facturas" tables are removed
                // first, because a DataSet rejects a second table with the same name.
                if (ValidarDatatable) // envía el clear al dataset, para evitar nombre duplicados en el dataset
                {
                    // En caso de que la relación ya exista
                    if (dsVALIDATIONS.Relations.Contains("Facturas"))
                    {
                        dsVALIDATIONS.Relations.Remove("Facturas");
                    }

                    // Eliminamos la tabla en caso de existir
                    if (dsVALIDATIONS.Tables.Contains("RFCExternos"))
                    {
                        dsVALIDATIONS.Tables.Remove("RFCExternos");
                    }
                    // Eliminamos la tabla en caso de existir
                    if (dsVALIDATIONS.Tables.Contains("Facturas"))
                    {
                        dsVALIDATIONS.Tables.Remove("Facturas");
                    }

                    dtBOLETINADOSIndividual.TableName = "RFCExternos";
                    dsVALIDATIONS.Tables.Add(dtBOLETINADOSIndividual);

                    // From the second call on, invoices are named "Facturas". The first call's
                    // "Facturas1" is not in the removal list, so it stays in the set next to them.
                    dtFACTURAS.TableName = "Facturas";
                    dsVALIDATIONS.Tables.Add(dtFACTURAS);
                }
                else
                {
                    // Añadimos la tabla RFCExternos
                    dtBOLETINADOSIndividual.TableName = "RFCExternos";
                    dsVALIDATIONS.Tables.Add(dtBOLETINADOSIndividual);

                    // Añadimos la tabla Facturas
                    dtFACTURAS.TableName = "Facturas1";
                    dsVALIDATIONS.Tables.Add(dtFACTURAS);

                    ValidarDatatable = true;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ValidateRFCProveedor: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Exportar a Excel con Detalle
        /// </summary>
        /// <param name="DsProveedores">Dataset de Proveedores</param>
        /// <param name="DsFacturas">Dataset de Facturas</param>
        /// <param name="Path">Ruta</param>
        /// <param name="FileName">Nombre del Archivo</param>
        /// <returns></returns>
        private bool ExportExcelDetails(DataSet DsProveedores, DataSet DsFacturas ,string Path, string FileName)
        {
            // Writes one worksheet per company table. Under each RFC row it pastes the invoices
            // whose RFC matches, indented to column B. It returns false for a null or blank
            // argument and for any exception thrown while building or saving.
            try
            {
                if (DsProveedores != null && DsFacturas != null && Path != null && FileName != null && FileName.Trim() != "")
                {
                    string WorkBookPath;
                    IWorkbook WorkBook = Factory.GetWorkbook(System.Globalization.CultureInfo.CurrentCulture);
                    int IndexTabs = 0;
                    int Celda = 0;
                    // Maps a column count to its last column letter: 10 columns gives `abc[9]` =
                    // 'J'. A table with more than 26 columns throws, and the method returns false.
                    char[] abc = "ABCDEFGHIJKLMNOPQRSTUVWXYZ".ToCharArray();
                    string NombreLlave;
                    int UltimaFilaProv = 0;
                    int UltimaFilaFac = 0;
                    // Clone copies only the schema. These two tables act as buffers that hold one
                    // RFC row and its invoices at a time. Both sets need at least one table.
                    DataTable Proveedores = DsProveedores.Tables[0].Clone();
                    Proveedores.TableName = "Proveedores";

                    DataTable Facturas = DsFacturas.Tables[0].Clone();
                    Facturas.TableName = "Facturas";

                    // Una hoja por empresa
                    foreach (DataTable dt in DsProveedores.Tables)
                    {
                        // A new workbook comes with one sheet, so new sheets are added only from
                        // the second table on.
                        if (IndexTabs != 0)
                        {
                            WorkBook.Worksheets.Add();
                        }
                        IWorksheet WorkSheet = WorkBook.Worksheets[IndexTabs];

                        // An empty table still gets its own worksheet, named after the table.
                        if (dt.Rows.Count <= 0)
                        {
                            WorkSheet.UsedRange.Columns.AutoFit();
                            WorkSheet.Name = dt.TableName;
                            Celda = 0;
                            IndexTabs++;
                        }
                        else
                        {
                            // The invoices must be in `DsFacturas` under the same table name. A
                            // missing name gives a null table and the method returns false.
                            NombreLlave = dt.TableName;
                            foreach (DataRow Row in dt.Rows)
                            {
                                // Renglón del RFC
                                Proveedores.ImportRow(Row);
                                // `Celda` moves forward before use. CopyFromDataTable writes a
                                // header row at `Celda` and the data row at `Celda`+1.
                                IRange RangoProveedor = WorkSheet.Cells[string.Format("A{0}", (Celda = Celda + 1))];
                                RangoProveedor.CopyFromDataTable(Proveedores, SpreadsheetGear.Data.SetDataFlags.None);
                                RangoProveedor[string.Format("A{0}:{1}{0}", UltimaFilaProv + 1, abc[Proveedores.Columns.Count - 1].ToString())].Font.Bold = true;
                                RangoProveedor[string.Format("A{0}:{1}{0}", UltimaFilaProv + 1, abc[Proveedores.Columns.Count - 1].ToString())].Interior.Color = System.Drawing.Color.LightGray;
                                // EntireColumn makes the format apply to the whole column, so the
                                // row numbers in the address do not limit it.
                                RangoProveedor[string.Format("I{0}:I{1}", UltimaFilaProv + 2, Proveedores.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";
                                RangoProveedor[string.Format("M{0}:M{1}", UltimaFilaProv + 2, Proveedores.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";
                                RangoProveedor[string.Format("N{0}:N{1}", UltimaFilaProv + 2, Proveedores.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";
                                RangoProveedor[string.Format("O{0}:O{1}", UltimaFilaProv + 2, Proveedores.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";
                                RangoProveedor[string.Format("P{0}:P{1}", UltimaFilaProv + 2, Proveedores.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";
                                UltimaFilaFac = UltimaFilaProv;

                                // Facturas relacionadas al RFC
                                DataRow[] DrNew = DsFacturas.Tables[NombreLlave].Select(string.Format("RFC = '{0}'", Row["RFC"].ToString().Replace("'", "''")));
                                if (DrNew != null && DrNew.Length != 0)
                                {
                                    Facturas.Merge(DrNew.CopyToDataTable());
                                    // Invoices start two rows below the provider header, just
                                    // under its data row. Trace: provider at A1–A2, two invoices
                                    // at B3–B5 (header plus two rows), next provider at A6.
                                    IRange RangoFacturas = WorkSheet.Cells[string.Format("B{0}", (Celda = Celda + 2))];
                                    RangoFacturas.CopyFromDataTable(Facturas, SpreadsheetGear.Data.SetDataFlags.None);
                                    RangoFacturas[string.Format("A{0}:{1}{0}", UltimaFilaFac + 1, abc[Facturas.Columns.Count - 1].ToString())].Font.Bold = true;
                                    RangoFacturas[string.Format("A{0}:{1}{0}", UltimaFilaFac + 1, abc[Facturas.Columns.Count - 1].ToString())].Interior.Color = System.Drawing.Color.LightGray;
                                    RangoProveedor[string.Format("G{0}:G{1}", UltimaFilaProv + 2, Proveedores.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";
                                    RangoProveedor[string.Format("H{0}:H{1}", UltimaFilaProv + 2, Proveedores.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";
                                    // `Celda` now points at the last invoice row, so the next
                                    // provider's `+1` lands on the row right after it.
                                    Celda += Facturas.Rows.Count;
                                    // `Proveedores` holds one row here, so `UltimaFilaProv` goes
                                    // back to 0 before the buffers are cleared.
                                    UltimaFilaProv = Proveedores.Rows.Count - 1;
                                    UltimaFilaFac = Facturas.Rows.Count - 1;
                                    Proveedores.Clear();
                                    Facturas.Clear();
                                }
                                else
                                {
                                    // With no invoices, `Celda` moves onto the provider's data
                                    // row, so the next provider header lands on the row after it.
                                    Celda++;
                                    UltimaFilaProv = Proveedores.Rows.Count - 1;
                                    Proveedores.Clear();
                                    Facturas.Clear();
                                }
                            }
                            WorkSheet.UsedRange.Columns.AutoFit();
                            WorkSheet.Name = dt.TableName;
                            // Row tracking restarts for each worksheet.
                            Celda = 0;
                            IndexTabs++;
                        }
                    }
                    // `mod_path_` prepares the folder part of the path. The workbook is saved in
                    // the Excel 97-2003 .xls format.
                    WorkBookPath = LORVAVEX.EVRERA.Funciones.mod_path_(Path) + FileName + ".xls";
                    WorkBook.SaveAs(WorkBookPath, SpreadsheetGear.FileFormat.Excel8);
                    WorkBook.Close();
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch (Exception ex)
            {
                return false;
            }
        }

        /// <summary>
        /// Exporta a Excel
        /// </summary>
        /// <param name="dsXls"></param>
        /// <param name="Path"></param>
        /// <param name="FileName"></param>
        /// <returns></returns>
        private bool ExportarExcel(DataSet dsXls, string Path, string FileName)
        {
            // Writes each table of the set to its own worksheet, starting at A1 with a bold gray
            // header. It returns false for null or blank arguments and for any exception thrown
            // while building or saving.
            try
            {
                if (dsXls != null && Path != null && FileName != null && FileName.Trim() != "")
                {

                    bool GeneratedFolios = false;
                    string FolioPath;
                    SpreadsheetGear.IWorkbook Folio = SpreadsheetGear.Factory.GetWorkbook(System.Globalization.CultureInfo.CurrentCulture);
                    int IndexTabs = 0;
                    char[] abc = "ABCDEFGHIJKLMNOPQRSTUVWXYZ".ToCharArray();
                    foreach (DataTable dt in dsXls.Tables)
                    {
                        if (IndexTabs != 0)
                        {
                            Folio.Worksheets.Add();
                        }
                        IWorksheet FolWorkSheet = Folio.Worksheets[IndexTabs];

                        // An empty table gets an empty, named worksheet.
                        if (dt.Rows.Count <= 0)
                        {
                            FolWorkSheet.UsedRange.Columns.AutoFit();
                            FolWorkSheet.Name = dt.TableName;
                            IndexTabs++;
                        }
                        else
                        {
                            // Writes the header row at row 1 and the data from row 2.
                            FolWorkSheet.Cells["A1"].CopyFromDataTable(dt, SpreadsheetGear.Data.SetDataFlags.None);
                            // The header range ends at the column letter for the table's column
                            // count. More than 26 columns throws, and the method returns false.
                            FolWorkSheet.Cells[string.Format("A1:{0}1", abc[dt.Columns.Count - 1].ToString())].Font.Bold = true;
                            FolWorkSheet.Cells[string.Format("A1:{0}1", abc[dt.Columns.Count - 1].ToString())].Interior.Color = System.Drawing.Color.LightGray;
                            FolWorkSheet.Cells[string.Format("I2:I{0}", dt.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";
                            FolWorkSheet.Cells[string.Format("M2:M{0}", dt.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";
                            FolWorkSheet.Cells[string.Format("N2:N{0}", dt.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";
                            FolWorkSheet.Cells[string.Format("O2:O{0}", dt.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";
                            FolWorkSheet.Cells[string.Format("P2:P{0}", dt.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";
                            FolWorkSheet.UsedRange.Columns.AutoFit();
                            FolWorkSheet.Name = dt.TableName;
                            IndexTabs++;
                        }                       
                    }

                    FolioPath = LORVAVEX.EVRERA.Funciones.mod_path_(Path) + FileName + ".xls";
                    Folio.SaveAs(FolioPath, SpreadsheetGear.FileFormat.Excel8);
                    Folio.Close();
                    // Set only after SaveAs and Close finish without throwing.
                    GeneratedFolios = true;

                    return GeneratedFolios;
                }
                else
                {
                    return false;
                }
            }
            catch (Exception ex)
            {
                return false;
            }
        }


        /// <summary>
        /// Guardar bitacora de la verificación 69
        /// </summary>
        /// <param name="TotalVericacion"></param>
        /// <param name="CantidadEncontrados"></param>
        /// <param name="RFCs"></param>
        /// <param name="mensaje"></param>
        /// <param name="Acccion"></param>
        private void GuardarBitacoraVerificacion(int TotalVericacion, int CantidadEncontrados, string RFCs, string mensaje, string Acccion)
        {
            // Computes per-origin RFC counts and invoice counts and totals for the listed RFCs,
            // then saves them as one history record. `RFCs` must be a DataTable IN list of quoted
            // literals, such as 'A','B'.
            try
            {
                CLS_HistorialVerificacionArticulo69Info HistorialVerificacionArticulo69Info = new CLS_HistorialVerificacionArticulo69Info();
                // Round-tripping through this format drops the milliseconds, so the stored time is
                // cut to whole seconds.
                string Fecha = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");

                HistorialVerificacionArticulo69Info.FechaVerificacion = Convert.ToDateTime(Fecha);
                HistorialVerificacionArticulo69Info.CantidadEncontrados = CantidadEncontrados;
                HistorialVerificacionArticulo69Info.TotalVericacion = TotalVericacion;
                HistorialVerificacionArticulo69Info.Message = mensaje;
                HistorialVerificacionArticulo69Info.Accion = Acccion;
                if (string.IsNullOrEmpty(RFCs))
                    RFCs = "''";
                HistorialVerificacionArticulo69Info.Articulo = "69";

                // Count returns 0 when nothing matches. The DBNull checks matter for the sums
                // below, which return DBNull when no rows match.
                object ObjResult = dtRFCsInternos.Compute("count(RFC)", string.Format("Origen = 'Proveedores' and RFC in ({0})", RFCs));

                if (ObjResult != null && ObjResult != DBNull.Value)
                {
                    HistorialVerificacionArticulo69Info.CantidadRFCProveedores = Convert.ToInt32(ObjResult);
                }
                else
                {
                    HistorialVerificacionArticulo69Info.CantidadRFCProveedores = 0;
                }

                object ObjResult1 = dtRFCsInternos.Compute("count(RFC)", string.Format("Origen = 'Clientes' and RFC in ({0})", RFCs));

                if (ObjResult1 != null && ObjResult1 != DBNull.Value)
                {
                    HistorialVerificacionArticulo69Info.CantidadRFCClientes = Convert.ToInt32(ObjResult1);
                }
                else
                {
                    HistorialVerificacionArticulo69Info.CantidadRFCClientes = 0;
                }


                // The invoice table must have UUIDSAT, TotalSAT, Origen and RFC columns for these
                // expressions.
                object ObjResult2 = dtFACTURAS.Compute("count(UUIDSAT)", string.Format("Origen = 'Proveedores' and RFC in ({0})", RFCs));

                if (ObjResult2 != null && ObjResult2 != DBNull.Value)
                {
                    HistorialVerificacionArticulo69Info.TotalComprobantesProveedores = Convert.ToInt32(ObjResult2);
                }
                else
                {
                    HistorialVerificacionArticulo69Info.TotalComprobantesProveedores = 0;
                }

                object ObjResult3 = dtFACTURAS.Compute("sum(TotalSAT)", string.Format("Origen = 'Proveedores' and RFC in ({0})", RFCs));

                if (ObjResult3 != null && ObjResult3 != DBNull.Value)
                {
                    HistorialVerificacionArticulo69Info.MontoTotalProveedores = Convert.ToDouble(ObjResult3);
                }
                else
                {
                    HistorialVerificacionArticulo69Info.MontoTotalProveedores = 0;
                }

                object ObjResult5 = dtFACTURAS.Compute("count(UUIDSAT)", string.Format("Origen = 'Clientes' and RFC in ({0})", RFCs));

                if (ObjResult5 != null && ObjResult5 != DBNull.Value)
                {
                    HistorialVerificacionArticulo69Info.TotalComprobantesClientes = Convert.ToInt32(ObjResult5);
                }
                else
                {
                    HistorialVerificacionArticulo69Info.TotalComprobantesClientes = 0;
                }

                object ObjResult6 = dtFACTURAS.Compute("sum(TotalSAT)", string.Format("Origen = 'Clientes' and RFC in ({0})", RFCs));

                if (ObjResult6 != null && ObjResult6 != DBNull.Value)
                {
                    HistorialVerificacionArticulo69Info.MontoTotalClientes = Convert.ToDouble(ObjResult6);
                }
                else
                {
                    HistorialVerificacionArticulo69Info.MontoTotalClientes = 0;
                }

                // These totals cover both origins, so they equal the Proveedores and Clientes
                // figures added together, except for invoices whose Origen is neither.
                object ObjResult7 = dtFACTURAS.Compute("count(UUIDSAT)", string.Format("RFC in ({0})", RFCs));

                if (ObjResult7 != null && ObjResult7 != DBNull.Value)
                {
                    HistorialVerificacionArticulo69Info.TotalComprobantes = Convert.ToInt32(ObjResult7);
                }
                else
                {
                    HistorialVerificacionArticulo69Info.TotalComprobantes = 0;
                }

                object ObjResult8 = dtFACTURAS.Compute("sum(TotalSAT)", string.Format("RFC in ({0})", RFCs));

                if (ObjResult8 != null && ObjResult8 != DBNull.Value)
                {
                    HistorialVerificacionArticulo69Info.MontoTotalFacturas = Convert.ToDouble(ObjResult8);
                }
                else
                {
                    HistorialVerificacionArticulo69Info.MontoTotalFacturas = 0;
                }


                CLS_HistorialVerificacionArticulo69BAL HistorialVerificacionArticulo69BAL = new CLS_HistorialVerificacionArticulo69BAL();
                // Saves through a separate history business object.
                HistorialVerificacionArticulo69BAL.Save(HistorialVerificacionArticulo69Info);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GuardarBitacoraVerificacion: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Obtiene todos los RFCS de la empresa principal
        /// </summary>
        /// <param name="ConexionSucursales">Conexion de la empresa principal</param>
        /// <param name="Empresa">Nombre de la empresa</param>
        /// <param name="Division">Id de la empresa</param>
        /// <returns></returns>
        public DataTable GetListaRFCSucursales(string ConexionSucursales, string Empresa, string Division)
        {
            // Runs against the branch's connection string, not the one on `_Articulo69DAO`.
            return _Articulo69DAO.GetRFCSListaNegra(ConexionSucursales, Empresa, Division);
        }

        /// <summary>
        /// Obtiene todos los detalles de los RFCS de la empresa principal
        /// </summary>
        /// <param name="ConexionSucursales">Conexion de la empresa principal</param>
        /// <param name="Empresa">Nombre de la empresa</param>
        /// <param name="Division">Id de la empresa</param>
        /// <returns></returns>
        public DataTable GetListaRFCSucursalesDetallado(string ConexionSucursales, string Empresa, string Division)
        {
            // Detailed version of the branch RFC query, also run on the given connection string.
            return _Articulo69DAO.GetRFCSListaNegraDetallado(ConexionSucursales, Empresa, Division);
        }

        /// <summary>
        /// Builds one table in the Article 69B layout, suppliers first and then clients, with
        /// Origen set to "Proveedores" or "Clientes". An RFC that is both gets two rows.
        /// </summary>
        public DataTable GetSuppliersAndClient()
        {
            try
            {
                DataTable dtSuppliers = CreateDefaultResultTableStructureArticulo69B();

                // New DAL instance; see the note on `_Articulo69DAO` about the connection string.
                _Articulo69DAO = new CLS_Articulo69DAL();

                List<CLS_SupplierInfo> lstSupplierInfo = _Articulo69DAO.GetSuppliers();

                List<CLS_ClientInfo> lstClients = _Articulo69DAO.GetClients();

                DataRow dr;

                if (lstSupplierInfo != null && lstSupplierInfo.Count > 0)
                {
                    foreach (CLS_SupplierInfo Supplier in lstSupplierInfo)
                    {
                        dr = dtSuppliers.NewRow();
                        dr["ID"] = Supplier.Id;
                        dr["RFC"] = Supplier.RFC;
                        dr["RazonSocial"] = Supplier.RazonSocial;
                        dr["Origen"] = "Proveedores";
                        dtSuppliers.Rows.Add(dr);
                    }
                }

                if (lstClients != null && lstClients.Count > 0)
                {
                    foreach (CLS_ClientInfo Client in lstClients)
                    {
                        dr = dtSuppliers.NewRow();
                        dr["ID"] = Client.Id;
                        dr["RFC"] = Client.RFC;
                        dr["RazonSocial"] = Client.RazonSocial;
                        dr["Origen"] = "Clientes";
                        dtSuppliers.Rows.Add(dr);
                    }
                }
                return dtSuppliers;
            }
            catch (Exception ex)
            {
                // Error messages use the "GetSuppliers" prefix, the same as the two sibling
                // methods.
                throw new Exception(string.Format("CLS_Articulo69BAL.GetSuppliers: {0}", ex.Message));
            }
        }


        /// <summary>
        /// `Origen` is compared case-sensitively with "Proveedores" or "Clientes". Any other value
        /// returns an empty table with the 21 Article 69B columns.
        /// </summary>
        public DataTable GetSuppliersOrClient(string Origen)
        {
            try
            {
                DataTable dtSuppliers = CreateDefaultResultTableStructureArticulo69B();

                _Articulo69DAO = new CLS_Articulo69DAL();

                List<CLS_SupplierInfo> lstSupplierInfo = Origen == "Proveedores" ? _Articulo69DAO.GetSuppliers() : null;

                List<CLS_ClientInfo> lstClients = Origen == "Clientes" ? _Articulo69DAO.GetClients() : null;

                DataRow dr;

                if (lstSupplierInfo != null && lstSupplierInfo.Count > 0)
                {
                    foreach (CLS_SupplierInfo Supplier in lstSupplierInfo)
                    {
                        dr = dtSuppliers.NewRow();
                        dr["ID"] = Supplier.Id;
                        dr["RFC"] = Supplier.RFC;
                        dr["RazonSocial"] = Supplier.RazonSocial;
                        dr["Origen"] = "Proveedores";
                        dtSuppliers.Rows.Add(dr);
                    }
                }

                if (lstClients != null && lstClients.Count > 0)
                {
                    foreach (CLS_ClientInfo Client in lstClients)
                    {
                        dr = dtSuppliers.NewRow();
                        dr["ID"] = Client.Id;
                        dr["RFC"] = Client.RFC;
                        dr["RazonSocial"] = Client.RazonSocial;
                        dr["Origen"] = "Clientes";
                        dtSuppliers.Rows.Add(dr);
                    }
                }
                return dtSuppliers;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_Articulo69BAL.GetSuppliers: {0}", ex.Message));
            }
        }

        public string ValidarOrigenRFC(string RFC)
        {
            // `ValidateRFCProveedor` uses this to fill the Origen column of its result row.
            return _Articulo69DAO.ValidarOrigenRFC(RFC);
        }


        public DataTable GetListaRFC(string FHAINI, string FHAFIN, string Campo, string Origen, string ListaRFCs)
        {
            // Same as the four-string overload, plus an RFC list passed through unchanged.
            return _Articulo69DAO.GetListaRFC(FHAINI, FHAFIN, Campo, Origen, ListaRFCs);
        }

        /// <summary>
        /// Elimina los RFCS de la empresa principal por RFC
        /// </summary>
        /// <param name="RFC">RFC a eliminar</param>
        /// <returns></returns>
        public int DeleteByRFC(string RFC)
        {
            // `ValidateRFCProveedor` calls this when the service reports an RFC as not listed.
            return _Articulo69DAO.DeleteByRFC(RFC);
        }

        /// <summary>
        /// Cargar la lista RFC que se eliminan o actualizan y que no son de Facturak
        /// </summary>
        public void LoadBlacklistIndividual(CLS_BackgroundCallBack CallBack)
        {
            // The callback object is handed to the DAL load, which reports progress through it.
            _Articulo69DAO.LoadBlacklistIndividual(CallBack);
        }

        /// <summary>
        /// Obtiene los RFCs en base al tipo
        /// </summary>
        /// <param name="tipo"></param>
        /// <returns></returns>
        public DataTable GetBoletinados(int tipo)
        {
            try
            {
                // Failures are rethrown with a "GetBoletinados" prefix.
                return _Articulo69DAO.GetBoletinados(tipo);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetBoletinados: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Obtiene los RFCs 
        /// </summary>
        /// <param name="RFCS"> Los RFC para ser consultados</param>
        /// <returns></returns>
        public DataTable GetBoletinadosRFC(string RFCS)
        {
            try
            {
                // `RFCS` is passed as one string in the format the DAL query expects.
                return _Articulo69DAO.GetBoletinadosRFC(RFCS);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetBoletinadosRFC: {0}", ex.Message));
            }
        }


        /// <summary>
        /// Valida si hay actualizaciones el dia de hoy
        /// </summary>
        /// <returns></returns>
        public bool isVerifiedToday()
        {
            try
            {
                // Failures are rethrown with an "isVerifiedToday" prefix.
                return _Articulo69DAO.isVerifiedToday();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("isVerifiedToday: {0}", ex.Message));
            }

        }
        /// <summary>
        /// Fecha de la última actualizacion del os RFC
        /// </summary>
        /// <returns></returns>
        public DateTime FechaActualizacion()
        {
            // Forwarded without wrapping, so DAL exceptions reach the caller as they are.
            return _Articulo69DAO.FechaActualizacion();

        }
        /// <summary>
        ///  Elimina todos los RFC
        /// </summary>
        /// <returns></returns>
        public int DeleteRFC()
        {
            try
            {
                // Removes every stored RFC through the DAL and returns its result.
                return _Articulo69DAO.DeleteRFC();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("DeleteRFC: {0}", ex.Message));
            }
        }

        public void ActualizacionNuevosEstatus()
        {
            // Forwarded without wrapping or return value.
            _Articulo69DAO.ActualizacionNuevosEstatus();

        }
        

        /// <summary>
        /// Estructura del Dataset Relacionado a las facturas Rechazadas, Aceptadas y Pendientes
        /// </summary>
        /// <returns></returns>
        public DataTable CreateDefaultResultTableStructureRelatedInvoices()
        {
            // Layout for invoice detail rows, with a short ID and decimal amount columns.
            DataTable dtArticulo69 = new DataTable("ARTICULO69_DETAIL");
            dtArticulo69.Columns.Add("ID", typeof(short));
            dtArticulo69.Columns.Add("RFC", typeof(string));
            dtArticulo69.Columns.Add("RazonSocial", typeof(string));
            dtArticulo69.Columns.Add("Serie", typeof(string));
            dtArticulo69.Columns.Add("Folio", typeof(string));
            dtArticulo69.Columns.Add("UUID", typeof(string));
            dtArticulo69.Columns.Add("Fecha", typeof(decimal));
            dtArticulo69.Columns.Add("Subtotal", typeof(decimal));
            dtArticulo69.Columns.Add("Descuento", typeof(decimal));
            dtArticulo69.Columns.Add("IVA", typeof(decimal));
            dtArticulo69.Columns.Add("Total", typeof(decimal));
            dtArticulo69.Columns.Add("IsCancelled", typeof(bool));
            return dtArticulo69;
        }
        /// <summary>
        /// Crear la estructura del ARTICULO69
        /// </summary>
        /// <returns></returns>
        public DataTable CreateDefaultResultTableStructureArticulo69()
        {
            // Article 69 result layout: the Marcar checkbox, a long ID, then the columns the HTML
            // builders and `ValidateRFCProveedor` read and write.
            DataTable dtArticulo69 = new DataTable("ARTICULO69");
            dtArticulo69.Columns.Add("Marcar", typeof(bool));
            dtArticulo69.Columns.Add("ID", typeof(long));
            dtArticulo69.Columns.Add("RFC", typeof(string));
            dtArticulo69.Columns.Add("RazonSocial", typeof(string));
            dtArticulo69.Columns.Add("Tipo", typeof(string));
            dtArticulo69.Columns.Add("IsArticulo69", typeof(bool));
            dtArticulo69.Columns.Add("EstatusInvestigacion", typeof(string));
            dtArticulo69.Columns.Add("Message", typeof(string));
            dtArticulo69.Columns.Add("Persona", typeof(string));
            dtArticulo69.Columns.Add("FechaInicial", typeof(string));
            dtArticulo69.Columns.Add("FechaPublicacion", typeof(string));
            dtArticulo69.Columns.Add("FechaListaSAT", typeof(string));
            dtArticulo69.Columns.Add("FechaActualizacionLista", typeof(string));
            dtArticulo69.Columns.Add("FechaValidacionRFC", typeof(string));
            dtArticulo69.Columns.Add("Origen", typeof(string));
            return dtArticulo69;
        }

        /// <summary>
        /// Crear la estructura del ARTICULO69B
        /// </summary>
        /// <returns></returns>
        public DataTable CreateDefaultResultTableStructureArticulo69B()
        {
            // Article 69B layout, 21 columns, with the same table name "ARTICULO69" as the Article
            // 69 layout.
            DataTable dtArticulo69 = new DataTable("ARTICULO69");
            dtArticulo69.Columns.Add("Marcar", typeof(bool));
            dtArticulo69.Columns.Add("ID", typeof(long));
            dtArticulo69.Columns.Add("RFC", typeof(string));
            dtArticulo69.Columns.Add("RazonSocial", typeof(string));
            dtArticulo69.Columns.Add("Tipo", typeof(string));
            dtArticulo69.Columns.Add("InfoSATpresunto", typeof(string));
            dtArticulo69.Columns.Add("InfoDOFpresunto", typeof(string));
            dtArticulo69.Columns.Add("InfoDesvirtuaron", typeof(string));
            dtArticulo69.Columns.Add("InfoDefinitivo", typeof(string));
            dtArticulo69.Columns.Add("FechaSATpresunto", typeof(string));
            dtArticulo69.Columns.Add("FechaDOFpresunto", typeof(string));
            dtArticulo69.Columns.Add("FechaSATdesvirtuaron", typeof(string));
            dtArticulo69.Columns.Add("FechaDOFdesvirtuaron", typeof(string));
            dtArticulo69.Columns.Add("FechaSATdefinitivo", typeof(string));
            dtArticulo69.Columns.Add("FechaDOFdefinitivo", typeof(string));
            dtArticulo69.Columns.Add("FechaListaSAT", typeof(string));
            dtArticulo69.Columns.Add("FechaActualizacionLista", typeof(string));
            dtArticulo69.Columns.Add("FechaValidacionRFC", typeof(string));
            dtArticulo69.Columns.Add("IsArticulo69", typeof(bool));
            dtArticulo69.Columns.Add("EstatusInvestigacion", typeof(string));
            dtArticulo69.Columns.Add("Origen", typeof(string));
            return dtArticulo69;
        }

        public CLS_Template_Field_Collection GetFieldCollectionStructure()
        {
            // Describes 13 fields, the Article 69 result columns except Marcar and ID. Each sits
            // at X 5, with Y going up by 20 from 20 to 260.
            CLS_Template_Field_Collection FieldCollection = new CLS_Template_Field_Collection();
            CLS_Template_Fields Field = new CLS_Template_Fields();
            Field = new CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 20;
            Field.Description = "RFC";
            Field.Documentation = "";
            Field.FieldName = "RFC";
            // TEXTO, SINO and FECHA are the field type codes used across this list, with TEXTO for
            // text fields.
            Field.FieldType = "TEXTO";
            Field.Length = 50;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 1;
            FieldCollection.Add(Field);

            Field = new CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 40;
            Field.Description = "RazonSocial";
            Field.Documentation = "";
            Field.FieldName = "RazonSocial";
            Field.FieldType = "TEXTO";
            Field.Length = 1000;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 2;
            FieldCollection.Add(Field);

            Field = new CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 60;
            Field.Description = "IsArticulo69";
            Field.Documentation = "";
            Field.FieldName = "IsArticulo69";
            // SINO is the type given to the boolean IsArticulo69 column.
            Field.FieldType = "SINO";
            Field.Length = 2;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 3;
            FieldCollection.Add(Field);

            Field = new CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 80;
            Field.Description = "Tipo";
            Field.Documentation = "";
            Field.FieldName = "Tipo";
            Field.FieldType = "TEXTO";
            Field.Length = 50;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 4;
            FieldCollection.Add(Field);

            Field = new CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 100;
            Field.Description = "EstatusInvestigacion";
            Field.Documentation = "";
            Field.FieldName = "EstatusInvestigacion";
            Field.FieldType = "TEXTO";
            Field.Length = 500;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 15;
            FieldCollection.Add(Field);

            Field = new CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 120;
            Field.Description = "Message";
            Field.Documentation = "";
            Field.FieldName = "Message";
            Field.FieldType = "TEXTO";
            Field.Length = 8000;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 16;
            FieldCollection.Add(Field);

            Field = new CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 140;
            Field.Description = "Persona";
            Field.Documentation = "";
            Field.FieldName = "Persona";
            Field.FieldType = "TEXTO";
            Field.Length = 2;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 17;
            FieldCollection.Add(Field);

            Field = new CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 160;
            Field.Description = "FechaInicial";
            Field.Documentation = "";
            Field.FieldName = "FechaInicial";
            // The date fields are typed FECHA, while the Article 69 result table stores these
            // values as strings.
            Field.FieldType = "FECHA";
            Field.Length = 100;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 18;
            FieldCollection.Add(Field);

            Field = new CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 180;
            Field.Description = "FechaPublicacion";
            Field.Documentation = "";
            Field.FieldName = "FechaPublicacion";
            Field.FieldType = "FECHA";
            Field.Length = 100;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 19;
            FieldCollection.Add(Field);

            Field = new CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 200;
            Field.Description = "FechaListaSAT";
            Field.Documentation = "";
            Field.FieldName = "FechaListaSAT";
            Field.FieldType = "FECHA";
            Field.Length = 100;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 19;
            FieldCollection.Add(Field);

            Field = new CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 220;
            Field.Description = "FechaActualizacionLista";
            Field.Documentation = "";
            Field.FieldName = "FechaActualizacionLista";
            Field.FieldType = "FECHA";
            Field.Length = 100;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 19;
            FieldCollection.Add(Field);

            Field = new CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 240;
            Field.Description = "FechaValidacionRFC";
            Field.Documentation = "";
            Field.FieldName = "FechaValidacionRFC";
            Field.FieldType = "FECHA";
            Field.Length = 100;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 19;
            FieldCollection.Add(Field);

            Field = new CLS_Template_Fields();
            Field.Coord_X = 5;
            Field.Coord_Y = 260;
            Field.Description = "Origen";
            Field.Documentation = "";
            Field.FieldName = "Origen";
            Field.FieldType = "TEXTO";
            Field.Length = 100;
            Field.Width = 112;
            Field.SectionType = 'E';
            Field.TabIndex = 20;
            FieldCollection.Add(Field);

            return FieldCollection;
        }

        /// <summary>
        /// Holds the template name shared by `SendEmailResult` and `VerifyMailTemplate`.
        /// </summary>
        public struct EmailTemplateNames
        {
            public const string EnvioCorreoListaNegra = "EnvioCorreoArt69";
        }

        /// <summary>
        /// Assembles the book definition: folios start at 1, the last user is the global logged-in
        /// user, and the template fields come from `GetFieldCollectionStructure`.
        /// </summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            string BookDescription = "Book para almacenar RFC del Articulo 69 Auditanet.";
            CLS_BookInfo Book = new CLS_BookInfo();
            Book.ActualFolio = 1;
            Book.InitialFolio = 1;
            Book.LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
            Book.Name = BookName;
            Book.Description = "Tabla para almacenar RFC del Articulo 69.";
            Book.HeaderTableName = BookName;
            Book.Status = CLS_BookInfo.eStatus.Active;
            CLS_Template Template = new CLS_Template();
            Template.Description = BookName;
            Template.Version = TemplateVersion;
            Template.Fields = GetFieldCollectionStructure();
            return new CLS_BookStructure(AssemblyName, Book, BookDescription, Template);
        }

        public string GetBodyArticulo69()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine("<p align='center'><strong>Listado de RFC bajo el Articulo 69</strong></p>");
            sb.AppendLine("<p>  <strong>Total de RFC: @TOTAL </strong></p>");
            sb.AppendLine("<p>@TABLA</p>");
            return sb.ToString();
        }

        /// <summary>
        /// Genera el cuerpo de la plantilla de correo para los nuevos RFCs
        /// </summary>
        /// <returns></returns>
        public string GetBodyPlantillaArticulo69(DataTable dt)
        {
            // Returns just the HTML table (no title or total) for the rows given. A null or empty
            // table produces a "no incidents" paragraph instead. Failures carry a
            // "GetTableArticulo69" prefix.
            try
            {
                StringBuilder sb = new StringBuilder();
                if (dt != null && dt.Rows.Count > 0)
                {
                    sb.AppendLine("<center><table width='1582' border='1' style='font-size:13px'>");
                    sb.AppendLine("  <tr bgcolor='#33CCFF'>");
                    sb.AppendLine("    <td width='70' height='23'><b>ID</b></td>");
                    sb.AppendLine("    <td width='145'><b>RFC</b></td>");
                    sb.AppendLine("    <td width='187'><b>Razon Social</b></td>");
                    sb.AppendLine("    <td width='153'><b>Tipo</b></td>");
                    sb.AppendLine("    <td width='46'><b>Estado</b></td>");
                    sb.AppendLine("    <td width='192'><b>Mensaje</b></td>");
                    sb.AppendLine("    <td width='192'><b><p>Persona</b></p></td>");
                    sb.AppendLine("    <td width='192'><b>Fecha Inicial</b></td>");
                    sb.AppendLine("    <td width='190'><b>Fecha Publicación</b></td>");
                    sb.AppendLine("    <td width='151'><b>EstatusInvestigacion</b></td>");
                    sb.AppendLine("  </tr>");
                    foreach (DataRow row in dt.Rows)
                    {
                        sb.AppendLine("  <tr>");
                        sb.AppendLine(string.Format("    <td width='70' height='23'>{0}</td>", row["ID"].ToString()));
                        sb.AppendLine(string.Format("    <td width='145'>{0}</td>", row["RFC"].ToString()));
                        sb.AppendLine(string.Format("    <td width='187'>{0}</td>", row["RazonSocial"].ToString()));
                        sb.AppendLine(string.Format("    <td width='153'>{0}</td>", row["Tipo"].ToString()));
                        sb.AppendLine(string.Format("    <td width='46'>{0}</td>", row["IsArticulo69"].ToString() == "True" ? "&#10003;" : "X"));
                        sb.AppendLine(string.Format("    <td width='192'>{0}</td>", row["Message"].ToString()));
                        sb.AppendLine(string.Format("    <td width='192'>{0}</td>", row["Persona"].ToString()));
                        sb.AppendLine(string.Format("    <td width='192'>{0}</td>", string.IsNullOrEmpty(row["FechaInicial"].ToString()) ? "" : Convert.ToDateTime(row["FechaInicial"]).ToString("yyyy-MM-dd")));
                        sb.AppendLine(string.Format("    <td width='190'>{0}</td>", string.IsNullOrEmpty(row["FechaPublicacion"].ToString()) ? "" : Convert.ToDateTime(row["FechaPublicacion"]).ToString("yyyy-MM-dd")));
                        sb.AppendLine(string.Format("    <td width='151'>{0}</td>", row["EstatusInvestigacion"].ToString()));
                        sb.AppendLine("  </tr>");
                    }
                    sb.AppendLine("</table>");
                    sb.AppendLine("</center>");
                }
                else
                {
                    sb.AppendLine("<p>No se encontraron clientes/proveedores con incidencias.</p>");
                }
                return sb.ToString();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetTableArticulo69: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns 0 without touching templates when no company is configured. Otherwise it creates
        /// the template, or refreshes the body of an existing one, and returns the Save result.
        /// </summary>
        public int GetOrCreateTemplateArticulo69()
        {
            try
            {
                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
                if (CompaniaBAL.GetCompaniaInfo() == null)
                {
                    return 0;
                }

                CLS_EmailTemplate TemplateBLL = new CLS_EmailTemplate();
                CLS_ClientConfiguration bll = new CLS_ClientConfiguration();
                CLS_EstuderConfigurationInfo Config = bll.GetConfig();

                CLS_EmailTemplateInfo TemplateInfo = TemplateBLL.GetEmailTemplate(PlantillaArticulo69);

                if (TemplateInfo == null)
                {
                    TemplateInfo = new CLS_EmailTemplateInfo();
                    TemplateInfo.Name = PlantillaArticulo69;
                    TemplateInfo.DisplayName = "Artículo 69";
                    TemplateInfo.Body = GetBodyArticulo69();
                    TemplateInfo.EmailSender = "remitente@correo.example";
                    // The sender stays the placeholder address unless the SMTP login is non-empty,
                    // differs from that placeholder and passes address validation.
                    if (!string.IsNullOrEmpty(Config.SmtpLogin) && Config.SmtpLogin != "remitente@correo.example" )
                    {
                        if (CLS_Email.IsValidEmailAddress(Config.SmtpLogin))
                        {
                            TemplateInfo.EmailSender = Config.SmtpLogin;
                        }
                        else
                        {
                            TemplateInfo.EmailSender = "remitente@correo.example";
                        }
                    }
                    TemplateInfo.Subject = "Reporte de Estados de RFCs bajo el Articulo 69";
                }
                else
                {
                    // An existing template keeps its sender and subject; only the body is reset on
                    // every call.
                    TemplateInfo.Body = GetBodyArticulo69();
                }
                return TemplateBLL.Save(TemplateInfo);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetOrCreateTemplateArticulo69: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Same flow as `GetOrCreateTemplateArticulo69`, under the incidents template name, with
        /// its own subject and the same body text.
        /// </summary>
        public int GetOrCreateTemplateArticulo69Incidencias()
        {
            try
            {
                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
                if (CompaniaBAL.GetCompaniaInfo() == null)
                {
                    return 0;
                }

                CLS_EmailTemplate TemplateBLL = new CLS_EmailTemplate();
                CLS_ClientConfiguration bll = new CLS_ClientConfiguration();
                CLS_EstuderConfigurationInfo Config = bll.GetConfig();

                CLS_EmailTemplateInfo TemplateInfo = TemplateBLL.GetEmailTemplate(PlantillaArticulo69Incidencias);

                if (TemplateInfo == null)
                {
                    TemplateInfo = new CLS_EmailTemplateInfo();
                    TemplateInfo.Name = PlantillaArticulo69Incidencias;
                    TemplateInfo.DisplayName = "Artículo 69";
                    TemplateInfo.Body = GetBodyArticulo69();
                    TemplateInfo.EmailSender = "remitente@correo.example";
                    // The same sender rule applies: the SMTP login is used only when it is set,
                    // differs from the placeholder and is a valid address.
                    if (!string.IsNullOrEmpty(Config.SmtpLogin) && Config.SmtpLogin != "remitente@correo.example")
                    {
                        if (CLS_Email.IsValidEmailAddress(Config.SmtpLogin))
                        {
                            TemplateInfo.EmailSender = Config.SmtpLogin;
                        }
                        else
                        {
                            TemplateInfo.EmailSender = "remitente@correo.example";
                        }
                    }
                    TemplateInfo.Subject = "Reporte de Incidencias de Estados de RFCs bajo el Articulo 69";
                }
                else
                {
                    // As in the other template, only the body is refreshed when the template
                    // already exists.
                    TemplateInfo.Body = GetBodyArticulo69();
                }

                return TemplateBLL.Save(TemplateInfo);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetOrCreateTemplateArticulo69Incidencias: {0}", ex.Message));
            }
        }

        #endregion
    }
}
