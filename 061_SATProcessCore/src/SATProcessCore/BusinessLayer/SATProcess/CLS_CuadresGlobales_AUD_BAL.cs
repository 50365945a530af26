using System;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using Newtonsoft.Json;
using SATProcessCore.BusinessLayer.Service;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.DataLayer.SATProcess;
using SATProcessCore.EntityObjects.SATProcess;
using static LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Global.Authorization;

namespace SATProcessCore.BusinessLayer.SATProcess
{
    /// <summary>
    /// Monthly reconciliation of metadata against CFDI per project (book CuadresGlobales_AUD),
    /// over CLS_CuadresGlobales_AUD_DAL.
    /// </summary>
    public class CLS_CuadresGlobales_AUD_BAL
    {
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_CuadresGlobales_AUD_DAL CuadresDAL = new CLS_CuadresGlobales_AUD_DAL();

        /// <summary>
        /// Runs the metadata-versus-CFDI report procedure for a month of a project. A failure is
        /// given back in Resultado and yields null.
        /// </summary>
        public DataTable ExecReconcileMetaVsCFD(int Anio, int Mes, int ProjectId, string Proyecto, int TotalMetadatos, int TotalCFDI, double Porcentaje, string ConnectionString, ref string Resultado)
        {
            try
            {
                return CuadresDAL.ExecReconcileMetaVsCFD(Anio, Mes, ProjectId, Proyecto, TotalMetadatos, TotalCFDI, Porcentaje, "usp_RPT_" + CLS_CuadresGlobales_BAL.MetadatosVSCFDIReport, ConnectionString);
            }
            catch (Exception ex)
            {
                Resultado = ex.Message;
                return null;
            }
        }

        public int GetAnioInigMaestra(string ConnectionString) => CuadresDAL.GetAnioInigMaestra(ConnectionString);

        public CLS_CuadresGlobales_AUD_Info GetEntityObjectWithOutNUM_DOC(DataRow row, CLS_CuadresGlobales_AUD_Info CuadresGlobales_AUD) => CuadresDAL.GetEntityObjectWithOutNUM_DOC(row, CuadresGlobales_AUD);

        public CLS_CuadresGlobales_AUD_Info GetEntityObjectbyAnioMesProjectId(int Anio, int Mes, int ProjectId) => CuadresDAL.GetEntityObjectbyAnioMesProjectId(Anio, Mes, ProjectId);

        public DataTable GetResultByAnioAndProjectID(int Anio, int ProjectId) => CuadresDAL.GetResultByAnioAndProjectID(Anio, ProjectId);

        /// <summary>
        /// Id 0 inserts; any other Id updates. Returns the row's Id.
        /// </summary>
        public int Save(CLS_CuadresGlobales_AUD_Info CuadresGlobales_AUD)
        {
            if (CuadresGlobales_AUD == null)
                throw new ArgumentNullException(nameof(CuadresGlobales_AUD));
            if (CuadresGlobales_AUD.Id == 0)
                return CuadresGlobales_AUD.Id = CuadresDAL.Insert(CuadresGlobales_AUD);
            CuadresDAL.Update(CuadresGlobales_AUD);
            return CuadresGlobales_AUD.Id;
        }

        /// <summary>
        /// Sends every reconciliation row, as JSON, to the SATProcess web service.
        /// </summary>
        public int[] SendCuadresGlobales()
        {
            DataTable cuadres = CuadresDAL.GetCuadresGlobales();
            if (cuadres == null || cuadres.Rows.Count == 0)
                return new int[0];
            SATProcessWSCredentials credentials = new SATProcessWSCredentials();
            return new CLS_SATProcessWS(credentials.Username, credentials.Password).SaveCuadresGlobales(JsonConvert.SerializeObject(cuadres));
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, CLS_CuadresGlobales_AUD_DAL.BookName, TemplateVersion, typeof(CLS_CuadresGlobales_AUD_Info));
        }
    }
}
