using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CalculoDiesel
{
    /// <summary>
    /// The yearly quota per litre of diesel, written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_CuotaAnualDiesel_BAL
    {
        public const string BookName = "CuotaAnualDiesel";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Cuotas anuales del diésel", "Anio:NUMERO", "Cuota:NUMERO");
        }

        /// <summary>The default subset over the whole book.</summary>
        public CLS_SubsetInfo GetOrCreateDefaultSubset()
        {
            return CLS_SATBookBuilder.GetOrCreateSubset(BookName, BookName, "Cuotas anuales del diésel");
        }

        /// <summary>The report "CalculoDieselAnual": cuota anual de diésel del año.</summary>
        public int GetOrCreateReportCalculoDieselAnual()
        {
            return CLS_SATBookBuilder.GetOrCreateReport("CalculoDieselAnual", "cuota anual de diésel del año",
                "SELECT C.Anio, C.Cuota FROM CuotaAnualDiesel C WHERE C.NUM_DOC > 0 AND C.Anio = @ANIO",
                new List<CLS_ReportQuestionInfo> { CLS_SATBookBuilder.Question("@ANIO", "Año: ", "NUMERO") });
        }
    }
}
