/*
 * Wraps CLS_gMaestraDAL in a business layer. Most methods pass their arguments to the data layer
 * and rethrow any error as a new Exception. The constructor creates one DAL instance and stores it
 * in two fields. ConnectionString and some methods use m_gMaestraDAL, while the rest use the
 * gMaestraDAL property, which can be replaced. The class also runs SP_ComprobantesConPagosSAT into
 * a DataSet with named tables, installs that procedure from embedded resources when it is absent,
 * and builds or updates two payroll report definitions through CLS_ReportBAL. It ends with
 * constant report names, most of them in Guardata and AuditaNET pairs.
 */
#region 
using System;
using System.Collections.Generic;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.LocalRules;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBookDataEntry.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBookDataEntry.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBookDataEntry.EntityObjects;
using LORVAVEX.EVRERA.DataAccess;

using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using System.Windows.Forms;
using LORVAVEX.EVRERA;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.EVRERA.BackgroundTask;
using Ionic.Zip;
#endregion

namespace LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
{
    public partial class CLS_gMaestraBAL
    {
        public const string m_BookDescription = "";
        public const string m_Version = "4.4.6.4";

        /// <summary>
        /// Also used as the name of the fourth table returned by GetDTbySP_ComprobantesConPagosSAT.
        /// </summary>
        public const string m_BookName = "gMaestra";

        /// <summary>
        /// The constructor assigns this field once. ConnectionString and the methods that call
        /// m_gMaestraDAL directly always use this instance, even after the gMaestraDAL property is
        /// given a different object.
        /// </summary>
        private CLS_gMaestraDAL m_gMaestraDAL;
        /// <summary>
        /// Backing field for the gMaestraDAL property. At construction it holds the same object as
        /// m_gMaestraDAL, and the two diverge only if the property is set later.
        /// </summary>
        private CLS_gMaestraDAL _gMaestraDAL;
        /// <summary>
        /// Reads and writes the connection string on m_gMaestraDAL. If gMaestraDAL is later
        /// replaced, this setter does not reach the new instance.
        /// </summary>
        public string ConnectionString
        {
            get { return this.m_gMaestraDAL.ConnectionString; }
            set { this.m_gMaestraDAL.ConnectionString = value; }
        }

        /// <summary>
        /// Methods such as GetXML, GetTaxes and the FieldNames overloads go through this property.
        /// Assigning it redirects only those methods, not the ones that use m_gMaestraDAL.
        /// </summary>
        public CLS_gMaestraDAL gMaestraDAL { get => _gMaestraDAL; set => _gMaestraDAL = value; }

