using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using static ImportCFDI.metadatos;
using LORVAVEX.EVRERA.DataAccess;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.EntityObjects.SATProcess;

namespace SATProcessCore.DataLayer.SATProcess
{
    /// <summary>
    /// Data access for the log of invoices the SAT reports as cancelled (book BitacoraCanceladosSAT).
    /// </summary>
    public class CLS_BitacoraCanceladosSAT_DAL
    {
        public const string BookName = "BitacoraCanceladosSAT";
        private readonly CLS_BookTable Table;

        public string ConnectionString { get { return Table.ConnectionString; } set { Table.ConnectionString = value; } }

        public CLS_BitacoraCanceladosSAT_DAL(string ConnectionString)
        {
            Table = new CLS_BookTable(BookName, ConnectionString);
        }

        public CLS_BitacoraCanceladosSAT_Info GetEntityObject(int id)
        {
            return CLS_BookTable.ToObject<CLS_BitacoraCanceladosSAT_Info>(Table.SelectById(id));
        }

        public int Insert(CLS_BitacoraCanceladosSAT_Info info)
        {
            return info.ID = Table.Insert(CLS_BookTable.ToFields(info));
        }

        public int Update(CLS_BitacoraCanceladosSAT_Info info)
        {
            return Table.Update(info.ID, CLS_BookTable.ToFields(info));
        }

        public int Delete(int id)
        {
            return Table.Delete(id);
        }

        /// <summary>
        /// Log rows of the invoices the company issued or received.
        /// </summary>
        public DataTable GetAllBitacora(string companyName)
        {
            return Table.Select("RazonSocialEmisor = @Company OR RazonSocialReceptor = @Company", new Hashtable { { "@Company", companyName } }, "FechaCancelacion DESC");
        }

        /// <summary>
        /// Creates (or, when its text changed, alters) SP_INSERTINTO_BITACORACANCELADOS in the
        /// given database from the script kept in the resources.
        /// </summary>
        public void CreateStoredProcedure_SP_INSERTINTO_BITACORACANCELADOS(string connection_string)
        {
            string query = Properties.Resources.SP_INSERTINTO_BITACORACANCELADOS.Replace("$BitacoraCanceladosSAT$", new CLS_BookTable(BookName, connection_string).HeaderTableName);
            if (SqlHelper.StoreProcedureExists("SP_INSERTINTO_BITACORACANCELADOS"))
            {
                if (Global.Funciones.StoredProcedureRequiresUpdate("SP_INSERTINTO_BITACORACANCELADOS", query, connection_string))
                    SqlHelper.ExecuteNonQuery(query.Replace("CREATE PROCEDURE", "ALTER PROCEDURE"), connection_string);
            }
            else
            {
                SqlHelper.ExecuteNonQuery(query, connection_string);
            }
        }

        /// <summary>
        /// Logs the cancelled invoices of a metadata download (those with a cancellation date)
        /// that are not logged yet, in the project's book database.
        /// </summary>
        public void InsertFromMetadata(List<CfdiMetadataReader.MetadataInfo> metadata, SolicitudSAT.InvoiceType invoiceType, string rfcEmisor, string connectionString)
        {
            CLS_BookTable table = new CLS_BookTable(BookName, connectionString);
            foreach (CfdiMetadataReader.MetadataInfo item in metadata.Where(m => m.FechaCancelacion.HasValue))
            {
                if (table.SelectFirst("UUID = @UUID", new Hashtable { { "@UUID", item.Uuid } }) != null)
                    continue;
                table.Insert(CLS_BookTable.ToFields(new CLS_BitacoraCanceladosSAT_Info
                {
                    RFCEmisor = item.RfcEmisor,
                    RazonSocialEmisor = item.NombreEmisor,
                    RFCReceptor = item.RfcReceptor,
                    RazonSocialReceptor = item.NombreReceptor,
                    TipoComprobante = item.EfectoComprobante,
                    UUID = item.Uuid,
                    Total = item.Monto,
                    FechaEmision = item.FechaEmision,
                    FechaTimbrado = item.FechaCertificacionSat,
                    FechaCancelacion = item.FechaCancelacion.Value
                }));
            }
        }
    }
}
