/*
 * Extends the base task settings with a historic-run schedule and a list of projects, and converts
 * the web-service configuration into that form. The explicit cast fills the base task fields with
 * fixed values and copies the schedule and status fields across. It then turns the single
 * execution day into the month-day array and appends one project entry for each detail record.
 * Frequency is not stored; it is worked out from ExecutionType on every read.
 */
using SATProcessCore.EntityObjects.Enums.Historics;
using System.Collections.Generic;
using SATProcessCore.SATProcessWS;
using ExecutionType = SATProcessCore.EntityObjects.Enums.Historics.ExecutionType;
using SATCore = SATProcessCore.EntityObjects.Configuration.Service;
using ServerZeroCore.Global;

namespace SATProcessCore.EntityObjects.Configuration.Historics
{
    public class CLS_HistoricsConfiguration_Info : SATCore.CLS_Task_Info
    {
        public ExecutionType ExecutionType { get; set; }
        /// <summary>
        /// Each case returns twelve divided by the number of runs per year that its name gives, so
        /// Bimonthly gives 2 and ThreeExecutionsPerYear gives 4. Any unlisted value falls back to
        /// 1, the same as Monthly.
        /// </summary>
        public int Frequency
        {
            get
            {
                switch (ExecutionType)
                {
                    case ExecutionType.Monthly:
                        return 1;
                    case ExecutionType.Bimonthly:
                        return 2;
                    case ExecutionType.Quarterly:
                        return 3;
                    case ExecutionType.ThreeExecutionsPerYear:
                        return 4;
                    case ExecutionType.Semiannual:
                        return 6;
                    case ExecutionType.Annual:
                        return 12;
                    default:
                        return 1;
                }
            }
        }
        public List<CLS_HistoricProject_Info> HistoricProjects { get; set; }
        public bool Active { get; set; }
        public System.DateTime LastExecution { get; set; }
        public bool ExecutedCorrectly { get; set; }
        public string Email { get; set; }
        public bool ByWS { get; set; }
        /// <summary>
        /// Starts true on every new instance; the cast overwrites it with the web-service value.
        /// </summary>
        public bool IsDefaultConfiguration { get; set; } = true;

        public CLS_HistoricsConfiguration_Info()
        {
            HistoricProjects = new List<CLS_HistoricProject_Info>();
        }


        /// <summary>
        /// Dereferences its argument and its Projects collection, so a null for either throws
        /// NullReferenceException.
        /// </summary>
        public static explicit operator CLS_HistoricsConfiguration_Info(CLS_HistoricalConfiguration_Info wsConfiguration)
        {
            // Key, Name, ProcessType, Retries, RetryTime and Periodicity are fixed here.
            // ExecutionType is cast by numeric value, so both enums must keep matching numbers.
            // The single ExecutionDay becomes a one-element DaysOfMonth array.
            CLS_HistoricsConfiguration_Info rslt = new CLS_HistoricsConfiguration_Info()
            {
                Active = wsConfiguration.Active,                
                Key = "1310ea6cf-475e-499d-8eb8-a647e1e075c9",
                Name = "Proceso de Historicos",
                ProcessType = Enums.eProcessType.Analisis_Historico,
                Retries = 3,
                RetryTime = 60,
                ExecutionType = (ExecutionType)wsConfiguration.ExecutionType,
                ExecutionTime = wsConfiguration.ExecutionTime,
                Periodicity = Enumeradores.ePeriodicidad.Mensual,
                DaysOfMonth = new int[] { wsConfiguration.ExecutionDay },
                LastExecution = wsConfiguration.LastExecution,
                ExecutedCorrectly = wsConfiguration.ExecutedCorrectly,
                Email = wsConfiguration.Email,
                IsDefaultConfiguration = wsConfiguration.IsDefaultConfiguration
            };

            foreach(CLS_HistoricalConfigurationDetail_Info details in wsConfiguration.Projects)
            {
                CLS_HistoricProject_Info proj = new CLS_HistoricProject_Info()
                {
                    ID = details.ProjectID,
                    Code = details.ProjectCode,
                    Name = details.ProjectName,
                    Process = details.Process,
                    StartYear = details.StartYear,
                    StartMonth = details.StartMonth,
                    UntilActualDate = details.UntilActualDate,
                    EndYear = details.EndYear,
                    EndMonth = details.EndMonth,
                    ImportIncidents = details.ImportIncidents
                };
                // Projects are appended in the order the web service returns them, and duplicates
                // are copied as they are.
                rslt.HistoricProjects.Add(proj);
            }

            return rslt;
        }
    }
}