        public CLS_gMaestraBAL()
        {
            // The single DAL instance is shared by both fields, so until gMaestraDAL is reassigned
            // every method sees the same connection string and state.
            this.m_gMaestraDAL = new CLS_gMaestraDAL();
            this.gMaestraDAL = this.m_gMaestraDAL;
        }
        public string GetXML(int gMaestraID)
        {
            return this.gMaestraDAL.GetXML(gMaestraID);
        }
        /// <summary>
        /// Builds an exec statement for SP_ComprobantesConPagosSAT and passes it to
        /// PrepareMesYearCommand with the month, year, page and cancelled flag. It fills a DataSet
        /// using ConnectionString and names its four tables CantReg, Pag, NC and gMaestra, in the
        /// order the procedure returns them. If any step throws, the method returns the default
        /// value of DataSet.
        /// </summary>
        public DataSet GetDTbySP_ComprobantesConPagosSAT(string Mes, int MesNumero, int Anio, bool IncludeCancelled, string Origen, CLS_gMaestraInfo.FieldNames FieldName, int pagina, ref SqlConnection Connection)
        {
            DataSet functionReturnValue = default;

            try
            {
                DataTable dtReturn = new DataTable();
                var bal = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();

                // The procedure takes the cancelled flag as an integer, so true becomes 1 and
                // false becomes 0.
                int cancelada = 0;
                if (IncludeCancelled) cancelada = 1;
                else cancelada = 0;
                // Commas are removed before Origen is placed in the statement. For example,
                // "Clientes,Proveedores" is sent as "ClientesProveedores".
                Origen = Origen.Replace(",","");
                StringBuilder sb = new StringBuilder();
                // Origen and the current user's initials go into the text as quoted literals, with
                // each single quote doubled so that a value like O'Neil stays inside its literal.
                // Null initials become an empty string. The @-prefixed tokens are left in the text
                // for PrepareMesYearCommand.
                sb.AppendLine(string.Format("exec [dbo].[SP_ComprobantesConPagosSAT] '@FI', @FF, @MS, @YR, '{0}', '{1}', @RW, @PG, @CC", Origen.Replace("'", "''"), (GLOBAL.gUsuario.Iniciales ?? string.Empty).Replace("'", "''")));
                DataSet ds = new DataSet("ComprobantesConPagosSAT");
                // Passing the connection string lets the adapter open and close its own
                // connection. The using block disposes the adapter after Fill.
                using (var command = new SqlDataAdapter(this.PrepareMesYearCommand(Mes, MesNumero, Anio, 0, pagina, 1000, cancelada, sb.ToString()), ConnectionString))
                {
                    // CommandTimeout is in seconds, so this gives the procedure a very long time
                    // to run before the command is cancelled.
                    command.SelectCommand.CommandTimeout = 999999;
                    command.Fill(ds);
                }
                // The procedure must return at least four result sets in this order. With fewer,
                // indexing Tables throws before the DataSet is returned.
                ds.Tables[0].TableName = "CantReg";
                ds.Tables[1].TableName = "Pag";
                ds.Tables[2].TableName = "NC";
                ds.Tables[3].TableName = m_BookName;

               
                functionReturnValue = ds;
            }
            catch (System.Exception ex)
            {

            }

            return functionReturnValue;
        }

        /// <summary>
        /// Any data-layer error is rethrown as a plain Exception whose message has the
        /// "GetComprobantesSAT: " prefix. Only the original message is kept.
        /// </summary>
        public DataTable GetComprobantesSAT(DateTime DateDay, string Origenes, string Sellos)
        {
            try {
                return this.gMaestraDAL.GetComprobantesSAT(DateDay, Origenes, Sellos);
            }
            catch (Exception ex) { throw new System.Exception(string.Format("GetComprobantesSAT: {0}", ex.Message)); }
        }

        /// <summary>
        /// Installs SP_ComprobantesConPagosSAT from embedded resources, but only when it does not
        /// already exist. The method always returns null, and any error during creation is rethrown
        /// with the method name prefixed.
        /// </summary>
        public object ValidExistProcedures()
        {

            object functionReturnValue = default;

            try
            {
                // All three physical table names are resolved before the existence check, so a
                // lookup failure is reported even when the procedure already exists.
                var bal = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
                var tbpagos = bal.GetHeaderTableName("ComplementosPagosPagoSAT");
                var tbpagosdoctorelacionado = bal.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
                var tbnotascred = bal.GetHeaderTableName("gComprobanteSATENC");
                if (!VerifyIfFuncionExist("SP_ComprobantesConPagosSAT"))
                {
                    // The embedded script holds placeholder table names. Each Replace swaps one
                    // placeholder for the name resolved above, and the tokens must match the
                    // script text exactly as written.
                    string sp = Core.My.Resources.Resources.SP_ComprobantesConPagosSAT;
                    sp = sp.Replace("COMPLEMENTOSPAGOSPAGOSAT", tbpagos);
                    sp = sp.Replace("COMLEMENTOSPAGOSDOCTORELACIONADOSSAT", tbpagosdoctorelacionado);
                    sp = sp.Replace("gComprobanteSATENC", tbnotascred);
                    // Runs the edited script as one non-query command on ConnectionString.
                    SqlHelper.ExecuteNonQuery(sp, ConnectionString);
                }
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(string.Format("ValidExistProcedures: {0}", ex.Message), ex);
            }
            return functionReturnValue;
        }

