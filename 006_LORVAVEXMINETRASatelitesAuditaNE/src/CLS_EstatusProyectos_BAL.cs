/*
 * Exposes project-status summaries by forwarding each call to a newly created
 * CLS_EstatusProyectos_DAL and returning its result unchanged. Most summaries take the name of the
 * eBook database, and Resumen also takes the Estuder database name. The consolidated methods read
 * from, check for, and bulk-insert into a named table.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using System.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    public class CLS_EstatusProyectos_BAL
    {
        public DataTable Resumen(string EbookDB, string EstuderBD)
        {
            CLS_EstatusProyectos_DAL Dal = new CLS_EstatusProyectos_DAL();
            DataTable dt = new DataTable();

            return Dal.Resumen(EbookDB, EstuderBD);
        }

        public DataTable ResumenAud(string EbookDB)
        {
            CLS_EstatusProyectos_DAL Dal = new CLS_EstatusProyectos_DAL();
            DataTable dt = new DataTable();
            return Dal.ResumenAud(EbookDB);
        }

        public DataTable ResumenGuardata(string EbookDB)
        {
            CLS_EstatusProyectos_DAL Dal = new CLS_EstatusProyectos_DAL();
            DataTable dt = new DataTable();
            return Dal.ResumenGuardata( EbookDB);
        }

        public DataTable ResumenProveedores(string EbookDB)
        {
            CLS_EstatusProyectos_DAL Dal = new CLS_EstatusProyectos_DAL();
            DataTable dt = new DataTable();
            return Dal.ResumenProveedores(EbookDB);
        }

        public DataTable ResumenClientes(string EbookDB)
        {
            CLS_EstatusProyectos_DAL Dal = new CLS_EstatusProyectos_DAL();
            DataTable dt = new DataTable();
            return Dal.ResumenClientes(EbookDB);
        }

        public DataTable ResumenCanc(string EbookDB)
        {
            CLS_EstatusProyectos_DAL Dal = new CLS_EstatusProyectos_DAL();
            DataTable dt = new DataTable();
            return Dal.ResumenCanc(EbookDB);
        }

        public DataTable ResumenPolizas(string EbookDB)
        {
            CLS_EstatusProyectos_DAL Dal = new CLS_EstatusProyectos_DAL();
            DataTable dt = new DataTable();
            return Dal.ResumenPolizas(EbookDB);
        }


        /// <summary>
        /// TableName is handed to the DAL as given.
        /// </summary>
        public DataTable ResumenConsolidado(string TableName)
        {
            CLS_EstatusProyectos_DAL Dal = new CLS_EstatusProyectos_DAL();
              return Dal.ResumenConsolidado(TableName);
         }

        public bool existConsolidado()
        {
            CLS_EstatusProyectos_DAL Dal = new CLS_EstatusProyectos_DAL();
            return Dal.existConsolidado();
           
        }

        /// <summary>
        /// dt is passed both by ref and by value; since it is this method's own parameter, any
        /// table the DAL assigns through the ref is not seen by the caller.
        /// </summary>
        public void insertBulk(DataTable dt, string TableName)
        {
            CLS_EstatusProyectos_DAL Dal = new CLS_EstatusProyectos_DAL();
            Dal.InsertBulk(ref dt, dt, TableName);
        }
    }
}
