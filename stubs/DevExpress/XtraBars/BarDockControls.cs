// Stand-in for DevExpress DevExpress.XtraBars.BarDockControls, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraBars
{
    public class BarDockControls : Collection<BarDockControl>
    {
        public void AddRange(BarDockControl[] controls)
        {
            foreach (var c in controls) Add(c);
        }
    }
}
