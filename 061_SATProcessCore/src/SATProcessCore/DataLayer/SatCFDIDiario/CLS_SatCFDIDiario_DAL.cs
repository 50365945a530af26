/*
 * Checks whether a project's daily CFDI book covers the whole of the last three complete months,
 * separately for issued and received records, and averages the Cantidad column over a date range.
 * The constructor resolves the project's connection string through ConectorProjects and hands it
 * to a repository bound to the SAT_CFDI_Diario book, and every query goes through that repository.
 * Both coverage checks take their window from lastTreeMonth. They compare the earliest and latest
 * dates the repository returns against the window's length in days.
 */
using SATProcessCore.Exceptions.Errors;
using SATProcessCore.Infraestructure.Database.ConsoftDBProjects;
using SATProcessCore.Infraestructure.Logger;
using SATProcessCore.Infraestructure.Repositories;
using SATProcessCore.Shared.Errors;
using System;

namespace SATProcessCore.DataLayer.SatCFDIDiario
{
    public class CLS_SatCFDIDiario_DAL : ISatCFDIDiario
    {
        public const string BookName = "SAT_CFDI_Diario";
        private SatCFDIDiarioRepository repository;
        public ConectorProjects connection;
        private readonly CustomLogger Logger = CustomLogger.Instance;


        public CLS_SatCFDIDiario_DAL(int projectId)
        {
            connection = new ConectorProjects(projectId);
            repository = new SatCFDIDiarioRepository(BookName, connection.ConnectionString);
        }

        public bool findLast3MonthIssued()
        {
            try
            {
                // mesCompleto is the window length in days: with months of 31, 30 and 31 days the
                // span is 92 days less one second, so TotalDays is just under 92, the cast gives
                // 91 and the +1 restores 92.
                var (mesInicial, mesFinal) = lastTreeMonth();
                var diasMes = (mesFinal - mesInicial).TotalDays;
                var mesCompleto = (int)diasMes + 1;

                // The repository returns one row carrying FechaMinima and FechaMaxima; a null row,
                // an empty row or a DBNull in either column counts as not covered.
                var respuesta = repository.findLast3MonthIssued(mesInicial, mesFinal);

                if (respuesta != null)
                {
                    if (respuesta.ItemArray.Length == 0)
                        return false;

                    if (respuesta["FechaMinima"] != DBNull.Value && respuesta["FechaMaxima"] != DBNull.Value)
                    {
                        DateTime fechaMinimaDate = DateTime.Parse(respuesta["FechaMinima"].ToString());
                        // Inclusive day span from earliest to latest, with fractions truncated:
                        // dates on the first and last day of a 92-day window give 91 + 1 = 92, and
                        // the check passes. Only the two extremes are compared, so days missing in
                        // between do not change the result.
                        return ( (int)(DateTime.Parse(respuesta["FechaMaxima"].ToString()) - fechaMinimaDate).TotalDays + 1) >= mesCompleto;
                    }
                    else
                        return false;
                }
                else

                    return false;
            }
            catch (CustomError ex)
            {
                // Custom errors are logged with their date and code and rethrown unchanged; any
                // other exception is logged and replaced by an InternalError with code 100 that
                // keeps only the message.
                HandlerError.Message(ex, string.Format("[{0}] [{1}] CLS_SatCFDIDiario -> findLast3MonthIssued", ex.Date, ex.Code));
                throw;
            }
            catch (Exception ex)
            {
                Logger.Error("[CLS_SatCFDIDiario_DAL -> findLast3MonthIssued]");
                Logger.Error(ex.Message);
                throw new InternalError(ex.Message, 100);
            }
        }

        public bool findLast3MonthReceived()
        {
            try
            {
                // Same window and coverage rule as findLast3MonthIssued, applied to received
                // records.
                var (mesInicial, mesFinal) = lastTreeMonth();
                var diasMes = (mesFinal - mesInicial).TotalDays;
                var mesCompleto = (int)diasMes + 1;

                var respuesta = repository.findLast3MonthReceived(mesInicial, mesFinal);

                if (respuesta != null)
                {
                    if (respuesta.ItemArray.Length == 0)
                        return false;

                    if (respuesta["FechaMinima"] != DBNull.Value && respuesta["FechaMaxima"] != DBNull.Value)
                    {
                        DateTime fechaMinimaDate = DateTime.Parse(respuesta["FechaMinima"].ToString());
                        return ((int)(DateTime.Parse(respuesta["FechaMaxima"].ToString()) - fechaMinimaDate).TotalDays + 1) >= mesCompleto;
                    }
                    else
                        return false;
                }
                else

                    return false;
            }
            catch (CustomError ex)
            {
                HandlerError.Message(ex, string.Format("[{0}] [{1}] CLS_Customer_DAL -> findLast3MonthReceived", ex.Date, ex.Code));
                throw;
            }
            catch (Exception ex)
            {
                Logger.Error("[CLS_SatCFDIDiario_DAL -> findLast3MonthReceived]");
                Logger.Error(ex.Message);
                throw new InternalError(ex.Message, 100);
            }
        }

        public double averageVolumeEmitted(DateTime initialDate, DateTime finalDate)
        {
            // There is no try/catch here, so repository errors reach the caller unwrapped; a null
            // result or no rows give 0.
            var result = repository.consultarEmitidosBD(initialDate, finalDate);

            if (result != null && result.Count > 0)
            {
                var totalRegistros = result.Count;
                var cantidadTotal = 0;

                foreach (System.Data.DataRow row in result)
                {
                    // Convert.ToInt32 throws on a DBNull Cantidad, and the running sum is held in
                    // an int.
                    cantidadTotal += Convert.ToInt32(row["Cantidad"]);
                }

                // The sum is converted to double before dividing, so 10 over 4 rows gives 2.5.
                return ((double)cantidadTotal / totalRegistros);
            }

            return 0;
        }

        public double averageVolumeReceived(DateTime initialDate, DateTime finalDate)
        {
            // Received counterpart of averageVolumeEmitted, with the same zero result for a null
            // result or no rows.
            var result = repository.consultarRecibidosBD(initialDate, finalDate);

            if (result != null && result.Count > 0)
            {
                var totalRegistros = result.Count;
                var cantidadTotal = 0;

                foreach (System.Data.DataRow row in result)
                {
                    cantidadTotal += Convert.ToInt32(row["Cantidad"]);
                }

                // Divided as double, so the fraction is kept in the same way as the issued
                // average.
                return ((double)cantidadTotal / totalRegistros);
            }

            return 0;
        }

        /// <summary>
        /// Returns the last three complete calendar months, from midnight on the first day of the
        /// month two months before the previous one to the last second of the previous month.
        /// </summary>
        private (DateTime, DateTime) lastTreeMonth()
        {
            var cantidadMeses = 3;
            var fechaTermino = DateTime.Today;
            // The first day of the current month minus one second gives 23:59:59 on the last day
            // of the previous month.
            var fechaFinal = new DateTime(fechaTermino.Year, fechaTermino.Month, 1, 0, 0, 0).AddSeconds(-1d);
            // AddMonths can clamp the day, so a 31st becomes a 30th, which is why the return
            // rebuilds the start on day 1.
            var fechaInicial = fechaFinal.AddMonths(-cantidadMeses + 1).Date;

            return (new DateTime(fechaInicial.Year, fechaInicial.Month, 1, 0, 0, 0), fechaFinal);
        }
    }
}