        public string GetGenericXML(string gMaestraUUID)
        {
            return this.gMaestraDAL.GetGenericXML(gMaestraUUID);
        }

        public string GetXML(string UUID)
        {
            return this.gMaestraDAL.GetXML(UUID);
        }
        public string GetUUIDLByID(string ID)
        {
            return this.gMaestraDAL.GetUUIDByID(ID);
        }
        public string GetAcuseCancelado(int gMaestraID)
        {
            return this.gMaestraDAL.GetAcuseCancelado(gMaestraID);
        }

        public string GetAcuseCancelado(string UUID)
        {
            return this.gMaestraDAL.GetAcuseCancelado(UUID);
        }

        /// <summary>
        /// Maps one DataRow to an entity through m_gMaestraDAL. Errors are rethrown as a plain
        /// Exception carrying only the original message, so the type and stack trace are not kept.
        /// </summary>
        public CLS_gMaestraInfo GetEntityObjects(DataRow Row)
        {
            try
            {
                return this.m_gMaestraDAL.GetEntityObjects(Row);
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }
        /// <summary>
        /// Same mapping as the single-argument overload, but through the gMaestraDAL property and
        /// limited to the given FieldNames.
        /// </summary>
        public CLS_gMaestraInfo GetEntityObjects(DataRow Row,CLS_gMaestraInfo.FieldNames FieldName)
        {
            try
            {
                return this.gMaestraDAL.GetEntityObjects(Row,FieldName);
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }

        /// <summary>
        /// Virtual, so a derived class can change how one record is loaded by Id. The base version
        /// asks m_gMaestraDAL.
        /// </summary>
        public virtual CLS_gMaestraInfo GetEntityObjects(int Id)
        {
            try
            {
                return this.m_gMaestraDAL.GetEntityObjects(Id);
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }
        /// <summary>
        /// Loads all entities for one Origen value through m_gMaestraDAL, with the same
        /// message-only rethrow as the other overloads.
        /// </summary>
        public List<CLS_gMaestraInfo> GetEntityObjects(string Origen)
        {
            try
            {
                return this.m_gMaestraDAL.GetEntityObjects(Origen);
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }

        public List<CLS_gMaestraInfo> GetEntityObjects(string Origen, CLS_gMaestraInfo.FieldNames FieldName)
        {
            try
            {
                return this.gMaestraDAL.GetEntityObjects(Origen, FieldName);
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }
        /// <summary>
        /// Errors are rethrown with the "GetTaxes: " prefix, keeping only the original message.
        /// </summary>
        public DataTable GetTaxes(DateTime FechaInicial, DateTime FechaFinal)
        {
            {
                try {
                    return this.gMaestraDAL.GetTaxes(FechaInicial, FechaFinal);
                }
                catch (Exception ex) { throw new System.Exception(string.Format("GetTaxes: {0}", ex.Message)); }
            }
        }
        /// <summary>
        /// Loads entities in a date range through m_gMaestraDAL. The FieldNames overload below uses
        /// the gMaestraDAL property instead.
        /// </summary>
        public List<CLS_gMaestraInfo> GetEntityObjectsByFechas(DateTime FechaInicial, DateTime FechaFinal)
        {
            try
            {
                return this.m_gMaestraDAL.GetEntityObjectsByFechas(FechaInicial, FechaFinal);
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }

        /// <summary>
        /// The default Origen is a plain comma-separated list with no quotes. That differs from the
        /// quoted list used by some of the overloads below.
        /// </summary>
        public List<CLS_gMaestraInfo> GetEntityObjectsByFechas2(DateTime FechaInicial, DateTime FechaFinal, CLS_gMaestraInfo.FieldNames FieldName, string Origen = "Clientes,Proveedores,Recibos de Nómina")
        {
            try
            {
                return this.m_gMaestraDAL.GetEntityObjectsbyFechas2(FechaInicial,FechaFinal,FieldName,Origen);
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }

        public List<CLS_gMaestraInfo> GetEntityObjectsByFechas(DateTime FechaInicial, DateTime FechaFinal, CLS_gMaestraInfo.FieldNames FieldName)
        {
            try
            {
                return this.gMaestraDAL.GetEntityObjectsByFechas(FechaInicial, FechaFinal, FieldName);
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }

        /// <summary>
        /// The default Origen here is a list of single-quoted values. Callers that pass their own
        /// value should follow the same quoted format, unlike the FieldNames overload that follows.
        /// </summary>
        public List<CLS_gMaestraInfo> GetEntityObjectsbyMesAño(string Mes, int Anio, bool IncludeXML, string Origen = "'Clientes','Proveedores','Recibos de Nómina'")
        {
            try
            {
                return this.m_gMaestraDAL.GetEntityObjectsbyMesAño(Mes,Anio,IncludeXML,Origen);
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }

        /// <summary>
        /// Uses the gMaestraDAL property and an unquoted comma-separated default Origen.
        /// </summary>
        public List<CLS_gMaestraInfo> GetEntityObjectsbyMesAño(string Mes, int Anio, bool IncludeXML, CLS_gMaestraInfo.FieldNames FieldName, string Origen = "Clientes,Proveedores,Recibos de Nómina") 
        {
            try
            {
                return this.gMaestraDAL.GetEntityObjectsbyMesAño(Mes, Anio, IncludeXML, FieldName,Origen);
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }

        public List<CLS_gMaestraInfo> GetEntityObjectsbyMesAño2(string Mes, int Anio, bool IncludeXML, CLS_gMaestraInfo.FieldNames FieldName, string Origen = "Clientes,Proveedores,Recibos de Nómina")
        {
            try
            {
                return this.gMaestraDAL.GetEntityObjectsbyMesAño2(Mes, Anio, IncludeXML, FieldName, Origen);
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }


        /// <summary>
        /// Takes the date column name and the start and end dates as strings, plus a list of
        /// grouping Ids. All of them go unchanged to the data layer.
        /// </summary>
        public List<CLS_gMaestraInfo> GetEntityObjectsbyMesAño_BRADEVIK(string CampoFecha, string fechainicial, string fechafinal, bool IncludeXML,CLS_gMaestraInfo.FieldNames FieldName, List<int> AgrupacionIdList,string Origen = "Clientes,Proveedores,Recibos de Nómina")
        {
            try
            {
                return this.gMaestraDAL.GetEntityObjectsbyMesAño_BRADEVIK(CampoFecha, fechainicial, fechafinal, IncludeXML, FieldName, AgrupacionIdList, Origen);
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }

        public List<CLS_gMaestraInfo> GetEntityObjectsbyMesAño_Detalle_BRADEVIK(string CampoFecha, string fechainicial, string fechafinal, bool IncludeXML, CLS_gMaestraInfo.FieldNames FieldName, List<int> AgrupacionIdList, string Origen = "Clientes,Proveedores,Recibos de Nómina")
        {
            try
            {
                return this.gMaestraDAL.GetEntityObjectsbyMesAño_Detalle_BRADEVIK(CampoFecha, fechainicial, fechafinal, IncludeXML, FieldName, AgrupacionIdList, Origen);
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }

        /// <summary>
        /// Same as the overload above with an extra IsRecibo flag in front. The flag is forwarded
        /// as the first argument of the matching DAL method.
        /// </summary>
        public List<CLS_gMaestraInfo> GetEntityObjectsbyMesAño_Detalle_BRADEVIK(bool IsRecibo, string CampoFecha, string fechainicial, string fechafinal, bool IncludeXML, CLS_gMaestraInfo.FieldNames FieldName, List<int> AgrupacionIdList, string Origen = "Clientes,Proveedores,Recibos de Nómina")
        {
            try
            {
                return this.gMaestraDAL.GetEntityObjectsbyMesAño_Detalle_BRADEVIK(IsRecibo,CampoFecha, fechainicial, fechafinal, IncludeXML, FieldName, AgrupacionIdList, Origen);
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }

        /// <summary>
        /// Forwards every paging, date-range, filter and RFC argument to the data layer.
        /// BackgroundCallBack is passed by reference, so the DAL can replace the caller's callback
        /// object. The result is returned typed only as object.
        /// </summary>
        public object GetEntityObjectsbyMesAñoNewSP(string Mes, int Anio, bool IncludeXML,string USUARIO,
            DateTime pFrom ,DateTime pTo ,bool pPorFechas ,int pPagina ,int pRows,string Origen, List<int> AgrupacionIdList, bool IsCancelledVisible, ref CLS_BackgroundCallBack BackgroundCallBack,
            string pRFCReceptor,string pRFCEmisor, string pUUID
            )
        {
            try
            {
                return this.gMaestraDAL.GetEntityObjectsbyMesAñoNewSP(Mes, Anio, IncludeXML, USUARIO,pFrom,pTo,pPorFechas,pPagina,pRows,Origen,
                    AgrupacionIdList,IsCancelledVisible, ref BackgroundCallBack
                    , pRFCReceptor, pRFCEmisor, pUUID );
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }

        /// <summary>
        /// Returns the raw DataTable instead of entity objects. The default Origen is a list of
        /// single-quoted values.
        /// </summary>
        public DataTable GetEntityObjectsbyMesAño2Dt(string Mes, int Anio, bool IncludeXML, CLS_gMaestraInfo.FieldNames FieldName, string Origen = "'Clientes','Proveedores','Recibos de Nómina'")
        {
            try
            {
                return this.gMaestraDAL.GetEntityObjectsbyMesAño2dt(Mes, Anio, IncludeXML, FieldName, Origen);
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }

        /// <summary>
        /// Looks up records by UUID and returns them as a DataTable, with the same quoted default
        /// Origen.
        /// </summary>
        public DataTable GetEntitydtbyUUID( bool IncludeXML, CLS_gMaestraInfo.FieldNames FieldName, string UUID, string Origen = "'Clientes','Proveedores','Recibos de Nómina'")
        {
            try
            {
                return this.gMaestraDAL.GetEntitydtbyUUID(IncludeXML, FieldName, UUID, Origen);
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(ex.Message);
            }
        }

        #region "Get Generic Nomi Excel RFC"
        /// <summary>
        /// Builds the Nomina Excel RFC report definition. It takes the SQL from the DAL, loads any
        /// existing report by name, and then rewrites its name, description, type and SQL. It saves
        /// the definition with three required prompts only when ActualizarPorChk is set.
        /// </summary>
        public int GetOrCreateGetGenericGetNominaExcelRFC(int Satellite,
                                CLS_gMaestraInfo.FieldNames FieldsMaestra,
                                CLS_gComprobanteInfo.FieldNames FieldsComprobante,
                                CLS_ReciboInfo.FieldNames FieldsRecibo)
        {
            int Id = 0;
           
            var reportBalTmp = new CLS_MAESTRA();
            // The report's SQL comes from the DAL and depends on the field sets chosen for the
            // master, voucher and receipt entities.
            string SQLStatement = gMaestraDAL.GetNominaExcelRFC(Satellite, FieldsMaestra,
                                                                  FieldsComprobante, FieldsRecibo);

             
            var _ReportBAL = new CLS_ReportBAL();
            // Satellite 0 selects the Guardata report name, and any other value selects the
            // AuditaNET name. The description below follows the same rule.
            string ReportName = Satellite == 0 ? GetGenericNomiExcelRFCName_GDT : GetGenericNomiExcelRFCName_AUD;

            var ReportInfoObj = _ReportBAL.GetReport(ReportName);
            // A missing report, or one with an Id of zero or less, is replaced by a new
            // CLS_ReportInfo, so the properties below always apply to a non-null object.
            if (ReportInfoObj == null || ReportInfoObj.Id <= 0)
            {
                ReportInfoObj = new CLS_ReportInfo();
            }
              
            ReportInfoObj.Name = ReportName;
            ReportInfoObj.Description = string.Format("Nomina Excel RFC {0}", (Satellite == 0 ? "Guardata" : "AuditaNET"));
            ReportInfoObj.ReportType = CLS_ReportInfo.eReportType.CTE;
            ReportInfoObj.SQLStatement = SQLStatement;

            
            List<CLS_ReportQuestionInfo> questions = new List<CLS_ReportQuestionInfo>();

            // The three prompts are rebuilt on every call and are only used if Save runs. Each is
            // required. @FECHA_I and @FECHA_F are date prompts, and @RFC is a text prompt with the
            // default value "N".
            questions.Add( new CLS_ReportQuestionInfo {
                FilterName = "@FECHA_I",
                FilterPrompt = "Fecha Inicial",
                FieldType = "FECHA",
                CompareOperator = "=",
                Obligatorio  =true
            });

            questions.Add(new CLS_ReportQuestionInfo
            {
                FilterName = "@FECHA_F",
                FilterPrompt = "Fecha Final",
                FieldType = "FECHA",
                CompareOperator = "=",
                Obligatorio = true
            });

            questions.Add(new CLS_ReportQuestionInfo
            {
                FilterName = "@RFC",
                FilterPrompt = "RFC",
                FieldType = "TEXTO",
                CompareOperator = "=",
                Obligatorio = true,
                DefaultValue = "N"
            });
              
            // The save happens only when ActualizarPorChk is set. Otherwise the stored definition
            // is left as it is and the changes above stay in memory.
            if (ReportInfoObj.ActualizarPorChk)
            {
                Id = _ReportBAL.Save(ReportInfoObj, questions);
            }
            // A positive Id on the object overrides Save's return value. For example, an existing
            // report with Id 7 returns 7 whether or not it was saved. Id stays 0 when nothing was
            // saved and the object has no positive Id.
            if (ReportInfoObj.Id > 0)
            {
                Id = ReportInfoObj.Id;
            }

            return Id;
        }
        #endregion

       #region "Get Generic Nomi"
        /// <summary>
        /// Does the same as GetOrCreateGetGenericGetNominaExcelRFC, but with the SQL from
        /// GetNomina, the Nomi report names, and only the two date prompts, with no RFC prompt.
        /// </summary>
        public int GetOrCreateGetGenericGetNomina(int Satellite,
                                CLS_gMaestraInfo.FieldNames FieldsMaestra,
                                CLS_gComprobanteInfo.FieldNames FieldsComprobante,
                                CLS_ReciboInfo.FieldNames FieldsRecibo)
        {
            int Id = 0;
           
            var reportBalTmp = new CLS_MAESTRA();
            string SQLStatement = gMaestraDAL.GetNomina(Satellite, FieldsMaestra,
                                                                  FieldsComprobante, FieldsRecibo);

             
            var _ReportBAL = new CLS_ReportBAL();
            // Satellite 0 picks GetGenericNomiName_GDT, and any other value picks
            // GetGenericNomiName_AUD.
            string ReportName = Satellite == 0 ? GetGenericNomiName_GDT : GetGenericNomiName_AUD;

            var ReportInfoObj = _ReportBAL.GetReport(ReportName);
            if (ReportInfoObj == null || ReportInfoObj.Id <= 0)
            {
                ReportInfoObj = new CLS_ReportInfo();
            }
              
            ReportInfoObj.Name = ReportName;
            ReportInfoObj.Description = string.Format("Nomina {0}", (Satellite == 0 ? "Guardata" : "AuditaNET"));
            ReportInfoObj.ReportType = CLS_ReportInfo.eReportType.CTE;
            ReportInfoObj.SQLStatement = SQLStatement;

            
            List<CLS_ReportQuestionInfo> questions = new List<CLS_ReportQuestionInfo>();

            // Only the required start-date and end-date prompts are defined for this report.
            questions.Add( new CLS_ReportQuestionInfo {
                FilterName = "@FECHA_I",
                FilterPrompt = "Fecha Inicial",
                FieldType = "FECHA",
                CompareOperator = "=",
                Obligatorio  =true
            });

            questions.Add(new CLS_ReportQuestionInfo
            {
                FilterName = "@FECHA_F",
                FilterPrompt = "Fecha Final",
                FieldType = "FECHA",
                CompareOperator = "=",
                Obligatorio = true
            });
              
            if (ReportInfoObj.ActualizarPorChk)
            {
                Id = _ReportBAL.Save(ReportInfoObj, questions);
            }
            // As in the Excel RFC version, an existing positive Id takes priority over the value
            // returned by Save.
            if (ReportInfoObj.Id > 0)
            {
                Id = ReportInfoObj.Id;
            }

            return Id;
        }
        #endregion


        /// <summary>
        /// Report names looked up by name in the report store. Most come in pairs that differ only
        /// in the Guardata or AuditaNET prefix or suffix, matching the Satellite choice made in the
        /// methods above.
        /// </summary>
        public const string GetGenericPaymentsReportName_GDTA = "Guardata_GetGenericPayments";
        public const string GetGenericPaymentsReportName_AUD = "AuditaNET_GetGenericPayments";
        public const string GetGenericRecibosDuplicadosName_GDT = "Guardata_RecibosDuplicados";
        public const string GetGenericRecibosDuplicadosName_AUD = "AuditaNET_RecibosDuplicados";
        public const string GetGenericNomiExcelName_GDT = "Guardata_NomiExcel";
        public const string GetGenericNomiExcelName_AUD = "AuditaNET_NomiExcel";
        public const string GetGenericPagosProveedores_GDT = "Guardata_ComplementosPagosRecibidos";
        public const string GetGenericPagosProveedores_AUD = "AuditaNET_ComplementosPagosRecibidos";
        public const string GetGenericPagosClientes_GDT = "Guardata_ComplementosPagosEmitidos";
        public const string GetGenericPagosClientes_AUD = "AuditaNET_ComplementosPagosEmitidos";

        public const string GetGenericComprobantes_AUD = "AuditaNET_Comprobantes";
        public const string GetGenericComprobantes_GDT = "Guardata_Comprobantes";

        public const string ResumenMensualCanceladosReportName = "Guardata_ResumenMensualCancelados";
        public const string GetGenericReporteFacturasDetallado_AUD = "AuditaNET_ReporteFacturasDetallado";
        public const string GetGenericReporteFacturasDetallado_GDT = "Guardata_ReporteFacturasDetallado";

        public const string GetFacturasDetallado_GDT = "Guardata_FacturasDetallado";
        public const string GetFacturasDetallado_AUD = "AuditaNET_FacturasDetallado";

        public const string GetReporteFacturasResumen_GDT = "Guardata_FacturasResumen";
        public const string GetReporteFacturasResumen_AUD = "AuditaNET_FacturasResumen";
        public const string GetReporteGetVentasCliente_100_GDT = "Guardata_GetVentasCliente_100";
        public const string GetReporteGetVentasCliente_100_AUD = "AuditaNET_GetVentasCliente_100";
    
        public const string GetReporteGetComprasProveedor_100_GDT = "Guardata_GetComprasProveedor_100";
        public const string GetReporteGetComprasProveedor_100_AUD = "AuditaNET_GetComprasProveedor_100";

        public const string GetReporteGetComprasProducto_100_GDT = "Guardata_GetComprasProducto_100";
        public const string GetReporteGetComprasProducto_100_AUD = "AuditaNET_GetComprasProducto_100";

        public const string GetReporteGetVentasProducto_100_GDT = "Guardata_GetVentasProducto_100";
        public const string GetReporteGetVentasProducto_100_AUD = "AuditaNET_GetVentasProducto_100";


        public const string GetReporteGetFacturasDuplicadas_GDT = "Guardata_GetFacturasDuplicadas";
        public const string GetReporteGetFacturasDuplicadas_AUD = "AuditaNET_GetFacturasDuplicadas";

        /// <summary>
        /// For these yearly and 80-20 names, the AuditaNET variant has no prefix and the Guardata
        /// variant ends with "_Guardata".
        /// </summary>
        public const string GetVentasAnualAuditaNET = "GetVentasAnual";
        public const string GetVentasAnualGuardata = "GetVentasAnual_Guardata";

        public const string GetComprasAnualAuditaNET = "GetComprasAnual";
        public const string GetComprasAnualGuardata = "GetComprasAnual_Guardata";

        public const string GetClientes8020Guardata = "GetVentasCliente80-20_Guardata";
        public const string GetClientes8020AuditaNET = "GetVentasCliente80-20";

        public const string GetProveedores8020Guardata = "GetComprasProveedor80-20_Guardata";
        public const string GetProveedores8020AuditaNET= "GetComprasProveedor80-20";

        public const string GetComprasProductos8020Guardata = "GetComprasProducto80-20_Guardata";
        public const string GetComprasProductos8020AuditaNET = "GetComprasProducto80-20";

        public const string GetIngresoVsEgresoAnualGuardata = "IngresoVsEgresoAnual_Guardata";
        public const string GetIngresoVsEgresoAnualAuditaNET = "IngresoVsEgresoAnual";

        public const string GetVentasProductos8020Guardata = "GetVentasProducto80-20_Guardata";
        public const string GetVentasProductos8020AuditaNET = "GetVentasProducto80-20";

        public const string GetProductosAnual2Guardata = "GetProductosAnual2_Guardata";
        public const string GetProductosAnual2AuditaNET = "GetProductosAnual2";

        public const string GetClientSupplierRepCubeGuardata = "GetResumenClientSuplier_Guardata";
        public const string GetClientSupplierRepCubeAuditaNET = "GetResumenClientSuplier";

        public const string GetClientSupplierCubeGuardata = "ResumenAnualClientSupplier_Guardata";
        public const string GetClientSupplierCubeAuditaNET = "ResumenAnualClientSupplier";

        public const string EmpresaVsSATAnual = "eDash_EmpresaVsSATAnual";


        public const string GetGenericFacturasPagosProveedores_GDT = "Guardata_Facturas_ComplementosPagosRecibidos";
        public const string GetGenericFacturasPagosProveedores_AUD = "AuditaNET_Facturas_ComplementosPagosRecibidos";
        public const string GetGenericFacturasPagosClientes_GDT = "Guardata_Facturas_ComplementosPagosEmitidos";
        public const string GetGenericFacturasPagosClientes_AUD = "AuditaNET_Facturas_ComplementosPagosEmitidos";

        /// <summary>
        /// Name of a second book, separate from m_BookName.
        /// </summary>
        public const string m_BookNameOperacion = "gMaestraOperacion"; 
        public const string ReportedeOperacionesPrefac = "SP_RPT_Operacion";

        /// <summary>
        /// These four names are the ones the two GetOrCreate methods choose between, based on
        /// whether Satellite equals 0.
        /// </summary>
        public const string GetGenericNomiExcelRFCName_GDT = "Guardata_NomiExcelRFC";
        public const string GetGenericNomiExcelRFCName_AUD = "AuditaNET_NomiExcelRFC";
        public const string GetGenericNomiName_GDT = "Guardata_Nomi";
        public const string GetGenericNomiName_AUD = "AuditaNET_Nomi";
    }
}
