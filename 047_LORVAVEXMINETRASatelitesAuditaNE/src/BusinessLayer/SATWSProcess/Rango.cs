/*
 * Holds an identifier, a start and an end date, and a receipt total as plain settable properties.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    public class Rango
    {
        public int Id { get; set; }
        public DateTime Inicial { get; set; }
        public DateTime Final { get; set; }
        public int TotalComprobantes { get; set; }
    }
}
