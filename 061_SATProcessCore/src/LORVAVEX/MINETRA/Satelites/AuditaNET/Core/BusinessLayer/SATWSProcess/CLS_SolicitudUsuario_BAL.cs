/*
 * Business layer for user download requests. It reads and writes them through
 * CLS_SolicitudUsuario_DAL, works out download progress from counts of imported metadata, and
 * links them to the SAT requests kept by CLS_Solicitud_BAL. Methods that span companies ask the
 * permission instance for the projects open to a user's initials, then call the DAL, or a fresh
 * instance of this class, with each project's eBook connection string. Retrying a request loads
 * the same internal id from this instance's database and from the project's, updates both copies,
 * then uploads this instance's copy to a web service in the background. The class also describes
 * the eBook book and template that store these requests.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using SATProcessCore.BusinessLayer.Service;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using static LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Global.Authorization;
using static LORVAVEX.EVRERA.GLOBAL;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.BusinessLayer.SATWSProcess;
using SATProcessCore.DataLayer.Permissions;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.EntityObjects.Permissions;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;

/// <summary>
/// Holds one DAL and one permission instance, both created in the constructor. Every data call goes
/// through that DAL, so an instance works against one database at a time, and covering another
/// project means building another instance.
/// </summary>
public class CLS_SolicitudUsuario_BAL
{
    /// <summary>
    /// Used as the book name, its description, its header table name and the template description
    /// in GetBookStructure.
    /// </summary>
    public const string BookName = "SolicitudUsuario";
    /// <summary>
    /// Never replaced after construction; the two connection properties only read and write this
    /// object's values, so setting one of them moves every later DAL call of this instance.
    /// </summary>
    private CLS_SolicitudUsuario_DAL SolicitudUsuarioDAL;
    /// <summary>
    /// Taken from the factory's default source at construction; SaveSolicitudUsuario(DataTable,
    /// string), GetSolicitudesCorp and GetHistorialCorp use it to list the projects a user's
    /// initials may see.
    /// </summary>
    private IPermissions PermissionInstance;
    /// <summary>
    /// Several methods set this in an object initializer to the same string they just passed to the
    /// constructor, so the DAL ends up on that connection either way.
    /// </summary>
    public string ConnectionString
    {
        get { return SolicitudUsuarioDAL.ConnectionString; }
        set { SolicitudUsuarioDAL.ConnectionString = value; }
    }
    public string ConnectionStringCentral
    {
        get { return SolicitudUsuarioDAL.ConnectionStringCentral; }
        set { SolicitudUsuarioDAL.ConnectionStringCentral = value; }
    }
    public int ProjectId { get; set; }
    /// <summary>
    /// Written into the template built by GetBookStructure as its version.
    /// </summary>
    private string TemplateVersion = "1.0.1.5";
    /// <summary>
    /// A null, empty or whitespace argument all take the same path, so callers need not normalise
    /// the value before passing it.
    /// </summary>
    public CLS_SolicitudUsuario_BAL(string ConnectionString = "")
    {
        if (!string.IsNullOrWhiteSpace(ConnectionString))
            SolicitudUsuarioDAL = new CLS_SolicitudUsuario_DAL(ConnectionString);
        else
            SolicitudUsuarioDAL = new CLS_SolicitudUsuario_DAL("");

        PermissionInstance = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
    }
    /// <summary>
    /// Returns null both when the DAL finds nothing and when it returns an object whose Id is zero
    /// or negative, so callers only ever see records with a positive Id. Any failure is rethrown as
    /// a plain Exception that carries only the original message.
    /// </summary>
    public CLS_SolicitudUsuario_Info GetEntityObject(int Id)
    {
        try
        {
            CLS_SolicitudUsuario_Info instance = this.SolicitudUsuarioDAL.GetEntityObject(Id);
            if (instance != null && instance.Id > 0)
            {
                return instance;
            }
            return null;
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message);
        }
    }

    /// <summary>
    /// Same rule as GetEntityObject(int), but the lookup goes through the DAL's string overload
    /// with the internal identifier; null means no record with a positive Id matched.
    /// </summary>
    public CLS_SolicitudUsuario_Info GetEntityObjectByIdInterno(string IdInterno)
    {
        try
        {
            CLS_SolicitudUsuario_Info instance = this.SolicitudUsuarioDAL.GetEntityObject(IdInterno);
            if (instance != null && instance.Id > 0)
            {
                return instance;
            }
            return null;
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message);
        }
    }
    /// <summary>
    /// Returns 0 for a null argument, whatever Insert returns when Id is 0, and otherwise the
    /// record's own Id if Update touched at least one row, else 0. For example, an existing record
    /// with Id 17 gives 17 when the update succeeds and 0 when no row changed.
    /// </summary>
    public int Save(CLS_SolicitudUsuario_Info SolicitudUsuarioInfo)
    {
        // The loop repeats only after a timeout. When the DAL's SQL helper recognises the
        // exception message as a timeout, the method waits five seconds and tries the same insert
        // or update again, with no limit on attempts. Every other exception is rethrown unchanged.
        do
        {
            try
            {
                if (SolicitudUsuarioInfo == null)
                {
                    return 0;
                }
                // An Id of 0 marks a new record; callers that copy data from another source set Id
                // to 0 before calling Save so that it inserts rather than updates.
                if (SolicitudUsuarioInfo.Id == 0)
                {
                    return SolicitudUsuarioDAL.Insert(SolicitudUsuarioInfo);
                }
                return SolicitudUsuarioDAL.Update(SolicitudUsuarioInfo) > 0 ? SolicitudUsuarioInfo.Id : 0;
            }
            catch (Exception ex)
            {
                if (SolicitudUsuarioDAL.SQLFunctions.IsATimeOut(ex.Message))
                {
                    Thread.Sleep(5000);
                    continue;
                }
                throw;
            }
        } while (true);
    }

    public int Delete(int Id)
    {
        return SolicitudUsuarioDAL.Delete(Id);
    }

    public int Purge(string internalId)
    {
        return SolicitudUsuarioDAL.Purge(internalId);
    }

    /// <summary>
    /// Copies the requests in dt into this instance's database, one pass per project open to the
    /// given user initials. Rows are matched to a project by their idproyecto column. Each copy is
    /// given Id 0 and that project's Id, so Save inserts it under the right project. A row is
    /// skipped only when a request with the same IdInterno was already stored before the call
    /// started.
    /// </summary>
    public void SaveSolicitudUsuario(System.Data.DataTable dt, string InicialesUsuario)
    {
        try
        {
            // A permission that holds no projects makes the whole method do nothing.
            ProjectPermission pp = PermissionInstance.GetByUserInitials(InicialesUsuario, "");
            // Loaded once before the loops and never refreshed. Two rows in dt that share an
            // IdInterno not yet stored are therefore both inserted; for example, rows A, A and B
            // against a store holding only B insert A twice and skip B.
            List<CLS_SolicitudUsuario_Info> col_solicitudes = GetSolicitudesUsuario();
            foreach (Project ProjectId in pp.Projects)
            {
                // DataTable.Select filter on the idproyecto column; a project with no matching
                // rows adds nothing.
                DataRow[] view = dt.Select(string.Format("idproyecto='{0}'", ProjectId.Id));
                //Guarda solicitud de usuario en cada proyecto
                foreach (DataRow dr in view)
                {
                    //Guarda las solicitudes nuevas de usuario
                    if (col_solicitudes.Count > 0)
                    {
                        // A DBNull IdInterno is compared as an empty string, so such a row is
                        // skipped only if some stored request also has an empty IdInterno.
                        if (col_solicitudes.Find(x => x.IdInterno == (dr["IdInterno"] is DBNull ? "" : dr["IdInterno"].ToString())) == null)
                        {
                            // The DAL builds the entity from the row's columns; the row's own Id
                            // is discarded on the next line.
                            CLS_SolicitudUsuario_Info info = SolicitudUsuarioDAL.GetEntityObject(dr);
                            // Forcing Id to 0 makes Save insert a new row instead of updating
                            // whatever local record happens to share the source row's Id.
                            info.Id = 0;
                            info.IdProject = ProjectId.Id;
                            Save(info);
                        }
                    }
                    else
                    {
                        // With no stored requests there is nothing to compare against, so every
                        // row for the project is inserted.
                        CLS_SolicitudUsuario_Info info = SolicitudUsuarioDAL.GetEntityObject(dr);
                        info.Id = 0;
                        info.IdProject = ProjectId.Id;
                        info.PorcentajeDescarga = info.PorcentajeDescarga;
                        Save(info);
                    }
                }
            }
        }
        catch (Exception ex)
        {
            throw ex;
        }
    }

    /// <summary>
    /// Reads the requests from the DAL and adds a double column, Avance, that holds a progress
    /// percentage for each row. Any row that reaches 100 is marked Completado both in the returned
    /// table and in the database. The table must not already have an Avance column, because
    /// DataTable.Columns.Add throws on a duplicate name. Rows need FechaInicial, FechaFinal,
    /// TipoComprobante, TotalComprobantes, NUM_DOC and EstatusSolicitud columns.
    /// </summary>
    public DataTable GetSolicitudes()
    {
        try
        {
            DataTable dt = this.SolicitudUsuarioDAL.GetSolicitudes();

            // A null or empty table is returned as it came, without the Avance column.
            if (dt != null && dt.Rows.Count > 0)
            {
                dt.Columns.Add("Avance", typeof(double));
                foreach (DataRow dr in dt.Rows)
                {
                    string paramFechaInicial = "FechaInicial";
                    string paramFechaFinal = "FechaFinal";
                    string paramTipoComprobante = "TipoComprobante";
                    // Counts imported metadata for the row's date range and invoice type, passing
                    // false where CalcularPorcentajeDescargaBySolicitud passes the request's
                    // IsAHistoric flag. A count above the expected total, say 45 of 40, gives 112
                    // and also counts as complete below.
                    int Metadatos = SolicitudUsuarioDAL.GetCountImportedMetadata(Convert.ToDateTime(dr[paramFechaInicial]), Convert.ToDateTime(dr[paramFechaFinal]), Convert.ToInt32(dr[paramTipoComprobante]), false);
                    if (Metadatos > 0)
                    {
                        // Integer arithmetic, so the result is truncated. For example, 37 imported
                        // out of 40 gives 3700 / 40 = 92, not 92.5. As in PorcentajeAvance, a
                        // request that expects zero invoices counts as complete.
                        dr["Avance"] = Convert.ToInt32(dr["TotalComprobantes"]) == 0 ? 100 : (Metadatos * 100) / Convert.ToInt32(dr["TotalComprobantes"]);
                    }
                    else
                    {
                        // When no metadata has been imported, the request is treated as 0
                        // percent and so is not marked completed below.
                        dr["Avance"] = 0;
                    }
                    //cuando el porcentaje esta al 100 pasa la solicitud al estado de completado
                    if (Convert.ToDouble(dr["Avance"].ToString()) >= 100)
                    {
                        // The record is reloaded by the row's NUM_DOC value rather than built from
                        // the row, so only its status changes before the update. A NUM_DOC with no
                        // record leaves both the row and the database untouched.
                        CLS_SolicitudUsuario_Info SolicitudUsuarioInfo = this.SolicitudUsuarioDAL.GetEntityObject(Convert.ToInt32(dr["NUM_DOC"]));
                        if (SolicitudUsuarioInfo != null)
                        {
                            SolicitudUsuarioInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                            // Keeps the returned table in step with the status written on the next
                            // line.
                            dr["EstatusSolicitud"] = SolicitudUsuarioInfo.EstatusSolicitud;
                            // Goes straight to the DAL's Update, not to Save, so a timeout here is
                            // not retried and fails the whole call with the GetSolicitudes prefix.
                            this.SolicitudUsuarioDAL.Update(SolicitudUsuarioInfo);
                        }
                    }
                }
            }

            return dt;
        }
        catch (Exception ex)
        {
            throw new Exception("GetSolicitudes: " + ex.Message);
        }
    }

    /// <summary>
    /// Builds one table from every project open to the given initials. It calls the DAL once per
    /// project with that project's eBook connection and merges each result into the first table.
    /// Returns null when the user has no projects. DataTable.Merge matches columns by name and by
    /// default adds columns the first table lacks, so tables of different shapes widen the result.
    /// </summary>
    public DataTable GetSolicitudesCorp(string InicialesUsuario)
    {
        try
        {
            DataTable solicitudes = null;

            ProjectPermission col_proyectos = PermissionInstance.GetByUserInitials(InicialesUsuario, "");
            foreach (Project p in col_proyectos.Projects)
            {
                string ConnectionString = p.EbookConnectionString;

                if (solicitudes == null)
                    solicitudes = SolicitudUsuarioDAL.GetSolicitudesCorp(p, ConnectionString);
                else
                    solicitudes.Merge(SolicitudUsuarioDAL.GetSolicitudesCorp(p, ConnectionString));
            }
            return solicitudes;
        }
        catch (Exception ex)
        {
            throw new Exception("GetSolicitudesCorp: " + ex.Message + " | " + ex.StackTrace);
        }
    }

    public DataTable GetHistorial()
    {
        return SolicitudUsuarioDAL.GetHistorial();
    }

    /// <summary>
    /// using a string with the project ids separated by commas
    /// </summary>
    /// <param name="filterProjectIDs"></param>
    /// <returns></returns>
    public DataTable GetHistoricalUserRequestsOnCentralProject(string filterProjectIDs)
    {
        return SolicitudUsuarioDAL.GetHistoricalUserRequestsOnCentralProject(filterProjectIDs);
    }


    /// <summary>
    /// Same per-project merge as GetSolicitudesCorp, over the history query, except that null
    /// entries in the project list are skipped. Null is returned when the list is empty or holds
    /// only null entries.
    /// </summary>
    public DataTable GetHistorialCorp(string InicialesUsuario)
    {
        try
        {
            DataTable solicitudes = null;

            ProjectPermission col_proyectos = PermissionInstance.GetByUserInitials(InicialesUsuario, "");
            foreach (Project p in col_proyectos.Projects)
            {
                if (p != null)
                {
                    string ConnectionString = p.EbookConnectionString;

                    if (solicitudes == null)
                        solicitudes = SolicitudUsuarioDAL.GetHistorialCorp(p, ConnectionString);
                    else
                        solicitudes.Merge(SolicitudUsuarioDAL.GetHistorialCorp(p, ConnectionString));
                }

            }
            return solicitudes;
        }
        catch (Exception ex)
        {
            throw new Exception("GetHistorialCorp: " + ex.Message);
        }
    }

    /// <summary>
    /// Throws on the first broken rule, in this order: a null request, either date left at
    /// DateTime.MinValue, a start after the end, and a blank IdInterno. Start and end on the same
    /// day pass. The method returns normally only when every rule holds.
    /// </summary>
    public void ObjectIsValid(CLS_SolicitudUsuario_Info Solicitud)
    {
        if (Solicitud == null)
            throw new Exception("Solicitud invalida");

        // DateTime.MinValue is the default of an unassigned DateTime, so this catches dates that
        // were never set.
        if (Solicitud.FechaInicial == DateTime.MinValue || Solicitud.FechaFinal == DateTime.MinValue)
            throw new Exception("La fecha inicial o final no son validos");

        if (Solicitud.FechaInicial > Solicitud.FechaFinal)
            throw new Exception("La fecha inicial no puede ser mayor a la fecha final.");

        // IdInterno is the value GetEntityObjectByIdInterno and the retry methods look requests up
        // by.
        if (string.IsNullOrWhiteSpace(Solicitud.IdInterno))
            throw new Exception("Solicitud sin IdInterno");
    }

    public double GetPorcentajeAvanceBySolicitud(string IdSolicitud)
    {
        return 2.2;
    }

    /// <summary>
    /// Recupera la solicitud local según el identificador generico de la solicitud.
    /// </summary>
    /// <param name="idGenerico">identificador generico de la solicitud</param>
    /// <returns></returns>
    public CLS_SolicitudUsuario_Info getSolicitudUsuarioInfobyId(string idGenerico)
    {
        return SolicitudUsuarioDAL.getSolicitudUsuarioInfobyId(idGenerico);
    }

    /// <summary>
    /// For every project that the current global user's initials may see, runs
    /// UpdateStatusToFinished against that project's eBook database through a fresh instance. The
    /// first failure stops the loop and is rethrown with the ValidarSolicitudesExistentes prefix.
    /// </summary>
    public static void ActualizarSolicitudesSatExistentes()
    {
        try
        {
            ProjectPermission ppall = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance().GetByUserInitials(gUsuario.Iniciales, "");
            foreach (Project project in ppall.Projects)
            {
                // A fresh instance per project is needed because an instance's DAL works on a
                // single connection; the constructor also takes a new permission instance from the
                // factory.
                CLS_SolicitudUsuario_BAL clsolicitudbal = new CLS_SolicitudUsuario_BAL(project.EbookConnectionString) { ConnectionString = project.EbookConnectionString };
                clsolicitudbal.UpdateStatusToFinished();
            }
        }
        catch (Exception ex)
        {
            throw new Exception("ValidarSolicitudesExistentes: " + ex.Message);
        }
    }

    /// <summary>
    /// Lanzado desde Agendador de tareas
    /// Tiene las Solicitudes SAT sin IdSolicitud
    /// Los transforma en solicitudesusuario 
    /// Agrega el nuevo nuevo idsolicitudusuario a la solicitud sat
    /// (Joined here from 047's older copy of this class: in multi-company mode, MinetraCorp.sys beside the
    /// program, every project the current user may see is processed on its own eBook database.)
    /// </summary>
    public static void ValidarSolicitudesSatExistentes()
    {
        // Both branches end in AsigSolicitudUsuariobySolcitudSAT. The marker file only decides
        // whether it runs once per visible project on that project's connection or once on an
        // instance built with the default constructor.
        try
        {
            if (System.IO.File.Exists(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MinetraCorp.sys")))
            {
                ProjectPermission ppall = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance().GetByUserInitials(gUsuario.Iniciales, "");
                foreach (Project project in ppall.Projects)
                {
                    CLS_SolicitudUsuario_BAL SolicitdUsuarioBAL = new CLS_SolicitudUsuario_BAL(project.EbookConnectionString) { ConnectionString = project.EbookConnectionString };
                    SolicitdUsuarioBAL.AsigSolicitudUsuariobySolcitudSAT();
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

    /// <summary>
    /// Recupera la cantidad de solicitudes del año y mes seleccionado que faltan por verificarse.
    /// </summary>
    /// <param name="anio">año seleccionado</param>
    /// <param name="mes">mes seleccionado</param>
    /// <param name="project_id">id del proyecto activo</param>
    /// <returns></returns>
    public int GetSolicitudesFaltantes(int anio, int mes, int project_id)
    {
        return SolicitudUsuarioDAL.GetSolicitudesFaltantes(anio, mes, project_id);
    }
    /// <summary>
    /// Devuelve si existe una solicitud de repaso mesual terminado en el mes y año indicado.
    /// </summary>
    /// <param name="anio">año</param>
    /// <param name="mes">mes</param>
    /// <param name="project_id">id del proyecto a validar</param>
    /// <returns></returns>
    public bool ExisteRepasoMensualTerminado(int anio, int mes, int project_id)
    {
        return SolicitudUsuarioDAL.ExisteRepasoMensualTerminado(anio, mes, project_id);
    }

    /// <summary>
    /// Genera una solicitud de usuario por solicitudes creadas por la aplicacion SAT por medio de IdSatelite
    /// </summary>
    /// <returns></returns>
    public int AsigSolicitudUsuariobySolcitudSAT()
    {
        // Takes the SAT requests that GetSolicitudesSinIdSolicitud returns on this instance's
        // connection, and for each one creates a user request and links it back. Returns 0 only
        // when that lookup gives null; an empty list and a fully processed list both return 1. An
        // exception partway through leaves the earlier pairs saved and the rest unprocessed.
        try
        {
            CLS_Solicitud_BAL clssolicitudbal = new CLS_Solicitud_BAL(ConnectionString) { ConnectionString = ConnectionString };
            List<CLS_SolicitudInfo> lst_solicitud = new List<CLS_SolicitudInfo>();
            lst_solicitud = clssolicitudbal.GetSolicitudesSinIdSolicitud();

            if (lst_solicitud == null)
                return 0;

            foreach (CLS_SolicitudInfo solicitud in lst_solicitud)
            {
                //guardamos la solicitud de usuario
                solicitud.IdSolicitudUsuario = Guid.NewGuid().ToString();
                // Order matters. The new GUID is set on the SAT request first, so
                // BuildSolicitudUsuario copies it into IdInterno. The user request is saved next,
                // and only then is the SAT request saved with the same GUID as IdSolicitudUsuario,
                // so both records share that value as their link.
                CLS_SolicitudUsuario_Info solicitud_usuario = BuildSolicitudUsuario(solicitud);
                Save(solicitud_usuario);
                clssolicitudbal.Save(solicitud);//una vez guardado insertamos el idsolicitudusuario al registro de solicitud sat.
            }
            return 1;
        }
        catch (Exception ex)
        {
            throw new Exception("AsigSolicitudUsuariobySolcitudSAT: " + ex.Message);
        }
    }

    /// <summary>
    /// Delegates to CLS_Solicitud_BAL.UpdateStatusToFinished on this instance's ConnectionString
    /// and wraps any failure with the method name.
    /// </summary>
    public void UpdateStatusToFinished()
    {
        try
        {
            CLS_Solicitud_BAL clssolicitudbal = new CLS_Solicitud_BAL(ConnectionString) { ConnectionString = ConnectionString };
            clssolicitudbal.UpdateStatusToFinished();
        }
        catch (Exception ex)
        {
            throw new Exception("UpdateStatusToFinished: " + ex.Message);
        }
    }

    /// <summary>
    /// Maps a SAT request onto a new user request that is EnEspera, sent through AuditaNetService
    /// and typed CFDI, with Metadatos and CFDI set and CheckMetadatos and CheckSolicitudesSAT
    /// cleared. A non-empty RFCEmisor marks it Emitidos, otherwise Recibidos. CheckCFDI is true
    /// only when the SAT request's EstatusAuditaNET is Importada.
    /// </summary>
    public CLS_SolicitudUsuario_Info BuildSolicitudUsuario(CLS_SolicitudInfo SolicitudInfoSAT)
    {
        try
        {
            // Fecha is the current local time formatted with the sortable "s" pattern and parsed
            // back, which drops fractions of a second; for example, 10:15:30.742 becomes 10:15:30.
            CLS_SolicitudUsuario_Info SolicitudUsuarioInfo = new CLS_SolicitudUsuario_Info()
            {
                IdInterno = SolicitudInfoSAT.IdSolicitudUsuario,
                Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                TipoComprobante = !string.IsNullOrEmpty(SolicitudInfoSAT.RFCEmisor) ? CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos : CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos,
                TipoSolicitud = "CFDI",
                FechaInicial = SolicitudInfoSAT.FechaInicial,
                FechaFinal = SolicitudInfoSAT.FechaFinal,
                ModoEnvio = CLS_SolicitudUsuario_Info.Modo_Envio.AuditaNetService,
                EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.EnEspera,
                TotalComprobantes = SolicitudInfoSAT.NumeroCFDIs,
                Metadatos = true,
                CFDI = true,
                CheckMetadatos = false,
                CheckCFDI = SolicitudInfoSAT.EstatusAuditaNET == SolicitudSAT.Status.Importada ? true : false,
                CheckSolicitudesSAT = false
            };

            return SolicitudUsuarioInfo;
        }
        catch (Exception ex)
        {
            throw new Exception("BuildSolicitudUsuario: " + ex.Message);
        }
    }

    private DataTable PorcentajeAvance(DataTable data, string ConnectionString)
    {
        try
        {
            if (data != null && data.Rows.Count > 0)
            {
                data.Columns.Add("Avance", typeof(double));
                CLS_SolicitudUsuario_DAL con = new CLS_SolicitudUsuario_DAL(ConnectionString);

                foreach (DataRow dr in data.Rows)
                {
                    string paramFechaInicial = "FechaInicial";
                    string paramFechaFinal = "FechaFinal";
                    string paramTipoComprobante = "TipoComprobante";
                    int Metadatos = con.GetCountImportedMetadata(Convert.ToDateTime(dr[paramFechaInicial]), Convert.ToDateTime(dr[paramFechaFinal]), Convert.ToInt32(dr[paramTipoComprobante]), false);

                    //No es necesario hacer verificacion cuando es solo metadatos
                    if (dr["TipoSolicitud"].ToString() == "Metadatos")
                    {
                        dr["Avance"] = 0;
                        continue;
                    }

                    if (Convert.ToInt32(dr["TotalComprobantes"]) == 0)
                    {
                        dr["Avance"] = 100;
                    }
                    else
                        dr["Avance"] = (Metadatos * 100) / Convert.ToInt32(dr["TotalComprobantes"]);

                    //cuando el porcentaje esta al 100 pasa la solicitud al estado de completado
                    if (Convert.ToDouble(dr["Avance"].ToString()) >= 100)
                    {
                        CLS_SolicitudUsuario_Info SolicitudUsuarioInfo = con.GetEntityObject(dr);
                        if (SolicitudUsuarioInfo != null)
                        {
                            SolicitudUsuarioInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                            con.Update(SolicitudUsuarioInfo);
                        }
                    }
                }
            }

            return data;
        }
        catch (Exception ex)
        {
            throw new Exception("PorcentajeAvance: " + ex.Message + " | " + ex.StackTrace);
        }
    }

    public static int UpdateTipoSolicitud(CLS_SolicitudInfo SolicitudInfo, string ConnectionString)
    {
        return CLS_SolicitudUsuario_DAL.UpdateTipoSolicitud(SolicitudInfo, ConnectionString);
    }

    /// <summary>
    /// Asks for CFDI requests when no type is given.
    /// </summary>
    public List<CLS_SolicitudUsuario_Info> GetSolicitudUsuarioMetadata(CLS_SolicitudUsuario_Info.Tipo_Solicitud requestType = CLS_SolicitudUsuario_Info.Tipo_Solicitud.CFDI)
    {
        return SolicitudUsuarioDAL.GetSolicitudUsuarioMetadata(requestType);
    }
    public List<CLS_SolicitudUsuario_Info> GetSolicitudesUsuario()
    {
        return SolicitudUsuarioDAL.GetSolicitudesUsuario();
    }

    public DataTable GetActiveUserRequestsOnCentralProject(string filterProjectIDs)
    {
        return SolicitudUsuarioDAL.GetActiveUserRequestOnCentralProject(filterProjectIDs);
    }

    public bool VerificarExistenciaEnBaseLocal(CLS_SolicitudUsuario_Info SolicitudUsuario)
    {
        return SolicitudUsuarioDAL.VerificarExistenciaEnBaseLocal(SolicitudUsuario);
    }
    public List<CLS_SolicitudUsuario_Info> GetSolicitudesUsuarioParaConteo()
    {
        return SolicitudUsuarioDAL.GetSolicitudesUsuarioParaConteo();
    }
    public List<CLS_SolicitudUsuario_Info> GetSolicitudesUsuarioParaPorcentaje(int IdProject)
    {
        return SolicitudUsuarioDAL.GetSolicitudesUsuarioParaPorcentaje(IdProject);
    }

    /// <summary>
    /// Returns the share of TotalComprobantes already imported, rounded to two decimals and capped
    /// at 100. For example, 37 of 40 gives 92.5; 45 of 40 gives 112.5, returned as 100; 0 of 0 is
    /// NaN, returned as 0; 5 of 0 is positive infinity, returned as 100. Any exception, including
    /// one from a null argument, yields -1, so a negative result means failure, not progress.
    /// </summary>
    public double CalcularPorcentajeDescargaBySolicitud(CLS_SolicitudUsuario_Info SolicitudUsuario)
    {
        try
        {
            DateTime FechaInicial = SolicitudUsuario.FechaInicial;
            DateTime FechaFinal = SolicitudUsuario.FechaFinal;
            double PorcentajeDescarga = 0;
            int TotalComprobantes = SolicitudUsuario.TotalComprobantes;
            int TipoComprobante = (int)SolicitudUsuario.TipoComprobante;

            // The 100d makes the division floating-point, so 37 of 40 keeps its half percent here,
            // unlike the integer formula in GetSolicitudes; the request's IsAHistoric flag is
            // passed through to the count.
            PorcentajeDescarga = Math.Round((SolicitudUsuarioDAL.GetCountImportedMetadata(FechaInicial, FechaFinal, TipoComprobante, SolicitudUsuario.IsAHistoric) * 100d) / TotalComprobantes, 2);

            return PorcentajeDescarga > 100 ? 100 : double.IsNaN(PorcentajeDescarga) ? 0 : PorcentajeDescarga;
        }
        catch (Exception)
        {
            return -1;
        }
    }

    public DataTable GetRequests(string connectionString)
    {
        return SolicitudUsuarioDAL.GetRequests(connectionString);
    }

    /// <summary>
    /// Se encarga de traer las solicitudes realizadas segun el rango de fechas especificado
    /// </summary>
    /// <param name="StartDate">Fecha Inicial</param>
    /// <param name="EndDate">Fecha Final</param>
    /// <returns>Datatable con los registros correspondientes</returns>
    public DataTable GetUserRequestByDates(DateTime StartDate, DateTime EndDate)
    {
        return SolicitudUsuarioDAL.GetUserRequestByDates(StartDate, EndDate);
    }
    /// <summary>
    /// Reintenta la solicitud del usuario que fue enviada a correspondencia
    /// </summary>
    /// <param name="idInterno"></param>
    /// <returns></returns>
    public string ReintentarSolicitud(string idInterno, int projectId)
    {

        // Passes IsCentral as true, so the project is looked up through the factory's default
        // permission source.
        return ReintentarSolicitud(idInterno, projectId, true);
    }
    /// <summary>
    /// Reintenta la solicitud del usuario que fue enviada a correspondencia
    /// </summary>
    /// <param name="idInterno"></param>
    /// <param name="projectId"></param>
    /// <param name="IsCentral"></param>
    /// <returns></returns>
    public string ReintentarSolicitud(string idInterno, int projectId, bool IsCentral)
    {
        // Looks up the project by id, loads the request with the given internal id from this
        // instance's database and from the project's, then picks one retry path. IsACheck requests
        // go to RetryCheck first. Otherwise, a request whose CheckMetadatos is false retries its
        // metadata, and one with both CheckMetadatos and CheckSolicitudesSAT set retries its
        // invoice downloads. When CheckMetadatos is set but CheckSolicitudesSAT is not, no path
        // runs and an empty string is returned.
        try
        {
            // IsCentral false switches the factory to its ABCP source before the project lookup.
            Project project = (IsCentral ? CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance() : CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance(CLS_ProjectPermissionFactory_BAL.eSourceData.ABCP)).GetProjectById(projectId, "");
            CLS_SolicitudUsuario_BAL daoUserReqProj = new CLS_SolicitudUsuario_BAL(project.EbookConnectionString);


            CLS_SolicitudUsuario_Info centralUserRequest = GetEntityObjectByIdInterno(idInterno);
            // The central copy comes from this instance's DAL and the project copy from a second
            // instance on the project's eBook connection; every retry path below updates and saves
            // both.
            CLS_SolicitudUsuario_Info projectUserRequest = daoUserReqProj.GetEntityObjectByIdInterno(idInterno);

            string Respuesta = string.Empty;

            //validacion para las repaso de cfdi
            if (centralUserRequest.IsACheck)
            {
                Respuesta = RetryCheck(idInterno, centralUserRequest, projectUserRequest, project.EbookConnectionString);
            }
            else if (!centralUserRequest.CheckMetadatos)
            {
                Respuesta = RetryMetadataRequest(idInterno, centralUserRequest, projectUserRequest, project.EbookConnectionString);
            }
            else if (centralUserRequest.CheckMetadatos && centralUserRequest.CheckSolicitudesSAT)
            {
                Respuesta = RetryInvoiceRequest(idInterno, centralUserRequest, projectUserRequest, project.EbookConnectionString);
            }

            //guarda la solicitud de usuario en la base consolidada
            SaveSolicitudUsuarioAsync(centralUserRequest);

            // The background upload above starts whichever path ran, including when none did, and
            // this returns without waiting for it.
            return Respuesta;
        }
        catch (Exception ex)
        {
            // Unlike most wrappers in this class, this keeps the original exception as
            // InnerException.
            throw new Exception("ReintentarSolicitud: " + ex.Message, ex);
        }
    }

    /// <summary>
    /// Reintenta una solicitud [Descarga] enviada a correspondencia.
    /// </summary>
    /// <param name="internalRequestID">Id interno de la solicitud</param>
    /// <param name="centralUserRequest">Informacion de la solicitud interna</param>
    /// <param name="projectUserRequest">Informacion de la solicitud por proyecto</param>
    /// <param name="projectConnectionString">Conexion al proyecto</param>
    /// <returns>Resultado del proceso</returns>
    private string RetryMetadataRequest(string internalRequestID, CLS_SolicitudUsuario_Info centralUserRequest, CLS_SolicitudUsuario_Info projectUserRequest, string projectConnectionString)
    {
        // Resets each SAT request under this internal id that is Detenido to Nueva, clearing its
        // request id, status code, message and verification count; other statuses are left alone.
        // Both user request copies are then set to EnEspera and saved, even when no SAT request
        // was reset. The reply gives the count, such as "Solicitudes [Metadatos] restauradas: 3".
        try
        {
            // Fresh objects on the project connection: daoSolicitudProj reads and saves the
            // project's SAT requests, and daoUserReqProj saves the project copy of the user
            // request.
            CLS_Solicitud_BAL daoSolicitudProj = new CLS_Solicitud_BAL(projectConnectionString);
            CLS_SolicitudUsuario_BAL daoUserReqProj = new CLS_SolicitudUsuario_BAL(projectConnectionString);


            //actualiza las solicitudes en estado [Detenido] a [Nueva]
            List<CLS_SolicitudInfo> pendingRequests = daoSolicitudProj.GetSolicitudesSATByIdInterno(internalRequestID)
                                                                      .FindAll(x => x.EstatusAuditaNET == SolicitudSAT.Status.Detenido);

            foreach (CLS_SolicitudInfo item in pendingRequests)
            {
                item.EstatusAuditaNET = SolicitudSAT.Status.Nueva;
                item.IdSolicitud = string.Empty;
                item.CodEstatus = string.Empty;
                item.Mensaje = string.Empty;
                item.NumVerificaciones = 0;

                daoSolicitudProj.Save(item);
            }

            //guarda la solicitud de usuario en estado [EnEspera] en ambos lados
            centralUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.EnEspera;
            // Save on this instance writes the central copy; the project copy goes through the
            // instance bound to the project's connection.
            Save(centralUserRequest);

            projectUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.EnEspera;
            daoUserReqProj.Save(projectUserRequest);

            return string.Format("Solicitudes [Metadatos] restauradas: {0}", pendingRequests.Count);
        }
        catch (Exception)
        {
            throw;
        }
    }

    /// <summary>
    /// Reintenta una solicitud [CFDI] enviada a correspondencia.
    /// </summary>
    /// <param name="internalRequestID">Id interno de la solicitud</param>
    /// <param name="centralUserRequest">Informacion de la solicitud interna</param>
    /// <param name="projectUserRequest">Informacion de la solicitud por proyecto</param>
    /// <param name="projectConnectionString">Conexion al proyecto</param>
    /// <returns>Resultado del proceso</returns>
    private string RetryInvoiceRequest(string internalRequestID, CLS_SolicitudUsuario_Info centralUserRequest, CLS_SolicitudUsuario_Info projectUserRequest, string projectConnectionString)
    {
        // Restores stopped invoice downloads for one internal id. A request is pending if it is
        // Detenido, or Desconocido with TipoSolicitud CFDI. Each pending request takes one of
        // three routes: it has no IdSolicitud, it came from web scraping, or its control records
        // decide whether it can resume. The user request copies are saved after each route that
        // changes them, so when requests end differently, the last one processed sets the final
        // status.
        try
        {
            StringBuilder response = new StringBuilder();
            int droppedRequests = 0;

            CLS_Solicitud_BAL daoSolicitudProj = new CLS_Solicitud_BAL(projectConnectionString);
            CLS_SolicitudUsuario_BAL daoUserReqProj = new CLS_SolicitudUsuario_BAL(projectConnectionString);

            // The whole list is kept to test whether every request is already Finalizado. An empty
            // list passes that test too, because zero requests equal zero finished ones, and then
            // only the user request status moves to Procesando.
            List<CLS_SolicitudInfo> allInvoiceRequests = daoSolicitudProj.GetSolicitudesSATByIdInterno(internalRequestID);

            //selecciona las solicitudes en estado [Detenido] o [Desconocido] del tipo [CFDI]
            List<CLS_SolicitudInfo> pendingRequests = allInvoiceRequests.FindAll(x => x.EstatusAuditaNET == SolicitudSAT.Status.Detenido ||
                                                                                      (x.EstatusAuditaNET == SolicitudSAT.Status.Desconocido && x.TipoSolicitud.Equals("CFDI")));

            //Verificacion por si no hubiera solicitudes que restaurar
            if (allInvoiceRequests.Count == allInvoiceRequests.Count(x => x.EstatusAuditaNET == SolicitudSAT.Status.Finalizado))
            {
                //guarda la solicitud de usuario en estado [Procesando] en ambos lados
                centralUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Procesando;
                projectUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Procesando;
                Save(centralUserRequest);
                daoUserReqProj.Save(projectUserRequest);

                return "Solicitud de usuario restaurada.";
            }

            CLS_controlsolicitudBAL daoControlSolicitudProj = new CLS_controlsolicitudBAL("");

            // Requests that are neither Finalizado nor pending are ignored. When the list holds
            // only such requests, the loop does nothing and the reply reports 0 restored.
            foreach (CLS_SolicitudInfo item in pendingRequests)
            {
                //Verificacion de solicitudes creadas en correspondencia que no han enviado la solicitud y se
                //direccionan a volver a solicitar
                if (string.IsNullOrWhiteSpace(item.IdSolicitud))
                {
                    // A request with no IdSolicitud has its control records, looked up by the user
                    // request id, deleted and returns to Nueva; both user request copies become
                    // Procesando.
                    daoControlSolicitudProj.DeleteRegistersByUserRequestID(item.IdSolicitudUsuario);
                    item.EstatusAuditaNET = SolicitudSAT.Status.Nueva;
                    daoSolicitudProj.Save(item);

                    centralUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Procesando;
                    projectUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Procesando;
                    Save(centralUserRequest);
                    daoUserReqProj.Save(projectUserRequest);
                }
                //Verificacion de solicitudes creadas por web scrapping
                else if (item.ByWebScraping)
                {
                    // Web-scraped requests return to Nueva with an empty message and their status
                    // code set to "5000"; this route does not touch the user request copies.
                    item.EstatusAuditaNET = SolicitudSAT.Status.Nueva;
                    item.Mensaje = string.Empty;
                    item.CodEstatus = "5000";
                    daoSolicitudProj.Save(item);
                }
                else
                {
                    // All control records for the SAT request id; only those whose trimmed Codigo
                    // is "5000" are used below, newest first by Id.
                    List<CLS_controlsolicitudInfo> controlrequest = daoControlSolicitudProj.GetAllByIdSolicitud(item.IdSolicitud);

                    int numOfRegisters = controlrequest.Count;

                    // se busca el registro del 5000
                    IOrderedEnumerable<CLS_controlsolicitudInfo> controlrequest5000 = controlrequest.Where(x => x.Codigo.Trim().Equals("5000")).OrderByDescending(x => x.Id);
                    CLS_controlsolicitudInfo controlFind = null;
                    bool status = false;

                    // Picks the newest such record whose Accion is Verificar, Esperar,
                    // MarcarDescargada or MarcarExtraido. For example, records with Ids 9 (another
                    // action), 7 (Esperar) and 4 (Verificar) yield the one with Id 7.
                    foreach (CLS_controlsolicitudInfo control in controlrequest5000)
                    {
                        switch (control.Accion)
                        {
                            case Acciones.Verificar:
                            case Acciones.Esperar:
                            case Acciones.MarcarDescargada:
                            case Acciones.MarcarExtraido:
                                controlFind = control;
                                status = true;
                                break;
                            default:
                                break;
                        }
                        if (status)
                            break;
                    }

                    // No usable record: the SAT request and both user request copies become
                    // Detenido with the same message, and the request counts as dropped.
                    if (controlFind == null)
                    {
                        string msgNoRestaurable = "La solicitud no se puede recuperar, realice una nueva solicitud";

                        item.EstatusAuditaNET = SolicitudSAT.Status.Detenido;
                        item.Mensaje = msgNoRestaurable;
                        centralUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                        projectUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                        centralUserRequest.Mensaje = item.Mensaje;
                        projectUserRequest.Mensaje = item.Mensaje;
                        Save(centralUserRequest);
                        daoUserReqProj.Save(projectUserRequest);
                        droppedRequests++;
                    }
                    else
                    {
                        // Resumes from the chosen record by copying its status, code and message
                        // onto the SAT request, which is saved after this branch.
                        item.EstatusAuditaNET = controlFind.EstatusA;
                        item.CodEstatus = controlFind.Codigo;
                        item.Mensaje = controlFind.Mensaje;

                        //guarda la solicitud de usuario en estado [Procesando] en ambos lados
                        centralUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Procesando;
                        projectUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Procesando;
                        Save(centralUserRequest);
                        daoUserReqProj.Save(projectUserRequest);

                        // The chosen control object gets Id 0 and the message "Reintento manual"
                        // before it is passed to the control layer's Save.
                        controlFind.Id = 0;
                        controlFind.Mensaje = "Reintento manual";
                        daoControlSolicitudProj.Save(controlFind);
                    }

                    // Runs for both outcomes of the control lookup, so a dropped request is also
                    // stored with Detenido and its message.
                    daoSolicitudProj.Save(item);
                }
            }

            // The restored count includes every pending request that was not dropped, including
            // those with no IdSolicitud and the web-scraped ones. For example, 4 pending with 1
            // dropped gives "restauradas: 3" followed by "descartadas: 1"; with none dropped, the
            // second line is left out.
            response.AppendLine(string.Format("Solicitudes [CFDI] restauradas: {0}", pendingRequests.Count - droppedRequests));
            if (droppedRequests > 0)
                response.AppendLine(string.Format("Solicitudes [CFDI] descartadas: {0}", droppedRequests));

            return response.ToString();
        }
        catch (Exception)
        {
            throw;
        }
    }

    /// <summary>
    /// Reintenta una solicitud [Repaso] enviada a correspondencia.
    /// </summary>
    /// <param name="internalRequestID">Id interno de la solicitud</param>
    /// <param name="centralUserRequest">Informacion de la solicitud interna</param>
    /// <param name="projectUserRequest">Informacion de la solicitud por proyecto</param>
    /// <param name="projectConnectionString">Conexion al proyecto</param>
    /// <returns>Resultado del proceso</returns>
    private string RetryCheck(string internalRequestID, CLS_SolicitudUsuario_Info centralUserRequest, CLS_SolicitudUsuario_Info projectUserRequest, string projectConnectionString)
    {
        // For check requests, if any SAT request under the internal id is not Finalizado, the
        // whole retry goes to RetryInvoiceRequest and its reply is returned. Otherwise no SAT
        // request changes. Both user request copies become Procesando when the project copy has
        // CheckMetadatos, CheckCFDI and CheckSolicitudesSAT all set, and EnEspera otherwise. An
        // empty list also takes the second route.
        try
        {
            CLS_Solicitud_BAL daoSolicitudProj = new CLS_Solicitud_BAL(projectConnectionString);
            CLS_SolicitudUsuario_BAL daoUserReqProj = new CLS_SolicitudUsuario_BAL(projectConnectionString);

            //repasos y descargas de cfdi
            List<CLS_SolicitudInfo> allInvoiceRequests = daoSolicitudProj.GetSolicitudesSATByIdInterno(internalRequestID);

            //si existen solicitudes sin finalizar se reintentan como descarga de cfdi
            List<CLS_SolicitudInfo> solicitudesq = allInvoiceRequests.Where(x => x.EstatusAuditaNET != SolicitudSAT.Status.Finalizado).ToList();
            if (solicitudesq.Count > 0)
            {
                return RetryInvoiceRequest(internalRequestID, centralUserRequest, projectUserRequest, projectConnectionString);
            }
            //sigue su proceso solo para repasos pendientes
            //debido a que las descargas existentes ya estan completadas
            else
            {
                //evalua la de metadatos debido a que en caso de haber sido descarga debera avanzar su estatus conforme a los datos ya extraidos
                if (projectUserRequest.CheckMetadatos && projectUserRequest.CheckCFDI && projectUserRequest.CheckSolicitudesSAT)
                {
                    //guarda la solicitud del repaso en estado [Procesando] en ambos lados
                    centralUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Procesando;
                    projectUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Procesando;
                }
                else
                {
                    //guarda la solicitud del repaso en estado [EnEspera] en ambos lados
                    centralUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.EnEspera;
                    projectUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.EnEspera;
                }
                // The decision above reads only the project copy's flags, but the same status is
                // written to both copies.
                Save(centralUserRequest);
                daoUserReqProj.Save(projectUserRequest);

                return "Solicitud de [Repaso] restaurada";
            }
        }
        catch (Exception)
        {
            throw;
        }
    }

    /// <summary>
    /// Guarda la solicitud de usuario de forma asincrona
    /// </summary>
    /// <param name="SolicitudUsuarioInfo">info de la solicitud de usuario a guardar</param>
    public void SaveSolicitudUsuarioAsync(CLS_SolicitudUsuario_Info SolicitudUsuarioInfo)
    {
        // Starts SaveSolicitudUsuario on a task and returns at once. The task is not kept, so the
        // caller neither waits for the upload nor sees its exceptions.
        Task.Factory.StartNew(() => SaveSolicitudUsuario(SolicitudUsuarioInfo));
    }

    /// <summary>
    /// Se encarga de subir la solicitud a la base de datos consolidada
    /// </summary>
    /// <param name="SolicitudUsuarioInfo">Datos de la solicitud de usuario</param>
    public void SaveSolicitudUsuario(CLS_SolicitudUsuario_Info SolicitudUsuarioInfo)
    {
        // Copies the request into the web service's own CLS_SolicitudUsuario_Info and sends it
        // with the user name and password from SATProcessWSCredentials; a null request sends
        // nothing. Enum fields are converted by cast, so their numeric values must line up between
        // the two types. Id and IsAHistoric are not copied, a blank Mensaje is sent as an empty
        // string, and Licencia comes from the configured license serial.
        try
        {
            if (SolicitudUsuarioInfo != null)
            {
                CLS_ClientConfiguration cls = new CLS_ClientConfiguration();

                SATProcessWSCredentials SATProcessWSCrd = new SATProcessWSCredentials();
                CLS_SATProcessWS ClsSATProcessWS = new CLS_SATProcessWS(SATProcessWSCrd.Username, SATProcessWSCrd.Password);

                SATProcessCore.SATProcessWS.CLS_SolicitudUsuario_Info S = new SATProcessCore.SATProcessWS.CLS_SolicitudUsuario_Info()
                {
                    IdInterno = SolicitudUsuarioInfo.IdInterno,
                    Fecha = SolicitudUsuarioInfo.Fecha,
                    TipoComprobante = (SATProcessCore.SATProcessWS.CLS_SolicitudUsuario_Info.Tipo_Comprobante)SolicitudUsuarioInfo.TipoComprobante,
                    TipoSolicitud = SolicitudUsuarioInfo.TipoSolicitud,
                    FechaInicial = SolicitudUsuarioInfo.FechaInicial,
                    FechaFinal = SolicitudUsuarioInfo.FechaFinal,
                    ModoEnvio = (SATProcessCore.SATProcessWS.CLS_SolicitudUsuario_Info.Modo_Envio)SolicitudUsuarioInfo.ModoEnvio,
                    TotalComprobantes = SolicitudUsuarioInfo.TotalComprobantes,
                    EstatusSolicitud = (SATProcessCore.SATProcessWS.CLS_SolicitudUsuario_Info.Estatus_Solicitud)SolicitudUsuarioInfo.EstatusSolicitud,
                    Mensaje = string.IsNullOrWhiteSpace(SolicitudUsuarioInfo.Mensaje) ? string.Empty : SolicitudUsuarioInfo.Mensaje,
                    Metadatos = SolicitudUsuarioInfo.Metadatos,
                    CFDI = SolicitudUsuarioInfo.CFDI,
                    CheckMetadatos = SolicitudUsuarioInfo.CheckMetadatos,
                    CheckCFDI = SolicitudUsuarioInfo.CheckCFDI,
                    CheckSolicitudesSAT = SolicitudUsuarioInfo.CheckSolicitudesSAT,
                    PorcentajeDescarga = SolicitudUsuarioInfo.PorcentajeDescarga,
                    IdProject = SolicitudUsuarioInfo.IdProject,
                    NombreProyecto = SolicitudUsuarioInfo.NombreProyecto,
                    TipoRepaso = (SATProcessCore.SATProcessWS.CLS_SolicitudUsuario_Info.Tipo_Repaso)SolicitudUsuarioInfo.TipoRepaso,
                    IdRepaso = SolicitudUsuarioInfo.IdRepaso,
                    IsACheck = SolicitudUsuarioInfo.IsACheck,
                    Licencia = CONFIG.LicenseSerial
                };
                ClsSATProcessWS.SaveSolicitudUsuario(S);
            }
        }
        catch (Exception ex)
        {
            throw new Exception("SaveSolicitudUsuario: " + ex.Message, ex);
        }
    }
    /// <summary>
    /// Recupera todas las solicitudes a parte de las que se encuentran terminados
    /// </summary>
    /// <param name="projectId">Parametro Opcional para filtrar las solicitudes por proyecto</param>
    /// <returns>Lista con objetos de tipo solicitud de usuario</returns>
    public List<CLS_SolicitudUsuario_Info> GetAllUserRequestWithoutCompleted(int projectId = 0)
    {
        return SolicitudUsuarioDAL.GetAllUserRequestWithoutCompleted(projectId);
    }
    /// <summary>
    /// Recupera todas las solicitudes
    /// </summary>
    /// <param name="projectId">Parametro Opcional para filtrar las solicitudes por proyecto</param>
    /// <returns>Lista con objetos de tipo solicitud de usuario</returns>
    public List<CLS_SolicitudUsuario_Info> GetAllUserRequest(int projectId = 0)
    {
        return SolicitudUsuarioDAL.GetAllUserRequest(projectId);
    }
    /// <summary>
    /// se identifica si la solicitud ya ha sido cargada con anterioridad
    /// </summary>
    /// <remarks>
    /// 
    /// En caso de no ser considerada la fecha inicial y final de la comparacion,
    /// esta regresaria valores incorrectos, 
    /// ya que para que una solicitud este completa debe realizarse en 
    /// intervalos, por contador de documentos  
    /// 
    /// </remarks>
    /// <param name="historicRequest">solicitud para identificar</param>
    /// <returns>true en caso de existencia, false en caso contrario</returns>
    public bool VerifyIfUserRequestAlreadyExist(CLS_SolicitudUsuario_Info historicRequest)
    {
        return SolicitudUsuarioDAL.VerifyIfUserRequestAlreadyExist(historicRequest);
    }
    /// <summary>
    /// Recupera las solicitudes de usuario en base a los filtros disponibles
    /// </summary>
    /// <param name="analysisId">Id del Analisis</param>
    /// <param name="projectId">Id del proyecto actual</param>
    /// <param name="year">Año a mostrar</param>
    /// <param name="month">mes a mostrar</param>
    /// <returns>Info de Solicitudes de usuario</returns>
    public List<CLS_SolicitudUsuario_Info> GetHistoricalUserRequests(int analysisId, int projectId, int year, int month)
    {
        return SolicitudUsuarioDAL.GetHistoricalUserRequests(analysisId, projectId, year, month);
    }
    /// <summary>
    /// Recupera la solicitud del proyecto a partir del identificador generico
    /// </summary>
    /// <param name="parentId">Id de la Solicitud del proyecto</param>
    /// <returns>Solicitud de usuario</returns>
    public CLS_SolicitudUsuario_Info GetUserRequestByParent(string parentId)
    {
        return SolicitudUsuarioDAL.GetUserRequestByParent(parentId);
    }
    /// <summary>
    /// Trae las solicitudes correspondientes a la documentacion programada
    /// </summary>
    /// <param name="userRequest">solicitud de usuario ya identificada </param>
    /// <param name="excludeCurrentRequest">True para desearlo en solo solicitudes predeterminadas, false en caso de querer buscar solicitudes por mes y año</param>
    /// <returns>solicitudes de usuario</returns>
    public List<CLS_SolicitudUsuario_Info> GetUserRequestsBySheduledDocument(CLS_SolicitudUsuario_Info userRequest, bool excludeCurrentRequest)
    {
        return SolicitudUsuarioDAL.GetUserRequestsBySheduledDocument(userRequest, excludeCurrentRequest);
    }
    /// <summary>
    /// Recupera las solicitudes consideradas como [reprogramadas]
    /// </summary>
    /// <returns>solicitudes de usuario</returns>
    public List<CLS_SolicitudUsuario_Info> GetRescheduledUserRequests()
    {
        return SolicitudUsuarioDAL.GetRescheduledUserRequests();
    }
    /// <summary>
    /// Trae las solicitudes correspondientes a la documentacion programada
    /// </summary>
    /// <param name="scheduledDocumentId">id del documento programado</param>
    /// <returns>solicitudes de usuario</returns>
    public List<CLS_SolicitudUsuario_Info> GetUserRequestsBySheduledDocument(int scheduledDocumentId)
    {
        return SolicitudUsuarioDAL.GetUserRequestsBySheduledDocument(scheduledDocumentId);
    }
    /// <summary>
    /// Recupera la solicitud de usuario documento de programacion proyecto a parte del resto de informacion
    /// </summary>
    /// <param name="scheduledDocumentId">id del documento programado</param>
    /// <param name="invoiceType">tipo de comprobante</param>
    /// <param name="startDate">fecha incio</param>
    /// <param name="endDate">fecha final</param>
    /// <returns>Solicitud de Usuario</returns>
    public CLS_SolicitudUsuario_Info GetUserRequestsByFilter(int scheduledDocumentId,
                                                             CLS_SolicitudUsuario_Info.Tipo_Comprobante invoiceType,
                                                             DateTime startDate,
                                                             DateTime endDate)
    {
        return SolicitudUsuarioDAL.GetUserRequestsByFilter(scheduledDocumentId, invoiceType, startDate, endDate);
    }

    /// <summary>
    /// Describes the eBook book that stores these requests: a module book whose header table is
    /// BookName and whose detail table is SolicitudUsuarioDET. Its template takes its fields from
    /// GetTemplateFieldCollection and its version from TemplateVersion.
    /// </summary>
    public CLS_BookStructure GetBookStructure(string AssemblyName)
    {
        try
        {
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo book = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo();
            book.Name = BookName;
            book.Description = BookName;
            book.HeaderTableName = BookName;
            book.DetailTableName = "SolicitudUsuarioDET";
            book.IsForModule = true;
            CLS_Template template = new CLS_Template();
            template.Description = BookName;
            template.Fields = GetTemplateFieldCollection();
            template.Version = TemplateVersion;

            return new CLS_BookStructure(AssemblyName, book, BookName, template);
        }
        catch (Exception ex)
        {
            throw new Exception("GetBookStructure: " + ex.Message);
        }
    }

    /// <summary>
    /// Turns a list of comma-separated field specs into template fields laid out in one column.
    /// Each spec has 12 positions: name, description, type, length, hidden, mandatory, base field,
    /// multiline, read-only, email, default value and section. Specs are split on every comma, so a
    /// description or default value containing one would shift every later position.
    /// </summary>
    public LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection GetTemplateFieldCollection()
    {
        LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection col_fields = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection();
        int Coord_Y, Inc_Coord_Y, Tab_Index, Inc_Tab_Index;
        List<string> Campos = new List<string>();
        // Flags use the strings Si and No. A length or base field of "0" leaves the new field's
        // Length or BaseField as the object was created.
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "IdInterno", "Identificador interno", "Texto", "50", "No", "Si", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "Fecha", "Fecha de solicitud", "Fecha", "0", "No", "No", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "TipoComprobante", "Tipo de solicitud", "Numero", "0", "No", "Si", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "TipoSolicitud", "Tipo de solicitud ", "Texto", "50", "No", "Si", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "FechaInicial", "Fecha inicio a solicitar", "Fecha", "0", "No", "Si", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "FechaFinal", "Fecha final a solicitar", "Fecha", "0", "No", "Si", "0", "No", "No", "No", "0", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "ModoEnvio", "Modo envio", "Numero", "0", "No", "Si", "0", "No", "No", "No", "0", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "TotalComprobantes", "Total comprobantes", "Numero", "0", "No", "Si", "0", "No", "No", "No", "0", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "EstatusSolicitud", "Estado de la solicitud", "Numero", "0", "No", "Si", "0", "No", "No", "No", "0", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "Mensaje", "Mensaje", "Texto", "4000", "No", "Si", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "Metadatos", "Metadatos", "SINO", "0", "No", "Si", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "CFDI", "CFDI", "SINO", "0", "No", "Si", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "CheckMetadatos", "CheckMetadatos", "SINO", "0", "No", "Si", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "CheckCFDI", "CheckCFDI", "SINO", "0", "No", "Si", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "CheckSolicitudesSAT", "CheckSolicitudesSAT", "SINO", "0", "No", "Si", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "PorcentajeDescarga", "PorcentajeDescarga", "Numero", "0", "No", "Si", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "idProyecto", "idProyecto", "Numero", "0", "No", "Si", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "NombreProyecto", "Mensaje", "Texto", "4000", "No", "Si", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "TipoRepaso", "TipoRepaso", "Numero", "0", "No", "No", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "IdRepaso", "IdRepaso", "Numero", "0", "No", "No", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "IsACheck", "IsACheck", "SINO", "0", "No", "Si", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "IsAHistoric", "IsAHistoric", "SINO", "0", "No", "Si", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "AnalysisID", "AnalysisID", "Numero", "0", "No", "No", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "LastStatusUpdate", "Last Status Update", "Fecha", "0", "No", "No", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "IsScheduled", "Is Scheduled", "SINO", "0", "No", "Si", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "IsRescheduled", "Is Rescheduled", "SINO", "0", "No", "Si", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "ScheduledDocumentID", "Scheduled Document ID", "Numero", "0", "No", "No", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "ParentUserRequest", "Parent User Request", "Texto", "50", "No", "Si", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "DownloadedMetadata", "Downloaded Metadata", "SINO", "0", "No", "Si", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "ByWebScraping", "By Web Scraping", "SINO", "0", "No", "Si", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "ProcessingStartDate", "Processing Start Date", "Fecha", "0", "No", "No", "0", "No", "No", "No", "", "E"));
        Campos.Add(string.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "Priority", "User Request Priority", "Numero", "0", "No", "Si", "0", "No", "No", "No", "", "E"));

        // The increments are applied before each field is placed, so the first field lands at Y 25
        // with tab index 5, the second at Y 45 with tab index 10, and field n at Y 5 + 20n with
        // tab index 5n; X is always 5.
        Coord_Y = 5;
        Inc_Coord_Y = 20;
        Tab_Index = 0;
        Inc_Tab_Index = 5;
        foreach (string Campo in Campos)
        {
            LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields fields = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields();
            string[] imp = Campo.Split(',');

            //Actualiza la posicion vertical
            Coord_Y += Inc_Coord_Y;
            //actualiza el index de posicion
            Tab_Index += Inc_Tab_Index;

            fields.Coord_X = 5;
            fields.Coord_Y = Coord_Y;
            fields.TabIndex = Tab_Index;
            // Only the exact string Si sets a flag; anything else, including No, clears it.
            fields.Hide = imp[4] == "Si" ? true : false;
            fields.isMandatory = imp[5] == "Si" ? true : false;
            fields.FieldName = imp[0];
            fields.Description = imp[1];

            // A type not listed here leaves FieldType unset; only Numero also clears Letter.
            switch (imp[2])
            {
                case "Texto":
                    fields.FieldType = "TEXTO";
                    break;
                case "Clave":
                    fields.FieldType = "CLAVE";
                    break;
                case "Numero":
                    fields.FieldType = "NUMERO";
                    fields.Letter = "";
                    break;
                case "Fecha":
                    fields.FieldType = "FECHA";
                    break;
                case "Archivo":
                    fields.FieldType = "ARCHIVO";
                    break;
                case "SINO":
                    fields.FieldType = "SINO";
                    break;
            }

            if (imp[3] != "0")
                fields.Length = Convert.ToInt32(imp[3]);

            if (imp[6] != "0")
                fields.BaseField = Convert.ToInt32(imp[6]);

            fields.MultiLine = imp[7] == "Si" ? true : false;
            fields.IsEmail = imp[9] == "Si" ? true : false;
            // Width follows the length, clamped to the range 112 to 500: lengths 0 and 50 give
            // 112, 4000 gives 500, and 300 would give 300. Position 3 must therefore parse as an
            // integer even when it is "0".
            fields.Width = Convert.ToInt32(imp[3]) <= 112 ? 112 : Convert.ToInt32(imp[3]) > 500 ? 500 : Convert.ToInt32(imp[3]);
            fields.Read_Only = imp[8] == "Si" ? true : false;
            fields.DefaultValue = imp[10];
            // adding chechbox 
            if (imp[11] == "E")
            {
                // Every spec above uses section E. D is handled the same way apart from the
                // letter, and any other letter leaves SectionType and ActualizaChecka unset.
                fields.SectionType = 'E';
                fields.ActualizaChecka = true;
            }
            else if (imp[11] == "D")
            {
                fields.SectionType = 'D';
                fields.ActualizaChecka = true;
            }
            col_fields.Add(fields);
        }
        return col_fields;
    }

    /// <summary>
    /// Three exact names, Completado, Procesando and Detenido, map to their own labels. Anything
    /// else, including null, an empty string or a different case such as completado, falls through
    /// to Enviadas.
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
        }
        return "Enviadas";
    }
}
