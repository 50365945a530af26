using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The chart of accounts of the electronic accounting sent to the SAT, written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_CatalogoCuenta_BAL
    {
        public const string BookName = "CatalogoCuenta";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Catálogo de cuentas de la contabilidad electrónica", "RFC", "Anio:NUMERO", "Mes:NUMERO", "CodAgrup", "NumCta", "Descripcion", "SubCtaDe", "Nivel:NUMERO", "Natur");
        }

        /// <summary>The report "CatalogoCuenta": catálogo de cuentas del año y mes.</summary>
        public int GetOrCreateReportCatalogoCuenta()
        {
            return CLS_SATBookBuilder.GetOrCreateReport("CatalogoCuenta", "catálogo de cuentas del año y mes",
                "SELECT RFC, Anio, Mes, CodAgrup, NumCta, Descripcion, SubCtaDe, Nivel, Natur FROM CatalogoCuenta WHERE NUM_DOC > 0 AND Anio = @ANIO AND Mes = @MES ORDER BY NumCta",
                new List<CLS_ReportQuestionInfo> { CLS_SATBookBuilder.Question("@ANIO", "Año: ", "NUMERO"), CLS_SATBookBuilder.Question("@MES", "Mes: ", "NUMERO") });
        }
    }
}
