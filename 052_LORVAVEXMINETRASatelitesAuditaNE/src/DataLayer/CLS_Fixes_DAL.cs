/*
 * Repairs menu, ribbon, permission and process data in the system and menu databases, each public
 * method being an independent fix that a caller runs on demand. The connectionString property is
 * filled from CONFIG.SystemConnectionString when the object is built, but only the process-path
 * and help-link fixes use it; the rest open CONFIG.EstuderConnectionString or
 * CONFIG.PassConnectionString directly. The duplicate cleanup runs in three passes (file rows,
 * inactive menu rows, ribbon containers) and does nothing unless the stored satellite version is
 * below a given maximum. The folder permission fix reads every user, position and group code,
 * loads that code's permission rows for one program's menu tree, and then grants any folder that
 * holds a permitted option but has no permission row yet. Most failures are rethrown as a new
 * Exception whose message starts with the method name.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;

using System.ServiceModel;

using CFDLib.Conversor;

using DocumentFormat.OpenXml.Wordprocessing;

using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CFDI.DIOT;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.File;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using System.Reflection;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    // these names stand in two of the referenced namespaces: the one this file means
    using CLS_MenuPermitions = LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_MenuPermitions;

    /// <summary>
    /// Holds no state besides the connection string and the executing assembly's version, so an
    /// instance can be built per call; every SQL statement is built as text and sent through
    /// SqlHelper right away, with no transaction spanning several statements.
    /// </summary>
    public class CLS_Fixes_DAL
    {
        /// <summary>
        /// Target for fixProcessButtons and UpdateQuestionHelp only; it stays null when the
        /// configured system connection string is blank, unless the caller sets it.
        /// </summary>
        public string connectionString { get; set; }
        string DefaulDLL = $"{Assembly.GetExecutingAssembly().GetName().Name}.dll";
        System.Version DLLVersion = Assembly.GetExecutingAssembly().GetName().Version;

        /// <summary>
        /// Copies the configured system connection string only when it has non-whitespace content,
        /// so a blank setting leaves connectionString at its previous value (null for a new
        /// object).
        /// </summary>
        public CLS_Fixes_DAL()
        {
            if (!string.IsNullOrWhiteSpace(CONFIG.SystemConnectionString))
            {
                this.connectionString = CONFIG.SystemConnectionString;
            }
        }

        /// <summary>
        /// Doubles every single quote so the value can sit inside a quoted T-SQL literal, e.g. it's
        /// becomes it''s; a null input returns null, which string interpolation then writes as
        /// nothing, giving ''.
        /// </summary>
        private static string EscapeSql(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Points every process row whose ExeFullPath mentions either assembly at the file name
        /// carrying the current assembly version.
        /// </summary>
        public void fixProcessButtons()
        {
            try
            {
                LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA oDal = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = this.connectionString };
                // The process table name is looked up at run time and written into the statement
                // unquoted, so it has to be a valid table identifier as returned.
                string processTableName = oDal.GetHeaderTableName("iProcess");
                string sMinetraCoreDLLName = $"AuditaNETCore.v{this.DLLVersion.ToString()}.dll";
                string sWinFormsDLLName= $"AuditaNetWinForms.v{this.DLLVersion.ToString()}.dll";
                StringBuilder oQuery = new StringBuilder();

                // LIKE with % on both sides matches the text anywhere in the path, so a full path
                // such as a folder plus an older versioned file name is replaced by the bare new
                // file name; both UPDATEs go to the server as one batch.
                oQuery.AppendLine($"UPDATE {processTableName} SET ExeFullPath = '{sMinetraCoreDLLName}' WHERE ExeFullPath LIKE '%AuditaNETCore%'");
                oQuery.AppendLine($"UPDATE {processTableName} SET ExeFullPath = '{sWinFormsDLLName}' WHERE ExeFullPath LIKE '%AuditaNetWinForms%'");

                SqlHelper.ExecuteNonQuery(oQuery.ToString(), this.connectionString);
            }
            catch (Exception ex)
            {
                // Wraps the failure with the method name and keeps the original as the inner
                // exception.
                throw new Exception($"fixProcessButtons: {ex.Message}",ex);
            }
        }

        /// <summary>
        /// Merges duplicated menu data for one program code in three passes, but only while the
        /// satellite's recorded version is lower than sVersionMax; a missing satellite ends the
        /// call quietly.
        /// </summary>
        public void FixItemsMenuDuplicados(string ProgramCode,string sVersionMax)
        {
            try
            {
                CLS_SatelliteBAL oBAL = new CLS_SatelliteBAL();
                CLS_SatelliteInfo oCLS_SatelliteInfo = null;
                // Any failure of the satellite lookup is swallowed and treated like a missing
                // satellite, so the method returns without touching data.
                try
                {
                     oCLS_SatelliteInfo = oBAL.GetSatellite(ProgramCode);
                }
                catch { }
                if (oCLS_SatelliteInfo == null)
                {
                    return;
                }

                System.Version oVersionDB = new System.Version("0.0.0.0");
                if (oCLS_SatelliteInfo.Version != null && !String.IsNullOrWhiteSpace(oCLS_SatelliteInfo.Version))
                {
                    oVersionDB = new System.Version(oCLS_SatelliteInfo.Version);
                }

                System.Version oVersionMax = new System.Version(sVersionMax);

                if (oVersionDB < oVersionMax)
                {
                    StringBuilder oQuery = new StringBuilder();
                    oQuery.Clear();
                    // Pass one finds every PARAM01 value shared by more than one type-1 file row
                    // under active menu rows of this program, with both the menu and the file row
                    // carrying the program code.
                    oQuery.Append($@"
                    SELECT F.PARAM01
                    FROM DBNIVMEN00 M
                    INNER JOIN dbDBFILE01 F ON M.ID = F.IDPADRE01
                    WHERE M.ID > 0 
                    AND F.ID > 0 
                    AND M.ACTIVA00 = 1 
                    AND F.TIPO01 = 1
                    AND M.PROGRAMCODE00 = '{EscapeSql(ProgramCode)}'
                    AND F.PROGRAMCODE = '{EscapeSql(ProgramCode)}'
                    GROUP BY F.PARAM01
                    HAVING COUNT(*) > 1");
                    DataTable oTable = SqlHelper.ExecuteDatatable(oQuery.ToString(), CONFIG.EstuderConnectionString);
                    if (oTable != null && oTable.Rows.Count > 0)
                    {
                        foreach (DataRow oRow in oTable.Rows)
                        {
                            string sParam01 = oRow["PARAM01"].ToString();

                            oQuery.Clear();
                            // Lists the menu and file ids of every row in that duplicate group;
                            // the query has no ORDER BY, so the position of each row is whatever
                            // order the server returns.
                            oQuery.Append($@"
                            SELECT 
                            M.ID AS IDMENU
                            , F.ID AS IDFILE
                            FROM DBNIVMEN00 M
                            INNER JOIN dbDBFILE01 F ON M.ID = F.IDPADRE01
                            WHERE M.ID > 0 
                            AND F.ID > 0 
                            AND M.ACTIVA00 = 1 
                            AND F.TIPO01 = 1
                            AND M.PROGRAMCODE00 = '{EscapeSql(ProgramCode)}'
                            AND F.PROGRAMCODE = '{EscapeSql(ProgramCode)}' 
                            AND F.PARAM01 = '{EscapeSql(sParam01)}'");
                            DataTable oItems = SqlHelper.ExecuteDatatable(oQuery.ToString(), CONFIG.EstuderConnectionString);

                            int IdMenuOk = 0;
                            int IdMenuToDelete = 0;
                            int IdFileOk = 0;
                            int IdFileToDelete = 0;

                            // Only one pair is merged per group on each run: with three or more
                            // rows the second and third rows are paired and the first is left
                            // alone, e.g. ids 10, 11, 12 keep 11 and drop 12; with exactly two
                            // rows the first is kept and the second dropped.
                            if (oItems.Rows.Count > 2)
                            {
                                IdMenuOk        = (int)oItems.Rows[1]["IDMENU"];
                                IdMenuToDelete  = (int)oItems.Rows[2]["IDMENU"];
                                IdFileOk        = (int)oItems.Rows[1]["IDFILE"];
                                IdFileToDelete  = (int)oItems.Rows[2]["IDFILE"];
                            }
                            else
                            {
                                IdMenuOk        = (int)oItems.Rows[0]["IDMENU"];
                                IdMenuToDelete  = (int)oItems.Rows[1]["IDMENU"];
                                IdFileOk        = (int)oItems.Rows[0]["IDFILE"];
                                IdFileToDelete  = (int)oItems.Rows[1]["IDFILE"];
                            }


                            oQuery.Clear();
                            // Copies each listed column of the file row being dropped onto the
                            // kept row, so the kept row's ID survives with the other row's
                            // content; this has to run before the DELETE because the subqueries
                            // read the row that is about to be removed.
                            oQuery.Append($@"
                            UPDATE dbDBFILE01
                            SET 
                            CLAVE01 = (SELECT CLAVE01 FROM dbDBFILE01 WHERE ID = {IdFileToDelete}),
                            TIPO01 = (SELECT TIPO01 FROM dbDBFILE01 WHERE ID = {IdFileToDelete}),
                            ARCHIVO01 = (SELECT ARCHIVO01 FROM dbDBFILE01 WHERE ID = {IdFileToDelete}),
	                        DESCCT01 = (SELECT DESCCT01 FROM dbDBFILE01 WHERE ID = {IdFileToDelete}),
                            DESCLG01 = (SELECT DESCLG01 FROM dbDBFILE01 WHERE ID = {IdFileToDelete}),
                            PARAM01 = (SELECT PARAM01 FROM dbDBFILE01 WHERE ID = {IdFileToDelete}),
                            ICONO01 = (SELECT ICONO01 FROM dbDBFILE01 WHERE ID = {IdFileToDelete}),
                            URLDocumentation = (SELECT URLDocumentation FROM dbDBFILE01 WHERE ID = {IdFileToDelete})
                            WHERE ID = {IdFileOk};");
                            SqlHelper.ExecuteNonQuery(oQuery.ToString(), CONFIG.EstuderConnectionString);

                            oQuery.Clear();
                            oQuery.Append($"DELETE FROM dbDBFILE01 WHERE ID = {IdFileToDelete};");
                            SqlHelper.ExecuteNonQuery(oQuery.ToString(), CONFIG.EstuderConnectionString);

                            oQuery.Clear();
                            // Same copy-then-delete pattern for the menu rows; when both file rows
                            // hang under the same menu, IdMenuOk equals IdMenuToDelete and the
                            // UPDATE just rewrites the row with its own values.
                            oQuery.Append($@"
                            UPDATE DBNIVMEN00
                            SET 
                            IDPADRE00 = (SELECT IDPADRE00 FROM DBNIVMEN00 WHERE ID = {IdMenuToDelete}),
                            CLAVES00 = (SELECT CLAVES00 FROM DBNIVMEN00 WHERE ID = {IdMenuToDelete}),
                            OPCION00 = (SELECT OPCION00 FROM DBNIVMEN00 WHERE ID = {IdMenuToDelete}),
                            DESCRI00 = (SELECT DESCRI00 FROM DBNIVMEN00 WHERE ID = {IdMenuToDelete}),
                            UNIQUENAME00 = (SELECT UNIQUENAME00 FROM DBNIVMEN00 WHERE ID = {IdMenuToDelete})
                            WHERE ID = {IdMenuOk};");
                            SqlHelper.ExecuteNonQuery(oQuery.ToString(), CONFIG.EstuderConnectionString);

                            oQuery.Clear();
                            // A menu row still referenced by a ribbon entry through MenuOptionId
                            // is kept, and a row is never deleted when the kept and dropped ids
                            // are the same.
                            oQuery.Append($@"
                            SELECT COUNT(*) AS isOk FROM dbRibbonConfiguration WHERE MenuOptionId = {IdMenuToDelete}");
                            int iRecords = (int)SqlHelper.ExecuteScalar(oQuery.ToString(), CONFIG.EstuderConnectionString);
                            if (iRecords == 0 && IdMenuToDelete != IdMenuOk)
                            {
                                oQuery.Clear();
                                oQuery.Append($"DELETE FROM DBNIVMEN00 WHERE ID = {IdMenuToDelete};");
                                SqlHelper.ExecuteNonQuery(oQuery.ToString(), CONFIG.EstuderConnectionString);
                            }
                        }
                    }

                    // Pass two looks at inactive menu rows (ACTIVA00 = 0) of the program whose
                    // OPCION00 text occurs more than once.
                    oQuery.Clear();
                    oQuery.Append($@"
                    SELECT OPCION00
                    FROM DBNIVMEN00 
                    WHERE ID > 0 
                    AND ACTIVA00 = 0 
                    AND PROGRAMCODE00 = '{EscapeSql(ProgramCode)}'
                    GROUP BY OPCION00
                    HAVING COUNT(*) > 1");
                    DataTable oTable1 = SqlHelper.ExecuteDatatable(oQuery.ToString(), CONFIG.EstuderConnectionString);
                    if (oTable1 != null && oTable1.Rows.Count > 0)
                    {
                        foreach (DataRow oRow in oTable1.Rows)
                        {
                            string sOption = oRow["OPCION00"].ToString();

                            oQuery.Clear();
                            oQuery.Append($@"
                            SELECT ID
                            FROM DBNIVMEN00
                            WHERE ID > 0 
                            AND ACTIVA00 = 0
                            AND PROGRAMCODE00 = '{EscapeSql(ProgramCode)}'
                            AND OPCION00 = '{EscapeSql(sOption)}'");
                            DataTable oItems = SqlHelper.ExecuteDatatable(oQuery.ToString(), CONFIG.EstuderConnectionString);
                            if (oItems != null && oItems.Rows.Count > 0)
                            {
                                foreach (DataRow oRow2 in oItems.Rows)
                                {
                                    string sIdMenu = oRow2["ID"].ToString();
                                    oQuery.Clear();
                                    // Each inactive duplicate is deleted only if no menu row of
                                    // the program names it as IDPADRE00; every childless copy
                                    // goes, so three inactive rows with the same option of which
                                    // one has children leave just that one, and if none has
                                    // children all of them are removed.
                                    oQuery.Append($@"
                                    SELECT COUNT(*) FROM DBNIVMEN00
                                    WHERE ID > 0 
                                    AND PROGRAMCODE00 = '{EscapeSql(ProgramCode)}'
                                    AND IDPADRE00 = {sIdMenu}");
                                    int iRecords = (int)SqlHelper.ExecuteScalar(oQuery.ToString(), CONFIG.EstuderConnectionString);
                                    if (iRecords == 0)
                                    {
                                        oQuery.Clear();
                                        oQuery.Append($"DELETE FROM DBNIVMEN00 WHERE ID = {sIdMenu};");
                                        SqlHelper.ExecuteNonQuery(oQuery.ToString(), CONFIG.EstuderConnectionString);
                                    }
                                }
                            }
                        }
                    }

                    // Pass three merges ribbon rows of ItemType 2 that share a Description within
                    // the program.
                    oQuery.Clear();
                    oQuery.Append($@"
                    SELECT [Description]
                    FROM dbRibbonConfiguration
                    WHERE ID > 0 
                    AND PROGRAMCODE = '{EscapeSql(ProgramCode)}'
                    AND ItemType = 2
                    GROUP BY [Description]
                    HAVING COUNT(*) > 1");
                    DataTable oTable2 = SqlHelper.ExecuteDatatable(oQuery.ToString(), CONFIG.EstuderConnectionString);
                    if (oTable2!=null&&oTable2.Rows.Count>0)
                    {
                        foreach (DataRow oRow3 in oTable2.Rows)
                        {
                            oQuery.Clear();
                            string sDescription = oRow3["Description"].ToString();
                            // This lookup keeps only type-2 rows but does not filter on ID > 0.
                            // Only the first two rows are merged. A third duplicate remains until
                            // the next run.
                            oQuery.Append($@"
                            SELECT Id 
                            FROM dbRibbonConfiguration 
                            WHERE [Description] = '{EscapeSql(sDescription)}' 
                            AND ProgramCode = '{EscapeSql(ProgramCode)}'
                            AND ItemType = 2");
                            DataTable ContainerRows = SqlHelper.ExecuteDatatable(oQuery.ToString(), CONFIG.EstuderConnectionString);

                            // Assumes the lookup returned at least two rows, which the HAVING
                            // COUNT(*) > 1 filter gives unless rows with ID ≤ 0 made up part of
                            // the count.
                            int ik = (int)ContainerRows.Rows[0]["Id"];
                            int il = (int)ContainerRows.Rows[1]["Id"];

                            oQuery.Clear();
                            // Row ik takes row il's values before il is deleted. Children that
                            // point to il through ParentId are repointed to ik before il is deleted.
                            oQuery.Append($@"
                            UPDATE dbRibbonConfiguration
                            SET 
                            ParentId = (SELECT ParentId FROM dbRibbonConfiguration WHERE ID = {il}),
                            [Description] = (SELECT [Description] FROM dbRibbonConfiguration WHERE ID = {il}),
                            [Order] = (SELECT [Order] FROM dbRibbonConfiguration WHERE ID = {il}),
                            ItemType = (SELECT ItemType FROM dbRibbonConfiguration WHERE ID = {il})
                            WHERE ID = {ik};");

                            SqlHelper.ExecuteNonQuery(oQuery.ToString(), CONFIG.EstuderConnectionString);

                            // This is the only statement in the class sent with parameters,
                            // supplied through the Hashtable of @ik and @il.
                            SqlHelper.ExecuteDatatable("UPDATE dbRibbonConfiguration SET ParentId = @ik WHERE ParentId = @il",
                                new System.Collections.Hashtable { { "@ik", ik }, { "@il", il } }, CONFIG.EstuderConnectionString, 0);

                            oQuery.Clear();
                            oQuery.Append($"DELETE FROM dbRibbonConfiguration WHERE ID = {il};");
                            SqlHelper.ExecuteNonQuery(oQuery.ToString(), CONFIG.EstuderConnectionString);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Wraps the failure with the method name only; the original exception is not kept
                // as inner exception.
                throw new Exception($"FixItemsMenuDuplicados: {ex.Message}");
            }
        }

        /// <summary>
        /// Sets the help id of one question row by its ID in the system database; both values are
        /// integers, so they go into the SQL unquoted, and a missing ID changes no rows without
        /// raising an error.
        /// </summary>
        public void UpdateQuestionHelp(int QuestionId,int HelpId)
        {
            try
            {
                StringBuilder sQuery = new StringBuilder();
                sQuery.AppendLine($"UPDATE dbconf_variablesx SET HELPID = {HelpId} WHERE ID = {QuestionId};");
                SqlHelper.ExecuteNonQuery(sQuery.ToString(), connectionString);

            }
            catch (Exception ex)
            {
                throw new Exception($"UpdateQuestionHelp: {ex.Message}", ex);
            }
        }

        /// <summary>
        /// Runs the folder permission fix for every user (INICPW), position (CVEPUESS) and group
        /// (GROUP_NAME) code read from the password database, trimming each code first; an
        /// exception for one code stops all remaining codes and passes.
        /// </summary>
        public void FixFoldersPermissions(string assembly_name)
        {
            try
            {
                //users
                DataTable users = SqlHelper.ExecuteDatatable("SELECT ID, INICPW FROM DBTABPASS;", CONFIG.PassConnectionString);
                if (users != null&&users.Rows.Count>0)
                {
                    foreach (DataRow oUser in users.Rows)
                    {
                        FixFoldersPermissions(oUser["INICPW"].ToString().Trim(), assembly_name,ePermissionType.USER);
                    }
                }

                //positions
                DataTable positions = SqlHelper.ExecuteDatatable("SELECT ID, CVEPUESS FROM DBTABPUESS;", CONFIG.PassConnectionString);
                if (positions != null&&positions.Rows.Count>0)
                {
                    foreach (DataRow oPosition in positions.Rows)
                    {
                        FixFoldersPermissions(oPosition["CVEPUESS"].ToString().Trim(), assembly_name,ePermissionType.POSITION);
                    }
                }

                //groups
                DataTable groups = SqlHelper.ExecuteDatatable("SELECT ID, GROUP_NAME FROM DBGROUPS;", CONFIG.PassConnectionString);
                if (groups!=null&&groups.Rows.Count>0)
                {
                    foreach (DataRow oGroup in groups.Rows)
                    {
                        FixFoldersPermissions(oGroup["GROUP_NAME"].ToString().Trim(), assembly_name,ePermissionType.GROUP);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception($"FixFoldersPermissions: {ex.Message}", ex);
            }
        }

        /// <summary>
        /// Chooses which permission table and key column the per-code overload reads and which save
        /// method it calls.
        /// </summary>
        public enum ePermissionType
        {
            USER=1,
            POSITION=2,
            GROUP=3
        }
        /// <summary>
        /// Grants folder permissions for one code: loads the program's whole menu with that code's
        /// permission values, finds folders that contain a permitted option, and saves a true
        /// permission for those among them that have no permission row.
        /// </summary>
        public void FixFoldersPermissions(string code, string assembly_name,ePermissionType permission_type)
        {
            try
            {
                string tabla = "";
                string campo = "";

                // Any value outside the three defined members, such as a cast integer 4, returns
                // before any query runs.
                switch (permission_type)
                {
                    case ePermissionType.USER:
                        tabla= "dbPERMITMENU";
                        campo = "INICPW";
                        break;
                    case ePermissionType.POSITION:
                        tabla = "dbPPOSITIONMENU";
                        campo = "CVEPUESS";
                        break;
                    case ePermissionType.GROUP:
                        tabla = "dbGROUPMENU";
                        campo = "GROUP_NAME";
                        break;
                    default:
                        return;
                }


                StringBuilder sQuery = new StringBuilder();
                sQuery.AppendLine("select menu.ID, menu.IDPADRE00, menu.OPCION00, perm.PERMISO");
                // The LEFT JOIN keeps every menu row of the program, with PERMISO null where the
                // code has no row; table and column names come only from the switch above, while
                // the code and program text are escaped.
                sQuery.AppendLine("from dbNIVMEN00 menu left join "+ tabla + " perm on menu.Id = perm.Id_Item and perm."+ campo +" = '" + EscapeSql(code) + "'");
                sQuery.AppendLine("where menu.PROGRAMCODE00 = '" + EscapeSql(assembly_name) + "';");
                DataTable menu_items = SqlHelper.ExecuteDatatable(sQuery.ToString(), CONFIG.EstuderConnectionString);
                List<CLS_MenuInfo> oInfo = new List<CLS_MenuInfo>();
                if (menu_items != null && menu_items.Rows.Count > 0)
                {
                    foreach (DataRow oRow in menu_items.Rows)
                    {
                        CLS_MenuInfo crt = new CLS_MenuInfo();
                        crt.Id = System.Convert.ToInt32(oRow["ID"]);
                        crt.ParentId = System.Convert.ToInt32(oRow["IDPADRE00"]);
                        crt.OptionName = oRow["OPCION00"].ToString();
                        if (oRow["PERMISO"] != DBNull.Value)
                        {
                            crt.Permit = System.Convert.ToInt32(oRow["PERMISO"]);

                        }
                        else
                        {
                            // -1 marks an item with no permission row, which the Permit < 0 filter
                            // below selects; an existing row with PERMISO 0 is not treated as
                            // missing.
                            crt.Permit = -1;
                        }
                        oInfo.Add(crt);
                    }
                }

                List<CLS_MenuInfo> oMissing = null;
                // The first item whose ParentId is 0 is taken as the tree root; without one,
                // nothing is granted.
                CLS_MenuInfo oFolderRoot = oInfo.Find(x => x.ParentId == 0);
                if (oFolderRoot != null)
                {
                    oMissing = GetMenuFoldersWithOptionPermissions(oInfo, oFolderRoot);

                    if (oMissing != null && oMissing.Count > 0)
                    {
                        // Keeps only the collected folders that have no permission row, e.g.
                        // folder 5 with child 7 at PERMISO 1 and no row of its own for this code
                        // is kept and later granted.
                        oMissing = oMissing.FindAll(x => x.Permit < 0);
                    }
                }

                if (oMissing != null && oMissing.Count > 0)
                {
                    // Every missing folder is recorded with status true, so this method only ever
                    // grants and never revokes.
                    DataTable permission_data = new DataTable();
                    permission_data.Columns.Add("Id", typeof(int));
                    permission_data.Columns.Add("Estatus", typeof(bool));
                    foreach (CLS_MenuInfo oOne in oMissing)
                    {
                        permission_data.Rows.Add(oOne.Id, true);
                    }

                    // Estuder saves the permissions one item at a time, in the table of the kind of code
                    CLS_MenuPermitions permitions = new CLS_MenuPermitions();
                    foreach (DataRow row in permission_data.Rows)
                    {
                        int itemId = (int)row["Id"];
                        bool estatus = (bool)row["Estatus"];
                        // GROUP and any other value that reaches this point fall through to the
                        // group save.
                        if (permission_type == ePermissionType.USER)
                            permitions.SaveMenuPermition(code, itemId, estatus);
                        else if (permission_type == ePermissionType.POSITION)
                            permitions.SavePositionMenuPermition(code, itemId, estatus);
                        else
                            permitions.SaveGroupMenuPermition(code, itemId, estatus);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception($"FixFoldersPermissions: {ex.Message}", ex);
            }
        }

        /// <summary>
        /// Depth-first walk from option: it adds option when at least one direct child has Permit
        /// &gt; 0 and then recurses into every child, returning matches in visiting order with
        /// option before its descendants. Only direct children count, so for root 1, folder 2 and
        /// option 3 with Permit 1, folder 2 is returned but root 1 only if folder 2's own Permit is
        /// above 0; since FixFoldersPermissions does not refresh Permit after saving, root 1 would
        /// be picked up on a later run.
        /// </summary>
        public List<CLS_MenuInfo> GetMenuFoldersWithOptionPermissions(List<CLS_MenuInfo> menu, CLS_MenuInfo option)
        {
            List<CLS_MenuInfo> folders = new List<CLS_MenuInfo>();

            if (menu != null && menu.Count > 0)
            {
                List<CLS_MenuInfo> options_one = menu.FindAll(x => x.ParentId == option.Id);
                if (options_one != null && options_one.Count > 0)
                {
                    if (options_one.Exists(x => x.Permit > 0))
                    {
                        folders.Add(option);
                    }

                    foreach (CLS_MenuInfo one in options_one)
                    {
                        List<CLS_MenuInfo> hijos = GetMenuFoldersWithOptionPermissions(menu, one);
                        if (hijos != null && hijos.Count > 0)
                        {
                            folders.AddRange(hijos);
                        }

                    }
                }
            }

            return folders;
        }

        /// <summary>
        /// Delegates to a new CLS_FixesBAL and returns its integer result unchanged, wrapping any
        /// failure with the method name; the other CreateSQLFunction methods below follow the same
        /// pattern.
        /// </summary>
        public int CreateSQLFunctionStringSplit()
        {
            try
            {
                CLS_FixesBAL fixesBAL = new CLS_FixesBAL();
                return fixesBAL.CreateSQLFunctionStringSplit();
            }
            catch (Exception ex)
            {
                throw new Exception($"CreateSQLFunctionStringSplit: {ex.Message}", ex);
            }
        }

        /// <summary>
        /// Same delegation pattern, calling CreateSQLFunctionEOMonth on a fresh CLS_FixesBAL.
        /// </summary>
        public int CreateSQLFunctionEOMonth()
        {
            try
            {
                CLS_FixesBAL fixesBAL = new CLS_FixesBAL();
                return fixesBAL.CreateSQLFunctionEOMonth();
            }
            catch (Exception ex)
            {
                throw new Exception($"CreateSQLFunctionEOMonth: {ex.Message}", ex);
            }
        }

        /// <summary>
        /// Same delegation pattern, calling CreateSQLFunctionDateFromParts on a fresh CLS_FixesBAL.
        /// </summary>
        public int CreateSQLFunctionDateFromParts()
        {
            try
            {
                CLS_FixesBAL fixesBAL = new CLS_FixesBAL();
                return fixesBAL.CreateSQLFunctionDateFromParts();
            }
            catch (Exception ex)
            {
                throw new Exception($"CreateSQLFunctionDateFromParts: {ex.Message}", ex);
            }
        }

        /// <summary>
        /// Same delegation pattern, calling CreateSQLFunctionLimitPrecision on a fresh
        /// CLS_FixesBAL.
        /// </summary>
        public int CreateSQLFunctionLimitPrecision()
        {
            try
            {
                CLS_FixesBAL fixesBAL = new CLS_FixesBAL();
                return fixesBAL.CreateSQLFunctionLimitPrecision();
            }
            catch (Exception ex)
            {
                throw new Exception($"CreateSQLFunctionLimitPrecision: {ex.Message}", ex);
            }
        }

        /// <summary>
        /// Same delegation pattern, calling CreateSQLFunctionRoundSAT on a fresh CLS_FixesBAL.
        /// </summary>
        public int CreateSQLFunctionRoundSAT()
        {
            try
            {
                CLS_FixesBAL fixesBAL = new CLS_FixesBAL();
                return fixesBAL.CreateSQLFunctionRoundSAT();
            }
            catch (Exception ex)
            {
                throw new Exception($"CreateSQLFunctionRoundSAT: {ex.Message}", ex);
            }
        }

        /// <summary>
        /// Redefines OPCION00 as NVARCHAR(255) and DESCRI00 as NVARCHAR(400) in a single batch;
        /// unlike the other methods it has no try/catch, so database errors reach the caller
        /// unwrapped.
        /// </summary>
        public int AlterColumnsDBNIVMEN00()
        {
            StringBuilder oQuery = new StringBuilder();
            oQuery.AppendLine($@"ALTER TABLE DBNIVMEN00 ALTER COLUMN OPCION00 NVARCHAR (255) ");
            oQuery.AppendLine($@"ALTER TABLE DBNIVMEN00 ALTER COLUMN DESCRI00 NVARCHAR (400) ");

            return SqlHelper.ExecuteNonQuery(oQuery.ToString(), CONFIG.EstuderConnectionString);
        }

        /// <summary>
        /// Deletes every menu row matching all the set fields of MenuInfo, together with their file
        /// rows and ribbon entries; a field counts as set when its id is above 0 or its text is
        /// non-empty, and with nothing set it returns 0 without running SQL.
        /// </summary>
        public int RemoveMenuOptionByEntityObject(CLS_MenuInfo MenuInfo)
        {
            try
            {
                string sFilters = string.Empty;
                if (MenuInfo.Id > 0)
                {
                    sFilters += $@"AND ID = {MenuInfo.Id} ";
                }
                if (MenuInfo.ParentId > 0)
                {
                    sFilters += $@"AND IDPADRE00 = {MenuInfo.ParentId} ";
                }
                if (!string.IsNullOrEmpty(MenuInfo.Code))
                {
                    sFilters += @"AND CLAVES00 = '" + EscapeSql(MenuInfo.Code) + @"' ";
                }
                if (!string.IsNullOrEmpty(MenuInfo.OptionName))
                {
                    sFilters += @"AND OPCION00 = '" + EscapeSql(MenuInfo.OptionName) + @"' ";
                }
                if (!string.IsNullOrEmpty(MenuInfo.Description))
                {
                    sFilters += @"AND DESCRI00 = '" + EscapeSql(MenuInfo.Description) + @"' ";
                }
                if (!string.IsNullOrEmpty(MenuInfo.ProgramCode))
                {
                    sFilters += @"AND PROGRAMCODE00 = '" + EscapeSql(MenuInfo.ProgramCode) + @"' ";
                }
                if (!string.IsNullOrEmpty(MenuInfo.UniqueName))
                {
                    sFilters += @"AND UNIQUENAME00 = '" + EscapeSql(MenuInfo.UniqueName) + @"' ";
                }

                // Filters are combined with AND, so fewer set fields widen the match: a MenuInfo
                // carrying only ProgramCode removes every menu row of that program with ID > 0.
                if (string.IsNullOrEmpty(sFilters))
                {
                    return 0;
                }

                StringBuilder oQuery = new StringBuilder();
                // The matching ids are captured in a temporary table first, so the file and ribbon
                // rows can be deleted by those ids before the menu rows they point to, and the
                // temporary table is dropped at the end of the same batch; child menu rows that
                // point to a deleted row through IDPADRE00 are not matched unless the filters
                // select them too.
                oQuery.AppendLine("SELECT ID INTO #ITEMS FROM DBNIVMEN00 WHERE ID > 0 " + sFilters + " ");
                oQuery.AppendLine("DELETE FF FROM DBDBFILE01 FF RIGHT JOIN #ITEMS II ON II.ID = FF.IDPADRE01 ");
                oQuery.AppendLine("DELETE RB FROM DBRIBBONCONFIGURATION RB RIGHT JOIN #ITEMS II ON II.ID = RB.MENUOPTIONID ");
                oQuery.AppendLine("DELETE MEN FROM DBNIVMEN00 MEN RIGHT JOIN #ITEMS II ON II.ID = MEN.ID ");
                oQuery.AppendLine("DROP TABLE #ITEMS ");

                return SqlHelper.ExecuteNonQuery(oQuery.ToString(), CONFIG.EstuderConnectionString);
            }
            catch (Exception ex)
            {
                // Wraps the failure with the method name only; the original exception is not kept
                // as inner exception.
                throw new Exception("RemoveMenuOptionByEntityObject: " + ex.Message);
            }
        }

        /// <summary>
        /// Updates menu rows matching the set fields of MenuToFindInfo with the set fields of
        /// MenuDataInfo, using the same rule for "set" (id above 0, text non-empty); it returns 0
        /// without running SQL when either side has nothing set, and a column can therefore never
        /// be set to 0 or an empty string here.
        /// </summary>
        public int UpdateMenuOptionByEntityObject(CLS_MenuInfo MenuToFindInfo, CLS_MenuInfo MenuDataInfo)
        {
            try
            {
                string sFilters = string.Empty;
                if (MenuToFindInfo.Id > 0)
                {
                    // Numeric filters and values are written as quoted strings and rely on SQL
                    // Server converting them back to numbers for comparison and assignment.
                    sFilters += $@"AND MEN.ID = '{MenuToFindInfo.Id}' ";
                }
                if (MenuToFindInfo.ParentId > 0)
                {
                    sFilters += $@"AND MEN.IDPADRE00 = '{MenuToFindInfo.ParentId}' ";
                }
                if (!string.IsNullOrEmpty(MenuToFindInfo.Code))
                {
                    sFilters += @"AND MEN.CLAVES00 = '" + EscapeSql(MenuToFindInfo.Code) + @"' ";
                }
                if (!string.IsNullOrEmpty(MenuToFindInfo.OptionName))
                {
                    sFilters += @"AND MEN.OPCION00 = '" + EscapeSql(MenuToFindInfo.OptionName) + @"' ";
                }
                if (!string.IsNullOrEmpty(MenuToFindInfo.Description))
                {
                    sFilters += @"AND MEN.DESCRI00 = '" + EscapeSql(MenuToFindInfo.Description) + @"' ";
                }
                if (!string.IsNullOrEmpty(MenuToFindInfo.ProgramCode))
                {
                    sFilters += @"AND MEN.PROGRAMCODE00 = '" + EscapeSql(MenuToFindInfo.ProgramCode) + @"' ";
                }
                if (!string.IsNullOrEmpty(MenuToFindInfo.UniqueName))
                {
                    sFilters += @"AND MEN.UNIQUENAME00 = '" + EscapeSql(MenuToFindInfo.UniqueName) + @"' ";
                }
                if (string.IsNullOrEmpty(sFilters))
                {
                    return 0;
                }

                string sValues = string.Empty;
                if (MenuDataInfo.Id > 0)
                {
                    sValues += $@"MEN.ID = '{MenuDataInfo.Id}', ";
                }
                if (MenuDataInfo.ParentId > 0)
                {
                    sValues += $@"MEN.IDPADRE00 = '{MenuDataInfo.ParentId}', ";
                }
                if (!string.IsNullOrEmpty(MenuDataInfo.Code))
                {
                    sValues += $@"MEN.CLAVES00 = '{EscapeSql(MenuDataInfo.Code)}', ";
                }
                if (!string.IsNullOrEmpty(MenuDataInfo.OptionName))
                {
                    sValues += $@"MEN.OPCION00 = '{EscapeSql(MenuDataInfo.OptionName)}', ";
                }
                if (!string.IsNullOrEmpty(MenuDataInfo.Description))
                {
                    sValues += $@"MEN.DESCRI00 = '{EscapeSql(MenuDataInfo.Description)}', ";
                }
                if (!string.IsNullOrEmpty(MenuDataInfo.ProgramCode))
                {
                    sValues += $@"MEN.PROGRAMCODE00 = '{EscapeSql(MenuDataInfo.ProgramCode)}', ";
                }
                if (!string.IsNullOrEmpty(MenuDataInfo.UniqueName))
                {
                    sValues += $@"MEN.UNIQUENAME00 = '{EscapeSql(MenuDataInfo.UniqueName)}', ";
                }
                if (string.IsNullOrEmpty(sValues))
                {
                    return 0;
                }
                // Drops the trailing ", " and appends " FROM", turning the assignments into UPDATE
                // ... SET ... FROM DBNIVMEN00 MEN; e.g. find Id 12 with data OptionName Reports
                // gives UPDATE MEN SET MEN.OPCION00 = 'Reports' FROM DBNIVMEN00 MEN WHERE MEN.ID >
                // 0 AND MEN.ID = '12'.
                sValues = sValues.Substring(0, sValues.Length - 2);
                sValues += " FROM";

                StringBuilder oQuery = new StringBuilder();
                oQuery.AppendLine("UPDATE MEN SET " + sValues + " DBNIVMEN00 MEN WHERE MEN.ID > 0 " + sFilters);

                return SqlHelper.ExecuteNonQuery(oQuery.ToString(), CONFIG.EstuderConnectionString);
            }
            catch (Exception ex)
            {
                // Wraps the failure with the method name only, as the remove method does.
                throw new Exception("UpdateMenuOptionByEntityObject: " + ex.Message);
            }
        }
    }
}
