using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The trial balance of the electronic accounting sent to the SAT, written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_BalanzaComprobacion_BAL
    {
        public const string BookName = "BalanzaComprobacion";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Balanza de comprobación de la contabilidad electrónica", "RFC", "Anio:NUMERO", "Mes:NUMERO", "TipoEnvio", "NumCta", "SaldoIni:NUMERO", "Debe:NUMERO", "Haber:NUMERO", "SaldoFin:NUMERO");
        }

        /// <summary>The report "BalanzaComprobacion": balanza de comprobación del año y mes.</summary>
        public int GetOrCreateReportBalanzaComprobacion()
        {
            return CLS_SATBookBuilder.GetOrCreateReport("BalanzaComprobacion", "balanza de comprobación del año y mes",
                "SELECT RFC, Anio, Mes, TipoEnvio, NumCta, SaldoIni, Debe, Haber, SaldoFin FROM BalanzaComprobacion WHERE NUM_DOC > 0 AND Anio = @ANIO AND Mes = @MES ORDER BY NumCta",
                new List<CLS_ReportQuestionInfo> { CLS_SATBookBuilder.Question("@ANIO", "Año: ", "NUMERO"), CLS_SATBookBuilder.Question("@MES", "Mes: ", "NUMERO") });
        }
    }
}
