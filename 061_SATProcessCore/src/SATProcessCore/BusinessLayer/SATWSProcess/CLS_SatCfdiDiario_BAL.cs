/*
 * Business layer for per-day CFDI records that wraps a data access object created in the
 * constructor and sends every database call through it. It builds the eBook book and template
 * description with six fields, saves a record by looking up its existing Id and then choosing
 * insert or update, and can fill one record per day across a request's date range. The remaining
 * methods pass date range, type, project and multi-company queries straight to the data layer.
 * Project-scoped report queries first resolve a connection string, either through the project
 * permission factory or through the data layer's project lookup. Most methods catch any exception
 * and rethrow a plain Exception whose message is a label plus the inner message, so callers lose
 * the original exception type.
 */
using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.DataLayer.SATWSProcess;
using SATProcessCore.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.EVRERA.BackgroundTask;

namespace SATProcessCore.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Proporciona metodos para operar con objetos del tipo CLS_SatCfdiDiarioInfo.
    /// </summary>
    public class CLS_SatCfdiDiario_BAL
    {
        #region Properties
        /// <summary>
        /// Copied into the template version in GetBookStructure.
        /// </summary>
        public const string TemplateVersion = "1.0.0.3";
        /// <summary>
        /// Used both as the book name and as the template description.
        /// </summary>
        public const string BookName = "SAT_CFDI_Diario";

        /// <summary>
        /// Single data access instance shared by every instance method; only the static
        /// GetDaysFromRank works without it.
        /// </summary>
        private CLS_SatCfdiDiario_DAL CFDIDiarioDAL;

        /// <summary>
        ///  Cadena que contiene la cadena de conexion a Sql.
        /// </summary>
        public string ConnectionString
        {
            // Reads and writes the data layer's own connection string, so setting it after
            // construction changes the connection for all later calls on this instance.
            get { return CFDIDiarioDAL.ConnectionString; }
            set { CFDIDiarioDAL.ConnectionString = value; }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Proporciona metodos para operar con objetos del tipo CLS_SatCfdiDiarioInfo.
        /// </summary>
        /// <param name="ConnectionString">Cadena de conexión.</param>
        public CLS_SatCfdiDiario_BAL(string ConnectionString = "")
        {
            // The connection string, empty by default, is passed unchanged to the data layer; this
            // class does not check it.
            CFDIDiarioDAL = new CLS_SatCfdiDiario_DAL(ConnectionString);
        }

        /// <summary>
        /// Builds an active book named BookName and a template holding the fields from
        /// GetTemplateFields, then packs both with the given assembly name; any failure is rethrown
        /// with a "GetBookStructure:" prefix.
        /// </summary>
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            try
            {
                CLS_BookInfo Book = new CLS_BookInfo();
                Book.Name = CLS_SatCfdiDiario_BAL.BookName;
                Book.Description = "Book para registro de CDFI por dia";
                Book.Status = CLS_BookInfo.eStatus.Active;

                CLS_Template Template = new CLS_Template();
                Template.Version = CLS_SatCfdiDiario_BAL.TemplateVersion;
                Template.Description = CLS_SatCfdiDiario_BAL.BookName;
                Template.Fields = GetTemplateFields();

                return new CLS_BookStructure(AssemblyName, Book, "Book", Template);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetBookStructure: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns six fields, all in section 'E', at X = 5 and width 112, with Y rising 5, 26, 47,
        /// 68, 90, 112 and TabIndex stepping by 4 from 0 to 20. The order added is Fecha,
        /// TipoComprobante, Cantidad, MasQuinientos, Estatus, IdSolicitud. The field types used are
        /// FECHA, NUMERO and SINO.
        /// </summary>
        public CLS_Template_Field_Collection GetTemplateFields()
        {
            CLS_Template_Field_Collection TemplateFields = new CLS_Template_Field_Collection();
            CLS_Template_Fields TemplateField = new CLS_Template_Fields();
            //Datos de la información del CFDI
            TemplateField.SectionType = Char.Parse("E");
            TemplateField.FieldType = "FECHA";
            TemplateField.FieldName = "Fecha";
            TemplateField.Description = "Fecha";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 5;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 0;
            TemplateFields.Add(TemplateField);

            // Each field starts from a new object instead of reusing the one that was just added.
            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = Char.Parse("E");
            TemplateField.FieldType = "NUMERO";
            TemplateField.FieldName = "TipoComprobante";
            TemplateField.Description = "Tipo de Comprobante";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 26;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 4;
            TemplateFields.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = Char.Parse("E");
            TemplateField.FieldType = "NUMERO";
            TemplateField.FieldName = "Cantidad";
            TemplateField.Description = "Cantidad";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 47;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 8;
            TemplateFields.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = Char.Parse("E");
            TemplateField.FieldType = "SINO";
            // The only SINO (yes/no) field in the template.
            TemplateField.FieldName = "MasQuinientos";
            TemplateField.Description = "Mas 500";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 68;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 12;
            TemplateFields.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = Char.Parse("E");
            TemplateField.FieldType = "NUMERO";
            TemplateField.FieldName = "Estatus";
            TemplateField.Description = "Estado";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 90;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 16;
            TemplateFields.Add(TemplateField);

            TemplateField = new CLS_Template_Fields();
            TemplateField.SectionType = Char.Parse("E");
            TemplateField.FieldType = "NUMERO";
            TemplateField.FieldName = "IdSolicitud";
            TemplateField.Description = "IdSolicitud";
            TemplateField.Coord_X = 5;
            TemplateField.Coord_Y = 112;
            TemplateField.Width = 112;
            TemplateField.TabIndex = 20;
            TemplateFields.Add(TemplateField);

            return TemplateFields;
        }

        /// <summary>
        /// Proceso para guardar elementos en la base de datos.
        /// </summary>
        /// <param name="CFDIDiarioInfo">Elemento a guardar.</param>
        /// <returns>Número entero que representa el error generado. 0 si no hubo error.</returns>
        public int Save(CLS_SatCfdiDiarioInfo CFDIDiarioInfo)
        {
            // Any exception here, including the null check below, comes back to the caller as a
            // new Exception whose message starts with "Save: ".
            try
            {
                // Verificamos el objeto.
                if (CFDIDiarioInfo == null)
                {
                    throw new Exception("No recibí el parámetro correcto para guardar los datos.");
                }

                // The lookup result always replaces whatever Id the caller set, so the Id passed
                // in never decides between insert and update.
                CFDIDiarioInfo.Id = CFDIDiarioDAL.GetIdCFDIDiario(CFDIDiarioInfo);

                // An Id of exactly 0 inserts and any other value updates. SaveBySolicitud uses ">
                // 0" instead, so a negative Id is an update here and an insert there. The returned
                // integer is whatever Insert or Update gives back.
                return CFDIDiarioInfo.Id == 0 ? CFDIDiarioDAL.Insert(CFDIDiarioInfo) : CFDIDiarioDAL.Update(CFDIDiarioInfo);
            }
            catch (Exception ex)
            {
                throw new Exception("Save: " + ex.Message);
            }
        }

        /// <summary>
        /// Same lookup-then-write pattern as Save, but it uses the BySolicitud insert and update
        /// calls of the data layer and inserts whenever the Id found is not positive.
        /// </summary>
        public int SaveBySolicitud(CLS_SatCfdiDiarioInfo CFDIDiarioInfo)
        {
            try
            {
                // Verificamos el objeto.
                if (CFDIDiarioInfo != null)
                {
                    CFDIDiarioInfo.Id = CFDIDiarioDAL.GetIdCFDIDiario(CFDIDiarioInfo);

                    if (CFDIDiarioInfo.Id > 0)
                        return CFDIDiarioDAL.UpdateBySolicitud(CFDIDiarioInfo);
                    else
                        return CFDIDiarioDAL.InsertBySolicitud(CFDIDiarioInfo);
                }
                else
                {
                    throw new Exception("No recibí el parámetro correcto para guardar los datos.");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("SaveBySolicitud: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Forwards the date range and Tipo to the data layer unchanged.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRankStatus(DateTime InitialDate, DateTime FinalDate, int Tipo)
        {
            try
            {
                return CFDIDiarioDAL.GetEntityObjectByRankStatus(InitialDate, FinalDate, Tipo);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRankStatus: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Called by ExisteSolicitudPrevia with the same date as both ends of the range.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRankType(DateTime InitialDate, DateTime FinalDate, int Tipo)
        {
            try
            {
                return CFDIDiarioDAL.GetEntityObjectByRankType(InitialDate, FinalDate, Tipo);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRankStatus: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Obtiene un Entity Object de un registro de la base de datos especificado por su Id.
        /// </summary>
        /// <param name="Id">Id del registro.</param>
        /// <returns>Entity Object que representa el registro en la base de datos.</returns>
        public CLS_SatCfdiDiarioInfo GetEntityObject(long Id)
        {
            try
            {
                return CFDIDiarioDAL.GetEntityObject(Id);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObject: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Maps a single data row to an entity through the data layer.
        /// </summary>
        public CLS_SatCfdiDiarioInfo GetEntityObject(DataRow Row)
        {
            try
            {
                return CFDIDiarioDAL.GetEntityObject(Row);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObject: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Static helper that never touches the database. It returns one record per day with only
        /// Fecha set, stepping from InitialDate while the date stays strictly below FinalDate minus
        /// one second. For example, Jan 1 00:00 to Jan 4 00:00 gives Jan 1, 2 and 3, and equal
        /// dates give an empty list.
        /// </summary>
        public static List<CLS_SatCfdiDiarioInfo> GetDaysFromRank(DateTime InitialDate, DateTime FinalDate)
        {
            try
            {
                DateTime fecha = InitialDate;
                // Subtracting a second makes an end at midnight exclusive. An end of Jan 4
                // 00:00:02 would include Jan 4 00:00. DateTime.MinValue as FinalDate throws here,
                // and the error is rethrown with the method label.
                DateTime fechaFin = FinalDate.AddSeconds(-1);
                List<CLS_SatCfdiDiarioInfo> CFDIDiarioList = new List<CLS_SatCfdiDiarioInfo>();

                while (fecha < fechaFin)
                {
                    CFDIDiarioList.Add(new CLS_SatCfdiDiarioInfo() { Fecha = fecha });
                    fecha = fecha.AddDays(1);
                }

                return CFDIDiarioList;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetDaysFromRank: {0}", ex.Message));
            }
        }

        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRank(DateTime InitialDate, DateTime FinalDate)
        {
            try
            {
                return CFDIDiarioDAL.GetEntityObjectByRank(InitialDate, FinalDate);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }

        /// <summary>
        /// The caller supplies the target connection string, which is passed through to the data
        /// layer as is.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRankandProject(DateTime InitialDate, DateTime FinalDate, string builderconnection)
        {
            try
            {
                return CFDIDiarioDAL.GetEntityObjectByRankandproject(InitialDate, FinalDate, builderconnection);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }


        /// <summary>
        /// The branch connection string is passed through unchanged for the multi-company query.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRankMultiEmpresa(DateTime InitialDate, DateTime FinalDate, string ConeccionSucursales)
        {
            try
            {
                return CFDIDiarioDAL.GetEntityObjectByRankMultiEmpresa(InitialDate, FinalDate, ConeccionSucursales);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRankMultiEmpresa: {0}", ex.Message));
            }
        }


        /// <summary>
        /// A null request does nothing and raises no error. Otherwise it saves one record per day,
        /// marked Existente and linked to the request Id.
        /// </summary>
        public void ActualizarPorSolicitud(CLS_SolicitudInfo SolicitudInfo)
        {
            try
            {
                if (SolicitudInfo != null)
                {
                    DateTime fecha = SolicitudInfo.FechaInicial;
                    DateTime fechaFin = SolicitudInfo.FechaFinal;
                    // Unlike GetDaysFromRank, the end is inclusive. Jan 1 00:00 to Jan 3 00:00
                    // saves Jan 1, 2 and 3, but a start at 10:00 would skip Jan 3 00:00. The loop
                    // stops at the first failing day, and the days before it have already been
                    // saved.
                    while (fecha <= fechaFin)
                    {
                        SaveBySolicitud(new CLS_SatCfdiDiarioInfo()
                        {
                            IdSolicitud = SolicitudInfo.Id,
                            Fecha = fecha,
                            Estatus = CLS_SatCfdiDiarioInfo.TEstatus.Existente,
                            TipoComprobante = SolicitudInfo.RFCEmisor == SolicitudInfo.RFCSolicitante ?
                                                    CLS_SatCfdiDiarioInfo.Tipo.Emitidos :
                                                    CLS_SatCfdiDiarioInfo.Tipo.Recibidos
                        });
                        fecha = fecha.AddDays(1);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ActualizarPorSolicitud: {0}", ex.Message));
            }
        }


        /// <summary>
        /// Monthly report for this instance's own connection; the callback is handed to the data
        /// layer for progress reporting.
        /// </summary>
        public DataSet GetRelacionCFDI(int Mes, int Anio, CLS_BackgroundCallBack CallBack)
        {
            try
            {
                return CFDIDiarioDAL.GetRelacionCFDI(Mes, Anio, CallBack);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetRelacionCFDI: {0}", ex.Message));
            }
        }

        public DataSet GetRelacionCFDIbyproject(int Mes, int Anio, int idproject, CLS_BackgroundCallBack CallBack)
        {
            try
            {
                string builderconnection = string.Empty;
                // The project's eBook connection comes from the permission factory. If no project
                // is returned, the resulting exception is rethrown with the method label.
                builderconnection = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance().GetProjectById(idproject, "").EbookConnectionString;
                return CFDIDiarioDAL.GetRelacionCFDIbyproject(Mes, Anio, builderconnection, CallBack);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetRelacionCFDI: {0}", ex.Message));
            }
        }

        public DataSet GetRelacionCFDIbyprojectandfechas(string fechainicial, string fechafinal, int idproject, CLS_BackgroundCallBack CallBack)
        {
            try
            {
                // Convert.ToDateTime parses with the current culture and returns DateTime.MinValue
                // for a null string. Text it cannot parse throws, and the error is rethrown with a
                // label.
                DateTime fechainicio = Convert.ToDateTime(fechainicial);
                DateTime fechafin = Convert.ToDateTime(fechafinal);
                string builderconnection = string.Empty;
                // This resolves the project through the data layer's getProject, not the
                // permission factory used by GetRelacionCFDIbyproject.
                builderconnection = getConneccion(idproject);
                return CFDIDiarioDAL.GetRelacionCFDIbyprojectandfechas(fechainicio, fechafin, builderconnection, CallBack);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetRelacionCFDI: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Has no try block, so exceptions from the lookup reach the caller without a label.
        /// </summary>
        public string getConneccion(int projectID)
        {
            return CFDIDiarioDAL.getProject(projectID);
        }

        /// <summary>
        /// Every argument, including the optional aux flag (false by default), goes to the data
        /// layer unchanged.
        /// </summary>
        public DataSet GetRelacionCFDIMultiEmp(int mesinicial,int mesfinal, int Anioinicio, int Aniofin, CLS_BackgroundCallBack CallBack,string rfc, string ConeccionSucursales, string NameProject, bool aux = false)
        {
            try
            {
                return CFDIDiarioDAL.GetRelacionCFDIMultiEmp(mesinicial,mesfinal, Anioinicio,Aniofin, CallBack,rfc,ConeccionSucursales, NameProject, aux);
            }

            catch (Exception ex)
            {
                throw new Exception(string.Format("GetRelacionCFDIMultiEmp: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Same month and year arguments as GetRelacionCFDI, routed to the data layer's WS query.
        /// </summary>
        public DataSet GetRelacionCFDIWS(int Mes, int Anio, CLS_BackgroundCallBack CallBack)
        {
            try
            {
                return CFDIDiarioDAL.GetRelacionCFDIWS(Mes, Anio, CallBack);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetRelacionCFDI: {0}", ex.Message));
            }
        }


        /// <summary>
        /// Returns the request linked to the given day only when that request covers exactly that
        /// one day; otherwise it returns null.
        /// </summary>
        public CLS_SolicitudInfo ExisteSolicitudPrevia(DateTime fecha, int Tipo)
        {
            try
            {
                // Only the first record returned is checked, and an IdSolicitud of 0 or less
                // counts as no prior request.
                List<CLS_SatCfdiDiarioInfo> listSatCfdiDiario = GetEntityObjectByRankType(fecha, fecha, Tipo);
                if (listSatCfdiDiario != null && listSatCfdiDiario.Count > 0 && listSatCfdiDiario[0].IdSolicitud>0)
                {
                    // The request layer is built with an empty connection string rather than this
                    // instance's ConnectionString.
                    CLS_Solicitud_BAL oTBsolicitud = new CLS_Solicitud_BAL("");
                    CLS_SolicitudInfo oSolicitudInfo = oTBsolicitud.GetEntityObject(listSatCfdiDiario[0].IdSolicitud);
                    if (oSolicitudInfo != null)
                    {
                        // Only the date parts are compared, so a request from Jan 2 10:00 to Jan 2
                        // 18:00 matches fecha Jan 2. One spanning Jan 1 to Jan 3 returns null even
                        // though Jan 2 is linked to it.
                        if(oSolicitudInfo.FechaInicial.Date == fecha.Date)
                        {
                            if (oSolicitudInfo.FechaFinal.Date == fecha.Date)
                            {
                                return oSolicitudInfo;

                            }
                        }
                    }

                }
                return null;

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ExisteSolicitudPrevia: {0}", ex.Message));
            }
        }


        #endregion

    }


}
