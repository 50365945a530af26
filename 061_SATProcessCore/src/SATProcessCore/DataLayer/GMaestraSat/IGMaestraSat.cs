/*
 * Contract for per-RFC invoice volume queries. It checks issued and received data over the last
 * three months and averages volumes within a date range.
 */
using System;

namespace SATProcessCore.DataLayer.GMaestraSat
{
    public interface IGMaestraSat
    {
        bool findLast3MonthIssued(string rfc);
        bool findLast3MonthReceived(string rfc);
        double averageVolumeEmitted(DateTime initialDate, DateTime finalDate, string rfc);
        double averageVolumeReceived(DateTime initialDate, DateTime finalDate, string rfc);
    }
}
