using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper.Catalogos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper
{
    /// <summary>
    /// The table check of the Paper client (AuditaNET's option CANBL), written from its caller: like ChkAuditaNET it
    /// creates or updates the books of its list under AuditaNET's assembly (the Paper settings and the Paper
    /// suppliers, which ChkAuditaNET's book pass also makes), reporting on ProgressTable, and then adds the settings' first row.
    /// </summary>
    public class ChkPaper : CLS_AssemblyStructure
    {
        public override string GetAssemblyName()
        {
            return ChkAuditaNET.m_AssemblyName;
        }

        public override List<CLS_BookStructure> GetDefaultBookStruct()
        {
            return new List<CLS_BookStructure>
            {
                new CLS_ConfPaper_BAL().GetBookStructure(ChkAuditaNET.m_AssemblyName),
                new CLS_PProveedores_BAL().GetBookStructure(ChkAuditaNET.m_AssemblyName),
            };
        }

        public override int ExecuteAssemblyBookStructure()
        {
            int result = base.ExecuteAssemblyBookStructure();
            new CLS_ConfPaper_BAL().FillDefaultDAtabase();
            return result;
        }
    }
}
