using System;
using System.Data;
using System.Data.SqlClient;
using System.Xml;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Business class of the CFDI master downloaded from the SAT (book gMaestraSAT), written from its callers: Guardata's
    /// master business class working through CLS_gMaestraSAT_DAL, whose book and field names are the SAT book's.
    /// </summary>
    public partial class CLS_gMaestraSAT_BAL : Guardata.Core.BusinessLayer.CLS_gMaestraBAL
    {
        private readonly CLS_gMaestraSAT_DAL m_gMaestraSATDAL = new CLS_gMaestraSAT_DAL();
        private readonly CLS_gMaestraSATFieldNames m_FieldNames = new CLS_gMaestraSATFieldNames();

        public CLS_gMaestraSAT_BAL()
        {
            gMaestraDAL = m_gMaestraSATDAL;
        }

        public new string ConnectionString
        {
            get { return m_gMaestraSATDAL.ConnectionString; }
            set
            {
                base.ConnectionString = value;
                m_gMaestraSATDAL.ConnectionString = value;
            }
        }

        /// <summary>The master book's fields under the SAT book's column names.</summary>
        public override CLS_Template_Field_Collection GetTemplateFieldCollection()
        {
            CLS_Template_Field_Collection fields = base.GetTemplateFieldCollection();
            foreach (CLS_Template_Fields field in fields)
            {
                var property = typeof(Facturak.Entity.CLS_gMaestraInfo.FieldNames).GetProperty(field.FieldName);
                field.FieldName = property != null ? (string)property.GetValue(m_FieldNames, null) : field.FieldName + "SAT";
            }
            return fields;
        }

        public override CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            CLS_BookStructure structure = base.GetBookStructure(AssemblyName);
            structure.Book.Name = m_gMaestraSATDAL.BookName;
            // the header table under the book's name, as the library's SQL reads it (FROM gMaestraSAT)
            structure.Book.HeaderTableName = m_gMaestraSATDAL.BookName;
            structure.Template.Description = m_gMaestraSATDAL.BookName;
            return structure;
        }

        public override void AltergMaestra()
        {
            m_gMaestraSATDAL.AltergMaestra();
        }

        public override bool CreateAnioMesOrigenIndex()
        {
            return m_gMaestraSATDAL.CreateAnioMesOrigenIndex();
        }

        public override bool CreateResumenAnualIndex()
        {
            return m_gMaestraSATDAL.CreateResumenAnualIndex();
        }

        public override bool CreateComprobantesImportadosIndex()
        {
            return m_gMaestraSATDAL.CreateComprobantesImportadosIndex();
        }

        public override bool CreateComprobantesConPagoIndex()
        {
            return m_gMaestraSATDAL.CreateComprobantesConPagoIndex();
        }

        /// <summary>
        /// Files the record under the year and month of the date the general settings name ("Fecha de Timbrado": the stamp
        /// date, else the issue date), as the SAT imports file it, and saves it.
        /// </summary>
        public void ChangeDatetype(Facturak.Entity.CLS_gMaestraInfo gMaestraInfo, string TipoFecha)
        {
            DateTime fecha = TipoFecha == "Fecha de Timbrado" ? gMaestraInfo.FechaTimbrado : gMaestraInfo.FechaFacturacion;
            gMaestraInfo.Año = fecha.Year;
            gMaestraInfo.Mes = new CLS_IoXML_BAL().GetMonthName(fecha);
            Save(gMaestraInfo);
        }

        /// <summary>The SAT book's cancelled CFDI of the origin between the dates (all of them when Verificar), for the FenreVik export.</summary>
        public DataTable GetFacturasCanceladasFenreVik(string FHAINI, string FHAFIN, bool Verificar, string TipoComprobante, string RFCEmpresa, string ConexionExporacion, int IdConf)
        {
            return m_gMaestraSATDAL.GetFacturasCanceladasFenreVik(FHAINI, FHAFIN, Verificar, TipoComprobante, RFCEmpresa, ConexionExporacion, IdConf);
        }

        /// <summary>The columns of the FenreVik cancellations' table.</summary>
        public DataTable GetStructureFenreVik()
        {
            return m_gMaestraSATDAL.GetStructureFenreVik();
        }

        /// <summary>The cancellations that FenreVik's Oracle table holds for the UUIDs of the query.</summary>
        public DataTable GetCanceladosOracle(string m_Servidor, string m_protocolo, string m_puerto, string m_Service_Name, string m_database, string m_usuario, string m_password, string ListaUUIDs, DataTable DT_Aud, DevExpress.XtraSplashScreen.SplashScreenManager SP, string TablaCancelaciones)
        {
            return m_gMaestraSATDAL.GetCanceladosOracle(m_Servidor, m_protocolo, m_puerto, m_Service_Name, m_database, m_usuario, m_password, ListaUUIDs, DT_Aud, SP, TablaCancelaciones);
        }

        /// <summary>The month's summary of the SAT book (its data class's report; the SAT book has no cancelled-records switch).</summary>
        public override DataTable GetResumenMensual(int Anio, int Mes, bool MostrarCancelados, string Origen)
        {
            return m_gMaestraSATDAL.GetResumenMensual(Anio, Mes, Origen);
        }

        public void VerifyStoredProcedureComprobantesSAT()
        {
            m_gMaestraSATDAL.VerifyStoredProcedureComprobantesSAT();
        }

        /// <summary>Whether the purchase-order addenda is saved with each CFDI (the licence serial decides it).</summary>
        public void SetIsMisatix(bool IsMisatix)
        {
            m_gMaestraSATDAL.IsMISATIX = IsMisatix;
        }

        public DataTable GetTableSchema(string Book, string tipo)
        {
            return m_gMaestraSATDAL.GetTableSchema(Book, tipo);
        }

        /// <summary>
        /// Saves a record built from the SAT's metadata: the record of the same UUID is updated, else a new one is
        /// stored. Returns the record's number.
        /// </summary>
        public int SaveMetadata(Facturak.Entity.CLS_gMaestraInfo gMaestraInfo)
        {
            int id = m_gMaestraSATDAL.GetIDByUUID(gMaestraInfo.uuid);
            if (id <= 0)
                return m_gMaestraSATDAL.InsertMetadata(gMaestraInfo);
            gMaestraInfo.ID = id;
            m_gMaestraSATDAL.UpdataMetadata(gMaestraInfo);
            return id;
        }

        /// <summary>Records when the SAT status of the record changed and its cancellation date.</summary>
        public void ActualizarFechaEstatusSAT(Facturak.Entity.CLS_gMaestraInfo gMaestraInfo)
        {
            m_gMaestraSATDAL.ActualizarFechaEstatusSAT(gMaestraInfo);
        }

        /// <summary>
        /// One day's CFDI of the SAT master with their withheld ISR and IVA, for the mass exports (AuditaNET's
        /// xANU100010EM and xANU100010EEAV), through the master's data class; null when nothing matches.
        /// </summary>
        public DataTable GetEntityObjectsbyMesAñoExportExcelDaybyDay(string Mes, int Anio, bool IncludeXML, CLS_gMaestraSATFieldNames FieldName, string Origen, DateTime specificDay, string TipoComprobante, string RFCEmisorP, string RFCReceptorC)
        {
            return m_gMaestraSATDAL.GetEntityObjectsbyMesAñoExportExcelDaybyDay(Mes, Anio, IncludeXML, FieldName, Origen, specificDay, TipoComprobante, RFCEmisorP, RFCReceptorC);
        }

        /// <summary>
        /// One record of the SAT master by its document number (NUM_DOC), through the SAT book's data
        /// class; the inherited method reads Guardata's master book.
        /// </summary>
        public override Facturak.Entity.CLS_gMaestraInfo GetEntityObjects(int Id)
        {
            return m_gMaestraSATDAL.GetEntityObjects(Id);
        }

        public new Facturak.Entity.CLS_gMaestraInfo GetEntityObjectByUUID(string UUID, string conn)
        {
            return m_gMaestraSATDAL.GetEntityObjectsByUUID(UUID, conn);
        }

        public new void CreateTableUUIDS_TMP(ref SqlTransaction transacConnection)
        {
            m_gMaestraSATDAL.CreateTableUUIDS_TMP(ref transacConnection);
        }

        public new void DROPTableUUIDS_TMP(ref SqlTransaction transacConnection)
        {
            m_gMaestraSATDAL.DROPTableUUIDS_TMP(ref transacConnection);
        }

        public new void ExecDeleteUUIDs(ref SqlTransaction transacConnection)
        {
            m_gMaestraSATDAL.ExecDeleteUUIDs(ref transacConnection);
        }

        /// <summary>The CFDI version that the XML's root (cfdi:Comprobante) declares: "3.2", "3.3", "4.0".</summary>
        public string GetVersionComprobante(string XML)
        {
            if (string.IsNullOrWhiteSpace(XML))
                return string.Empty;
            var document = new XmlDocument();
            document.LoadXml(XML);
            XmlElement root = document.DocumentElement;
            string version = root.GetAttribute("Version");
            return string.IsNullOrEmpty(version) ? root.GetAttribute("version") : version;
        }
    }
}
