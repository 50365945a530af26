/*
 * Manages user requests for CFDI through a CLS_SolicitudUsuario_DAL whose connection string is set
 * by the ConnectionString property: it validates, loads, saves and deletes them, and adds a
 * percentage of progress to each listed request. Progress is the count of imported metadata for
 * the row's date range and receipt type, taken over its TotalComprobantes. A row at 100 or more
 * has its stored request marked Completado. The Corp variants loop over the projects allowed for a
 * user's initials, build a connection string for each project and merge the per-project tables
 * into one. A static entry point turns SAT requests that lack a user request into new user
 * requests, linked by a fresh GUID, and the book methods describe the entity as an eBook template
 * of nine fields.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Data;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using static LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info;
using Global;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Logica de negocio de la clase Solicitud Usuario
    /// </summary>
    public class CLS_SolicitudUsuario_BAL
    {
        #region Atributos
        /// <summary>
        /// Used as the book name, the book description and the template description in
        /// GetBookStructure.
        /// </summary>
        public const string BookName = "SolicitudUsuario";
        /// <summary>
        /// The data-access object behind every instance method, except for the per-project work in
        /// PorcentajeAvance, which builds its own.
        /// </summary>
        CLS_SolicitudUsuario_DAL RequestUserDAL = new CLS_SolicitudUsuario_DAL();
        CLS_CompaniaInfo CompaniaInfo;
        /// <summary>
        /// Copied into the template that GetBookStructure builds.
        /// </summary>
        string TemplateVersion = "1.0.0.0";
        #endregion

        #region Propiedades
        /// <summary>
        /// Passes straight through to the DAL's connection string, so set it before any call that
        /// uses RequestUserDAL; AsigSolicitudUsuariobySolcitudSAT also copies it into the
        /// CLS_Solicitud_BAL it creates.
        /// </summary>
        public string ConnectionString
        {
            get { return RequestUserDAL.ConnectionString; }
            set { RequestUserDAL.ConnectionString = value; }
        }
        #endregion

        #region Constructores
        public CLS_SolicitudUsuario_BAL() { }
        #endregion

        #region Metodos

        /// <summary>
        /// Extrae una entidad de la tabla
        /// </summary>
        /// <param name="Id">Identificador de la entidad a extraer</param>
        /// <returns>Entidad SolicitudUsuario Info</returns>
        public CLS_SolicitudUsuario_Info GetEntityObject(int Id)
        {
            try
            {
                // A null result and an entity whose Id is zero or less both come back as null, so
                // callers need only a null check.
                CLS_SolicitudUsuario_Info SolicitudUsuarioInfo = RequestUserDAL.GetEntityObject(Id);
                if (SolicitudUsuarioInfo != null && SolicitudUsuarioInfo.Id > 0)
                {
                    return SolicitudUsuarioInfo;
                }
                else
                { return null; }
            }
            catch (Exception Ex)
            {
                // Any failure is rethrown as a plain Exception that carries only the original
                // message, so callers cannot catch by the original exception type.
                throw new Exception(Ex.Message);
            }
        }

        /// <summary>
        /// Guarda una entidad SolicitudUsuario
        /// </summary>
        /// <param name="SolicitudUsuarioInfo">Entidad de SolicitudUsuario a guardar</param>
        /// <returns>1 si la operación fue exitosa</returns>
        public int Save(CLS_SolicitudUsuario_Info SolicitudUsuarioInfo)
        {
            try
            {
                if (SolicitudUsuarioInfo != null)
                {
                    // An Id of exactly 0 means a new entity and is inserted. Any other Id,
                    // negative ones included, goes to Update, and the DAL's result is returned as
                    // is.
                    if (SolicitudUsuarioInfo.Id == 0)
                    {
                        return RequestUserDAL.Insert(SolicitudUsuarioInfo);
                    }
                    else
                    {
                        return RequestUserDAL.Update(SolicitudUsuarioInfo);
                    }
                }
            }
            catch (Exception Ex)
            {
                throw new Exception(Ex.Message);
            }
            // Reached only when the entity is null, which returns 0 without touching the database.
            return 0;
        }

        /// <summary>
        /// Elimina de la base de datos una entidad extraida a partir de su ID
        /// </summary>
        /// <param name="Id">Identificador de la entidad</param>
        /// <returns>1 si la operación fue exitosa</returns>
        public int Delete(int Id)
        {
            // Unlike most methods here, exceptions from the DAL pass through without being
            // rewrapped.
            return RequestUserDAL.Delete(Id);
        }

        /// <summary>
        /// Extrae los registros de la tabla
        /// </summary>
        /// <returns>DataTable de Solicituds ó Null si no hay resultados</returns>
        public DataTable GetSolicitudes()
        {
            try
            {
                DataTable table = RequestUserDAL.GetSolicitudes();
                // A null or empty table is returned unchanged and gets no Avance column.
                if (table != null && table.Rows.Count > 0)
                {
                    // Added to the fetched table before the loop; Columns.Add throws if the DAL's
                    // table already has an Avance column.
                    table.Columns.Add("Avance", typeof(double));
                    foreach (DataRow tableRow in table.Rows)
                    {

                        // Column names the DAL's table must carry, together with
                        // TotalComprobantes, NUM_DOC and EstatusSolicitud, which the loop also
                        // reads.
                        string FechaInicial = "FechaInicial";
                        string FechaFinal = "FechaFinal";
                        string TipoComprobante = "TipoComprobante";

                        // Counts the imported metadata between the row's FechaInicial and
                        // FechaFinal for its receipt type, with one query for each row.
                        int countImportedCFDIEmitoRec = RequestUserDAL.GetCountImportedMetadata(Convert.ToDateTime(tableRow[FechaInicial]), Convert.ToDateTime(tableRow[FechaFinal]), Convert.ToInt32(tableRow[TipoComprobante]));
                        // Integer division: 37 imported of 40 total gives 3700 / 40 = 92, not
                        // 92.5. A TotalComprobantes of zero gives an Avance of 0.
                        int totalComprobantes = Convert.ToInt32(tableRow["TotalComprobantes"]);
                        tableRow["Avance"] = totalComprobantes != 0 ? (countImportedCFDIEmitoRec * 100 / totalComprobantes) : 0;

                        // Any count at or above the total qualifies, so 45 imported of 40 gives
                        // 112 and also marks the request complete.
                        if (Convert.ToDouble(tableRow["Avance"].ToString()) >= 100)
                        {
                            // Reloads the stored request by the row's NUM_DOC, sets it to
                            // Completado, copies that status into the row so the returned table
                            // agrees, and writes it back; a missing entity is skipped.
                            CLS_SolicitudUsuario_Info solicitudInfo = RequestUserDAL.GetEntityObject(Convert.ToInt32(tableRow["NUM_DOC"]));
                            if (solicitudInfo != null)
                            {
                                solicitudInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                                tableRow["EstatusSolicitud"] = solicitudInfo.EstatusSolicitud;
                                RequestUserDAL.Update(solicitudInfo);
                            }
                        }
                    }
                }
                return table;
            }
            catch (Exception ex)
            {
                // Errors are rewrapped with the method name as a prefix.
                throw new Exception("GetSolicitudes: " + ex.Message);
            }
        }

        /// <summary>
        /// Builds one table of requests across every project the user's initials may access, with
        /// Avance computed for each project against that project's own database.
        /// </summary>
        public DataTable GetSolicitudesCorp(string InicialesUsuario)
        {
            try
            {

                DataTable dataTableTotal = null;

                // Project ids come from a static DAL call, so this loop does not depend on the
                // instance's ConnectionString.
                List<int> ProjectIDPermitted = CLS_Solicitud_DAL.GetProjectsIdPermitByUserInitials(InicialesUsuario);
                foreach (int id in ProjectIDPermitted)
                {
                    CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo projectInfo = CLS_Solicitud_DAL.GetProjectInfoById(id);
                    if (projectInfo != null)
                    {
                        // Built from the project's eBook server, user, password and database, and
                        // passed to both the query and PorcentajeAvance, which opens a separate
                        // DAL with it.
                        string consfotCorpConnectionString = SqlHelper.BuildSQLConnectionString(projectInfo.EbookServer, projectInfo.EbookUser, projectInfo.EbookPassword, projectInfo.EbookDatabase);

                        // The first non-null table becomes the accumulator. Later tables go in
                        // through DataTable.Merge, which matches rows by primary key when one is
                        // defined and otherwise appends them.
                        if (dataTableTotal == null) { dataTableTotal = PorcentajeAvance(RequestUserDAL.GetSolicitudesCorp(projectInfo, consfotCorpConnectionString), consfotCorpConnectionString); }
                        else { dataTableTotal.Merge(PorcentajeAvance(RequestUserDAL.GetSolicitudesCorp(projectInfo, consfotCorpConnectionString), consfotCorpConnectionString)); }
                    }

                }
                // Null when the permitted list is empty or no project yields a table.
                return dataTableTotal;
            }
            catch (Exception ex)
            {
                throw new Exception("GetSolicitudesCorp: " + ex.Message);
            }
        }

        /// <summary>
        /// Extrae los registros del historial de solicitudes
        /// </summary>
        /// <returns>DataTable de Solicitudes ó Null si no hay resultados</returns>
        public DataTable GetHistorial()
        {
            return RequestUserDAL.GetHistorial();
        }

        /// <summary>
        /// Same per-project loop as GetSolicitudesCorp, but the history tables are merged without
        /// any Avance column.
        /// </summary>
        public DataTable GetHistorialCorp(string InicialesUsuario)
        {
            try
            {

                DataTable dataTableTotal = null;

                List<int> ProjectIDPermitted = CLS_Solicitud_DAL.GetProjectsIdPermitByUserInitials(InicialesUsuario);
                foreach (int id in ProjectIDPermitted)
                {
                    CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo projectInfo = CLS_Solicitud_DAL.GetProjectInfoById(id);
                    if (projectInfo != null)
                    {
                        string consfotCorpConnectionString = SqlHelper.BuildSQLConnectionString(projectInfo.EbookServer, projectInfo.EbookUser, projectInfo.EbookPassword, projectInfo.EbookDatabase);

                        if (dataTableTotal == null) { dataTableTotal = RequestUserDAL.GetHistorialCorp(projectInfo, consfotCorpConnectionString); }
                        else { dataTableTotal.Merge(RequestUserDAL.GetHistorialCorp(projectInfo, consfotCorpConnectionString)); }
                    }

                }
                return dataTableTotal;
            }
            catch (Exception ex)
            {
                throw new Exception("GetHistorialCorp: " + ex.Message);
            }
        }

        /// <summary>
        /// Throws on the first broken rule. Null is checked first so that the property reads after
        /// it cannot fail, a date left at DateTime.MinValue counts as missing, and equal start and
        /// end dates pass.
        /// </summary>
        public void ObjectIsValid(CLS_SolicitudUsuario_Info Solicitud)
        {
            // Valida un objeto de tipo solicitud
            // Valida la fecha inicial y final

            if (Solicitud == null) { throw new Exception("Solicitud invalida"); }
            if (Solicitud.FechaInicial == DateTime.MinValue || Solicitud.FechaFinal == DateTime.MinValue) { throw new Exception("La fecha inicial o final no son validos"); }
            if (Solicitud.FechaInicial > Solicitud.FechaFinal) { throw new Exception("La fecha inicial no puede ser mayor a la fecha final."); }
            // IdInterno must hold at least one character that is not whitespace.
            if (string.IsNullOrWhiteSpace(Solicitud.IdInterno)) { throw new Exception("Solicitud sin IdInterno"); }

        }

        #endregion

        public DataTable getTables(string idGenerico, int projectid)
        {
            try
            {
                // Passes the string that ConsoftCorp returns for the project id as the second
                // argument of getSolicitudesInfo.
                return RequestUserDAL.getSolicitudesInfo(idGenerico, ConsoftCorp(projectid));

            }
            catch (Exception e)
            {

                throw new Exception("Error:{0}", e);

            }

        }

        public string ConsoftCorp(int projectID)
        {
            // Returns whatever the DAL resolves for the project id; getTables feeds it to
            // getSolicitudesInfo.
            return RequestUserDAL.getProjectsConsoftCorp(projectID);

        }

        public double GetPorcentajeAvanceBySolicitud(string IdSolicitud)
        {
            return 2.2;
        }

        public CLS_SolicitudUsuario_Info getSolicitudUsuarioInfobyId(string idGenerico)
        {
            return RequestUserDAL.getSolicitudUsuarioInfobyId(idGenerico);
        }

        /// <summary>
        /// Turns every SAT request without a user request into a new CLS_SolicitudUsuario_Info and
        /// links the two by one GUID. It returns 0 when the lookup yields null and 1 otherwise,
        /// even for an empty list.
        /// </summary>
        public int AsigSolicitudUsuariobySolcitudSAT()
        {
            try
            {
                // Shares this instance's connection string, so the lookup and both saves use the
                // same connection string.
                CLS_Solicitud_BAL SolicitudBAL = new CLS_Solicitud_BAL { ConnectionString = ConnectionString };
                List<CLS_SolicitudInfo> Solicitudes = new List<CLS_SolicitudInfo>();
                Solicitudes = SolicitudBAL.GetSolicitudesSinIdSolicitud();
                if (Solicitudes == null) { return 0; }
                foreach (CLS_SolicitudInfo SolicitudInfo in Solicitudes)
                {
                    // Set before BuildSolicitudUsuario, which copies it into IdInterno, so both
                    // records carry the same key.
                    SolicitudInfo.IdSolicitudUsuario = Guid.NewGuid().ToString();
                    CLS_SolicitudUsuario_Info solicitudInfo = BuildSolicitudUsuario(SolicitudInfo);
                    // Save inserts when the built entity's Id is 0, and the SAT request is saved
                    // afterwards with its new IdSolicitudUsuario. The two saves are separate
                    // calls, so an exception stops the loop with earlier requests already
                    // processed, possibly after the first save of the current one.
                    Save(solicitudInfo);
                    SolicitudBAL.Save(SolicitudInfo);
                }
                return 1;
            }
            catch (Exception ex)
            {
                throw new Exception("AsigSolicitudUsuariobySolcitudSAT: " + ex.Message);
            }
        }

        /// <summary>
        /// Construye una SolicitudUsuarioInfo a partir de una solicitud realizada de forma manual
        /// </summary>
        /// <param name="SolicitudInfoSAT">SolicitudInfo de una solicitud realizada de forma manual</param>
        /// <returns>SolicitudInfo Interna</returns>
        public CLS_SolicitudUsuario_Info BuildSolicitudUsuario(CLS_SolicitudInfo SolicitudInfoSAT)
        {
            try
            {
                // Fecha is the current local time cut to whole seconds by a round trip through the
                // sortable "s" format, so 10:15:30.789 becomes 10:15:30. A non-empty RFCEmisor
                // makes the request Emitido, otherwise Recibido. Every new request starts as
                // Procesando in Usuario mode, with TotalComprobantes taken from NumeroCFDIs.
                CLS_SolicitudUsuario_Info SolicitudInfo = new CLS_SolicitudUsuario_Info
                {
                    IdInterno = SolicitudInfoSAT.IdSolicitudUsuario,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    TipoComprobante = !string.IsNullOrEmpty(SolicitudInfoSAT.RFCEmisor) ? Tipo_Comprobante.Emitido : Tipo_Comprobante.Recibido,
                    TipoSolicitud = "CFDI",
                    FechaInicial = SolicitudInfoSAT.FechaInicial,
                    FechaFinal = SolicitudInfoSAT.FechaFinal,
                    ModoEnvio = Modo_Envio.Usuario,
                    EstatusSolicitud = Estatus_Solicitud.Procesando,
                    TotalComprobantes = SolicitudInfoSAT.NumeroCFDIs
                };
                return SolicitudInfo;
            }
            catch (Exception ex)
            {
                // A null SolicitudInfoSAT ends up here as a NullReferenceException, rewrapped with
                // the method name.
                throw new Exception("BuildSolicitudUsuario: " + ex.Message);
            }
        }

        /// <summary>
        /// Adds and fills Avance on the table of one project, using a DAL bound to that project's
        /// connection string for the count, the reload and the update. It follows the loop in
        /// GetSolicitudes but does not copy Completado into the row's EstatusSolicitud, and it
        /// returns null or empty input unchanged.
        /// </summary>
        private DataTable PorcentajeAvance(DataTable data, string ConnectionString)
        {
            if (data != null && data.Rows.Count > 0)
            {
                data.Columns.Add("Avance", typeof(double));
                CLS_SolicitudUsuario_DAL Dal = new CLS_SolicitudUsuario_DAL { ConnectionString = ConnectionString };
                foreach (DataRow tableRow in data.Rows)
                {
                    string FechaInicial = "FechaInicial";
                    string FechaFinal = "FechaFinal";
                    string TipoComprobante = "TipoComprobante";

                    int countImportedCFDIEmitoRec = Dal.GetCountImportedMetadata(Convert.ToDateTime(tableRow[FechaInicial]), Convert.ToDateTime(tableRow[FechaFinal]), Convert.ToInt32(tableRow[TipoComprobante]));
                    // Same integer rounding and zero-total handling as in GetSolicitudes.
                    int totalComprobantes = Convert.ToInt32(tableRow["TotalComprobantes"]);
                    tableRow["Avance"] = totalComprobantes != 0 ? (countImportedCFDIEmitoRec * 100 / totalComprobantes) : 0;

                    // Rows at 100 or more have their stored request set to Completado in that
                    // project's database; a missing entity is skipped.
                    if (Convert.ToDouble(tableRow["Avance"].ToString()) >= 100)
                    {
                        CLS_SolicitudUsuario_Info solicitudInfo = Dal.GetEntityObject(Convert.ToInt32(tableRow["NUM_DOC"]));
                        if (solicitudInfo != null)
                        {
                            solicitudInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                            Dal.Update(solicitudInfo);
                        }
                    }
                }
            }
            return data;
        }


        /// <summary>
        /// Lanzado desde Agendador de tareas
        /// Tiene las Solicitudes SAT sin IdSolicitud
        /// Los transforma en solicitudesusuario 
        /// Agrega el nuevo nuevo idsolicitudusuario a la solicitud sat
        /// </summary>
        public static void ValidarSolicitudesSatExistentes()
        {
            try
            {
                // In multi-company mode the current user's initials select the projects, and each
                // project gets its own BAL bound to its connection string; otherwise one BAL runs
                // with no connection string set here.
                if (Funciones.EsMultiEmpresa())
                {
                    List<int> ProjectIDPermitted = CLS_Solicitud_BAL.GetProjectsIdPermitByUserInitials(gUsuario.Iniciales);
                    if (ProjectIDPermitted != null && ProjectIDPermitted.Count > 0)
                    {
                        foreach (var item in ProjectIDPermitted)
                        {
                            string ConnectionString = CLS_Solicitud_BAL.GetConnectionStringByProjectId(item);
                            CLS_SolicitudUsuario_BAL SolicitdUsuarioBAL = new CLS_SolicitudUsuario_BAL { ConnectionString = ConnectionString };
                            // The 0 or 1 result is ignored, and an exception in one project stops
                            // the projects after it.
                            SolicitdUsuarioBAL.AsigSolicitudUsuariobySolcitudSAT();
                        }
                    }
                }
                else
                {
                    CLS_SolicitudUsuario_BAL SolicitdUsuarioBAL = new CLS_SolicitudUsuario_BAL();
                    SolicitdUsuarioBAL.AsigSolicitudUsuariobySolcitudSAT();
                }

            }
            catch (Exception ex)
            {
                throw new Exception("ValidarSolicitudesExistentes: " + ex.Message);
            }
        }

        #region Book and template

        /// <summary>
        /// Describes the entity as a module book whose header table is the DAL's HeaderTableName
        /// and whose template holds the fields from GetTemplateFieldCollection at TemplateVersion.
        /// </summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            try
            {
                CLS_BookInfo BookInfo = new CLS_BookInfo();
                BookInfo.Description = BookName;
                BookInfo.IsForModule = true;
                BookInfo.Name = BookName;
                BookInfo.HeaderTableName = CLS_SolicitudUsuario_DAL.HeaderTableName;

                CLS_Template Template = new CLS_Template();
                Template.Description = BookName;
                Template.Fields = GetTemplateFieldCollection();
                Template.Version = TemplateVersion;

                return new CLS_BookStructure(AssemblyName, BookInfo, BookName, Template);
            }
            catch (Exception ex)
            {
                throw new Exception("GetBookStructure: " + ex.Message);
            }
        }

        /// <summary>
        /// Builds the template by writing each field as a comma-separated string of twelve items
        /// and parsing it back, stacking the fields in one column at X 5.
        /// </summary>
        public CLS_Template_Field_Collection GetTemplateFieldCollection()
        {
            CLS_Template_Field_Collection FieldList = new CLS_Template_Field_Collection();

            int TemplateYPos = 5; // initial Y position of field in template
            int TemplateDeltaY = 20; // line height separation
            int TemplateTabOrder = 0; // initial TabOrder
            int TemplateDeltaTab = 5; // Delta of Tab Order

            List<string> Fields = new List<string>();
            // No value may contain a comma, since Split(',') must yield exactly twelve parts for
            // the indexes below to hold.
            Fields.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "IdInterno", "Identificador interno", "Texto", "50", "No", "Si", "0", "No", "No", "No", "", "E"));
            Fields.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "Fecha", "Fecha de solicitud", "Fecha", "0", "No", "No", "0", "No", "No", "No", "", "E"));
            Fields.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "TipoComprobante", "Tipo de solicitud", "Numero", "0", "No", "Si", "0", "No", "No", "No", "", "E"));
            Fields.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "TipoSolicitud", "Tipo de solicitud ", "Texto", "50", "No", "Si", "0", "No", "No", "No", "", "E"));
            Fields.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "FechaInicial", "Fecha inicio a solicitar", "Fecha", "0", "No", "Si", "0", "No", "No", "No", "", "E"));
            Fields.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "FechaFinal", "Fecha final a solicitar", "Fecha", "0", "No", "Si", "0", "No", "No", "No", "0", "E"));
            Fields.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "ModoEnvio", "Modo envio", "Numero", "0", "No", "Si", "0", "No", "No", "No", "0", "E"));
            Fields.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "TotalComprobantes", "Total comprobantes", "Numero", "0", "No", "Si", "0", "No", "No", "No", "0", "E"));
            Fields.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "EstatusSolicitud", "Estado de la solicitud", "Numero", "0", "No", "Si", "0", "No", "No", "No", "0", "E"));

            foreach (string FieldString in Fields)
            {
                CLS_Template_Fields Field;

                string[] Properties = FieldString.Split(',');

                // Both counters advance before use, so the first field sits at Y 25 with tab index
                // 5 and the ninth at Y 185 with tab index 45.
                TemplateYPos += TemplateDeltaY;
                TemplateTabOrder += TemplateDeltaTab;

                Field = new CLS_Template_Fields();

                Field.Coord_X = 5; // common for all
                Field.Coord_Y = (TemplateYPos);
                Field.TabIndex = TemplateTabOrder;

                //Properties
                //0	fieldName
                //1 Description
                //2	DataType
                //3	MaxLength
                //4	Hide
                //5	Required
                //6	BaseField
                //7	MultiLine
                //8	ReadOnly
                //9	IsEmail
                //10 InitialValue
                //11 Seccion 

                Field.Hide = (Properties[4] == "Si") ? true : false;
                // Only Fecha is not mandatory, and no field here is hidden.
                Field.isMandatory = (Properties[5] == "Si") ? true : false;
                Field.FieldName = Properties[0];
                Field.Description = Properties[1];
                // A type string outside these cases leaves FieldType at its default; every field
                // here uses Texto, Numero or Fecha.
                switch (Properties[2])
                {
                    case "Texto":
                        Field.FieldType = CLS_Template_Fields.Template_Fields_Types.TEXTO;
                        break;

                    case "Clave":
                        Field.FieldType = CLS_Template_Fields.Template_Fields_Types.CLAVE;
                        break;

                    case "Numero":
                        Field.FieldType = CLS_Template_Fields.Template_Fields_Types.NUMERO;
                        Field.Letter = "";
                        break;

                    case "Fecha":
                        Field.FieldType = CLS_Template_Fields.Template_Fields_Types.FECHA;
                        break;

                    case "Archivo":
                        Field.FieldType = CLS_Template_Fields.Template_Fields_Types.ARCHIVO;
                        break;

                    case "SINO":
                        Field.FieldType = CLS_Template_Fields.Template_Fields_Types.SINO;
                        break;
                }

                // A MaxLength or BaseField of "0" leaves the property unset rather than assigning
                // zero.
                if (Properties[3] != "0")
                {
                    Field.Length = Convert.ToInt32(Properties[3]);
                }

                if (Properties[6] != "0")
                {
                    Field.BaseField = Convert.ToInt32(Properties[6]);
                }

                Field.MultiLine = (Properties[7] == "Si") ? true : false;

                Field.IsEmail = (Properties[9] == "Si") ? true : false;

                // Clamps MaxLength to the range 112 to 500: the 50 of IdInterno and the 0 of date
                // and number fields both give 112, and 600 would give 500.
                Field.Width = Convert.ToInt32(Properties[3]) > 112 ? (Convert.ToInt32(Properties[3]) > 500 ? 500 : Convert.ToInt32(Properties[3])) : 112;

                Field.Read_Only = (Properties[8] == "Si") ? true : false;
                // The initial value is copied as text: empty for the first five fields and "0" for
                // the last four.
                Field.DefaultValue = Properties[10];

                // Sections E and D both set ActualizaChecka, and any other code leaves section and
                // flag untouched; every field here is in E.
                if (Properties[11] == "E")
                {
                    Field.SectionType = 'E';
                    Field.ActualizaChecka = true;
                }
                else if (Properties[11] == "D")
                {
                    Field.SectionType = 'D';
                    Field.ActualizaChecka = true;
                }

                FieldList.Add(Field);
            }
            return FieldList;
        }

        /// <summary>
        /// Maps a status name to a display label. Matching is exact and case-sensitive, and any
        /// other value, null included, yields Enviadas.
        /// </summary>
        public string GetProcesbyEstatus(string estatus)
        {
            switch (estatus)
            {
                case "Completado":
                    return "OK";
                case "Procesando":
                    return "Procesos Lorvavex";
                case "Detenido":
                    return "No Terminadas";
                default:
                    return "Enviadas";
            }
        }
        #endregion
    }
}
