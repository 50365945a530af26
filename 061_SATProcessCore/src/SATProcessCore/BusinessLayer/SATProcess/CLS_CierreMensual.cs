/*
 * Runs the automatic monthly closing of audit balances for the projects the service user can see,
 * then recalculates invoice volume per project. VerificarCierresMensuales walks each project's
 * months from the current one back to its first balance year and hands each month to
 * CierreMensual. CierreMensual checks a fixed chain of conditions before saving the balance and
 * creating a global closing record. Both steps share a per-instance list of month states:
 * CierreMensual marks months closed there, and CalculateInvoiceVolume reads it to see whether the
 * three previous months are all closed. Each pass ends with a five-minute pause.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Text;
using System.Threading;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using SATProcessCore.BusinessLayer.Configuration.InvoiceVolume.Services;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.EntityObjects.SATProcess;
using SATProcessCore.Global;

namespace SATProcessCore.BusinessLayer.SATProcess
{
    public class CLS_CierreMensual
    {
        public String SatProcessConnectionString { get; set; }
        /// <summary>
        /// Created once in the constructor with the same connection string and used for the
        /// pending-request and monthly-review checks.
        /// </summary>
        private CLS_SolicitudUsuario_BAL solicitudUsuarioBAL;

        /// <summary>
        /// Day of the month from which projects are processed; a smaller today.Day skips every
        /// project. Left at the default 0, the check passes on any day, since Day is at least 1.
        /// </summary>
        public int DiaVerificacion { get; set; }

        /// <summary>
        /// Month states kept by project, year and month for the life of this instance. Entries are
        /// added on first visit and Cerrado only ever changes to true, so a closed month is skipped
        /// on later passes without any lookup.
        /// </summary>
        private List<CLS_MesInfo> MesInfo = new List<CLS_MesInfo>();

        public CLS_CierreMensual(string satprocess_connection_string)
        {
            SatProcessConnectionString = satprocess_connection_string;
            solicitudUsuarioBAL = new CLS_SolicitudUsuario_BAL(satprocess_connection_string);
        }

        /// <summary>
        /// Processes the projects one by one and isolates their failures. Only an error before the
        /// loop, such as fetching permissions, leaves the method, wrapped with the original as
        /// inner exception.
        /// </summary>
        public void VerificarCierresMensuales()
        {
            try
            {
                var permission = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance(CLS_ServiceSettings.SourcePermissions);
                var projects = permission.GetByUserInitials(CLS_ServiceSettings.ServiceUserInitials, "");
                var averageDaily = new AutomaticDailyAverageVolume();
                foreach (var project_info in projects.Projects)
                {
                    try
                    {
                        if (project_info.Id <= 0) continue;

                        DateTime today = DateTime.Now;

                        if (today.Day < DiaVerificacion) continue;

                        //Obtener el año inicial de cuadres del proyecto
                        CLS_CuadresGlobales_AUD_BAL cuadre_bal = new CLS_CuadresGlobales_AUD_BAL();
                        var year_init = cuadre_bal.GetAnioInigMaestra(project_info.EbookConnectionString);
                        var year = DateTime.Now.Year;
                        var month_init = 12;
                        var month_end = 1;
                        // Years run downward from the current one to the project's first balance
                        // year, and months run from 12 to 1; if year_init is above the current
                        // year, no month is visited.
                        for (int year_index = year; year_index >= year_init; year_index--)
                        {
                            for (int month_index = month_init; month_index >= month_end; month_index--)
                            {
                                // Only months after the current one are skipped, so the current
                                // month is still attempted; for example, in May the current year
                                // covers May down to January.
                                if (year_index == year && month_index > DateTime.Now.Month) continue;
                                CierreMensual(project_info, year_index, month_index);
                            }
                        }

                        #region volumen de facturas
                        // Runs after the closing loop so that it reads the month states that loop
                        // has just updated.
                        CalculateInvoiceVolume(averageDaily, project_info.Id);
                        #endregion
                    }
                    catch (Exception ex)
                    {
                        Funciones.Log("CierresMensualesAutomáticos: " + ex.Message, EventLogEntryType.Error, 0);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception("VerificarCierresMensuales: " + ex.Message, ex);
            }
            finally
            {
                // The 300000 ms pause (five minutes) runs after every pass, including one that
                // threw, before the exception leaves the method.
                Thread.Sleep(300000);
            }
        }

        /// <summary>
        /// Closes one month only when every check passes, in this order: cached state, an existing
        /// global closing, pending requests, a finished monthly review, and a closed balance. Each
        /// failed check returns quietly and leaves the month open for the next pass, except an
        /// existing global closing, which marks it closed.
        /// </summary>
        public void CierreMensual(EntityObjects.Permissions.Project project_info, int year, int month)
        {
            // Creates the cache entry on first visit, so every month the loop visits gets an entry
            // even if it stays open.
            var mes = MesInfo.Find(x => x.ProjectId == project_info.Id && x.Anio == year && x.Mes == month);
            if (mes == null)
            {
                mes = new CLS_MesInfo()
                {
                    ProjectId = project_info.Id,
                    Anio = year,
                    Mes = month,
                    Cerrado = false
                };
                MesInfo.Add(mes);
            }

            //Verificar que no exista un cierre para el mes correspondiente
            if (mes.Cerrado) return;

            //Verificar que no exista un cierre global para el mes, año y proyecto correspondiente
            var global_closing_bal = new CLS_GlobalClosings_BAL("");
            CLS_GlobalClosings_Info global_closing_info = global_closing_bal.GetEntityObjectByYearMonthAndProjectID(year, month, project_info.Id);
            // An existing global closing for this month marks it closed and stops the process.
            if (global_closing_info != null)
            {
                mes.Cerrado = true;
                return;
            }

            //Verificar que todas las solicitudes mensuales estén cerradas
            if (solicitudUsuarioBAL.GetSolicitudesFaltantes(year, month, project_info.Id) > 0) return;

            //Verificar que exista un repaso mensual en estatus Terminado
            if (!solicitudUsuarioBAL.ExisteRepasoMensualTerminado(year, month, project_info.Id)) return;

            //Verificar que los cuadres cuadren
            CLS_CuadresGlobales_AUD_BAL cuadre_info_bal = new CLS_CuadresGlobales_AUD_BAL();
            CLS_CuadresGlobales_AUD_Info mes_cuadre = cuadre_info_bal.GetEntityObjectbyAnioMesProjectId(year, month, project_info.Id);
            Funciones.Log($"{mes_cuadre?.Cerrado}", "CierresMensuales");
            // A missing balance record or one not flagged Cerrado leaves the month open; the log
            // line above writes an empty value when the record is missing.
            if (mes_cuadre == null || !mes_cuadre.Cerrado) return;

            CLS_GlobalClosings_Info globalClosing = null;
            String error = "";
            try
            {
                //Actualizar en el cuadre global mes el campo cerrado = true
                mes_cuadre.Cerrado = true;
                // The balance is saved before the global closing is created; if the second Save
                // throws, the month stays open in the cache and is retried.
                cuadre_info_bal.Save(mes_cuadre);
                //Crear un objeto CLS_GlobalClosings_Info con la información correspondiente para el mes y año indicado
                globalClosing = new CLS_GlobalClosings_Info()
                {
                    ProjectID = project_info.Id,
                    ProjectName = project_info.Name,
                    ClosedMonth = month,
                    ClosedYear = year,
                    TotalCFDI = mes_cuadre.TotalCFDI,
                    TotalMetadata = mes_cuadre.TotalMetadatos,
                    ClosingDate = DateTime.Now,
                    IsClosed = true
                };
                // The id returned here decides the log message in the finally block; an id of 0
                // gives the generic failure message.
                globalClosing.ID = global_closing_bal.Save(globalClosing);
                //Actualizar la propiedad Cerrado en el objeto mes
                mes.Cerrado = true;
            }
            catch (Exception ex)
            {
                // Keeps the message for the log entry before rethrowing to the project loop, which
                // logs it again.
                error = ex.Message;
                throw ex;
            }
            finally
            {
                try
                {
                    string month_string = Funciones.GetMonthString(month);
                    StringBuilder message = new StringBuilder();
                    // An error wins over success; without one, success needs a closing id above 0.
                    if (!string.IsNullOrWhiteSpace(error))
                        message.AppendFormat("Proyecto {0}. No fue posible cerrar el mes de {1} del {2} debido al siguiente conflicto: {3}", project_info.Id, month_string, year, error);
                    else if (globalClosing != null && globalClosing.ID > 0)
                        message.AppendFormat("Proyecto {0}. El mes de {1} del {2} se cerró correctamente", project_info.Id, month_string, year);
                    else
                        message.AppendFormat("Proyecto {0}. No fue posible cerrar el mes de {1} del {2}", project_info.Id, month_string, year);
                    CLS_Bitacora bit = new CLS_Bitacora();
                    bit.PushBitacora(LORVAVEX.EVRERA.GLOBAL.gUsuario.ID, LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_BitacoraInfo.eType.Message, message.ToString(), "SmartEngine");
                }
                catch (Exception ex)
                {
                    // A failure to write the log entry is only printed, so it never hides the
                    // closing result.
                    Console.WriteLine("Cierre mensual: " + ex.Message);
                }
            }
        }



        /// <summary>Calcula el volumen de facturas emitidas y recibidas por mes del proyecto </summary>
        /// <param name="averageDaily">Instancia para calcular el promedio diario </param>
        private void CalculateInvoiceVolume(AutomaticDailyAverageVolume averageDaily, int projectId)
        {
            int monthCount = 3;
            DateTime now = DateTime.Today;
            // One second before midnight on the first of the current month, which is the last
            // moment of the previous month.
            DateTime lastDayMonthBefore = new DateTime(now.Year, now.Month, 1, 0, 0, 0).AddSeconds(-1);

            // Going back monthCount - 1 months and taking the first of that month gives the start
            // of a three-month window; in May the window covers February, March and April, and the
            // current month is left out.
            DateTime begin = lastDayMonthBefore.AddMonths(-monthCount + 1).Date;
            DateTime end = new DateTime(begin.Year, begin.Month, 1, 0, 0, 0);
            // Only entries created by CierreMensual in this instance can be found, so months never
            // visited since start-up count as missing.
            List<CLS_MesInfo> mesesInfo = MesInfo?.FindAll(x => x.ProjectId == projectId);
            List<CLS_MesInfo> selectList = new List<CLS_MesInfo>();
            for (int i = 0; i < monthCount; i++)
            {
                DateTime date = end.AddMonths(i);
                CLS_MesInfo info = mesesInfo?.Find(x => x.Anio == date.Year && x.Mes == date.Month);
                if (info != null && !selectList.Contains(info))
                {
                    selectList.Add(info);
                }
            }
            // All three months must have entries; one missing month skips the volume calculation.
            if (selectList.Any() && selectList.Count == monthCount)
            {
                // All three months must also be closed before issued and received volumes are
                // calculated.
                if (selectList.Count == selectList.Count(x => x.Cerrado))
                {
                    try
                    {
                        // Errors from the averaging are logged and do not stop the other
                        // projects.
                        averageDaily?.issued(projectId);
                        averageDaily?.received(projectId);
                    }
                    catch (Exception ex)
                    {
                        Funciones.Log("CalculateInvoiceVolume: " + ex.Message, EventLogEntryType.Error, 0);
                    }
                }
            }
        }

        /// <summary>
        /// Cache entry for one project month; Cerrado becomes true when the month is closed here or
        /// already has a global closing.
        /// </summary>
        private class CLS_MesInfo
        {
            public int ProjectId { get; set; }
            public int Anio { get; set; }
            public int Mes { get; set; }

            public bool Cerrado { get; set; }
        }
    }
}
