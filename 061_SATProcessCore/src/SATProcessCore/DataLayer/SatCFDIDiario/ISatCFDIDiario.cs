/*
 * Same queries as IGMaestraSat but without an RFC argument, for issued and received three-month
 * checks and date-range averages.
 */
using System;

namespace SATProcessCore.DataLayer.SatCFDIDiario
{
    public interface ISatCFDIDiario
    {
        bool findLast3MonthIssued();
        bool findLast3MonthReceived();
        double averageVolumeEmitted(DateTime initialDate, DateTime finalDate);
        double averageVolumeReceived(DateTime initialDate, DateTime finalDate);
    }
}
