using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel
{
    /// <summary>
    /// The monthly quota per litre of diesel, written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_CuotaDiesel_BAL
    {
        public const string BookName = "CuotaDiesel";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Cuotas mensuales del diésel", "Anio:NUMERO", "Mes:NUMERO", "Cuota:NUMERO");
        }

        /// <summary>The default subset over the whole book.</summary>
        public CLS_SubsetInfo GetOrCreateDefaultSubset()
        {
            return CLS_SATBookBuilder.GetOrCreateSubset(BookName, BookName, "Cuotas del diésel");
        }

        /// <summary>The report "CalculoDiesel": cuota de diésel de las compras del año por mes.</summary>
        public int GetOrCreateReportCalculoDiesel()
        {
            return CLS_SATBookBuilder.GetOrCreateReport("CalculoDiesel", "cuota de diésel de las compras del año por mes",
                "SELECT C.Anio, C.Mes, C.Cuota FROM CuotaDiesel C WHERE C.NUM_DOC > 0 AND C.Anio = @ANIO ORDER BY C.Mes",
                new List<CLS_ReportQuestionInfo> { CLS_SATBookBuilder.Question("@ANIO", "Año: ", "NUMERO") });
        }
    }
}
