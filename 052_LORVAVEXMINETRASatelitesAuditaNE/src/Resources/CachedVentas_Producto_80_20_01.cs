using System;
using System.ComponentModel;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.ReportSource;
using CrystalDecisions.Shared;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core
{
    /// <summary>
    /// Wraps the products 80/20 sales report (Resources\Ventas_producto_80_20.rpt) so a ReportSource can create and
    /// cache it; AuditaNET's 80/20 window holds one.
    /// Its namespace is the library's: a namespace Core.Resources would hide the resources class (Properties.Resources)
    /// that the library's classes name Resources.
    /// </summary>
    public class CachedVentas_Producto_80_20_01 : Component, ICachedReport
    {
        public virtual bool IsCacheable { get { return true; } set { } }

        public virtual bool ShareDBLogonInfo { get { return false; } set { } }

        public virtual TimeSpan CacheTimeOut { get { return CachedReportConstants.DEFAULT_TIMEOUT; } set { } }

        public virtual ReportDocument CreateReport()
        {
            return new ReportClass { ResourceName = "Ventas_producto_80_20.rpt", Site = Site };
        }

        public virtual string GetCustomizedCacheKey(RequestContext request)
        {
            return null;
        }
    }
}
