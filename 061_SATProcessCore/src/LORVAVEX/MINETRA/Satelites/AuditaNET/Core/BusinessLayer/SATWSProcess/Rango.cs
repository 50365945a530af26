/*
 * Holds a numbered date range from Inicial to Final, with a TotalComprobantes count.
 */
using System;
using ConnectorSATCore.EntityObjects.Interfaces;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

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
