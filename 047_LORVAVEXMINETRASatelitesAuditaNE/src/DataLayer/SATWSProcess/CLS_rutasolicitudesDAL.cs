/*
 * Reads and writes rows of a status-routing table whose physical name is looked up from the book
 * name "rutasolicitudes" when the object is built, and maps each row to a CLS_rutasolicitudesInfo.
 * The public lookups each build SQL text, run it through SqlHelper and pass only the first
 * returned row to the private row mapper, returning null when nothing comes back. Insert and
 * Update hand field lists to the book functions, and Delete negates NUM_DOC so lookups that filter
 * on NUM_DOC > 0 skip the row. The table name is resolved only when a system connection string is
 * configured.
 */
using LORVAVEX.MINETRA.CoreFoundation.Common.Content;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess
{
    public class CLS_rutasolicitudesDAL
    {
        #region Global members
        /// <summary>
        /// Set by the constructor from CONFIG; reassigning it later does not re-resolve
        /// HeaderTableName.
        /// </summary>
        public string ConnectionString {get; set; }

        CLS_MAESTRA MaestraDal;
        /// <summary>
        /// Nombre del libro
        /// </summary>
        public const string BookName = "rutasolicitudes";
        /// <summary>
        /// Stays empty when no system connection string is configured, and Insert and Update then
        /// return 0 without writing.
        /// </summary>
        public string HeaderTableName =  string.Empty;
        #endregion Global members

        #region Constructors

        public CLS_rutasolicitudesDAL()
        {
            // Without a configured connection string, ConnectionString, MaestraDal and
            // HeaderTableName are all left unset.
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                ConnectionString = CONFIG.SystemConnectionString;
                MaestraDal = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
                // Resolved once here and reused by every method below.
                HeaderTableName = MaestraDal.GetHeaderTableName(BookName);
            }
        }
        #endregion Constructors


        #region Functions
        /// <summary>
        /// Returns the first row whose estatus equals the enum's integer value, or null; any
        /// failure is rethrown as a plain Exception carrying only the prefixed message, without the
        /// original as inner exception.
        /// </summary>
        public CLS_rutasolicitudesInfo GetEntityObject(CLS_EstatusInfo.valEstatus estatus)
        {
            try
            {
                // The cast writes the numeric code, so a member with value 3 gives estatus = '3'.
                DataTable datos = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE estatus = '{1}';", HeaderTableName, (int)estatus), ConnectionString);
                if (datos != null && datos.Rows.Count > 0)
                {
                    // No ORDER BY is given, so which matching row comes first is up to the
                    // database.
                    return GetEntityObject(datos.Rows[0]);
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception("GetEntityObject: " + ex.Message);
            }
        }

        /// <summary>
        /// Each column is copied only when it is not DBNull, so a null column leaves the property
        /// at its default. Enum.Parse accepts the digit text of a numeric column, so "2" becomes
        /// the member with value 2.
        /// </summary>
        private CLS_rutasolicitudesInfo GetEntityObject(DataRow row)
        {
            if (row != null)
            {
                CLS_rutasolicitudesInfo rutasolicitudes = new CLS_rutasolicitudesInfo();

                if (row["NUM_DOC"] != DBNull.Value)
                {
                    // A row soft-deleted by Delete would map to a negative Id.
                    rutasolicitudes.Id = Convert.ToInt32(row["NUM_DOC"]);
                }

                if (row["estatus"] != DBNull.Value)
                {
                    rutasolicitudes.estatus = (CLS_EstatusInfo.valEstatus)Enum.Parse(typeof(CLS_EstatusInfo.valEstatus), row["estatus"].ToString());
                }
                if (row["estatusN"] != DBNull.Value)
                {
                    rutasolicitudes.estatusN = (CLS_EstatusInfo.valEstatus)Enum.Parse(typeof(CLS_EstatusInfo.valEstatus), row["estatusN"].ToString());
                }
                if (row["accion"] != DBNull.Value)
                {
                    rutasolicitudes.accion = (CLS_AccionInfo.Acciones)Enum.Parse(typeof(CLS_AccionInfo.Acciones), row["accion"].ToString());
                }

                if (row["prioridad"] != DBNull.Value)
                {
                    // prioridad and intentos are both read as double.
                    rutasolicitudes.prioridad = Convert.ToDouble(row["prioridad"]);
                }
                if (row["resultado"] != DBNull.Value)
                {
                    rutasolicitudes.resultado = row["resultado"].ToString();
                }
                if (row["intentos"] != DBNull.Value)
                {
                    rutasolicitudes.intentos = Convert.ToDouble(row["intentos"]);
                }
                return rutasolicitudes;
            }
            throw new ArgumentNullException("El Valor del registro especificado está vacio.");
        }

        /// <summary>
        /// Picks a route row using the control record, in the table behind "controlsolicitud", for
        /// this request id and status. If a control row exists and its intentos is above 0, the
        /// route row's priority for that status and action is read, increased by one, and the row
        /// at that next priority is returned; for example priority 2 leads to the row with
        /// prioridad 3. If intentos is 0 or null, the row for the control's action is returned;
        /// with no control row, any non-deleted row for the status.
        /// </summary>
        public CLS_rutasolicitudesInfo getEntityStatus(string  idsolicitud,int estatus)
        {
            try
            {
              
                // Resolved on every call through a new CLS_MAESTRA, not the instance kept in
                // MaestraDal.
                string controlNameTable = new CLS_MAESTRA() { ConnectionString = this.ConnectionString }.GetHeaderTableName("controlsolicitud");
                StringBuilder sqlDat = new StringBuilder();
                sqlDat.AppendLine("Declare @estatus Int");
                sqlDat.AppendLine("Declare @accion Int");
                sqlDat.AppendLine("Declare @idsolictud varchar(50)");
                sqlDat.AppendLine("Declare @prioridad int");
                // Single quotes are doubled so the id stays inside the string literal; a null id
                // becomes an empty string.
                sqlDat.AppendLine("set @idsolictud='" + (idsolicitud ?? string.Empty).Replace("'", "''") + "'");
                // The integer is written in quotes; SQL Server converts it to Int on assignment.
                sqlDat.AppendLine(string.Format("set @estatus='{0}'",estatus));
                // @prioridad first holds the control row's intentos, the retry count; the next
                // branch overwrites it with the route priority.
                sqlDat.AppendLine("select @accion=accion,@estatus=estatusA, @prioridad=intentos from " + controlNameTable + " where idsolicitud=@idsolictud and estatusA=@estatus");
                sqlDat.AppendLine("if(select COUNT(NUM_DOC) from " + controlNameTable + " where idsolicitud=@idsolictud and estatusA=@estatus)>0");
                sqlDat.AppendLine("begin");
                // A NULL @prioridad makes this test not true, so the else branch runs.
                sqlDat.AppendLine("if(@prioridad)>0");
                sqlDat.AppendLine("begin");
                sqlDat.AppendLine("select @prioridad=prioridad from " + this.HeaderTableName + " WHERE estatus=@estatus and accion=@accion");
                sqlDat.AppendLine("set @prioridad=@prioridad+1");
                // Filters on status and the new priority only, not on action.
                sqlDat.AppendLine("select NUM_DOC,estatus,estatusN,accion,resultado,prioridad,intentos from " + this.HeaderTableName + " where estatus=@estatus and prioridad=@prioridad");
                sqlDat.AppendLine("end");
                sqlDat.AppendLine("else");
                sqlDat.AppendLine("begin");
                sqlDat.AppendLine("select NUM_DOC,estatus,estatusN,accion,resultado,prioridad,intentos from " + this.HeaderTableName + " where @estatus=estatus and @accion=accion");
                sqlDat.AppendLine("end");
                sqlDat.AppendLine("end");
                sqlDat.AppendLine("else");
                sqlDat.AppendLine("begin");
                // Fallback when the request has no control row for this status.
                sqlDat.AppendLine("select * from " + this.HeaderTableName + " where @estatus=estatus and NUM_DOC > 0");
                sqlDat.AppendLine("end");
                
                // Only the first row of the first result set is mapped.
                DataTable datos = SqlHelper.ExecuteDatatable(sqlDat.ToString(), ConnectionString);
                if (datos != null && datos.Rows.Count > 0)
                {
                    return GetEntityObject(datos.Rows[0]);
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception("getEntityStatus: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns the first non-deleted route row for the given status, or null.
        /// </summary>
        public CLS_rutasolicitudesInfo getNextStep(CLS_EstatusInfo.valEstatus estatusA)
        {
            try
            {
                // NUM_DOC > 0 leaves out rows soft-deleted by Delete. The enum is written as its
                // integer value here, as in the lookup by status above.
                DataTable datos = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 AND estatus = {1}", HeaderTableName, (int)estatusA), ConnectionString,999);
                if (datos != null && datos.Rows.Count > 0)
                {
                    return GetEntityObject(datos.Rows[0]);
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception("getNextStep: " + ex.Message);
            }
        }

        public int Insert(CLS_rutasolicitudesInfo rutasolicitudes)
        {
            try
            {
                int inserted = 0;
                // A null argument returns 0 and nothing is written.
                if (rutasolicitudes != null)
                {

                    List<CLS_FieldValues> Lst = new List<CLS_FieldValues>();
                    // Enums are stored as their integer values in text form.
                    Lst.Add(new CLS_FieldValues("estatus", ((int)rutasolicitudes.estatus).ToString(), ModEnums.FieldType.NUMERIC));
                    Lst.Add(new CLS_FieldValues("estatusN", ((int)rutasolicitudes.estatusN).ToString(), ModEnums.FieldType.Text));
                    Lst.Add(new CLS_FieldValues("accion", ((int)rutasolicitudes.accion).ToString(), ModEnums.FieldType.Text));
                    Lst.Add(new CLS_FieldValues("prioridad", rutasolicitudes.prioridad.ToString().Trim(), ModEnums.FieldType.NUMERIC));
                    Lst.Add(new CLS_FieldValues("resultado", rutasolicitudes.resultado, ModEnums.FieldType.Text));
                    Lst.Add(new CLS_FieldValues("intentos", rutasolicitudes.intentos.ToString().Trim(), ModEnums.FieldType.NUMERIC));
                   
                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        // The book is addressed by BookName; HeaderTableName only gates the call.
                        // NUM_DOC is not in the list, so Id is not written.
                        inserted = Functions.InsertinBook(BookName, Lst, null, ConnectionString);
                    }
                }
                return inserted;
            }
            catch (Exception ex)
            {
                // Only the message is kept; the original exception type and stack trace are
                // dropped.
                throw new Exception(ex.Message);
            }
        }

        public int Update(CLS_rutasolicitudesInfo rutasolicitudes)
        {
            try
            {
                int updated = 0;
                if (rutasolicitudes != null)
                {
                    List<CLS_FieldValues> Lst = new List<CLS_FieldValues>();
                    Lst.Add(new CLS_FieldValues("estatus", ((int)rutasolicitudes.estatus).ToString(), ModEnums.FieldType.NUMERIC));
                    // Here estatusN and accion are tagged NUMERIC, while Insert tags them Text.
                    Lst.Add(new CLS_FieldValues("estatusN", ((int)rutasolicitudes.estatusN).ToString(), ModEnums.FieldType.NUMERIC));
                    Lst.Add(new CLS_FieldValues("accion", ((int)rutasolicitudes.accion).ToString(), ModEnums.FieldType.NUMERIC));
                    Lst.Add(new CLS_FieldValues("prioridad", rutasolicitudes.prioridad.ToString().Trim(), ModEnums.FieldType.NUMERIC));
                    Lst.Add(new CLS_FieldValues("resultado", rutasolicitudes.resultado, ModEnums.FieldType.Text));
                    Lst.Add(new CLS_FieldValues("intentos", rutasolicitudes.intentos.ToString().Trim(), ModEnums.FieldType.NUMERIC));
                   
                    if (!string.IsNullOrEmpty(this.HeaderTableName))
                    {
                        // The row to change is chosen by Id, which maps to NUM_DOC, so a row
                        // already soft-deleted no longer matches its former positive Id.
                        updated = Functions.UpdateinBook(BookName, Lst, null, rutasolicitudes.Id, this.ConnectionString);
                    }
                }
                return updated;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Soft delete: NUM_DOC 15 becomes -15, so the NUM_DOC &gt; 0 filters skip it and a second
        /// call with 15 matches nothing. The value returned by ExecuteNonQuery is converted to int
        /// and returned; unlike the other methods, failures are not wrapped.
        /// </summary>
        public int Delete(int Id)
        {
            int deleted = Convert.ToInt32(LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(string.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ", this.HeaderTableName, Id), ConnectionString));
            return deleted;
        }
        #endregion Functions
    }
}
