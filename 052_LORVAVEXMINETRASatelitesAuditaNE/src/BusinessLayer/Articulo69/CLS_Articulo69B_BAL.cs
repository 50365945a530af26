/*
 * Keeps the status of RFCs under Article 69B. Most public methods pass straight through to one
 * shared data-access object, while others build HTML e-mail bodies, e-book and template
 * definitions, and result-table layouts. The main workflow is SendEmailResult, which checks
 * company and mail settings and then calls GetEmpresasAuditaNET. That method reads a local XML
 * list of companies and branches, opens each branch's database through the license service, and
 * collects RFC lists and related invoices into instance fields. Those fields go to a
 * SpreadsheetGear .xls export, which is mailed and optionally deleted. VerifyMailTemplate must
 * have created the mail template first, or SendEmailResult throws.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;

using LORVAVEX.MINETRA.CoreFoundation.eBook.Glob;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using System.Text;
using System.IO;
using SpreadsheetGear;
using SpreadsheetGear.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.mx.com.facturak.www;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.MZIP;
using System.Net.Mail;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using GLOBAL = LORVAVEX.EVRERA.GLOBAL;
using EMAIL = LORVAVEX.EVRERA.BusinessLayer;
using Funciones = LORVAVEX.EVRERA.Funciones;
using System.Diagnostics.Eventing.Reader;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69
{
    // Funciones here is EVRERA's class: the library's namespace Core.Funciones would hide it from the usings above
    using Funciones = LORVAVEX.EVRERA.Funciones;

    public class CLS_Articulo69B_BAL
    {
            /// <summary>
            /// Used as the book's Name and as its HeaderTableName in GetBookStructure, so the
            /// stored header table takes this name.
            /// </summary>
            public const string BookName = "RFCArticulo69B";
            /// <summary>
            /// Stamped on the template built in GetBookStructure.
            /// </summary>
            public const string TemplateVersion = "4.2.1.8";
            /// <summary>
            /// These two names are lookup keys for stored e-mail templates. The GetOrCreate methods
            /// search by name and create a new record when nothing matches, so renaming a constant
            /// leaves the old record behind and starts a new one.
            /// </summary>
            public const string PlantillaArticulo69B = "Notificacion De Estatus Articulo69B";
            public const string PlantillaArticulo69BIncidencias = "Notificacion de Incidencias De Estatus Articulo69B";

            public struct EmailTemplateNames
            {
                /// <summary>
                /// SendEmailResult looks the template up through this constant, while
                /// VerifyMailTemplate creates it under the same text written as a literal. Both
                /// must stay identical, or the lookup finds nothing and SendEmailResult throws.
                /// </summary>
                public const string EnvioCorreoListaNegra = "EnvioCorreoArt69B";
            }

            /// <summary>
            /// Set by SendEmailResult from the default company settings and used there only to
            /// check that a company is configured.
            /// </summary>
            private CLS_CompaniaInfo CompanyInfo;

            /// <summary>
            /// One data-access object serves every pass-through method, so they all share its
            /// connection string. GetSuppliers, GetSuppliersAndClient and GetSuppliersOrClient
            /// replace it with a fresh instance.
            /// </summary>
            private LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Articulo69.CLS_Articulo69BDAL _Articulo69BDAO
               = new Core.DataLayer.Articulo69.CLS_Articulo69BDAL();
        #region Codigo UTILIZADO
            /// <summary>
            /// Holds no value of its own: reads and writes go to the data-access object, so the
            /// setting lasts only as long as that instance.
            /// </summary>
            public string ConnectionString
            {
                get { return _Articulo69BDAO.ConnectionString; }
                set { _Articulo69BDAO.ConnectionString = value; }
            }
            /// <summary>
            /// The data-layer exception is replaced by a new Exception that carries only its
            /// message, so callers lose the inner exception and its stack.
            /// </summary>
            public CLS_Articulo69BInfo GetEntityObject(DataRow row)
            {
                try
                {
                    return _Articulo69BDAO.GetEntityObject(row);
                }
                catch (Exception ex)
                {
                    throw new Exception(ex.Message);
                }
            }
            /// <summary>
            /// A null row returns 0 without reaching the data layer. Otherwise the result is
            /// whatever the data layer's Insert returns.
            /// </summary>
            public int Insertar(DataRow Dr)
            {
                if (Dr != null)
                {
                    return _Articulo69BDAO.Insert(Dr);
                }
                return 0;
            }
            public CLS_Articulo69BInfo GetEntityObject(int id)
            {
                try
                {
                    return _Articulo69BDAO.GetEntityObject(id);
                }
                catch (Exception ex)
                {
                    throw new Exception(ex.Message);
                }
            }
            /// <summary>
            /// An Id above zero is treated as an existing record and updated (Id 5 goes to Update),
            /// while Id 0 or a negative Id is inserted. A null entity falls through to return 0.
            /// </summary>
            public int Save(CLS_Articulo69BInfo Articulo69Info)
            {
                try
                {
                    if (Articulo69Info != null)
                    {
                        if (Articulo69Info.Id > 0)
                        {
                            return _Articulo69BDAO.Update(Articulo69Info);
                        }
                        else
                        {
                            return _Articulo69BDAO.Insert(Articulo69Info);
                        }
                    }
                }
                catch (Exception ex)
                {
                    throw new Exception(ex.Message);
                }
                return 0;
            }
            public DataTable GetSuppliers()
            {
                try
                {
                    // Starts from the full 21-column ARTICULO69 layout, so the caller gets the
                    // same schema even when no supplier exists. Only ID, RFC and RazonSocial are
                    // filled, and the other columns stay DBNull.
                    DataTable dtProv = CreateDefaultResultTableStructureArticulo69B();
                    _Articulo69BDAO = new Core.DataLayer.Articulo69.CLS_Articulo69BDAL();
                    List<CLS_SupplierInfo> _proveedores = _Articulo69BDAO.GetSuppliers();
                    // A null or empty supplier list skips the loop and returns the empty
                    // structured table.
                    if (_proveedores != null)
                    {
                        if (_proveedores.Count > 0)
                        {
                            DataRow _row;
                            #region Proveedores
                            foreach (CLS_SupplierInfo _proveedor in _proveedores)
                            {
                                _row = dtProv.NewRow();
                                // The ID column is typed long, so the supplier Id is widened on
                                // assignment.
                                _row["ID"] = _proveedor.Id;
                                _row["RFC"] = _proveedor.RFC;
                                _row["RazonSocial"] = _proveedor.RazonSocial;

                                dtProv.Rows.Add(_row);
                            }
                            #endregion
                        }
                    }
                    return dtProv;
                }
                catch (Exception ex)
                {
                    // The prefix names this method, so the caller can tell which step failed.
                    throw new Exception(string.Format("CLS_Articulo69BAL.GetSuppliers: {0}", ex.Message));
                }
            }
            /// <summary>
            /// Checks every row in turn with one remote call per row through the overload below. A
            /// null table does nothing.
            /// </summary>
            public void ValidateArticulo69B(DataTable DtProveedores)
            {
                if (DtProveedores != null)
                {

                    foreach (DataRow drProv in DtProveedores.Rows)
                    {
                        ValidateArticulo69B(drProv);
                    }

                }
            }
            /// <summary>
            /// The row must have an RFC column and an IsArticulo69B column, or the indexers throw
            /// ArgumentException. A null row does nothing.
            /// </summary>
            public void ValidateArticulo69B(DataRow row)
            {
                if (row != null)
                {
                    // A new service proxy is built for every row, so checking a table of n rows
                    // builds n proxies and makes n calls.
                    FacturakService _facturakservice
                        = new FacturakService();
                    Articulo69Bresponse _respuesta
                        = _facturakservice.ValidateArticulo69BEx(row["RFC"].ToString());

                    if (_respuesta != null && _respuesta.IsArticulo69)
                    {
                        row["IsArticulo69B"] = false;
                    }
                    else
                    {
                        row["IsArticulo69B"] = true;
                    }
                }
            }
            /// <summary>
            /// This method and the pass-throughs below add no logic and all use the shared
            /// data-access object and its current connection string.
            /// </summary>
            public DataTable GetRelatedInvoices()
            {
                return _Articulo69BDAO.GetRelatedInvoices();
            }
            public DataTable GetRelatedInvoicesByRFC(string RFC)
            {
                return _Articulo69BDAO.GetRelatedInvoicesByRFC(RFC);
            }
            public DataTable GetRelatedInvoicesCallBack(int CurrentArticle, int Origin, bool JustNew = false)
            {
                return _Articulo69BDAO.GetRelatedInvoicesCallBack(CurrentArticle, Origin, JustNew);
            }
            public DataTable GetListaRFC()
            {
                return _Articulo69BDAO.GetListaRFC();
            }
            public DataTable GetListaRFC2(bool JustNew = false)
            {
                return _Articulo69BDAO.GetListaRFC2(JustNew);
            }
            public DataTable GetListaRFC(string FHAINI, string FHAFIN, string Campo, string Origen)
            {
                return _Articulo69BDAO.GetListaRFC(FHAINI, FHAFIN, Campo, Origen);
            }
            /// <summary>
            /// This one-string overload of GetListaRFC calls GetListaNegraRFC in the data layer,
            /// not GetListaRFC. The overload chosen depends only on how many arguments the caller
            /// passes.
            /// </summary>
            public DataTable GetListaRFC(string ListaRFCs)
            {
                return _Articulo69BDAO.GetListaNegraRFC(ListaRFCs);
            }
            /// <summary>
            /// Passes the same kind of list argument as GetListaRFC(string), but to the lookup by
            /// Id.
            /// </summary>
            public DataTable GetListaRFCById(string ListaRFCs)
            {
                return _Articulo69BDAO.GetListaRFCById(ListaRFCs);
            }
            public int ValidarRFC(string RFC, string Tipo)
            {
                return _Articulo69BDAO.ValidarRFC(RFC, Tipo);
            }
            public int Update(DataRow nRow)
            {
                return _Articulo69BDAO.Update(nRow);
            }
            public int CambiarEstatusInvestigacion(string ListaID, string Estatus)
            {
                return _Articulo69BDAO.CambiarEstatusInvestigacion(ListaID, Estatus);
            }
            public DataTable ValidarEstatusRFC(string RFC)
            {
                return _Articulo69BDAO.ValidarEstatusRFC(RFC);
            }
            public DataTable ValidarEstatusRFC(string RFC, int Origen)
            {
                return _Articulo69BDAO.ValidarEstatusRFC(RFC, Origen);
            }
            /// <summary>
            /// Renders the rows of dt as an HTML table with a total-count heading. dt must not be
            /// null and must have the ten columns read below. DataTable matches column names
            /// case-insensitively when no exact match exists, so InfoSATPresunto also finds the
            /// InfoSATpresunto column of the ARTICULO69 layout.
            /// </summary>
            public string GetPlantillaArticulo69B(DataTable dt)
            {
                StringBuilder body = new StringBuilder();

                body.AppendLine(@"<p align='center'><strong>Listado de RFC bajo el Articulo 69B</strong></p>");
                // The total is simply dt.Rows.Count, including any placeholder rows the table may
                // hold.
                body.AppendLine(string.Format(@"<p>  <strong>Total de RFC: {0}</strong></p>", dt.Rows.Count));

                body.AppendLine(@"<center><table width='1582' border='1' style='font-size:13px'>");
                body.AppendLine(@"  <tr bgcolor='#33CCFF'>");
                body.AppendLine(@"    <td width='70' height='23'><b>ID</b></td>");
                body.AppendLine(@"    <td width='145'><b>RFC</b></td>");
                body.AppendLine(@"    <td width='187'><b>Razon Social</b></td>");
                body.AppendLine(@"    <td width='153'><b>Tipo</b></td>");
                body.AppendLine(@"    <td width='46'><b>Estado</b></td>");
                body.AppendLine(@"    <td width='192'><b>InfoSATPresunto</b></td>");
                body.AppendLine(@"    <td width='192'><b><p>InfoDOFPresunto</b></p></td>");
                body.AppendLine(@"    <td width='192'><b>InfoDesvirtuaron</b></td>");
                body.AppendLine(@"    <td width='190'><b>InfoDefinitivo</b></td>");
                body.AppendLine(@"    <td width='151'><b>EstatusInvestigacion</b></td>");
                body.AppendLine(@"  </tr>");

                foreach (DataRow row in dt.Rows)
                {
                    body.AppendLine(@"  <tr>");
                    body.AppendLine(string.Format(@"    <td width='70' height='23'>{0}</td>", row["ID"].ToString()));
                    body.AppendLine(string.Format(@"    <td width='145'>{0}</td>", row["RFC"].ToString()));
                    body.AppendLine(string.Format(@"    <td width='187'>{0}</td>", row["RazonSocial"].ToString()));
                    body.AppendLine(string.Format(@"    <td width='153'>{0}</td>", row["Tipo"].ToString()));
                    // A boolean true converts to the text "True", which selects the entity. False
                    // or DBNull (which converts to "") gives X.
                    body.AppendLine(string.Format(@"    <td width='46'>{0}</td>", row["IsArticulo69"].ToString() == "True" ? "&#10003;" : "X"));
                    body.AppendLine(string.Format(@"    <td width='192'>{0}</td>", row["InfoSATPresunto"].ToString()));
                    // Only the InfoDOFPresunto value is wrapped in a paragraph, matching the
                    // header cell above.
                    body.AppendLine(string.Format(@"    <td width='192'><p>{0}</p></td>", row["InfoDOFPresunto"].ToString()));
                    body.AppendLine(string.Format(@"    <td width='192'>{0}</td>", row["InfoDesvirtuaron"].ToString()));
                    body.AppendLine(string.Format(@"    <td width='190'>{0}</td>", row["InfoDefinitivo"].ToString()));
                    body.AppendLine(string.Format(@"    <td width='151'>{0}</td>", row["EstatusInvestigacion"].ToString()));
                    body.AppendLine(@"  </tr>");

                }
                body.AppendLine(@"</table>");
                body.AppendLine(@"</center>");

                return body.ToString();
            }

        #region Nuevo Método para Artículo 69B Globales

        /// <summary>
        /// Branch list rebuilt by CreateTableSucursales on every GetEmpresasAuditaNET call. It has
        /// one row per company-branch pair read from the XML file.
        /// </summary>
        private DataTable dtSucursales = new DataTable();
        /// <summary>
        /// Consolidated RFC table that GetEmpresasAuditaNET returns. It gets its columns from the
        /// first branch table merged into it. Nothing in the class clears it, so a second run on
        /// the same instance adds to the first run's rows.
        /// </summary>
        private DataTable dtConcentrado = new DataTable();
        /// <summary>
        /// Holds one RFC table per branch, named after the branch company's RFC. ExportarExcel
        /// writes one sheet per table, and ExportExcelDetails reads the same set.
        /// </summary>
        private DataSet DsConcentrado = new DataSet();
        /// <summary>
        /// Holds the related-invoice tables, named like those in DsConcentrado, so
        /// ExportExcelDetails can find a branch's invoices by sheet name.
        /// </summary>
        private DataSet DsFacturas = new DataSet();
        /// <summary>
        /// Holds only the invoice table fetched most recently. Each one is also kept in DsFacturas.
        /// </summary>
        private DataTable dtFACTURAS = new DataTable();

        /// <summary>
        /// Loads companies and branches from a local XML file. For each branch it looks up the
        /// database through the license service, then collects that database's RFC list and related
        /// invoices into the shared fields. Any failure outside the per-branch try ends the method
        /// with a wrapped exception.
        /// </summary>
        private DataTable GetEmpresasAuditaNET()
        {
            DataSet ds; DataTable emp = new DataTable();
            string path = string.Empty;
            emp = CreateTableConcentrado();
            // Rebuilding dtSucursales here means each run starts with an empty branch list.
            CreateTableSucursales();
            try
            {
                // The path is relative, so the file is looked for in the process's current
                // directory.
                path = "EmpresasAuditaNETConfig.xml";
                ds = new DataSet();
                ds.ReadXml(path);
                DataRow emprow;

                // Counts the branches added for the current company. The first match reuses the
                // row created per company, and later matches need a fresh row.
                int iSuc = 1;
                if (ds != null && ds.Tables.Count > 0)
                {
                    if (ds.Tables.Contains("Empresa"))
                    {
                        foreach (DataRow row in ds.Tables["Empresa"].Rows)
                        {
                            // One row is prepared per company. It is only added to dtSucursales
                            // once a matching branch fills it.
                            emprow = dtSucursales.NewRow();

                            if (ds.Tables["Empresa"].Columns.Contains("Descripcion"))
                                emprow["Empresa"] = row["Descripcion"];

                            // A company with no Sucursal table, or no rows in it, adds no branch
                            // row and so is not queried at all.
                            if (ds.Tables.Contains("Sucursal") && ds.Tables["Sucursal"].Rows.Count > 0)
                            {
                                // Empresa_Id is the integer key that DataSet.ReadXml generates to
                                // link nested Sucursal elements to their Empresa. A direct cast
                                // works because that column is typed int.
                                int idempresa = (int)row["Empresa_Id"];

                                foreach (DataRow rowS in ds.Tables["Sucursal"].Rows)
                                {
                                    // Example: for a company with two matching branches, the first
                                    // branch fills the row made at 291 (iSuc 1 to 2). The second
                                    // branch gets a new row with the company name copied in.
                                    if (iSuc > 1)
                                    {
                                        emprow = dtSucursales.NewRow();
                                        emprow["Empresa"] = row["Descripcion"];
                                    }

                                    // Every Sucursal row in the file is scanned for each company,
                                    // and only those linked to the current company are kept.
                                    if ((int)rowS["Empresa_Id"] == idempresa)
                                    {
                                        if (ds.Tables["Sucursal"].Columns.Contains("Descripcion"))
                                            emprow["Sucursal"] = rowS["Descripcion"];

                                        if (ds.Tables["Sucursal"].Columns.Contains("Proyecto"))
                                            emprow["IdProyect"] = rowS["Proyecto"];

                                        if (ds.Tables["Sucursal"].Columns.Contains("Division"))
                                            emprow["Division"] = rowS["Division"];

                                        dtSucursales.Rows.Add(emprow);
                                        iSuc++;
                                    }
                                }
                            }
                            // Resets the count so the next company again starts by filling its own
                            // first row.
                            iSuc = 1;
                        }

                    }
                    string parametrosConn = string.Empty;

                    if (dtSucursales != null && dtSucursales.Rows.Count > 0)
                    {
                        foreach (DataRow rowSuc in dtSucursales.Rows)
                        {
                            LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy _licenserow
                                = new CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy();
                            // The license service is activated before GetProject, and a new proxy
                            // is built for every branch.
                            _licenserow.LicenseServiceActive();

                            LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo _proyecto
                                = new CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();

                            // This cast sits outside the per-branch try. A branch with no Proyecto
                            // value (DBNull) throws InvalidCastException, and the whole method
                            // then fails through the outer catch.
                            int idpro = (int)rowSuc["IdProyect"];

                            _proyecto = _licenserow.GetProject(idpro);
                            // The connection string for the branch database is assembled from the
                            // project's ebook server, database, user and password fields.
                            parametrosConn = string.Format(@"Server = {0}; Database = {1}; User Id = {2}; Password = {3};",
                                _proyecto.EbookServer, _proyecto.EbookDatabase, _proyecto.EbookUser, _proyecto.EbookPassword);
                            // Errors from here on are swallowed per branch, so one unreachable
                            // branch database does not stop the rest. That branch then adds no
                            // rows, no sheet and no placeholder row.
                            try
                            {
                                // The branch's own company record supplies the RFC used below to
                                // name its tables.
                                CLS_CompaniaInfo companiaInfo = new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                                {
                                    ConnectionString = parametrosConn
                                }.GetCompaniaInfo();

                                // Passes the branch connection explicitly, so the shared
                                // data-access object's own connection string does not matter here.
                                DataTable dt69B = GetListaRFCSucursales(parametrosConn, rowSuc["Empresa"].ToString(), rowSuc["Division"].ToString());
                                // The company RFC becomes the table name. That name is the
                                // worksheet name in both exports and the key ExportExcelDetails
                                // uses to find the invoice table.
                                dt69B.TableName = companiaInfo.Rfc;

                                // Table names must be unique within a DataSet, so adding a second
                                // table with an RFC already present throws. The empty catch below
                                // then passes that branch over.
                                DsConcentrado.Tables.Add(dt69B);
                                // Merge copies the rows into dtConcentrado and, by default, adds
                                // any columns it lacks. That is how the initially columnless table
                                // gets its schema.
                                dtConcentrado.Merge(dt69B);

                                Core.DataLayer.Articulo69.CLS_Articulo69DAL _Articulo69 = new Core.DataLayer.Articulo69.CLS_Articulo69DAL
                                {
                                    ConnectionString = parametrosConn
                                };
                                // Uses the CLS_Articulo69DAL data layer, not the 69B one, on the
                                // same branch connection.
                                dtFACTURAS = _Articulo69.GetRelatedInvoicesCallBack(1, 0, false);
                                // Named after the same RFC as the branch's RFC table so the
                                // detailed export can pair them.
                                dtFACTURAS.TableName = companiaInfo.Rfc;
                                DsFacturas.Tables.Add(dtFACTURAS);

                                if (dt69B == null || dt69B.Rows.Count == 0)
                                {
                                    // A branch with no RFCs still appears in the consolidated
                                    // table, as a row with only its company and division filled.
                                    InsertarRegistroVacio(rowSuc["Empresa"].ToString(), rowSuc["Division"].ToString());
                                }

                            }
                            catch
                            {

                            }
                        }
                    }

                }
            }
            catch (Exception ex)
            {
                // The prefix marks failures that happened before or outside the per-branch try.
                throw new Exception(string.Format("GetEmpresasAuditaNET: {0} ", ex.Message));
            }
            // Returns the shared field itself, not a copy, so later changes by the caller affect
            // this instance's state.
            return dtConcentrado;
        }
        private void CreateTableSucursales()
        {
            // Replaces any previous branch table with a new one named Sucursales and four columns.
            // IdProyect is int, so the Proyecto value is converted on assignment.
            dtSucursales = new DataTable("Sucursales");
            dtSucursales.Columns.Add("Empresa", typeof(string));
            dtSucursales.Columns.Add("Sucursal", typeof(string));
            dtSucursales.Columns.Add("IdProyect", typeof(int));
            dtSucursales.Columns.Add("Division", typeof(string));
        }
        /// <summary>
        /// Builds an empty table named Concentrado with ten columns.
        /// </summary>
        private DataTable CreateTableConcentrado()
        {
            DataTable dt = new DataTable();
            dt = new DataTable("Concentrado")
            {
                Columns = {
                { "ID", typeof(int)}, { "RFC", typeof(string)} ,{ "RazonSocial", typeof(string)},
                { "Tipo", typeof(string)},  { "Origen", typeof(string)},
                { "Empresa", typeof(string)},{ "EstatusInvestigacion", typeof(string)},
                { "Usuario", typeof(string)}, { "FechaCambio", typeof(DateTime)} ,
                { "Division", typeof(string)}
            }
            };
            return dt;
        }
        /// <summary>
        /// Adds a placeholder row to dtConcentrado. Text fields are set to empty strings, while ID
        /// and FechaCambio are left DBNull. dtConcentrado must already have every column named
        /// here, or the indexers throw.
        /// </summary>
        private void InsertarRegistroVacio(string empresa, string division)
        {
            DataRow _row = dtConcentrado.NewRow();
            _row["RFC"] = "";
            _row["RazonSocial"] = "";
            _row["Tipo"] = "";
            _row["Origen"] = "";
            _row["Empresa"] = empresa;
            _row["EstatusInvestigacion"] = "";
            _row["Usuario"] = "";
            _row["Division"] = division;

            dtConcentrado.Rows.Add(_row);
        }

        /// <summary>
        /// The three flags are strings compared to exact text. WithDetails "0" picks the detailed
        /// export with invoices, and any other value picks the plain one. SendMail "1" sends the
        /// mail. DeleteFile "1" removes the generated file afterwards.
        /// </summary>
        public void SendEmailResult(string WithDetails,string SendMail, string DeleteFile)
        {
            try
            {
                var empresaBal = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
                // Reads the company from the default connection, not from any branch.
                CompanyInfo = empresaBal.GetCompaniaInfo();
                if (CompanyInfo == null)
                    throw new Exception("No se ha configurado los datos de la compañia.");

                var configbal = new LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration();
                
                var info = configbal.GetConfig();
                if (info == null)
                    throw new Exception("No se encontró la configuración general de CONSOFT (F5).");
                // The SMTP login must be present and pass the address check because it is used
                // both as sender and as a fallback recipient.
                if (string.IsNullOrWhiteSpace(info.SmtpLogin) || !EMAIL.CLS_Email.IsValidEmailAddress(info.SmtpLogin))
                    throw new Exception("No se ha configurado el correo de salida (F5).");

                // Runs the whole branch collection, which also fills DsConcentrado and DsFacturas
                // for the exports below.
                DataTable dtDatos = GetEmpresasAuditaNET();
                if (dtDatos == null || dtDatos.Rows.Count <= 0)
                {
                    // With no consolidated rows, nothing is exported or sent and no error is
                    // raised.
                    return;
                }
                CLS_EmailTemplateInfo template = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate()
                        .GetEmailTemplate(EmailTemplateNames.EnvioCorreoListaNegra);
                
                // VerifyMailTemplate creates this template when it is missing, and it must have
                // run before this point.
                if (template == null)
                    throw new Exception(string.Format("No se encontró la plantilla de correo: {0}", EmailTemplateNames.EnvioCorreoListaNegra));

                DataSet ds = new DataSet();
                ds.Tables.Add(dtDatos);

                // Files go to a Temp folder under the current directory, which is created if
                // missing.
                string path = Path.Combine(Environment.CurrentDirectory, "Temp");
                if (!Directory.Exists(path)) Directory.CreateDirectory(path);

                // The letter is D when WithDetails is "0" and C otherwise, followed by a timestamp
                // down to milliseconds, giving names such as LN69B_D_<timestamp>.xls.
                string fileName69B = string.Format("LN69B_{0}_{1}.xls",WithDetails=="0" ? "D" : "C" ,DateTime.Now.ToString("yyyyMMddHHmmssfff"));
                string filePath = Path.Combine(path, fileName69B);

                try
                {
                    List<string> attch = new List<string>();
                    if (WithDetails == "0")
                    {
                        // Only the bare name is passed because both exporters append .xls
                        // themselves. The saved file must resolve to filePath for the attachment
                        // and the cleanup to find it.
                        if (ExportExcelDetails(DsConcentrado, DsFacturas, path, Path.GetFileNameWithoutExtension(fileName69B)))
                        {
                            // The path is attached only when the export reports success.
                            // ExportExcelDetails returns false on any error, so the mail then goes
                            // out without an attachment. ExportarExcel throws instead, which skips
                            // the mail.
                            attch.Add(filePath);
                        }
                    }
                    else
                    {
                        if (ExportarExcel(DsConcentrado, path, Path.GetFileNameWithoutExtension(fileName69B)))
                        {
                            attch.Add(filePath);
                        }
                    }
                        // Enviar correo a los destinatarios de archivo txt.
                        string Urltxt = "Correos_ANEK.txt";
                        List<string> Destinatarios = new List<string>();
                        // Recipients come first from the text file, one address per line, keeping
                        // only valid trimmed ones and falling back to the SMTP login if none
                        // survive. Without the file, they come from the administrator addresses
                        // separated by semicolons, or else from the SMTP login alone.
                        if (File.Exists(Urltxt) && !string.IsNullOrEmpty(File.ReadAllText(Urltxt)))
                        {
                            // Splits on Environment.NewLine and drops empty entries, so blank
                            // lines are ignored.
                            string[] Correos = (File.ReadAllText(Urltxt)).Split(new string[] { Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries);
                            foreach (string correo in Correos)
                            {
                                if (!string.IsNullOrWhiteSpace(correo) && EMAIL.CLS_Email.IsValidEmailAddress(correo))
                                {
                                    Destinatarios.Add(correo.Trim());
                                }
                            }
                            // Si el correo está vacío agregar el correo de la cuenta de salida.
                            if (Destinatarios.Count == 0)
                                Destinatarios.Add(info.SmtpLogin.ToString());
                        }
                        else if (!string.IsNullOrEmpty(info.AdministratorEmail.ToString()))
                        {
                            // The administrator field may hold several addresses separated by
                            // semicolons. Each one is checked before it is added.
                            foreach (string correo in info.AdministratorEmail.ToString().Split(new string[] { ";" }, StringSplitOptions.RemoveEmptyEntries))
                            {
                                if (!string.IsNullOrWhiteSpace(correo) && EMAIL.CLS_Email.IsValidEmailAddress(correo))
                                {
                                    Destinatarios.Add(correo.Trim());
                                }
                            }
                        }
                        else
                        { Destinatarios.Add(info.SmtpLogin.ToString()); }

                        // With any SendMail value other than "1", the file is still built and the
                        // cleanup below still applies.
                        if (SendMail == "1")
                        {
                            // The SMTP login is both the authenticated account and the sender. The
                            // template supplies subject and body, and attch may be empty.
                            LORVAVEX.EVRERA.BusinessLayer.CLS_Email.SendEmailMessage(info.SmtpServer, info.SmtpPort, info.SmtpLogin, info.SmtpPass, info.SmtpLogin,
                                template.Subject, Destinatarios, template.Subject, template.Body, false, true, attch, info.SmtpSSL);
                        }
                }
                finally
                {
                    // Limpiar los archivos generados en la función.
                    try
                    {
                        // The file is deleted only when the caller asks for it. Errors while
                        // deleting are ignored so they cannot replace an exception already in
                        // flight from the export or send.
                        if (File.Exists(filePath) && DeleteFile == "1")
                            File.Delete(filePath);
                    }
                    catch
                    {

                    }
                }
            }
            catch (Exception ex)
            {
                // Every failure above, including those of the branch run and of ExportarExcel,
                // reaches the caller with this prefix and only the original message.
                throw new Exception(string.Format("SendEmailResult: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Writes one sheet per RFC table. Each RFC row is written as its own one-row table with a
        /// header, followed, when that RFC has invoices, by the invoice table starting in column B.
        /// Returns false for invalid arguments or any exception, and true after saving.
        /// </summary>
        private bool ExportExcelDetails(DataSet DsProveedores, DataSet DsFacturas, string Path, string FileName)
        {
            try
            {
                // Any null argument, or a blank file name, returns false without creating a
                // workbook.
                if (DsProveedores != null && DsFacturas != null && Path != null && FileName != null && FileName.Trim() != "")
                {
                    string Url;
                    IWorkbook workbook = Factory.GetWorkbook(System.Globalization.CultureInfo.CurrentCulture);
                    int ws = 0;
                    int wsRow = 0;
                    // Maps a column count to its last column letter, for example 10 columns to J.
                    // More than 26 columns would index past Z and throw, which this method turns
                    // into false.
                    char[] alfabeto = "ABCDEFGHIJKLMNOPQRSTUVWXYZ".ToCharArray();
                    string NombreHJ = string.Empty; // Nombre de la hoja

                    int ProvRow = 0;
                    int Factrow = 0;          
                    // Clone copies the schema without rows. It takes the first table of each set,
                    // so every table in the set must share that schema for ImportRow and Merge to
                    // line up.
                    DataTable dtProveedor = DsProveedores.Tables[0].Clone();
                    dtProveedor.TableName = "Proveedores";
                    DataTable dtFacturas = DsFacturas.Tables[0].Clone();
                    dtFacturas.TableName = "Facturas";
                    // The worksheet index ws follows the table order. The first sheet already
                    // exists in a new workbook, and each later table adds one.
                    foreach (DataTable dtExcel in DsProveedores.Tables)
                    {
                        NombreHJ = dtExcel.TableName;

                        //Agregar una nueva hoja
                        if (ws != 0) workbook.Worksheets.Add();

                        IWorksheet worksheet = workbook.Worksheets[ws];

                        // An RFC table with no rows still gets an empty sheet named after it, so
                        // every branch appears in the workbook.
                        if (dtExcel.Rows.Count <= 0)
                        {
                            //Ajustar las columnas
                            worksheet.UsedRange.Columns.AutoFit();

                            //Nombre de las hojas
                            worksheet.Name = dtExcel.TableName;
                            wsRow = 0;
                            ws++;
                            continue;
                        }
                        // -----------------------------

                        foreach (DataRow row in dtExcel.Rows)
                        { 
                            // dtProveedor is cleared at the end of each pass, so it holds exactly
                            // this one row when copied to the sheet.
                            dtProveedor.ImportRow(row);
                            // wsRow counts sheet rows written so far. The pre-increment starts
                            // each RFC block on the next free row, row 1 for the first.
                            IRange A1 = worksheet.Cells[string.Format("A{0}", ++wsRow)];
                            // SetDataFlags.None writes the column names as a header row and then
                            // the data, so each block uses two rows: header at wsRow, data at
                            // wsRow+1.
                            A1.CopyFromDataTable(dtProveedor, SetDataFlags.None);                         

                            // Columnas
                            A1[string.Format("A{0}:{1}{0}", ProvRow + 1, alfabeto[dtProveedor.Columns.Count - 1].ToString())].Font.Bold = true;
                            // ProvRow is always reset to dtProveedor.Rows.Count - 1, which is 0
                            // with one imported row, so ProvRow + 1 is 1 on every pass.
                            A1[string.Format("A{0}:{1}{0}", ProvRow + 1, alfabeto[dtProveedor.Columns.Count - 1].ToString())].Interior.Color = System.Drawing.Color.LightGray;

                            // NumberFormat on EntireColumn applies to the whole sheet column,
                            // whatever rows the address names.
                            A1[string.Format("I{0}:I{1}", ProvRow + 2, dtProveedor.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";

                            // Factrow is set from ProvRow, so the invoice header range below also
                            // evaluates to row 1 of its range.
                            Factrow = ProvRow;

                            // Single quotes in the RFC are doubled to keep the filter expression
                            // valid, so an RFC such as O'X becomes 'O''X'. The invoice table must
                            // exist under the sheet's name, or the null table throws and the
                            // method returns false.
                            DataRow[] filterRow = DsFacturas.Tables[NombreHJ].Select(string.Format("RFC = '{0}'", row["RFC"].ToString().Replace("'", "''")));

                            if (filterRow != null && filterRow.Length > 0)
                            {
                                // CopyToDataTable turns the matched rows into a table, and Merge
                                // adds them to the emptied dtFacturas so it has the cloned schema.
                                dtFacturas.Merge(filterRow.CopyToDataTable());
                                // Example with wsRow 1: the RFC header is on row 1 and its data on
                                // row 2. wsRow becomes 3, so the invoice header goes to B3 and the
                                // invoices to rows 4 and on.
                                IRange A2 = worksheet.Cells[string.Format("B{0}", wsRow += 2)];
                                A2.CopyFromDataTable(dtFacturas, SetDataFlags.None);

                                A2[string.Format("A{0}:{1}{0}", Factrow + 1, alfabeto[dtFacturas.Columns.Count - 1].ToString())].Font.Bold = true;
                                A2[string.Format("A{0}:{1}{0}", Factrow + 1, alfabeto[dtFacturas.Columns.Count - 1].ToString())].Interior.Color = System.Drawing.Color.LightGray;

                                A1[string.Format("G{0}:G{1}", ProvRow + 2, dtProveedor.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";
                                // These two formats are applied only when the RFC has invoices,
                                // but they span whole columns, so they affect every block on the
                                // sheet.
                                A1[string.Format("H{0}:H{1}", ProvRow + 2, dtProveedor.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";

                                // Continuing the example with 2 invoices: wsRow becomes 5, the
                                // last invoice row, so the next RFC block starts at row 6.
                                wsRow += dtFacturas.Rows.Count;
                                ProvRow = dtProveedor.Rows.Count - 1;
                                Factrow = dtFacturas.Rows.Count - 1;

                                // Both buffers are emptied so the next RFC row starts alone and
                                // only its own invoices are merged.
                                dtProveedor.Clear();
                                dtFacturas.Clear();
                            }
                            else
                            {
                                // With no invoices, wsRow moves to the data row, so the next block
                                // starts directly below it. Each such RFC takes exactly two sheet
                                // rows.
                                wsRow++;
                                ProvRow = dtProveedor.Rows.Count-1;

                                dtProveedor.Clear();
                                dtFacturas.Clear();
                            }
                        }


                        //Ajustar las columnas
                        worksheet.UsedRange.Columns.AutoFit();

                        //Nombre de las hojas
                        worksheet.Name = dtExcel.TableName;
                        // Row counting restarts for the next sheet.
                        wsRow = 0;
                        ws++;
                    }

                    // Funciones.mod_path_ is applied to the folder before the name and extension
                    // are added. The result must match the filePath SendEmailResult builds.
                    Url = Funciones.mod_path_(Path) + FileName + ".xls";
                    // FileFormat.Excel8 is the Excel 97-2003 binary format, matching the .xls
                    // extension.
                    workbook.SaveAs(Url, FileFormat.Excel8);

                    workbook.Close();
                    return true;
                }
                return false;
            }
            catch (Exception)
            {
                // Every exception becomes false with no message, so callers only learn that no
                // file was written.
                return false;
            }
        }
        /// <summary>
        /// Writes each table of dsXls to its own sheet starting at A1, with a header row, a grey
        /// bold header and date formats on fixed column letters. Returns false for invalid
        /// arguments and true after saving.
        /// </summary>
        private bool ExportarExcel(DataSet dsXls, string Path, string FileName)
        {
            try
            {
                // A null set or path, or a blank name, returns false without creating a workbook.
                if (dsXls != null && Path != null && FileName != null && FileName.Trim() != "")
                {
                    string Url;
                    IWorkbook workbook = Factory.GetWorkbook(System.Globalization.CultureInfo.CurrentCulture);
                    int ws = 0;
                    char[] alfabeto = "ABCDEFGHIJKLMNOPQRSTUVWXYZ".ToCharArray();
                    foreach (DataTable dtExcel in dsXls.Tables)
                    {
                        //Agregar una nueva hoja
                        if (ws != 0) workbook.Worksheets.Add();

                        // Sheets are used in table order: index 0 is the workbook's default sheet,
                        // and each later table adds one first.
                        IWorksheet worksheet = workbook.Worksheets[ws];

                        // An empty table still produces a sheet named after it, with no header.
                        if (dtExcel.Rows.Count <= 0)
                        {
                            //Ajustar las columnas
                            worksheet.UsedRange.Columns.AutoFit();

                            //Nombre de las hojas
                            worksheet.Name = dtExcel.TableName;
                            ws++;
                            continue;
                        }
                        // -----------------------------

                        IRange A1 = worksheet.Cells["A1"];
                        // SetDataFlags.None puts the column names in row 1, so data starts in row
                        // 2.
                        A1.CopyFromDataTable(dtExcel, SetDataFlags.None);

                        // Columnas
                        A1[string.Format("A1:{0}1", alfabeto[dtExcel.Columns.Count - 1].ToString())].Font.Bold = true;
                        // The last header letter comes from the column count, so tables with more
                        // than 26 columns throw here.
                        A1[string.Format("A1:{0}1", alfabeto[dtExcel.Columns.Count - 1].ToString())].Interior.Color = System.Drawing.Color.LightGray;

                        //Asignar Formatos a las columnas:
                        // Fecha
                        A1[string.Format("I2:I{0}", dtExcel.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";
                        // These letters assume the RFC table's column order. EntireColumn widens
                        // each format to the whole column, so the row bound has no effect, even
                        // when the table has a single row.
                        A1[string.Format("O2:O{0}", dtExcel.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY"; // Fecha SAT    Presunto
                        A1[string.Format("P2:P{0}", dtExcel.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";// Fecha DOF    Presunto
                        A1[string.Format("Q2:Q{0}", dtExcel.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";// Fecha SAT Desvirtuaron 
                        A1[string.Format("R2:R{0}", dtExcel.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";// Fecha DOF Desvirtuaron 
                        A1[string.Format("S2:S{0}", dtExcel.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";// Fecha SAT    Definitivo
                        A1[string.Format("T2:T{0}", dtExcel.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";// Fecha DOF    Definitivo
                        A1[string.Format("U2:U{0}", dtExcel.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";// Fecha   Lista SAT
                        A1[string.Format("V2:V{0}", dtExcel.Rows.Count.ToString())].EntireColumn.NumberFormat = "DD/MM/YYYY";// Fecha de Actualizacion

                        //Ajustar las columnas
                        worksheet.UsedRange.Columns.AutoFit();

                        //Nombre de las hojas
                        worksheet.Name = dtExcel.TableName;

                        // ws moves to the next sheet index only after this sheet is named.
                        ws++;
                    }
                    Url = Funciones.mod_path_(Path) + FileName + ".xls";
                    workbook.SaveAs(Url, FileFormat.Excel8);

                    workbook.Close();
                    return true;
                }
                return false;
            }
            catch (Exception ex)
            {
                // Errors are written to the console with their full text and then rethrown, unlike
                // ExportExcelDetails, which returns false.
                Console.WriteLine(string.Format("ExportarExcel: {0}", ex.ToString()));
                throw ex;
            }
        }

        /// <summary>
        /// Creates the template SendEmailResult needs when none exists under that name. An existing
        /// template is left untouched, so edits made to it are kept.
        /// </summary>
        public void VerifyMailTemplate()
        {
            try
            {
                CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate _emailtemplate 
                    = new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate();
                CLS_EmailTemplateInfo _emailtemplateinfo 
                    = _emailtemplate.GetEmailTemplate("EnvioCorreoArt69B");
                if (_emailtemplateinfo == null)
                {
                    _emailtemplateinfo = new CLS_EmailTemplateInfo();
                    _emailtemplateinfo.Name = "EnvioCorreoArt69B";
                    _emailtemplateinfo.EmailSender = "facturacion@correo.example";
                    _emailtemplateinfo.DisplayName = "FACTURAK";
                    _emailtemplateinfo.Subject = "Resumen Consolidado Lista Negra";
                    _emailtemplateinfo.Body = "<P><FONT face=Arial>El proceso autómatico para la verificación del Art. 69B se ha ejecutado. El resultado lo puede ver en el archivo adjunto.</FONT></P>";
                    // Save is reached only on the creation path.
                    _emailtemplate.Save(_emailtemplateinfo);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("VerifyMailTemplate: {0}", ex.Message));
            }
        }

        public DataTable GetListaRFCSucursales(string ConexionSucursales, string Empresa, string Division)
        {
            // Takes the branch connection string as an argument instead of using the shared
            // object's own.
            return _Articulo69BDAO.GetRFCSListaNegra(ConexionSucursales, Empresa, Division);
        }
        public DataTable GetListaRFCSucursalesDetallado(string ConexionSucursales, string Empresa, string Division)
        {
            return _Articulo69BDAO.GetRFCSListaNegraDetallado(ConexionSucursales, Empresa, Division);
        }
        /// <summary>
        /// Combines suppliers and clients in one table, tagging each row's Origen as Proveedores or
        /// Clientes. The same ID can appear once from each list. A null or empty list adds nothing.
        /// </summary>
        public DataTable GetSuppliersAndClient()
        {
            try
            {
                DataTable dtRFC = CreateDefaultResultTableStructureArticulo69B();
                // Replaces the shared data-access object, as GetSuppliers does, before both lists
                // are read from it.
                _Articulo69BDAO = new Core.DataLayer.Articulo69.CLS_Articulo69BDAL();
                List<CLS_SupplierInfo> _proveedores = _Articulo69BDAO.GetSuppliers();
                List<CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ClientInfo> _clientes = _Articulo69BDAO.GetClients();
                if (_proveedores != null)
                {
                    if (_proveedores.Count > 0)
                    {
                        DataRow _row;
                        #region Proveedores
                        foreach (CLS_SupplierInfo _proveedor in _proveedores)
                        {
                            _row = dtRFC.NewRow();
                            _row["ID"] = _proveedor.Id;
                            _row["RFC"] = _proveedor.RFC;
                            _row["RazonSocial"] = _proveedor.RazonSocial;
                            _row["Origen"] = "Proveedores";
                            dtRFC.Rows.Add(_row);
                        }
                        #endregion
                    }
                }
                if (_clientes != null)
                {
                    if (_clientes.Count > 0)
                    {
                        DataRow _row;
                        #region Clientes
                        foreach (CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ClientInfo _cliente in _clientes)
                        {
                            _row = dtRFC.NewRow();
                            _row["ID"] = _cliente.Id;
                            _row["RFC"] = _cliente.RFC;
                            _row["RazonSocial"] = _cliente.RazonSocial;
                            _row["Origen"] = "Clientes";
                            dtRFC.Rows.Add(_row);
                        }
                        #endregion
                    }
                }

                return dtRFC;
            }
            catch (Exception ex)
            {
                // This method's errors carry the same GetSuppliers prefix as GetSuppliers itself.
                throw new Exception(string.Format("CLS_Articulo69BAL.GetSuppliers: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Loads only suppliers when Origen is exactly Proveedores, and only clients when it is
        /// exactly Clientes. Any other value, including a different case, returns the empty
        /// structured table.
        /// </summary>
        public DataTable GetSuppliersOrClient(string Origen)
        {
            try
            {
                DataTable dtRFC = CreateDefaultResultTableStructureArticulo69B();
                _Articulo69BDAO = new Core.DataLayer.Articulo69.CLS_Articulo69BDAL();

                // The value not requested stays null, so its loop below is skipped.
                List<CLS_SupplierInfo> _proveedores = Origen == "Proveedores" ? _Articulo69BDAO.GetSuppliers() : null;
                List<CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ClientInfo> _clientes = Origen == "Clientes" ? _Articulo69BDAO.GetClients() : null;
                if (_proveedores != null)
                {
                    if (_proveedores.Count > 0)
                    {
                        DataRow _row;
                        #region Proveedores
                        foreach (CLS_SupplierInfo _proveedor in _proveedores)
                        {
                            _row = dtRFC.NewRow();
                            _row["ID"] = _proveedor.Id;
                            _row["RFC"] = _proveedor.RFC;
                            _row["RazonSocial"] = _proveedor.RazonSocial;
                            _row["Origen"] = "Proveedores";
                            dtRFC.Rows.Add(_row);
                        }
                        #endregion
                    }
                }
                if (_clientes != null)
                {
                    if (_clientes.Count > 0)
                    {
                        DataRow _row;
                        #region Clientes
                        foreach (CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ClientInfo _cliente in _clientes)
                        {
                            _row = dtRFC.NewRow();
                            _row["ID"] = _cliente.Id;
                            _row["RFC"] = _cliente.RFC;
                            _row["RazonSocial"] = _cliente.RazonSocial;
                            _row["Origen"] = "Clientes";
                            dtRFC.Rows.Add(_row);
                        }
                        #endregion
                    }
                }

                return dtRFC;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CLS_Articulo69BAL.GetSuppliers: {0}", ex.Message));
            }
        }
        public string ValidarOrigenRFC(string RFC)
        {
            return _Articulo69BDAO.ValidarOrigenRFC(RFC);
        }
        public DataTable GetListaRFC(string FHAINI, string FHAFIN, string Campo, string Origen, string ListaRFCs)
        {
            return _Articulo69BDAO.GetListaRFC(FHAINI, FHAFIN, Campo, Origen,ListaRFCs);
        }
        public int DeleteByRFC(string RFC)
        {
            return _Articulo69BDAO.DeleteByRFC(RFC);
        }
        /// <summary>
        /// This method and the next three only add a prefixed message to data-layer errors.
        /// </summary>
        public DataTable GetBoletinados(int tipo)
        {
            try
            {
                return _Articulo69BDAO.GetBoletinados(tipo);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetBoletinados: {0}", ex.Message));
            }
        }

        public DataTable GetBoletinadosRFC(string RFCS)
        {
            try
            {
                return _Articulo69BDAO.GetBoletinadosRFC(RFCS);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetBoletinadosRFC: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Result comes entirely from the data layer. This class keeps no record of when a check
        /// last ran.
        /// </summary>
        public bool isVerifiedToday()
        {
            try
            {
                return _Articulo69BDAO.isVerifiedToday();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("isVerifiedToday: {0}", ex.Message));
            }
        }
        public int DeleteRFC()
        {
            try
            {
                return _Articulo69BDAO.DeleteRFC();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("DeleteRFC: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Unlike its neighbours, this call does not wrap exceptions, so data-layer errors reach
        /// the caller unchanged.
        /// </summary>
        public void ActualizacionNuevosEstatus()
        {
            _Articulo69BDAO.ActualizacionNuevosEstatus();
        }

        #endregion

        #endregion

        /// <summary>
        /// Builds the 21-column ARTICULO69 layout shared by the supplier and client loaders. Every
        /// date column is typed string, while Marcar and IsArticulo69 are bool and ID is long.
        /// </summary>
        public DataTable CreateDefaultResultTableStructureArticulo69B()
        {
            return new DataTable("ARTICULO69")
            { 
                Columns = {           
             { "Marcar",typeof(bool)},
             { "ID", typeof(long) },
             { "RFC", typeof(string) },
             { "RazonSocial", typeof(string) },
             { "Tipo", typeof(string) },
             { "InfoSATpresunto", typeof(string) },
             { "InfoDOFpresunto", typeof(string) },
             { "InfoDesvirtuaron", typeof(string) },
             { "InfoDefinitivo", typeof(string) },
             { "FechaSATpresunto", typeof(string) },
             { "FechaDOFpresunto", typeof(string) },
             { "FechaSATdesvirtuaron", typeof(string) },
             { "FechaDOFdesvirtuaron", typeof(string) },
             { "FechaSATdefinitivo", typeof(string) },
             { "FechaDOFdefinitivo", typeof(string) },
             { "FechaListaSAT", typeof(string) },
             { "FechaActualizacionLista", typeof(string) },
             { "FechaValidacionRFC", typeof(string) },
             { "IsArticulo69", typeof(bool) },
             { "EstatusInvestigacion", typeof(string) },
             { "Origen", typeof(string) } 
            } };
        }
        /// <summary>
        /// Builds the ARTICULO69_DETAIL layout for related invoices, with ID typed Int16 and
        /// amounts typed decimal.
        /// </summary>
        public DataTable CreateDefaultResultTableStructureRelatedInvoices()
        {
            return new DataTable("ARTICULO69_DETAIL")
            {
                Columns = {
                { "ID", typeof(Int16) }, { "RFC", typeof(string) },{ "RazonSocial", typeof(string) },
                {"Serie", typeof(string) },{ "Folio",typeof(string)},{"UUID",typeof(string)},{"Fecha",typeof(decimal)},{"Subtotal",typeof(decimal)},
                {"Descuento",typeof(decimal)},{"IVA",typeof(decimal)},{"Total",typeof(decimal)},{"Cancelado",typeof(bool)} 
                } };
        }
        /// <summary>
        /// Builds an unnamed invoice comparison table with 19 columns. NUM_DOC is Int16, discount
        /// and total are decimal, and dates are string.
        /// </summary>
        public DataTable CreateDefaulFacturas()
        {
            return new DataTable()
            {
                Columns = {
                { "Marcar",typeof(bool) },
                { "IsAuditaNet" , typeof(bool) },
                { "IsGuardata"  , typeof(bool) },
                { "NUM_DOC"     , typeof(Int16)},
                { "SerieSAT"    , typeof(string)},
                { "FolioSAT"    , typeof(string)},
                { "FechaFacturacionSAT"   , typeof(string)},
                { "FechaTimbradoSAT"      , typeof(string)},
                { "RFC"         , typeof(string)},
                { "RazonSocialEmisorSAT"  , typeof(string)},
                { "UUIDSAT"     , typeof(string)},
                { "DescuentoSAT", typeof(decimal)},
                { "TotalSAT"    , typeof(decimal)},
                { "VersionSAT"  , typeof(string)},
                { "FormaDePagoSAT",typeof(string)},
                { "MetodoDePagoSAT"  , typeof(string)},
                { "Origen"  , typeof(string)},
                { "Estatus" , typeof(bool)},
                { "TipoComprobante" , typeof(string)}
             }
            };
            
        }

        /// <summary>
        /// Builds the field list of the Article 69B e-book template. It names the same columns as
        /// the ARTICULO69 layout except Marcar and ID, using TEXTO, SINO or FECHA types.
        /// </summary>
        public CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection GetFieldCollectionStructure()
        {

            CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection items = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection();
            // This first instance is replaced before use, and only the objects created inside the
            // region are added.
            CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields item = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();

            #region "Campos de Articulo69B"

            item = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            // Fields share X = 5 and go down the form in steps of 20, from Y = 20 for RFC to Y =
            // 380 for Origen.
            item.Coord_X = 5; item.Coord_Y = 20;
            item.Description = "RFC";
            item.Documentation = "";
            item.FieldName = "RFC";
            item.FieldType = "TEXTO";
            item.Length = 50; item.Width = 112;
            item.SectionType = 'E'; item.TabIndex = 1;
            items.Add(item);

            item = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            item.Coord_X = 5; item.Coord_Y = 40;
            item.Description = "RazonSocial";
            item.Documentation = "";
            item.FieldName = "RazonSocial";
            item.FieldType = "TEXTO";
            item.Length = 1000; item.Width = 112;
            item.SectionType = 'E'; item.TabIndex = 2;
            items.Add(item);

            item = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            item.Coord_X = 5; item.Coord_Y = 60;
            item.Description = "IsArticulo69";
            item.Documentation = "";
            item.FieldName = "IsArticulo69";
            // IsArticulo69 is the only field of type SINO, with length 2.
            item.FieldType = "SINO";
            item.Length = 2; item.Width = 112;
            item.SectionType = 'E'; item.TabIndex = 3;
            items.Add(item);

            item = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            item.Coord_X = 5; item.Coord_Y = 80;
            item.Description = "Tipo";
            item.Documentation = "";
            item.FieldName = "Tipo";
            item.FieldType = "TEXTO";
            item.Length = 50; item.Width = 112;
            item.SectionType = 'E'; item.TabIndex = 4;
            items.Add(item);

            item = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            item.Coord_X = 5; item.Coord_Y = 100;
            item.Description = "InfoSATPresunto";
            item.Documentation = "";
            item.FieldName = "InfoSATPresunto";
            item.FieldType = "TEXTO";
            item.Length = 500; item.Width = 112;
            item.SectionType = 'E'; item.TabIndex = 5;
            items.Add(item);

            item = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            item.Coord_X = 5; item.Coord_Y = 120;
            item.Description = "InfoDOFPresunto";
            item.Documentation = "";
            item.FieldName = "InfoDOFPresunto";
            item.FieldType = "TEXTO";
            item.Length = 500; item.Width = 112;
            item.SectionType = 'E'; item.TabIndex = 6;
            items.Add(item);

            item = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            item.Coord_X = 5; item.Coord_Y = 140;
            item.Description = "InfoDesvirtuaron";
            item.Documentation = "";
            item.FieldName = "InfoDesvirtuaron";
            item.FieldType = "TEXTO";
            item.Length = 500; item.Width = 112;
            item.SectionType = 'E'; item.TabIndex = 7;
            items.Add(item);

            item = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            item.Coord_X = 5; item.Coord_Y = 160;
            item.Description = "InfoDefinitivo";
            item.Documentation = "";
            item.FieldName = "InfoDefinitivo";
            item.FieldType = "TEXTO";
            item.Length = 500; item.Width = 112;
            item.SectionType = 'E'; item.TabIndex = 8;
            items.Add(item);

            item = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            item.Coord_X = 5; item.Coord_Y = 180;
            item.Description = "FechaSATPresunto";
            item.Documentation = "";
            item.FieldName = "FechaSATPresunto";
            item.FieldType = "FECHA";
            item.Length = 1100; item.Width = 112;
            item.SectionType = 'E'; item.TabIndex = 9;
            items.Add(item);

            item = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            item.Coord_X = 5; item.Coord_Y = 200;
            item.Description = "FechaDOFPresunto";
            item.Documentation = "";
            item.FieldName = "FechaDOFPresunto";
            item.FieldType = "FECHA";
            item.Length = 100; item.Width = 112;
            item.SectionType = 'E'; item.TabIndex = 10;
            items.Add(item);

            item = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            item.Coord_X = 5; item.Coord_Y = 220;
            item.Description = "FechaSATDesvirtuaron";
            item.Documentation = "";
            item.FieldName = "FechaSATDesvirtuaron";
            item.FieldType = "FECHA";
            item.Length = 100; item.Width = 112;
            item.SectionType = 'E'; item.TabIndex = 11;
            items.Add(item);

            item = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            item.Coord_X = 5; item.Coord_Y = 240;
            item.Description = "FechaDOFDesvirtuaron";
            item.Documentation = "";
            item.FieldName = "FechaDOFDesvirtuaron";
            item.FieldType = "FECHA";
            item.Length = 100; item.Width = 112;
            item.SectionType = 'E'; item.TabIndex = 12;
            items.Add(item);

            item = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            item.Coord_X = 5; item.Coord_Y = 260;
            item.Description = "FechaSATDefinitivo";
            item.Documentation = "";
            item.FieldName = "FechaSATDefinitivo";
            item.FieldType = "FECHA";
            item.Length = 100; item.Width = 112;
            item.SectionType = 'E'; item.TabIndex = 13;
            items.Add(item);

            item = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            item.Coord_X = 5; item.Coord_Y = 280;
            item.Description = "FechaDOFDefinitivo";
            item.Documentation = "";
            item.FieldName = "FechaDOFDefinitivo";
            item.FieldType = "FECHA";
            item.Length = 100; item.Width = 112;
            item.SectionType = 'E'; item.TabIndex = 14;
            items.Add(item);



            item = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            item.Coord_X = 5; item.Coord_Y = 300;
            item.Description = "FechaListaSAT";
            item.Documentation = "";
            item.FieldName = "FechaListaSAT";
            item.FieldType = "FECHA";
            item.Length = 100; item.Width = 112;
            // FechaListaSAT, FechaActualizacionLista and FechaValidacionRFC all use TabIndex 19,
            // while EstatusInvestigacion and Origen take 15 and 16.
            item.SectionType = 'E'; item.TabIndex = 19;
            items.Add(item);

            item = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            item.Coord_X = 5; item.Coord_Y = 320;
            item.Description = "FechaActualizacionLista";
            item.Documentation = "";
            item.FieldName = "FechaActualizacionLista";
            item.FieldType = "FECHA";
            item.Length = 100; item.Width = 112;
            item.SectionType = 'E'; item.TabIndex = 19;
            items.Add(item);

            item = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            item.Coord_X = 5; item.Coord_Y = 340;
            item.Description = "FechaValidacionRFC";
            item.Documentation = "";
            item.FieldName = "FechaValidacionRFC";
            item.FieldType = "FECHA";
            item.Length = 100; item.Width = 112;
            item.SectionType = 'E'; item.TabIndex = 19;
            items.Add(item);

         

            item = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            item.Coord_X = 5; item.Coord_Y = 360;
            item.Description = "EstatusInvestigacion";
            item.Documentation = "";
            item.FieldName = "EstatusInvestigacion";
            item.FieldType = "TEXTO";
            item.Length = 500; item.Width = 112;
            item.SectionType = 'E'; item.TabIndex = 15;
            items.Add(item);

            item = new CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            item.Coord_X = 5; item.Coord_Y = 380;
            item.Description = "Origen";
            item.Documentation = "";
            item.FieldName = "Origen";
            item.FieldType = "TEXTO";
            item.Length = 50; item.Width = 112;
            item.SectionType = 'E'; item.TabIndex = 16;
            items.Add(item);

            #endregion

            return items;
        }
        /// <summary>
        /// Packs the book record, its description and a template built from
        /// GetFieldCollectionStructure into one structure for the given assembly name.
        /// </summary>
        public CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        GetBookStructure(string AssemblyName)
        {
            string bkDescription = "Book para almacenar RFC del Articulo 69B Auditanet.";
            CLS_BookInfo book = new CLS_BookInfo();
            // Actual and initial folio both start at 1, and the book is created in Open status.
            book.ActualFolio = 1;
            book.InitialFolio = 1;
            // Reads the login of the global current user, so a user must be set before this is
            // called.
            book.LastUser = GLOBAL.gUsuario.Login;
            book.Name = BookName;
            book.Description = "Tabla para almacenar RFC del Articulo 69B.";
            book.HeaderTableName = BookName;
            book.Status = CLS_BookInfo.eStatus.Open;


            CoreFoundation.eBook.BusinessLayer.CLS_Template template = new CoreFoundation.eBook.BusinessLayer.CLS_Template();
            template.Description = BookName;
            template.Version = TemplateVersion;
            template.Fields = GetFieldCollectionStructure();

            return new CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(
                AssemblyName, book, bkDescription, template);
        }
        public string GetBodyArticulo69B()
        {
            StringBuilder sb = new StringBuilder();

            sb.AppendLine(@"<p align='center'><strong>Listado de RFC bajo el Articulo 69B</strong></p>");
            sb.AppendLine("<p><strong>Total de RFC: @TOTAL </strong></p>");

            sb.AppendLine("<p>@TABLA</p>");

            return sb.ToString();
        }
        /// <summary>
        /// Método que obtiene la plantilla de artículo 69B
        /// </summary>
        /// <param name="dt"></param>
        /// <returns></returns>
        public string GetBodyPlantillaArticulo69(DataTable dt)
        {
            try
            {
                // -+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-
                //Inicializando la cadena que contendra la tabla de incidencias.
                // -+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-+-

                StringBuilder body = new StringBuilder();

                // A null or empty table yields a single paragraph saying no clients or suppliers
                // with incidences were found, instead of a table.
                if (dt != null && dt.Rows.Count > 0)
                {
                    body.AppendLine(@"<center><table width='1582' border='1' style='font-size:13px'>");
                    body.AppendLine(@"  <tr bgcolor='#33CCFF'>");
                    body.AppendLine(@"    <td width='70' height='23'><b>ID</b></td>");
                    body.AppendLine(@"    <td width='145'><b>RFC</b></td>");
                    body.AppendLine(@"    <td width='187'><b>Razon Social</b></td>");
                    body.AppendLine(@"    <td width='153'><b>Tipo</b></td>");
                    body.AppendLine(@"    <td width='46'><b>Estado</b></td>");
                    body.AppendLine(@"    <td width='192'><b>InfoSATPresunto</b></td>");
                    body.AppendLine(@"    <td width='192'><b><p>InfoDOFPresunto</b></p></td>");
                    body.AppendLine(@"    <td width='192'><b>InfoDesvirtuaron</b></td>");
                    body.AppendLine(@"    <td width='190'><b>InfoDefinitivo</b></td>");
                    body.AppendLine(@"    <td width='151'><b>EstatusInvestigacion</b></td>");
                    body.AppendLine(@"  </tr>");

                    foreach (DataRow row in dt.Rows)
                    {
                        body.AppendLine(@"  <tr>");
                        // Reads the same ten columns as GetPlantillaArticulo69B, so the same
                        // column requirements apply.
                        body.AppendLine(string.Format(@"    <td width='70' height='23'>{0}</td>", row["ID"].ToString()));
                        body.AppendLine(string.Format(@"    <td width='145'>{0}</td>", row["RFC"].ToString()));
                        body.AppendLine(string.Format(@"    <td width='187'>{0}</td>", row["RazonSocial"].ToString()));
                        body.AppendLine(string.Format(@"    <td width='153'>{0}</td>", row["Tipo"].ToString()));
                        body.AppendLine(string.Format(@"    <td width='46'>{0}</td>", row["IsArticulo69"].ToString() == "True" ? "&#10003;" : "X"));
                        body.AppendLine(string.Format(@"    <td width='192'>{0}</td>", row["InfoSATPresunto"].ToString()));
                        body.AppendLine(string.Format(@"    <td width='192'><p>{0}</p></td>", row["InfoDOFPresunto"].ToString()));
                        body.AppendLine(string.Format(@"    <td width='192'>{0}</td>", row["InfoDesvirtuaron"].ToString()));
                        body.AppendLine(string.Format(@"    <td width='190'>{0}</td>", row["InfoDefinitivo"].ToString()));
                        body.AppendLine(string.Format(@"    <td width='151'>{0}</td>", row["EstatusInvestigacion"].ToString()));
                        body.AppendLine(@"  </tr>");

                    }
                    body.AppendLine(@"</table>");
                    body.AppendLine(@"</center>");
                }
                else
                {
                    body.AppendLine(@"<p>No se encontraron clientes/proveedores con incidencias.</p>");
                }

                return body.ToString();
            }
            catch (Exception ex)
            {
                // The prefix names GetTableArticulo69, not this method.
                throw new Exception(string.Format("GetTableArticulo69: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Returns 0 when no company is configured. Otherwise it returns what the template store's
        /// Save returns. A new template is created with a default sender and subject, while an
        /// existing one has only its body refreshed.
        /// </summary>
        public int GetOrCreateTemplateArticulo69B()
        {
            try
            {
                var empresaBal = new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
                if (empresaBal.GetCompaniaInfo() == null)
                    return 0;

                var configbal = new CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration();
                // info is read only on the creation path, to choose the sender.
                var info = configbal.GetConfig();

                var tpbal = new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate();
                // Looked up by the PlantillaArticulo69B name, so the stored record's name must
                // match that constant.
                var template = tpbal.GetEmailTemplate(PlantillaArticulo69B);
                if (template == null)
                {
                    template = new CLS_EmailTemplateInfo();
                    template.Name = PlantillaArticulo69B;
                    template.DisplayName = "Artículo 69B";
                    // The body always comes from GetBodyArticulo69B, so each call replaces any
                    // edited body with the marker template.
                    template.Body = this.GetBodyArticulo69B();
                    template.EmailSender = "remitente@correo.example";
                    // The SMTP login replaces the placeholder sender only when it is set, differs
                    // from the placeholder, and passes the address check. Otherwise the
                    // placeholder stays.
                    if (!string.IsNullOrEmpty(info.SmtpLogin) && info.SmtpLogin != "remitente@correo.example")
                    {
                        if (LORVAVEX.EVRERA.BusinessLayer.CLS_Email.IsValidEmailAddress(info.SmtpLogin))
                        {
                            template.EmailSender = info.SmtpLogin;
                        }
                        else
                        {
                            template.EmailSender = "remitente@correo.example";
                        }
                    }
                    template.Subject = "Reporte de Estados de RFCs bajo el Articulo 69B";
                }
                else
                    template.Body = this.GetBodyArticulo69B();

                // An existing template keeps its sender, display name and subject. Save is called
                // on both paths, so an existing record is rewritten on every call.
                return tpbal.Save(template);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetOrCreateTemplateArticulo69B: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Works like GetOrCreateTemplateArticulo69B under the incidences template name. Both
        /// templates receive the same body, so they differ only in name and subject.
        /// </summary>
        public int GetOrCreateTemplateArticulo69BIncidencias()
        {
            try
            {
                var empresaBal = new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
                if (empresaBal.GetCompaniaInfo() == null)
                    return 0;

                var configbal = new CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration();
                var info = configbal.GetConfig();

                var tpbal = new CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate();
                // Keyed by PlantillaArticulo69BIncidencias, which is independent of the other
                // template's name.
                var template = tpbal.GetEmailTemplate(PlantillaArticulo69BIncidencias);
                if (template == null)
                {
                    template = new CLS_EmailTemplateInfo();
                    template.Name = PlantillaArticulo69BIncidencias;

                    template.DisplayName = "Artículo 69B";
                    template.Body = this.GetBodyArticulo69B();
                    template.EmailSender = "remitente@correo.example";
                    if (!string.IsNullOrEmpty(info.SmtpLogin) && info.SmtpLogin != "remitente@correo.example")
                    {
                        if (LORVAVEX.EVRERA.BusinessLayer.CLS_Email.IsValidEmailAddress(info.SmtpLogin))
                        {
                            template.EmailSender = info.SmtpLogin;
                        }
                        else
                        {
                            template.EmailSender = "remitente@correo.example";
                        }
                    }
                    // Only the subject text sets this new template apart from the non-incidences
                    // one.
                    template.Subject = "Reporte de Incidencias de Estados de RFCs bajo el Articulo 69B";
                }
                else
                    template.Body = this.GetBodyArticulo69B();

                // Same return as the sibling method: 0 without a company, otherwise the Save
                // result.
                return tpbal.Save(template);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetOrCreateTemplateArticulo69BIncidencias: {0}", ex.Message));
            }
        }

    }
}
