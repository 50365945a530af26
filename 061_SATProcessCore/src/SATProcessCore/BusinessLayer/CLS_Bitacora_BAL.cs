/*
 * Keeps a day-by-day, pipe-delimited text log of automated task runs in a folder that starts as
 * BITACORA under the application base directory. Save turns one CLS_Bitacora_Info into a row and
 * appends it to the file named after the current day. GetBitacora(date) parses one day's file back
 * into objects, the date-range overload calls it once per day, and the list overload nests
 * "Detalle" rows under their "Encabezado" row by ExecutionKey. BitacoraPath is static and shared
 * with Save, and GetBitacora(date) replaces it with pathService when that is set, so later saves
 * from anywhere in the process write to the new folder too.
 */
namespace SATProcessCore.BusinessLayer
{
    using SATProcessCore.EntityObjects;
    using SATProcessCore.Global;
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Text;

    /// <summary>
    /// Proporciona los métodos para guardar y obtener registros sobre el proceso de obtención de la información de manera automatizada.
    /// </summary>
    public class CLS_Bitacora_BAL
    {
        /// <summary>
        /// Static, so every instance and every Save call share one folder. Only GetBitacora(date)
        /// changes it, copying pathService over it.
        /// </summary>
        public static string BitacoraPath { get; private set; } = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BITACORA");
        /// <summary>
        /// When not blank, GetBitacora(date) copies it into the static BitacoraPath. From then on,
        /// reading and all later Save calls in the process use this folder.
        /// </summary>
        public string pathService { get; set; }

        /// <summary>
        /// Guarda la información indicada en la ruta indicada como parámetro de internamente de la solución.
        /// </summary>
        /// <param name="BitacoraInfo"></param>
        public static void Save(CLS_Bitacora_Info BitacoraInfo)
        {
            try
            {
                // Each field is followed by "|", so a full row splits into 16 pieces and the last
                // one is empty. A "|" or a line break inside Message or Description is written
                // as a space, so the row keeps its columns when it is read back.
                var row = new StringBuilder();
                row.AppendFormat("{0}|", BitacoraInfo.ScheduledTaskKey);
                row.AppendFormat("{0}|", BitacoraInfo.TaskKey);
                row.AppendFormat("{0}|", BitacoraInfo.GroupName);
                row.AppendFormat("{0}|", BitacoraInfo.IdInterno);
                row.AppendFormat("{0}|", BitacoraInfo.IdProject);
                row.AppendFormat("{0}|", BitacoraInfo.ProyectName);
                row.AppendFormat("{0}|", CleanField(BitacoraInfo.Description));
                row.AppendFormat("{0}|", BitacoraInfo.Periodicity);
                // A fixed format with seconds is written here. GetBitacora reads it back with
                // Convert.ToDateTime, which uses the current culture.
                row.AppendFormat("{0}|", BitacoraInfo.ExecutionDate.ToString("yyyy-MM-dd HH:mm:ss"));
                row.AppendFormat("{0}|", BitacoraInfo.Status);
                row.AppendFormat("{0}|", BitacoraInfo.Success);
                row.AppendFormat("{0}|", CleanField(BitacoraInfo.Message));
                row.AppendFormat("{0}|", BitacoraInfo.ExecutionKey);
                row.AppendFormat("{0}|", BitacoraInfo.AttemptNumber);
                row.AppendFormat("{0}|", BitacoraInfo.StatusId);

                if (string.IsNullOrWhiteSpace(BitacoraPath)) throw new Exception("No se recibió la ruta de la bitácora.");
                // Creating the folder on the first save means a fresh install needs no setup
                // before logging.
                if (!Directory.Exists(BitacoraPath)) System.IO.Directory.CreateDirectory(BitacoraPath);

                // The file is chosen by the clock at the moment of writing (DateTime.Now), not by
                // ExecutionDate. With a four-digit year, "yyy" prints the full year, so the name
                // is eight digits of year, month and day. GetBitacora builds names with the same
                // format.
                var fileBitacoraPath = System.IO.Path.Combine(BitacoraPath, string.Format("{0}.log", DateTime.Now.ToString("yyyMMdd")));
                Funciones.FileAppendAllText(fileBitacoraPath, row + Environment.NewLine);
            }
            catch (Exception ex)
            {

                // Only the message survives. The original exception type and stack trace are lost,
                // and the "Save: " prefix marks where the failure happened.
                throw new Exception(string.Format("Save: {0}", ex.Message));
            }
        }

        /// <summary>
        /// A null value stays null, so the format writes an empty field. Each "|", CR and LF
        /// becomes one space, so "a|b\r\nc" becomes "a b  c" and keeps the row on one line with its
        /// columns intact.
        /// </summary>
        private static string CleanField(string value)
        {
            return value == null ? null : value.Replace("|", " ").Replace("\r", " ").Replace("\n", " ");
        }

