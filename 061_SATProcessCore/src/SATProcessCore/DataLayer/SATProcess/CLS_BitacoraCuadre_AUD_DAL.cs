using System;
using System.Collections;
using System.Data;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.EntityObjects.SATProcess;

namespace SATProcessCore.DataLayer.SATProcess
{
    /// <summary>
    /// Data access for the log of the monthly reconciliation (book BitacoraCuadre_AUD).
    /// </summary>
    public class CLS_BitacoraCuadre_AUD_DAL
    {
        public const string BookName = "BitacoraCuadre_AUD";
        private readonly CLS_BookTable Table = new CLS_BookTable(BookName);

        public string ConnectionString { get { return Table.ConnectionString; } set { Table.ConnectionString = value; } }

        public CLS_BitacoraCuadre_AUD_Info GetEntityObject(int Id)
        {
            return CLS_BookTable.ToObject<CLS_BitacoraCuadre_AUD_Info>(Table.SelectById(Id));
        }

        public CLS_BitacoraCuadre_AUD_Info GetEntityObjectbyAnioMesProjectId(int Anio, string Mes, int ProjectId)
        {
            return CLS_BookTable.ToObject<CLS_BitacoraCuadre_AUD_Info>(Table.SelectFirst("Anio = @Anio AND Mes = @Mes AND ProjectId = @ProjectId",
                new Hashtable { { "@Anio", Anio }, { "@Mes", Mes }, { "@ProjectId", ProjectId } }, "NUM_DOC DESC"));
        }

        /// <summary>
        /// Date and time of the latest check of the year, as text; empty when there is none.
        /// </summary>
        public string GetLastVerification(int Anio)
        {
            DataRow row = Table.SelectFirst("Anio = @Anio", new Hashtable { { "@Anio", Anio } }, "FechaVerificacion DESC");
            return row == null || row["FechaVerificacion"] == DBNull.Value ? string.Empty : Convert.ToDateTime(row["FechaVerificacion"]).ToString();
        }

        public int Insert(CLS_BitacoraCuadre_AUD_Info Info)
        {
            return Info.Id = Table.Insert(CLS_BookTable.ToFields(Info));
        }

        public int Update(CLS_BitacoraCuadre_AUD_Info Info)
        {
            return Table.Update(Info.Id, CLS_BookTable.ToFields(Info));
        }

        public int Delete(int Id)
        {
            return Table.Delete(Id);
        }
    }
}
