/*
 * Plain carriers for date ranges and RFCs; FechaSolicitudes also stretches its end date to the
 * last second of that day.
 */
using System;

namespace SATProcessCore.BusinessLayer.SATWSProcess
{
    public class FechaSolicitudes
    {
        public FechaSolicitudes()
        {
        }

        public FechaSolicitudes(DateTime FechaI, DateTime FechaF, string RfcReceptor)
        {
            // Both bounds go through the "s" format, which drops fractional seconds.
            FechaInicial = Convert.ToDateTime(FechaI.ToString("s"));
            // Adding a day and removing a second makes a midnight end cover the whole day:
            // 00:00:00 becomes 23:59:59 the same day, while an end of 10:00 becomes 09:59:59 the
            // next day.
            DateTime aux = FechaF.AddDays(1);
            aux = aux.AddSeconds(-1);
            FechaFinal = Convert.ToDateTime(aux.ToString("s"));
            this.RfcReceptor = RfcReceptor;
        }

        public DateTime FechaInicial { get; set; }
        public DateTime FechaFinal { get; set; }
        public string RfcReceptor { get; set; }
    }

    /// <summary>
    /// Pairs an RFC with an emission date.
    /// </summary>
    public class DiarioEmitidos
    {
        public DiarioEmitidos(string RFC, DateTime FechaEmision)
        {
            RFCEmitido = RFC;
            this.FechaEmision = FechaEmision;
        }

        public string RFCEmitido { get; set; }
        public DateTime FechaEmision { get; set; }
    }

    public class DiarioRecibidos
    {
        public DiarioRecibidos(string RFC, DateTime FechaRecibido)
        {
            RFCRecibido = RFC;
            this.FechaRecibido = FechaRecibido;
        }

        public string RFCRecibido { get; set; }
        public DateTime FechaRecibido { get; set; }
    }

    public class DateRange
    {
        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }

        public DateRange()
        {
        }

        public DateRange(DateTime InitialDate, DateTime FinalDate)
        {
            StartDate = InitialDate;
            EndDate = FinalDate;
        }
    }
}