        /// <summary>
        /// Obtine la bitácora del día indicado.
        /// </summary>
        /// <param name="date"></param>
        /// <returns></returns>
        public List<CLS_Bitacora_Info> GetBitacora(DateTime date)
        {
            try
            {
                var ListBitacora = new List<CLS_Bitacora_Info>();
                // A set pathService takes precedence over the current static path and replaces it
                // permanently, not just for this call.
                if (!string.IsNullOrWhiteSpace(pathService))
                {
                    BitacoraPath = pathService;
                }

                if (string.IsNullOrWhiteSpace(BitacoraPath)) throw new Exception("No se recibió la ruta de la bitácora.");

                // A day with no file is not an error. The method returns an empty list.
                var fileBitacoraPath = System.IO.Path.Combine(BitacoraPath, string.Format("{0}.log", date.ToString("yyyMMdd")));
                if (File.Exists(fileBitacoraPath))
                {
                    // Each line becomes one object. A blank line splits into a single empty piece,
                    // so no field is set, but an object with default values is still added.
                    var rows = System.IO.File.ReadAllLines(fileBitacoraPath);
                    foreach (var row in rows)
                    {
                        var columns = row.Split('|');
                        var info = new CLS_Bitacora_Info();
                        // Each guard requires the field's trailing "|" to be present, so Length
                        // must exceed the index by one. A full row from Save splits into 16 pieces
                        // and sets all 15 fields. "A|B" splits into 3 pieces and sets only
                        // ScheduledTaskKey and TaskKey.
                        if (columns.Length > 1) info.ScheduledTaskKey = columns[0].ToString();
                        if (columns.Length > 2) info.TaskKey = columns[1].ToString();
                        if (columns.Length > 3) info.GroupName = columns[2].ToString();
                        if (columns.Length > 4) info.IdInterno = columns[3].ToString();
                        // Convert.ToInt32 throws on an empty or non-numeric value, and so do the
                        // date, bool and other int conversions below. One such row stops the whole
                        // read and surfaces as the exception rethrown by the catch.
                        if (columns.Length > 5) info.IdProject = Convert.ToInt32(columns[4].ToString());
                        if (columns.Length > 6) info.ProyectName = columns[5].ToString();
                        if (columns.Length > 7) info.Description = columns[6].ToString();
                        if (columns.Length > 8) info.Periodicity = columns[7].ToString();
                        if (columns.Length > 9) info.ExecutionDate = Convert.ToDateTime(columns[8].ToString());
                        if (columns.Length > 10) info.Status = columns[9].ToString();
                        if (columns.Length > 11) info.Success = Convert.ToBoolean(columns[10].ToString());
                        if (columns.Length > 12) info.Message = columns[11].ToString();
                        if (columns.Length > 13) info.ExecutionKey = columns[12].ToString();
                        if (columns.Length > 14) info.AttemptNumber = Convert.ToInt32(columns[13].ToString());
                        if (columns.Length > 15) info.StatusId = Convert.ToInt32(columns[14].ToString());
                        ListBitacora.Add(info);
                    }
                }
                return ListBitacora;
            }
            catch (Exception ex)
            {

                throw new Exception(string.Format("GetBitacora: {0}", ex.Message));
            }

        }

        /// <summary>
        /// Obtine la bitácora a partir de un periodo de fecha indicado.
        /// </summary>
        /// <param name="StartDate"></param>
        /// <param name="EndDate"></param>
        /// <returns></returns>
        public List<CLS_Bitacora_Info> GetBitacora(DateTime StartDate, DateTime EndDate)
        {
            try
            {
                var ListBitacoraInfo = new List<CLS_Bitacora_Info>();
                // A reversed range returns an empty list instead of throwing.
                if (StartDate.Date > EndDate.Date) return ListBitacoraInfo;

                // Only whole days are compared, so times of day are ignored. A start of 23:00 on
                // one day and an end of 01:00 two days later reads three files.
                for (DateTime date = StartDate.Date; date <= EndDate.Date; date = date.AddDays(1))
                {
                    // A parse error on any day stops the loop. It is wrapped twice, giving a
                    // message that begins "GetBitacora: GetBitacora: ".
                    ListBitacoraInfo.AddRange(GetBitacora(date));
                }


                return ListBitacoraInfo;
            }
            catch (Exception ex)
            {

                throw new Exception(string.Format("GetBitacora: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Filtra y agrupa la lista de la bitácora indicada.
        /// </summary>
        /// <param name="ListBitacoraInfo"></param>
        /// <returns></returns>
        public List<CLS_Bitacora_Info> GetBitacora(List<CLS_Bitacora_Info> ListBitacoraInfo)
        {
            try
            {
                var ListResult = new List<CLS_Bitacora_Info>();
                // FindAll returns a new list, so removing headers from ListBitacoraInfo inside the
                // loop does not disturb the enumeration.
                foreach (var iBitacoraInfo in ListBitacoraInfo.FindAll(x => x.GroupName == "Encabezado"))
                {
                    // The caller's header objects are changed in place. Any earlier Detalles list
                    // is replaced.
                    iBitacoraInfo.Detalles = new List<CLS_Bitacora_Info>();
                    // Details match only on ExecutionKey. A Detalle row is attached to every
                    // header sharing that key, and details whose key has no header are not
                    // returned.
                    var detalles = ListBitacoraInfo.FindAll(x => x.GroupName == "Detalle" && x.ExecutionKey == iBitacoraInfo.ExecutionKey);
                    if (detalles != null && detalles.Count > 0) iBitacoraInfo.Detalles.AddRange(detalles);
                    ListResult.Add(iBitacoraInfo);
                    // Headers are removed from the caller's list, so afterwards it holds only the
                    // non-header rows.
                    ListBitacoraInfo.Remove(iBitacoraInfo);
                }
                // Newest execution comes first.
                ListResult = ListResult.OrderByDescending(x => x.ExecutionDate).ToList();
                return ListResult;
            }
            catch (Exception ex)
            {

                throw new Exception(string.Format("GetBitacora: {0}", ex.Message));
            }
        }
    }
}
