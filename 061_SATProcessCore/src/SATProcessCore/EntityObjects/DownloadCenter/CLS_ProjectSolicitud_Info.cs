/*
 * Pairs a project with a start date, an end date and a flag for whether the month is closed.
 */
using REP = SATProcessCore.EntityObjects.Permissions;
using System;

namespace SATProcessCore.EntityObjects.DownloadCenter
{
    public class CLS_ProjectSolicitud_Info
    {
         public REP.Project project { get; set; }

         public DateTime startDate { get; set; }

         public DateTime endDate { get; set; }

         public bool isClosedMonth { get; set; }
    }
}
