// Stand-in for DevExpress DevExpress.XtraBars.Alerter.AlertButtonCollection, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraBars.Alerter
{
    /// <summary>The extra buttons of alert windows (the callers only clear them).</summary>
    public class AlertButtonCollection : Collection<object>
    {
    }
}
