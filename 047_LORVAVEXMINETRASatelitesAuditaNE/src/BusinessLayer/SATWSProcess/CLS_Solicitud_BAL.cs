/*
 * Business logic for requests sent to the SAT web service. It builds the e-book template that
 * stores those requests and saves and reads them through CLS_Solicitud_DAL. It also works out the
 * connection string for a project's own database and groups request statuses into display labels.
 * Most instance methods pass their work to the SolicitudDAL field, which every constructor
 * creates. A few methods take a connection string from the caller or build one from the project
 * record, so the database they reach depends on the method. The try/catch wrappers rethrow
 * failures as a plain Exception whose message carries a prefix; only the "Error:" wrappers keep
 * the original as the inner exception.
 */
#region Usings

using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Xml.Schema;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Logic.BusinessLayer.Options;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using Ionic.Zip;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Views;
using LORVAVEX.MINETRA.CoreFoundation.Logic.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ZALREVIK_AND_OTHERS;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;

#endregion

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess {
    public class CLS_Solicitud_BAL{
        #region Propiedades
        /// <summary>
        /// Version stamped on the template that GetBookStructure builds.
        /// </summary>
        public const string TemplateVersion = "1.0.1.0";
        /// <summary>
        /// Used both as the book's name and as its template's description.
        /// </summary>
        public const string BookName = "SATWSSolicitud";
        /// <summary>
        /// An auto-property: setting it after construction does not change SolicitudDAL's
        /// connection string. Only the string constructor copies one value into both.
        /// </summary>
        public String ConnectionString { get; set; }

        /// <summary>
        /// Never null after construction, because the string constructor chains to this(). Instance
        /// methods that take no connection string use this DAL's connection.
        /// </summary>
        private CLS_Solicitud_DAL SolicitudDAL;
        #endregion

        #region Constructor
        /// <summary>
        /// Leaves ConnectionString unset and the DAL as newly created.
        /// </summary>
        public CLS_Solicitud_BAL(){
            SolicitudDAL = new CLS_Solicitud_DAL();
        }

        /// <summary>
        /// Reads and writes the requests of the given database (a project's, as getConneccion builds it); an empty
        /// string keeps the configured one.
        /// </summary>
        public CLS_Solicitud_BAL(string ConnectionString) : this()
        {
            // One chained assignment gives this object and its DAL the same value. A null or empty
            // argument leaves both untouched.
            if (!String.IsNullOrEmpty(ConnectionString))
                this.ConnectionString = SolicitudDAL.ConnectionString = ConnectionString;
        }
        #endregion

        #region Métodos Públicos
        /// <summary>
        /// Builds a book descriptor in design status with one template at TemplateVersion, whose
        /// fields come from GetTemplateFields. Any failure is rethrown with a "GetBookStructure:"
        /// prefix and only the message, so the inner exception and stack trace are dropped.
        /// </summary>
        public CLS_BookStructure GetBookStructure(String AssemblyName){
            try {

                CLS_BookInfo BookInfo = new CLS_BookInfo();
                BookInfo.Name = BookName;
                BookInfo.Description = "Book de Solicitudes al WS del SAT";
                BookInfo.Status = CLS_BookInfo.eStatus.Disenio;

                CLS_Template Template = new CLS_Template();
                Template.Version = TemplateVersion;
                Template.Description = CLS_Solicitud_BAL.BookName;
                Template.Fields = GetTemplateFields();

                return new CLS_BookStructure(AssemblyName, BookInfo, "Book", Template);
            } catch (Exception ex) {
                throw new Exception(string.Format("GetBookStructure: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns a new collection on each call, holding 25 fields in the order written, all in
        /// section 'E' at X = 5 and stacked down the Y axis. The field types are FECHA, TEXTO,
        /// NUMERO and SINO.
        /// </summary>
        public CLS_Template_Field_Collection GetTemplateFields(){
            CLS_Template_Field_Collection FieldsCollection = new CLS_Template_Field_Collection();
            // This first instance is replaced before it is ever added; every field added below
            // gets its own object.
            CLS_Template_Fields TemplateField = new CLS_Template_Fields();
            
            #region Fields Informative
            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "FECHA";
            TemplateField.FieldName = "FechaSolicitud";
            TemplateField.Description = "Fecha Solicitud";
            TemplateField.Coord_X = 5;
            // The first ten fields sit 20 units apart: 5, 25, 45 and so on down to 185 for
            // Mensaje.
            TemplateField.Coord_Y = 5;
            TemplateField.Width = 112;
            // TabIndex rises with Y throughout, so tab order follows the vertical layout. The
            // values skip numbers, mostly in steps of 4.
            TemplateField.TabIndex = 4;
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "FECHA";
            TemplateField.FieldName = "FechaInicial";
            TemplateField.Description = "Fecha Inicial";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 25;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 8;
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "FECHA";
            TemplateField.FieldName = "FechaFinal";
            TemplateField.Description = "Fecha Final";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 45;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 12;
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "RFCSolicitante";
            TemplateField.Description = "RFC Solicitante";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 65;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 16;
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "RFCEmisor";
            TemplateField.Description = "RFC Emisor";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 85;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 20;
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "RFCReceptor";
            TemplateField.Description = "RFC Receptor";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 105;
            // RFCReceptor is the only field 250 wide; every other field is 112.
            TemplateField.Width = 250;
            TemplateField.TabIndex = 24;
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "TipoSolicitud";
            TemplateField.Description = "Tipo de Solicitud";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 125;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 28;
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "IdSolicitud";
            TemplateField.Description = "Id Solicitud";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 145;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 32;
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "CodEstatus";
            TemplateField.Description = "Estatus";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 165;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 36;
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "TEXTO";
            TemplateField.FieldName = "Mensaje";
            TemplateField.Description = "Mensaje";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 185;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 40;
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "NUMERO";
            TemplateField.FieldName = "EstatusAuditaNET";
            TemplateField.Description = "Estatus AuditaNET";
            TemplateField.Coord_X = 5;
            // The gap here grows to 30 (185 to 215), setting the numeric status fields apart from
            // the text fields above.
            TemplateField.Coord_Y = 215;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 44;
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "NUMERO";
            TemplateField.FieldName = "NumVerificaciones";
            TemplateField.Description = "Número de Verificaciones";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 235;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 48;
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "SINO";
            TemplateField.FieldName = "ImportClients";
            TemplateField.Description = "Alta de Clientes";
            TemplateField.Coord_X = 5;
            // From here the SINO flags are spaced 21 apart: 256, 277, 298 and on to 403 for
            // KeepFiles.
            TemplateField.Coord_Y = 256;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 52;
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "SINO";
            TemplateField.FieldName = "ImportEmployes";
            TemplateField.Description = "Alta de Trabajadores";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 277;
            TemplateField.Width = 112;
            // TabIndex steps by 2 here and for ImportProducts (52, 54, 56), then goes back to
            // steps of 4 at 60.
            TemplateField.TabIndex = 54;
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "SINO";
            TemplateField.FieldName = "ImportProducts";
            TemplateField.Description = "Alta de Productos";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 298;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 56;
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "SINO";
            TemplateField.FieldName = "ImportSuppliers";
            TemplateField.Description = "Alta de Proovedores";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 319;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 60;
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "SINO";
            TemplateField.FieldName = "ImportEmployesProduct";
            TemplateField.Description = "Alta de Productos Trabajador";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 340;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 64;
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "SINO";
            TemplateField.FieldName = "ImportSuplierProduct";
            TemplateField.Description = "Alta de Productos Proovedor";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 361;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 68;
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "SINO";
            TemplateField.FieldName = "Overwrite";
            TemplateField.Description = "Sobrescribir Comprobantes Existentes";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 382;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 72;
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "SINO";
            TemplateField.FieldName = "KeepFiles";
            TemplateField.Description = "Mantener XML Descargados";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 403;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 76;
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "NUMERO";
            TemplateField.FieldName = "NumeroCFDIs";
            TemplateField.Description = "Numero CFDIs";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 424;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 80;
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "NUMERO";
            TemplateField.FieldName = "PrioridadEnCola";
            TemplateField.Description = "Prioridad en Cola";
            TemplateField.Coord_X = 5;
            // PrioridadEnCola sits 40 below NumeroCFDIs (424 to 464), twice the usual spacing.
            TemplateField.Coord_Y = 464;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 84;
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = 'E';
            TemplateField.FieldType = "SINO";
            TemplateField.FieldName = "VerReporte";
            TemplateField.Description = "Ver Reporte";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 485;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 88;
            FieldsCollection.Add(TemplateField);

            // The last two fields use object initializers but set the same properties as the
            // blocks above. Their TabIndex values, 95 and 105, keep them after VerReporte's 88.
            TemplateField = new CLS_Template_Fields{
                SectionType ='E',
                FieldType="TEXTO",
                FieldName="IdSolicitudUsuario",
                Description="IdSolicitudUsuario",
                Coord_X=5,
                Coord_Y=510,
                Width=112,
                TabIndex=95
            };
            FieldsCollection.Add(TemplateField);

            TemplateField = new CLS_Template_Fields {
                SectionType = 'E',
                FieldType = "TEXTO",
                FieldName = "Padre",
                Description = "Padre",
                Coord_X = 5,
                Coord_Y = 540,
                Width = 112,
                TabIndex = 105
            };
            FieldsCollection.Add(TemplateField);

            #endregion
            // Callers get the fields in insertion order, which also puts them in ascending Y and
            // TabIndex.
            return FieldsCollection;

        }

        /// <summary>
        /// Id == 0 marks a new record and goes to Insert; any other Id goes to Update. The DAL's
        /// integer result is returned unchanged.
        /// </summary>
        public int Save(CLS_SolicitudInfo SolicitudInfo){
            try {
                if(SolicitudInfo != null){
                    if(SolicitudInfo.Id == 0)
                        return SolicitudDAL.Insert(SolicitudInfo);
                    else
                        return SolicitudDAL.Update(SolicitudInfo);
                }
                else {
                    // This throw is caught by the catch just below, so a null argument reaches the
                    // caller as "Save: " followed by this message, with no inner exception.
                    throw new Exception("No recibí el parámetro correcto para guardar los datos.");
                }
            } catch (Exception ex){
                throw new Exception(string.Format("Save: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Turns a year and month into the first and last day of that month. For example, month 2
        /// of a leap year gives days 1 and 29, and month 4 gives 1 and 30. Both values carry a time
        /// of 00:00:00. A month outside 1 to 12 makes the DateTime constructor throw, and that
        /// surfaces with an "Error:" prefix and the original as inner exception.
        /// </summary>
        public DataTable getEstatus(int anio, int numbermonth, string builderconnection) {
            try {
                DataTable dataresult = new DataTable();
                var Firstday = new DateTime(anio, numbermonth, 1);
                var Lastday = new DateTime(anio, numbermonth, DateTime.DaysInMonth(anio, numbermonth));
              return  SolicitudDAL.getEstatus(Firstday,Lastday,builderconnection);
            }
            catch (Exception ex) {
                throw new Exception(string.Format("Error: {0}", ex.Message), ex);
            }
        }

        /// <summary>
        /// Convert.ToDateTime on a DateTime returns the same value, so both dates reach the DAL as
        /// given, along with the caller's connection string.
        /// </summary>
        public DataTable getEstatusbyFechas(DateTime fechainicial,DateTime fechafinal,string builderconnection) {
            try {
                DateTime fechas = Convert.ToDateTime(fechainicial);
                DateTime fechat = Convert.ToDateTime(fechafinal);
                DataTable dataresult = new DataTable();
                
                return SolicitudDAL.getEstatusbyfechas(fechas, fechat, builderconnection);
            }
            catch (Exception ex) {
                throw new Exception(string.Format("Error: {0}", ex.Message), ex);
            }
        }

        /// <summary>
        /// In multi-company mode the connection is built from the project record's server, user,
        /// password and database. Otherwise projectID is ignored and the system connection from
        /// CONFIG is used. The year and month go to the DAL as they are.
        /// </summary>
        public List<CLS_SolicitudInfo> getSolicitudMultiEmpresa(int anio,int numbermonth,int projectID) {
            try
            {
                string _ConnectionString=string.Empty;
                if (global::Global.Funciones.EsMultiEmpresa())
                {
                    var projectinfo1 = CLS_Solicitud_DAL.GetProjectInfoById(projectID);
                    _ConnectionString = SqlHelper.BuildSQLConnectionString(projectinfo1.EbookServer,
                        projectinfo1.EbookUser, projectinfo1.EstuderPassword, projectinfo1.EbookDatabase);
                }
                else {
                    _ConnectionString=CONFIG.SystemConnectionString;
                }
               
                return SolicitudDAL.getSolicitudMultiEmpresa(anio,numbermonth,_ConnectionString);
            }
            catch (Exception ex) {
                throw new Exception(string.Format("Error: {0}", ex.Message), ex);
            }
        }

        /// <summary>
        /// Returns the company's display name: RazonSocial when it is non-empty, otherwise
        /// NombreComercial, and an empty string when no company info is found. In multi-company
        /// mode the company is read from the project's e-book database; otherwise it is read
        /// through a CLS_CompaniaBAL with no connection set. There is no try/catch, so errors reach
        /// the caller as thrown.
        /// </summary>
        public string GetProjectInfo(int id){
            CLS_CompaniaInfo CompaniaInfo;
            if (global::Global.Funciones.EsMultiEmpresa()) {
                var projectinfo1 = CLS_Solicitud_DAL.GetProjectInfoById(id);
                var _ConnectionString = SqlHelper.BuildSQLConnectionString(projectinfo1.EbookServer,
                    projectinfo1.EbookUser, projectinfo1.EstuderPassword, projectinfo1.EbookDatabase);

                CLS_CompaniaBAL Compania = new CLS_CompaniaBAL() { ConnectionString = _ConnectionString };
                CompaniaInfo = Compania.GetCompaniaInfo();
            }
            else{
                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();

                CompaniaInfo = CompaniaBAL.GetCompaniaInfo();
            }
            if (CompaniaInfo == null){
                return string.Empty;
            }
            if (!string.IsNullOrEmpty(CompaniaInfo.RazonSocial)){
                return CompaniaInfo.RazonSocial;
            }
            else{
                // NombreComercial is returned as it is, so it may itself be null or empty.
                return CompaniaInfo.NombreComercial;
            }
        }

        public List<CLS_SolicitudInfo> getSolicitudMultiEmpresabyID(string idGenerico,int projectID) {
            try {
                

                // The connection comes from getConneccion, the DAL's getProject lookup, not from
                // the project-record fields that getSolicitudMultiEmpresa combines.
                return SolicitudDAL.getSolicitudMultiEmpresabyID(idGenerico, getConneccion(projectID));
            }
            catch (Exception ex) {
                throw new Exception(string.Format("Error: {0}", ex.Message), ex);
            }
        }

        public List<CLS_SolicitudInfo> getSolicitudUsuario(string idGenerico)
        {
            try
            {
                // Runs on the instance DAL, so it reads the database chosen at construction.
                return SolicitudDAL.getSolicitudUsuario(idGenerico);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Error: {0}", ex.Message), ex);
            }
        }

        public CLS_SolicitudInfo getSolicitudInfobyID(string idGenerico) {
            try {
                return SolicitudDAL.getSolicitudInfobyID(idGenerico);
            }
            catch (Exception ex) {
                throw new Exception(string.Format("Error: {0}", ex.Message), ex);
            }
        }

        public CLS_SolicitudInfo getSolicitudInfobyIDandProject(string idGenerico,int IdProject)
        {
            try
            {
                return SolicitudDAL.getSolicitudInfobyID(idGenerico);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Error: {0}", ex.Message), ex);
            }
        }

        /// <summary>
        /// Same lookup as GetConnectionStringByProjectId; both return whatever
        /// CLS_Solicitud_DAL.getProject resolves for the project.
        /// </summary>
        public static string getConneccion(int projectID) {

            return CLS_Solicitud_DAL.getProject(projectID);
        }

        public System.Data.DataTable VerificarAuditaNet(System.Data.DataTable dt) {

            return dt;
        }

        public int verificarauditaNET(int projectID) {

            // Returns the DAL's integer result for the project, with no wrapping of errors.
            return SolicitudDAL.verificarAuditaNet(projectID);
        }

        /// <summary>
        /// Loads the user's project rows, then overwrites each row's PROJECTNAME with that
        /// project's company RazonSocial, or NombreComercial when that is empty. Rows whose company
        /// info is null keep their name. A null or empty table yields null rather than an empty
        /// table. Errors are rethrown with a prefix and no inner exception.
        /// </summary>
        public DataTable getAllUserDBMINETRA()
        {
            try
            {
                var ConnectionString1=string.Empty;
                // i is the position of the current row. The foreach gives the DataRow, but writes
                // go through Rows[i], so i must advance on both branches to stay in step.
                var i=0;
                var alluser=SolicitudDAL.getAllUserDBMINETRA();
                if (alluser != null && alluser.Rows.Count>0)
                {
                    foreach (DataRow alluserRow in alluser.Rows) {
                        var projectinfo1 = CLS_Solicitud_DAL.GetProjectInfoById(Convert.ToInt32(alluserRow["PROJECTID"]));
                        ConnectionString1 = SqlHelper.BuildSQLConnectionString(projectinfo1.EbookServer,
                            projectinfo1.EbookUser, projectinfo1.EstuderPassword, projectinfo1.EbookDatabase);

                        // Builds a connection and reads company info once per row, so the cost
                        // grows with the number of projects.
                        var cliente = new CLS_CompaniaBAL {ConnectionString = ConnectionString1}.GetCompaniaInfo();

                        if (cliente==null)
                        {
                            i++;
                            continue;
                        }
                        else {
                            if (!string.IsNullOrEmpty(cliente.RazonSocial))
                            {
                                alluser.Rows[i]["PROJECTNAME"] = cliente.RazonSocial;
                            }
                            else
                            {
                                alluser.Rows[i]["PROJECTNAME"] = cliente.NombreComercial;
                            }
                            i++;
                        } 
                    }
                }
                else {
                    alluser = null;
                }             
                return alluser;
            }
            catch (Exception ex)
            {
                throw new Exception("getAllUserDBMINETRA: " + ex.Message);
            }
        }

        /// <summary>
        /// The user's projects that have AuditaNET registered (PROJECTNAME, PROJECTID) with each one's e-book connection
        /// string (ConnectionString), kept only where that database can be reached and holds the SAT book gMaestraSAT,
        /// as the windows that pick a company list them.
        /// </summary>
        public DataTable getAllUserDBMINETRAconAuditaNet()
        {
            DataTable projects = SolicitudDAL.getAllUserDBMINETRA();
            // Permitted project ids come from the current user's initials in gUsuario.
            List<int> withAuditaNET = CLS_Solicitud_DAL.GetProjectsIdPermitByUserInitials(gUsuario.Iniciales);
            // The column is added before the loop so each kept row can be filled in.
            projects.Columns.Add("ConnectionString", typeof(string));
            // The loop runs backwards because RemoveAt shifts later rows down. In a forward loop,
            // removing row 1 of rows 0, 1 and 2 would move row 2 into index 1, and it would be
            // skipped.
            for (int i = projects.Rows.Count - 1; i >= 0; i--)
            {
                int id = Convert.ToInt32(projects.Rows[i]["PROJECTID"]);
                // Projects the user is not permitted get null here and are dropped without any
                // connection being built.
                var project = withAuditaNET.Contains(id) ? CLS_Solicitud_DAL.GetProjectInfoById(id) : null;
                string connection = project == null ? null : SqlHelper.BuildSQLConnectionString(project.EbookServer, project.EbookUser, project.EbookPassword, project.EbookDatabase);
                // Short-circuit order: the null check first, then the reachability test, then the
                // gMaestraSAT header lookup, so no query is sent to a database that did not
                // connect.
                if (connection == null || !SqlHelper.VerifyDatabaseConnection(connection)
                    || string.IsNullOrWhiteSpace(new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = connection }.GetHeaderTableName("gMaestraSAT")))
                    projects.Rows.RemoveAt(i);
                else
                    projects.Rows[i]["ConnectionString"] = connection;
            }
            return projects;
        }

        public CLS_SolicitudInfo GetEntityObject(Int64 Id){
            try {
                // Loads by numeric Id through the instance DAL; failures lose their inner
                // exception.
                return SolicitudDAL.GetEntityObject(Id);
            } catch (Exception ex){
                throw new Exception(string.Format("GetEntityObject: {0}", ex.Message));
            }
        }


        public CLS_SolicitudInfo GetEntityObjectId(string IdSolicitud){
            try {
                // Looks up by the request id text through the instance DAL.
                return SolicitudDAL.GetEntityObjectId(IdSolicitud);
            } catch (Exception ex){
                throw new Exception(string.Format("GetEntityObject: {0}", ex.Message));
            }
        }

        public CLS_SolicitudInfo GetEntityObject(int num_doc, string _ConnectionStr){
            try {
                // Reads from the connection string passed in, not the one set at construction.
                return SolicitudDAL.GetEntityObject(num_doc, _ConnectionStr);
            } catch (Exception ex){
                throw new Exception(string.Format("GetEntityObject: {0}", ex.Message));
            }
        }

        public CLS_SolicitudInfo GetEntityObject(DataRow Row){
            try {
                // Turns a row the caller has already loaded into an entity through the DAL's
                // mapping.
                return SolicitudDAL.GetEntityObject(Row);
            } catch (Exception ex){
                throw new Exception(string.Format("GetEntityObject: {0}", ex.Message));
            }
        }


        public List<CLS_SolicitudInfo> GetEntityObjectByEstatus(int[] Estatus){
            try {
                // The status codes go to the DAL as an array, so the caller picks which statuses
                // to include.
                return SolicitudDAL.GetEntityObjectByEstatus(Estatus);
            } catch (Exception ex){
                throw new Exception(string.Format("GetEntityObject: {0}", ex.Message));
            }
        }

        public List<CLS_SolicitudInfo02> GetEntityObjectByEstatus02(int[] Estatus){
            try {
                // Same filter, but returns the CLS_SolicitudInfo02 shape.
                return SolicitudDAL.GetEntityObjectByEstatus02(Estatus);
            } catch (Exception ex){
                throw new Exception(string.Format("GetEntityObject: {0}", ex.Message));
            }
        }

        public List<CLS_SolicitudInfo> GetEntityObjectByRank(DateTime FechaInicial,DateTime FechaFinal) {
            try {
                // Both range bounds go to the DAL unchanged; it decides whether they are
                // inclusive.
                return SolicitudDAL.GetEntityObjectByRank(FechaInicial,FechaFinal);
            }
            catch (Exception ex) {
                throw new Exception(string.Format("GetEntityObject: {0}", ex.Message));
            }
        }

        public int SetPriority(CLS_SolicitudInfo _SolicitudInfo){
            try {
                // Returns the DAL's integer result for the request's priority change.
                return SolicitudDAL.SetPriority(_SolicitudInfo);
            } catch (Exception ex){
                throw new Exception(string.Format("SetPriority: {0}", ex.Message));
            }
        }

        public void RemovePriority(Int32 Num_Doc){
            try {
                // Works from a document number rather than a full entity.
                SolicitudDAL.RemovePriority(Num_Doc);
            } catch (Exception ex){
                throw new Exception(string.Format("SetPriority: {0}", ex.Message));
            }
        }

        public DataTable GetResultBySolicitud(CLS_SolicitudInfo WSSolicitudInfo){

            try {
                // Returns the DAL's result table for the given request.
                return SolicitudDAL.GetResultBySolicitud(WSSolicitudInfo);
            } catch (Exception ex){
                throw new Exception(string.Format("GetResultBySolicitud: {0}", ex.Message));
            }
        }

        /// <summary>
        /// This and the other expression-bodied methods below have no try/catch, so DAL exceptions
        /// reach the caller unchanged.
        /// </summary>
        public int SolicitudExist(CLS_SolicitudInfo WSSolicitudInfo) => SolicitudDAL.SolicitudExist(WSSolicitudInfo);

        public List<CLS_SolicitudInfo> GetSolicitudInfo() => SolicitudDAL.GetSolicitudInfo();

        public List<CLS_SolicitudInfo> GetSolicitudes()
        {
            return SolicitudDAL.GetSolicitudes();
        }

        public List<CLS_SolicitudInfo> GetSolicitudesSinIdSolicitud()
        {
            return SolicitudDAL.GetSolicitudesSinIdSolicitud();
        }

        /// <summary>
        /// Uses the connection string passed in together with the project id.
        /// </summary>
        public List<CLS_SolicitudInfo> GetSolicitudesByProject(int ProjectId,string ConnectionString) => SolicitudDAL.GetSolicitudesByProject(ProjectId,ConnectionString);

        public List<CLS_SolicitudInfo> GetSolicitudesSATByIdInterno(string IdInterno)
        {
            return SolicitudDAL.GetSolicitudesSATByIdInterno(IdInterno);
        }

        /// <summary>
        /// Returns the count from the DAL's GetCantidadIntentos for this user request id.
        /// </summary>
        public Int32 GetCantidadSolicitudes(string idSolicitudUsuario) => SolicitudDAL.GetCantidadIntentos(idSolicitudUsuario);

        public Int32 GetSolicitudesNoFinalizadas(string idSolicitudUsuario)
        {
            // Returns the DAL's count for the user request id, through the instance connection.
            return SolicitudDAL.GetSolicitudesNoFinalizadas(idSolicitudUsuario);
        }


        /// <summary>
        /// Collapses detailed SolicitudSAT.Status values into three labels, with an empty string
        /// for any other value. Download, extraction and recovery statuses, failed ones included,
        /// map to "Aceptada"; for example, DescargaFallida gives "Aceptada". Importando and
        /// ImportacionFallida give "Descargada", and Importada and Recuperada give "Importada".
        /// </summary>
        public static string GetEstatusEquivalent(SolicitudSAT.Status _Status){
            switch (_Status){
                    case SolicitudSAT.Status.Aceptada:
                    case SolicitudSAT.Status.Extrayendo:
                    case SolicitudSAT.Status.Descargando:
                    case SolicitudSAT.Status.EsperaDescarga:
                    case SolicitudSAT.Status.DescargaFallida:
                    case SolicitudSAT.Status.ExtraccionFallida:
                    case SolicitudSAT.Status.Recuperacion:
                    case SolicitudSAT.Status.EsperaRecuperacion:
                    case SolicitudSAT.Status.RecuperacionFallida:
                        return "Aceptada";

                    case SolicitudSAT.Status.Importando:
                    case SolicitudSAT.Status.ImportacionFallida:
                        return "Descargada";

                    case SolicitudSAT.Status.Importada:
                    case SolicitudSAT.Status.Recuperada:
                        return "Importada";

                    default:
                        return string.Empty;
            }
        }

        /// <summary>
        /// Groups a status string into one of four display groups by exact, case-sensitive match;
        /// any other text gives an empty string. Keys must match the stored values character for
        /// character, for example "Detenido por Entorno" with its spaces.
        /// </summary>
        public string GetProcesbyEstatus(string estatus) {
            switch (estatus){
                case "Nueva":
                case "Aceptada":
                case "EnProceso":
                    return "Enviadas";
               
                // Terminada falls in the in-process group, not "OK", as do Importada and
                // Descargada, which GetEstatusEquivalent can return.
                case "Terminada":
                case "Descargando":
                case "Extrayendo":
                case "Importando":
                case "EsperaDescarga":
                case "Recuperacion":
                case "Recuperando":
                case "EsperaRecuperacion":
                case "Descargada":
                case "EnColaDescarga":
                case "PorDescargar":
                case "PorImportar":
                case "PorExtraer":
                case "Extraido":
                case "Importada":
                case "aFinalizar":
                    return "Procesos Lorvavex";
                    
                // Errors, rejections, expiries, every failed or stopped step and unknown states
                // all group as "No Terminadas".
                case "Error":
                case "Rechazada":
                case "Vencida":
                case"DescargaFallida":
                case"ExtraccionFallida":
                case"ImportacionFallida":
                case"RecuperacionFallida":
                case"NoRespondida":
                case"Detenido":
                case"NoLogrado":
                case"PorDividir":
                case"Desconocido":
                case"Detenido por Entorno":
                case "Deteneido por SAT":
                case "ExtraccionDetenidaPorEntorno":
                case "ImportacionDetenidaPorEntorno":
                case "PaqueteIcompleto":
                    return "No Terminadas";

                // Only Recuperada and Finalizado count as "OK".
                case "Recuperada":
                case "Finalizado":
                    return "OK";

                default:
                    return string.Empty;
                
            }
        }



        #endregion

        #region Metodos de Clase

        /// <summary>
        /// Project ids the user may open, found by their initials. getAllUserDBMINETRAconAuditaNet
        /// calls the same DAL method directly.
        /// </summary>
        public static List<int> GetProjectsIdPermitByUserInitials(string UserInitials) => CLS_Solicitud_DAL.GetProjectsIdPermitByUserInitials(UserInitials);

        public static string GetConnectionStringByProjectId(int projectId) => CLS_Solicitud_DAL.getProject(projectId);

        /// <summary>The project's password database connection string (xANC720010's PHP metadata download).</summary>
        public static string GetConnectionStringPass(int projectId) => CLS_Solicitud_DAL.getProjectPass(projectId);

        #endregion
    }
}
