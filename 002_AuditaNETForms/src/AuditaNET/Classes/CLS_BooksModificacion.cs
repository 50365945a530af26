/*
 * Converts chosen columns in SQL Server tables to fixed types: NUM_DOC, idDet and CVE_ENC to
 * numeric(11,0), FOL_ACT to bigint and TextAlias to nvarchar(250). BooksMod runs four of the
 * per-table methods in a fixed order; each one first queries sys.columns and alters nothing when
 * the type already matches. When a column must change, the indexes that use it are read into a
 * DataTable snapshot, dropped, the column is altered, and the indexes are rebuilt from that
 * snapshot, both after success and after failure. Primary keys are dropped and re-added through a
 * static dictionary, so DropPrimaryKey must run before RecreatePrimaryKey for the same table and
 * key. Every statement runs on CONFIG.SystemConnectionString through SqlHelper.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using LORVAVEX.EVRERA.DataAccess;
using System.Windows.Forms;

namespace AuditaNET.Classes
{
    /// <summary>
    /// Has no instance fields. The only shared state is the static droppedPrimaryKeyColumns
    /// dictionary, which every instance and every run sees.
    /// </summary>
    public class CLS_BooksModificacion
    {

        /// <summary>
        /// Runs the ENC/DET pair, then dbCONF_BLOQ, then ImpuestosRetencionesLocales, then
        /// Aud_ImpuestoProducto. The first exception skips all later steps and goes to the error
        /// box, so the "Proceso finalizado" box appears only after all four return. A missing
        /// ImpuestosRetencionesLocales or Aud_ImpuestoProducto table shows its own box and returns
        /// normally, so the success box still follows.
        /// </summary>
        public void BooksMod()
        {

            try
            {

                // Also converts the detail table through ModificaciongComprobanteSATDET in every
                // branch except the one where only the header needs work.
                ModificaciongComprobanteSATENC();
                ModificaciondbCONF_BLOQ();
                ModificacionImpuestosRetencionesLocales();
                ModificacionImpuestosProductos();

                System.Windows.Forms.MessageBox.Show("Proceso finalizado", "Informacion", MessageBoxButtons.OK,
                                MessageBoxIcon.Information);
            }
            catch (Exception ex)
            {
                // The message is prefixed with the method name, and the stack trace is not shown.
                MessageBox.Show(string.Format(" BooksMod():{0}", ex.Message));
            }
        }

        /// <summary>
        /// Picks one of four cases from three column checks. Each condition issues its own queries
        /// again, so the header and detail are queried more than once. Example: header NUM_DOC is
        /// numeric(18,0), detail NUM_DOC is correct and detail idDet is int. The first test fails.
        /// The second test is true because idDet is wrong, so both tables are converted. If only
        /// the header is wrong, the third branch converts just the header. If only the detail is
        /// wrong, the final else handles it.
        /// </summary>
        public void ModificaciongComprobanteSATENC()
        {

            CLS_MAESTRA maestra = new CLS_MAESTRA();
            // The header and detail names are both looked up from the same key,
            // "gComprobanteSATENC".
            string TableNameGComprobanteSATENC = maestra.GetHeaderTableName("gComprobanteSATENC");
            string detailTableNameGComprobanteSATENC = maestra.GetDetailTableName("gComprobanteSATENC");
            string columnName = "NUM_DOC";
            string columnNameidDET = "idDet";
            
            // A column counts as correct only when sys.columns shows numeric with precision 11 and
            // scale 0.
            if (ColumnHasCorrectProperties(TableNameGComprobanteSATENC, columnName) && ColumnHasCorrectProperties(detailTableNameGComprobanteSATENC, columnName) && ColumnHasCorrectPropertiesidDET(detailTableNameGComprobanteSATENC, columnNameidDET))
            {
                Console.WriteLine("La columna " + columnName + " y " + columnNameidDET + " son de tipo numeric(11,0).");
            }
            else if (!ColumnHasCorrectProperties(TableNameGComprobanteSATENC, columnName) && (!ColumnHasCorrectProperties(detailTableNameGComprobanteSATENC, columnName) || !ColumnHasCorrectPropertiesidDET(detailTableNameGComprobanteSATENC, columnNameidDET)))
            {
                // Reached when header NUM_DOC is wrong and the detail table has NUM_DOC or idDet
                // wrong.
                if (ColumnHasIndexes(TableNameGComprobanteSATENC, columnName))
                {
                    Console.WriteLine("La columna " + columnName + " tiene índices.");

                    // Entries look like "name (TYPE_DESC)". GetIndexInfoTable splits them back
                    // into their two parts.
                    string[] result = GetIndexNames(TableNameGComprobanteSATENC, columnName);
                    Console.WriteLine("Nombres de los índices:");

                    foreach (string index in result)
                    {
                        Console.WriteLine(index);
                    }

                    // The index definitions must be captured before the drop. Once the indexes are
                    // gone, sys.indexes no longer holds them, and RecreateIndexes works only from
                    // this snapshot.
                    DataTable indexDataTableGComprobanteSATENC = GetIndexInfoTable(TableNameGComprobanteSATENC, columnName, result);
                
                    // SQL Server rejects ALTER COLUMN on a column that an index or key constraint
                    // uses, so these indexes have to go first.
                    DropIndexesForColumn(TableNameGComprobanteSATENC, indexDataTableGComprobanteSATENC);

                    try
                    {
                        // The detail table is converted before the header column here, but after
                        // it in the unindexed case below. If the detail step throws, the header
                        // column stays unchanged and its indexes are restored by the catch.
                        ModificaciongComprobanteSATDET();
                        ModifyColumnDataType(TableNameGComprobanteSATENC, columnName);

                    }
                    catch (Exception ex)
                    {
                        // Restores the header's indexes with their old definitions, then rethrows
                        // so BooksMod reports the error. If the restore itself fails, that
                        // exception takes the place of the original one.
                        RecreateIndexes(TableNameGComprobanteSATENC, indexDataTableGComprobanteSATENC);
                        throw ex;
                    }

                    // Rebuilds the indexes over the now numeric(11,0) column, with the same names,
                    // key order, DESC flags and INCLUDE lists.
                    RecreateIndexes(TableNameGComprobanteSATENC, indexDataTableGComprobanteSATENC);

                }
                else
                {
                    Console.WriteLine("La columna " + columnName + " no tiene índices.");
                    ModifyColumnDataType(TableNameGComprobanteSATENC, columnName);
                    ModificaciongComprobanteSATDET();
                }
            }
            else if (!ColumnHasCorrectProperties(TableNameGComprobanteSATENC, columnName) && ColumnHasCorrectProperties(detailTableNameGComprobanteSATENC, columnName) && ColumnHasCorrectPropertiesidDET(detailTableNameGComprobanteSATENC, columnNameidDET))
            {
                // Reached when only the header NUM_DOC is wrong. Both detail columns already pass,
                // so the detail table is left alone.
                if (ColumnHasIndexes(TableNameGComprobanteSATENC, columnName))
                {
                    Console.WriteLine("La columna " + columnName + " tiene índices.");

                    string[] result = GetIndexNames(TableNameGComprobanteSATENC, columnName);
                    Console.WriteLine("Nombres de los índices:");

                    foreach (string index in result)
                    {
                        Console.WriteLine(index);
                    }

                    DataTable indexDataTableGComprobanteSATENC = GetIndexInfoTable(TableNameGComprobanteSATENC, columnName, result);

                    DropIndexesForColumn(TableNameGComprobanteSATENC, indexDataTableGComprobanteSATENC);

                    // Unlike the branch above, this alter runs without a try block around it.
                    ModifyColumnDataType(TableNameGComprobanteSATENC, columnName);

                    RecreateIndexes(TableNameGComprobanteSATENC, indexDataTableGComprobanteSATENC);

                }
                else
                {
                    Console.WriteLine("La columna " + columnName + " no tiene índices.");
                    ModifyColumnDataType(TableNameGComprobanteSATENC, columnName);
                }
            }
            else
            {
                // By elimination the header is correct here. Any remaining mismatch is in the
                // detail table, which the DET method checks again itself.
                ModificaciongComprobanteSATDET();
            }
        }


        /// <summary>
        /// Works only on the detail table, despite the local variable's name. If either NUM_DOC or
        /// idDet fails its check, both columns are altered. Altering a column that already has the
        /// target type just restates that type.
        /// </summary>
        public void ModificaciongComprobanteSATDET()
        {
            CLS_MAESTRA maestra = new CLS_MAESTRA();
            string TableNameGComprobanteSATENC = maestra.GetDetailTableName("gComprobanteSATENC");
            string columnName = "NUM_DOC";
            string columnNameidDET = "idDet";

            if (ColumnHasCorrectProperties(TableNameGComprobanteSATENC, columnName) && ColumnHasCorrectPropertiesidDET(TableNameGComprobanteSATENC, columnNameidDET))
            {
                Console.WriteLine("La columna " + columnName + " es de tipo numeric(11,0).");
            }
            else
            {
                Console.WriteLine("La columna " + columnName + " no es de tipo numeric(11,0).");

                // When NUM_DOC has an index, its indexes are rebuilt around the change. Without one,
                // only the primary key on idDet is dropped and added back around both changes.
                if (ColumnHasIndexes(TableNameGComprobanteSATENC, columnName))
                {
                    Console.WriteLine("La columna " + columnName + " tiene índices.");

                    // Finds the table's primary key only if idDet is one of its columns. A null or
                    // blank result means no key is involved, and every key step below is skipped.
                    string primaryKeyNameIdDet = GetPrimaryKeyName(TableNameGComprobanteSATENC, columnNameidDET);

                    if (!string.IsNullOrWhiteSpace(primaryKeyNameIdDet))
                    {

                        // The key is dropped before the index list is read. Its definition is kept
                        // in droppedPrimaryKeyColumns for the rebuild, because sys.index_columns
                        // loses it here.
                        DropPrimaryKey(TableNameGComprobanteSATENC, primaryKeyNameIdDet);
                        string exets = ExistsPrimaryKey(primaryKeyNameIdDet);
                    }
                  
                    // The list is read after the key drop, so the key's own index is no longer
                    // listed. The key is restored only by RecreatePrimaryKey, never by
                    // RecreateIndexes.
                    string[] result = GetIndexNames(TableNameGComprobanteSATENC, columnName);
                    Console.WriteLine("Nombres de los índices:");

                    foreach (string index in result)
                    {
                        Console.WriteLine(index);
                    }

                    DataTable indexDataTableGComprobanteSATENC = GetIndexInfoTable(TableNameGComprobanteSATENC, columnName, result);

                    DropIndexesForColumn(TableNameGComprobanteSATENC, indexDataTableGComprobanteSATENC);

                    try
                    {
                        // Both columns are altered while none of their indexes or the key exist.
                        // The indexes are rebuilt first and the key last.
                        ModifyColumnDataType(TableNameGComprobanteSATENC, columnName);
                        ModifyColumnDataTypeidDet(TableNameGComprobanteSATENC, columnNameidDET);
                        RecreateIndexes(TableNameGComprobanteSATENC, indexDataTableGComprobanteSATENC);

                        if (!string.IsNullOrWhiteSpace(primaryKeyNameIdDet))
                        {

                            RecreatePrimaryKey(TableNameGComprobanteSATENC, primaryKeyNameIdDet, columnNameidDET);
                        }

                    }
                    catch (Exception ex)
                    {
                        // On failure the old indexes and key are put back. Any column already
                        // altered by that point stays altered, and the error is rethrown.
                        RecreateIndexes(TableNameGComprobanteSATENC, indexDataTableGComprobanteSATENC);
                        if (!string.IsNullOrWhiteSpace(primaryKeyNameIdDet))
                        {
                            RecreatePrimaryKey(TableNameGComprobanteSATENC, primaryKeyNameIdDet, columnNameidDET);
                        }
                        throw ex;
                    }

                }
                else
                {
                    Console.WriteLine("La columna " + columnName + " no tiene índices.");
                    // NUM_DOC has no index, but idDet may still sit in the primary key.
                    // DropPrimaryKey and RecreatePrimaryKey both do nothing when this name is null
                    // or empty.
                    string primaryKeyNameIdDet = GetPrimaryKeyName(TableNameGComprobanteSATENC, columnNameidDET);
                    DropPrimaryKey(TableNameGComprobanteSATENC, primaryKeyNameIdDet);
                    try
                    {
                        ModifyColumnDataType(TableNameGComprobanteSATENC, columnName);
                        ModifyColumnDataTypeidDet(TableNameGComprobanteSATENC, columnNameidDET);
                    }
                    finally
                    {
                        // The finally block re-adds the key whether or not the alters succeed. If
                        // this call throws after an alter has already failed, this newer exception
                        // is the one that propagates.
                        RecreatePrimaryKey(TableNameGComprobanteSATENC, primaryKeyNameIdDet, columnNameidDET);
                    }
                }
            }
        }

        /// <summary>
        /// Uses the single-column pattern on Aud_ImpuestoProducto NUM_DOC. The bare throw; rethrows
        /// the same exception object after the indexes are restored.
        /// </summary>
        public void ModificacionAud_ImpuestoProducto()
        {
            string columnName = "NUM_DOC";
            CLS_MAESTRA maestra = new CLS_MAESTRA();
            string headerTableName = maestra.GetHeaderTableName("Aud_ImpuestoProducto");
            if (ColumnHasCorrectProperties(headerTableName, columnName))
            {
                Console.WriteLine("La columna " + columnName + " es de tipo numeric(11,0).");
            }
            else
            {
                Console.WriteLine("La columna " + columnName + " no es de tipo numeric(11,0).");

                if (ColumnHasIndexes(headerTableName, columnName))
                {
                    Console.WriteLine("La columna " + columnName + " tiene índices.");

                    string[] result = GetIndexNames(headerTableName, columnName);
                    Console.WriteLine("Nombres de los índices:");

                    foreach (string index in result)
                    {
                        Console.WriteLine(index);
                    }

                    DataTable indexDataTableGmaestraSAT = GetIndexInfoTable(headerTableName, columnName, result);

                    DropIndexesForColumn(headerTableName, indexDataTableGmaestraSAT);
                    try
                    {
                        ModifyColumnDataType(headerTableName, columnName);
                    }
                    catch (Exception)
                    {
                        RecreateIndexes(headerTableName, indexDataTableGmaestraSAT);
                        throw;
                    }

                    RecreateIndexes(headerTableName, indexDataTableGmaestraSAT);
                }
                else
                {
                    Console.WriteLine("La columna " + columnName + " no tiene índices.");
                    ModifyColumnDataType(headerTableName, columnName);
                }
            }
        }

        /// <summary>
        /// Works on the literal table name dbCONF_BLOQ, not a CLS_MAESTRA lookup. The check looks
        /// only at the type name, so any bigint FOL_ACT passes.
        /// </summary>
        public void ModificaciondbCONF_BLOQ()
        {
            string conn = CONFIG.SystemConnectionString;
            CLS_MAESTRA maestra = new CLS_MAESTRA();
            string htableName = "dbCONF_BLOQ";
            string columnName = "FOL_ACT";
            // No precision or scale is compared, because bigint has a fixed size.
            if (ColumnHasCorrectPropertiesBigInt(htableName, columnName))
            {
                Console.WriteLine("La columna " + columnName + " es de tipo bigint.");
            }
            else
            {
                Console.WriteLine("La columna " + columnName + " no es de tipo bigint.");

                if (ColumnHasIndexes(htableName, columnName))
                {
                    Console.WriteLine("La columna " + columnName + " tiene índices.");

                    string[] result = GetIndexNames(htableName, columnName);
                    Console.WriteLine("Nombres de los índices:");

                    foreach (string index in result)
                    {
                        Console.WriteLine(index);
                    }

                    DataTable indexDataTableGmaestraSAT = GetIndexInfoTable(htableName, columnName, result);

                    DropIndexesForColumn(htableName, indexDataTableGmaestraSAT);
                    try
                    {
                        // Drops no primary key, so this runs only if no key constraint on FOL_ACT
                        // blocks the ALTER.
                        ModifyColumnDataTypeBigInt(htableName, columnName);
                    }
                    catch (Exception ex)
                    {
                        RecreateIndexes(htableName, indexDataTableGmaestraSAT);
                        throw ex;
                    }

                    RecreateIndexes(htableName, indexDataTableGmaestraSAT);
                }
                else
                {
                    Console.WriteLine("La columna " + columnName + " no tiene índices.");
                    ModifyColumnDataTypeBigInt(htableName, columnName);
                }
            }

        }
        /// <summary>
        /// Same drop, alter and rebuild sequence for NUM_DOC in the header table that CLS_MAESTRA
        /// maps from "gmaestraSAT".
        /// </summary>
        public void ModificaciongmaestraSAT()
        {

            string columnName = "NUM_DOC";
            CLS_MAESTRA maestra = new CLS_MAESTRA();
            string tableName = maestra.GetHeaderTableName("gmaestraSAT");
            if (ColumnHasCorrectProperties(tableName, columnName))
            {
                Console.WriteLine("La columna " + columnName + " es de tipo numeric(11,0).");
            }
            else
            {
                Console.WriteLine("La columna " + columnName + " no es de tipo numeric(11,0).");

                if (ColumnHasIndexes(tableName, columnName))
                {
                    Console.WriteLine("La columna " + columnName + " tiene índices.");

                    string[] result = GetIndexNames(tableName, columnName);
                    Console.WriteLine("Nombres de los índices:");

                    foreach (string index in result)
                    {
                        Console.WriteLine(index);
                    }

                    DataTable indexDataTableGmaestraSAT = GetIndexInfoTable(tableName, columnName, result);

                    DropIndexesForColumn(tableName, indexDataTableGmaestraSAT);
                    try
                    {
                        ModifyColumnDataType(tableName, columnName);
                    }
                    catch (Exception ex)
                    {
                        RecreateIndexes(tableName, indexDataTableGmaestraSAT);
                        throw ex;
                    }

                    RecreateIndexes(tableName, indexDataTableGmaestraSAT);
                }
                else
                {
                    Console.WriteLine("La columna " + columnName + " no tiene índices.");
                    ModifyColumnDataType(tableName, columnName);
                }
            }
        }


        /// <summary>
        /// Changes TextAlias to nvarchar(250) through the same index snapshot, drop, alter and
        /// rebuild cycle. A missing table name leads to a message box instead of an exception.
        /// </summary>
        public void ModificacionImpuestosRetencionesLocales()
        {
            string columnName = "TextAlias";
            CLS_MAESTRA maestra = new CLS_MAESTRA();
            string tableName = maestra.GetHeaderTableName("ImpuestosRetencionesLocalesSAT");

            // A null, empty or blank table name means there is nothing to change. The method
            // returns normally, so BooksMod continues to its next step.
            if (!string.IsNullOrWhiteSpace(tableName))
            {

                // The check compares the column's 'Precision' property to 250 and its type name to
                // nvarchar.
                if (ColumnHasCorrectPropertiesString(tableName, columnName))
                {
                    Console.WriteLine("La columna " + columnName + " es de tipo nvarchar(250).");
                }
                else
                {
                    Console.WriteLine("La columna " + columnName + " no es de tipo nvarchar(250).");

                    if (ColumnHasIndexes(tableName, columnName))
                    {
                        Console.WriteLine("La columna " + columnName + " tiene índices.");

                        string[] result = GetIndexNames(tableName, columnName);
                        Console.WriteLine("Nombres de los índices:");

                        foreach (string index in result)
                        {
                            Console.WriteLine(index);
                        }

                        DataTable indexDataTableGmaestraSAT = GetIndexInfoTable(tableName, columnName, result);

                        DropIndexesForColumn(tableName, indexDataTableGmaestraSAT);

                        try
                        {
                            ModifyColumnDataTypenvarchar(tableName, columnName);
                        }
                        catch (Exception ex)
                        {
                            RecreateIndexes(tableName, indexDataTableGmaestraSAT);
                            // Wraps the failure in a new exception that keeps only the message
                            // text, after prefixing the method name.
                            throw new Exception($"ModificacionImpuestosRetencionesLocales: {ex.Message}");
                        }

                        RecreateIndexes(tableName, indexDataTableGmaestraSAT);
                    }
                    else
                    {
                        Console.WriteLine("La columna " + columnName + " no tiene índices.");
                        ModifyColumnDataTypenvarchar(tableName, columnName);
                    }
                }
            }
            else
            {
                System.Windows.Forms.MessageBox.Show("No se encontro la tabla ImpuestosRetencionesLocales", "Informacion", MessageBoxButtons.OK,
                                MessageBoxIcon.Information);
            }

        }

        /// <summary>
        /// Converts two columns of Aud_ImpuestoProducto one after the other: NUM_DOC first, then
        /// CVE_ENC. An exception in the NUM_DOC part ends the method before CVE_ENC is checked.
        /// </summary>
        public void ModificacionImpuestosProductos()
        {
            string columnName = "NUM_DOC";
            string columnName2 = "CVE_ENC";
            CLS_MAESTRA maestra = new CLS_MAESTRA();
            string tableName = maestra.GetHeaderTableName("Aud_ImpuestoProducto");

            if (!string.IsNullOrWhiteSpace(tableName))
            {

                // Failures in this block are rethrown as a new Exception that carries only the
                // original message text.
                if (ColumnHasCorrectProperties(tableName, columnName))
                {
                    Console.WriteLine("La columna " + columnName + " es de tipo numeric(11,0).");
                }
                else
                {
                    Console.WriteLine("La columna " + columnName + " no es de tipo numeric(11,0).");

                    // An unindexed NUM_DOC that has the wrong type is altered directly in the else
                    // below.
                    if (ColumnHasIndexes(tableName, columnName))
                    {
                        Console.WriteLine("La columna " + columnName + " tiene índices.");

                        string[] result = GetIndexNames(tableName, columnName);
                        Console.WriteLine("Nombres de los índices:");

                        foreach (string index in result)
                        {
                            Console.WriteLine(index);
                        }

                        DataTable indexDataTableGmaestraSAT = GetIndexInfoTable(tableName, columnName, result);

                        DropIndexesForColumn(tableName, indexDataTableGmaestraSAT);

                        try
                        {
                            ModifyColumnDataType(tableName, columnName);
                        }
                        catch (Exception ex)
                        {
                            RecreateIndexes(tableName, indexDataTableGmaestraSAT);
                            throw new Exception($"ModificacionImpuestosRetencionesLocales: {ex.Message}");
                        }

                        RecreateIndexes(tableName, indexDataTableGmaestraSAT);
                    }
                    else
                    {
                        Console.WriteLine("La columna " + columnName + " no tiene índices.");
                        ModifyColumnDataType(tableName, columnName);
                    }
                }



                // CVE_ENC is checked on its own. Whether NUM_DOC needed a change has no effect on
                // this branch.
                if (ColumnHasCorrectProperties(tableName, columnName2))
                {
                    Console.WriteLine("La columna " + columnName2 + " es de tipo numeric(11,0).");
                }
                else
                {
                    Console.WriteLine("La columna " + columnName2 + " no es de tipo numeric(11,0).");

                    // A primary key is itself a row in sys.indexes. A CVE_ENC that belongs to a
                    // key therefore always comes through this branch, where the key is dropped and
                    // rebuilt.
                    if (ColumnHasIndexes(tableName, columnName2))
                    {
                        Console.WriteLine("La columna " + columnName2 + " tiene índices.");

                        // Returns the table's key name only when CVE_ENC is one of the key's
                        // columns, even when the key has other columns too.
                        string primaryKeyNameCveEnc = GetPrimaryKeyName(tableName, columnName2);

                        if (!string.IsNullOrWhiteSpace(primaryKeyNameCveEnc))
                        {
                            
                            DropPrimaryKey(tableName, primaryKeyNameCveEnc);
                            string exets = ExistsPrimaryKey(primaryKeyNameCveEnc);
                        }

                        string[] result = GetIndexNames(tableName, columnName2);
                        Console.WriteLine("Nombres de los índices:");

                        foreach (string index in result)
                        {
                            Console.WriteLine(index);
                        }

                        DataTable indexDataTableGmaestraSAT = GetIndexInfoTable(tableName, columnName2, result);

                        // The key is already gone at this point, so only the remaining indexes
                        // that use CVE_ENC are dropped here.
                        DropIndexesForColumn(tableName, indexDataTableGmaestraSAT);

                        try
                        {
                            ModifyColumnDataType(tableName, columnName2);
                           
                        }
                        catch (Exception ex)
                        {
                            // Indexes are restored before the key, the same order as on success,
                            // and then the wrapped exception is thrown.
                            RecreateIndexes(tableName, indexDataTableGmaestraSAT);
                            if (!string.IsNullOrWhiteSpace(primaryKeyNameCveEnc))
                            {

                                RecreatePrimaryKey(tableName, primaryKeyNameCveEnc, columnName2);
                            }
                            throw new Exception($"ModificacionImpuestosRetencionesLocales: {ex.Message}");
                        }

                        RecreateIndexes(tableName, indexDataTableGmaestraSAT);

                        // Uses the column list DropPrimaryKey stored, so a key over several
                        // columns comes back with all of them.
                        if (!string.IsNullOrWhiteSpace(primaryKeyNameCveEnc))
                        {

                            RecreatePrimaryKey(tableName, primaryKeyNameCveEnc, columnName2);
                        }

                    }
                    else
                    {
                        Console.WriteLine("La columna " + columnName2 + " no tiene índices.");
                        ModifyColumnDataType(tableName, columnName2);
                    }
                }
            }
            else
            {
                System.Windows.Forms.MessageBox.Show("No se encontro la tabla ImpuestosRetencionesLocales", "Informacion", MessageBoxButtons.OK,
                                MessageBoxIcon.Information);

            }
        }

        /// <summary>
        /// Doubles single quotes so the value can sit inside a '...' T-SQL literal. For example,
        /// O'Hara becomes O''Hara. Null stays null, and concatenating null into a C# string adds
        /// nothing.
        /// </summary>
        private static string SqlLiteral(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Wraps a name in brackets and doubles any closing bracket. For example, a]b becomes
        /// [a]]b]. Index, key and column names go through this, while table names are spliced into
        /// DDL exactly as given.
        /// </summary>
        private static string SqlName(string value)
        {
            return value == null ? null : "[" + value.Replace("]", "]]") + "]";
        }

        /// <summary>
        /// Returns true only when the column exists and is numeric with precision 11 and scale 0.
        /// For a table that does not exist, OBJECT_ID gives NULL and no row can match, so the
        /// result is not 1 and the method returns false.
        /// </summary>
        private static bool ColumnHasCorrectProperties(string tableName, string columnName)
        {
            try
            {
                // Consulta SQL para verificar las propiedades de la columna
                string query =
                    "SELECT 1 FROM sys.columns " +
                    "WHERE object_id = OBJECT_ID('" + SqlLiteral(tableName) + "') " +
                    "AND name = '" + SqlLiteral(columnName) + "' " +
                    "AND COLUMNPROPERTY(OBJECT_ID('" + SqlLiteral(tableName) + "'), '" + SqlLiteral(columnName) + "', 'Scale') = 0 " +
                    "AND COLUMNPROPERTY(OBJECT_ID('" + SqlLiteral(tableName) + "'), '" + SqlLiteral(columnName) + "', 'Precision') = 11 " +
                    "AND TYPE_NAME(system_type_id) = 'numeric'";

                // SELECT 1 yields an int, so the cast to int? works. The comparison to 1 is true
                // only when a matching row came back.
                int? result = (int?)SqlHelper.ExecuteScalar(query, CONFIG.SystemConnectionString);


                // Interpretar el resultado
                return result == 1;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Matches only an nvarchar column whose 'Precision' property is exactly 250. Any other
        /// length, or any other type, makes it return false.
        /// </summary>
        private static bool ColumnHasCorrectPropertiesString(string tableName, string columnName)
        {
            try
            {
                // Consulta SQL para verificar las propiedades de la columna
                string query =
                    "SELECT 1 FROM sys.columns " +
                    "WHERE object_id = OBJECT_ID('" + SqlLiteral(tableName) + "') " +
                    "AND name = '" + SqlLiteral(columnName) + "' " +
                    "AND COLUMNPROPERTY(OBJECT_ID('" + SqlLiteral(tableName) + "'), '" + SqlLiteral(columnName) + "', 'Precision') = 250 " +
                    "AND TYPE_NAME(system_type_id) = 'nvarchar'";

                int? result = (int?)SqlHelper.ExecuteScalar(query, CONFIG.SystemConnectionString);


                // Interpretar el resultado
                return result == 1;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Runs the same numeric(11,0) test as ColumnHasCorrectProperties, kept as a separate
        /// method for idDet.
        /// </summary>
        private static bool ColumnHasCorrectPropertiesidDET(string tableName, string columnName)
        {
            try
            {
                // Consulta SQL para verificar las propiedades de la columna
                string query =
                    "SELECT 1 FROM sys.columns " +
                    "WHERE object_id = OBJECT_ID('" + SqlLiteral(tableName) + "') " +
                    "AND name = '" + SqlLiteral(columnName) + "' " +
                    "AND COLUMNPROPERTY(OBJECT_ID('" + SqlLiteral(tableName) + "'), '" + SqlLiteral(columnName) + "', 'Scale') = 0 " +
                    "AND COLUMNPROPERTY(OBJECT_ID('" + SqlLiteral(tableName) + "'), '" + SqlLiteral(columnName) + "', 'Precision') = 11 " +
                    "AND TYPE_NAME(system_type_id) = 'numeric'";

                int? result = (int?)SqlHelper.ExecuteScalar(query, CONFIG.SystemConnectionString);


                // Interpretar el resultado
                return result == 1;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Checks only the type name, because bigint carries no precision or scale.
        /// </summary>
        private static bool ColumnHasCorrectPropertiesBigInt(string tableName, string columnName)
        {
            try
            {
                // Consulta SQL para verificar las propiedades de la columna
                string query =
                    "SELECT 1 FROM sys.columns " +
                    "WHERE object_id = OBJECT_ID('" + SqlLiteral(tableName) + "') " +
                    "AND name = '" + SqlLiteral(columnName) + "' " +
                    "AND TYPE_NAME(system_type_id) = 'bigint'";

                int? result = (int?)SqlHelper.ExecuteScalar(query, CONFIG.SystemConnectionString);


                // Interpretar el resultado
                return result == 1;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
      
        /// <summary>
        /// True when any index has the column as a key or included column. Heaps, with index_id 0,
        /// have no sys.index_columns rows, so the join leaves them out. An unknown column makes
        /// ColumnID NULL, which matches nothing.
        /// </summary>
        private static bool ColumnHasIndexes(string tableName, string columnName)
        {
            string query =
                "SELECT 1 FROM sys.indexes i " +
                "INNER JOIN sys.index_columns ic ON i.object_id = ic.object_id AND i.index_id = ic.index_id " +
                "WHERE i.object_id = OBJECT_ID('" + SqlLiteral(tableName) + "') " +
                "AND ic.column_id = COLUMNPROPERTY(OBJECT_ID('" + SqlLiteral(tableName) + "'), '" + SqlLiteral(columnName) + "', 'ColumnID')";

            int? result = (int?)SqlHelper.ExecuteScalar(query, CONFIG.SystemConnectionString);

            // Interpretar el resultado
            return result == 1;
        }

        /// <summary>
        /// Lists every index on the table that uses the column as a key or included column, and
        /// primary keys count too. Each entry is formatted as "name (TYPE_DESC)", for example
        /// "IX_Doc (NONCLUSTERED)". DISTINCT keeps one entry per index even when the subquery
        /// returns many rows.
        /// </summary>
        private static string[] GetIndexNames(string tableName, string columnName)
        {
            string query =
                "SELECT DISTINCT i.name, i.type_desc " +
                "FROM sys.indexes i " +
                "WHERE i.object_id = OBJECT_ID('" + SqlLiteral(tableName) + "') " +
                "AND i.index_id IN (" +
                "    SELECT i2.index_id " +
                "    FROM sys.index_columns ic2 " +
                "    INNER JOIN sys.columns c2 ON ic2.column_id = c2.column_id AND ic2.object_id = c2.object_id " +
                "    INNER JOIN sys.indexes i2 ON ic2.index_id = i2.index_id AND ic2.object_id = i2.object_id " +
                "    WHERE i2.object_id = OBJECT_ID('" + SqlLiteral(tableName) + "') AND c2.name = '" + SqlLiteral(columnName) + "')";

            List<string> indexNames = new List<string>();

            DataTable reader = SqlHelper.ExecuteDatatable(query, CONFIG.SystemConnectionString);
            {
                foreach (DataRow dr in reader.Rows)
                {
                    string indexName = dr["name"].ToString();
                    string type = dr["type_desc"].ToString();

                    indexNames.Add(indexName + " (" + type + ")");
                }
            }

            return indexNames.ToArray();
        }

        /// <summary>
        /// The DataTable holds one row per index column, so Distinct makes each index drop exactly
        /// once. Indexes behind PRIMARY KEY or UNIQUE constraints must be removed with DROP
        /// CONSTRAINT, because DROP INDEX refuses them. The IF EXISTS guards turn a name that is
        /// already gone into a no-op.
        /// </summary>
        private static void DropIndexesForColumn(string tableName, DataTable indexDataTable)
        {
            // Obtener los nombres únicos de los índices de la tabla DataTable
            IEnumerable<string> indexNames = indexDataTable.AsEnumerable().Select(row => row["NameIndex"].ToString()).Distinct();

            foreach (string indexName in indexNames)
            {
                string query =
                    "IF EXISTS (SELECT 1 FROM sys.indexes WHERE name = '" + SqlLiteral(indexName) + "' AND object_id = OBJECT_ID('" + SqlLiteral(tableName) + "') AND (is_primary_key = 1 OR is_unique_constraint = 1)) " +
                    "    ALTER TABLE " + tableName + " DROP CONSTRAINT " + SqlName(indexName) + " " +
                    "ELSE IF EXISTS (SELECT 1 FROM sys.indexes WHERE name = '" + SqlLiteral(indexName) + "' AND object_id = OBJECT_ID('" + SqlLiteral(tableName) + "')) " +
                    "    DROP INDEX " + SqlName(indexName) + " ON " + tableName;

                SqlHelper.ExecuteNonQuery(query, CONFIG.SystemConnectionString);
            }

        }


        /// <summary>
        /// Rebuilds one index per Pertenece group, in the order the groups first appear. For
        /// example, group rows for IX_A with type NONCLUSTERED, key NUM_DOC descending and included
        /// CVE produce "CREATE NONCLUSTERED INDEX [IX_A] ON t([NUM_DOC] DESC) INCLUDE ([CVE])". An
        /// empty table builds no statements at all.
        /// </summary>
        private static void RecreateIndexes(string tableName, DataTable indexDataTable)
        {
            // Agrupar las filas de la tabla DataTable por el campo "Pertenece"
            IEnumerable<IGrouping<int, DataRow>> groupedRows = indexDataTable.AsEnumerable().GroupBy(row => row.Field<int>("Pertenece"));

            foreach (var rowGroup in groupedRows)
            {
                DataRow firstRow = rowGroup.First(); // Obtener la primera fila del grupo como representante del índice
                string indexName = firstRow["NameIndex"].ToString();
                string type = firstRow["Type"].ToString();

                // Separar las columnas incluidas de las columnas clave
                IEnumerable<string> includedColumns = rowGroup.Where(row => !row.Field<bool>("IsKeyColumn")).Select(row => SqlName(row["Column"].ToString()));
                // Rows arrive ordered by key_ordinal from GetIndexInfoTable, so the key columns
                // keep their original order and direction.
                IEnumerable<string> keyColumns = rowGroup.Where(row => row.Field<bool>("IsKeyColumn")).Select(row => SqlName(row["Column"].ToString()) + (row.Field<bool>("IsDescending") ? " DESC" : ""));

                // Construir la sentencia CREATE INDEX
                string includedColumnsString = string.Join(", ", includedColumns);
                string keyColumnsString = string.Join(", ", keyColumns);

                // Unique and type come from the first row, because every row in a group carries
                // the same index-level flags.
                string unique = firstRow.Field<bool>("IsUnique") ? "UNIQUE " : "";
                string constraintKind = firstRow.Field<bool>("IsPrimaryKey") ? "PRIMARY KEY" : "UNIQUE";
                // Primary keys and unique constraints go back as constraints with their clustered
                // or nonclustered type, for example "ADD CONSTRAINT [PK_X] PRIMARY KEY CLUSTERED
                // ([idDet])". Constraints take no INCLUDE list, so included columns are used only
                // in the CREATE INDEX forms.
                string query = firstRow.Field<bool>("IsPrimaryKey") || firstRow.Field<bool>("IsUniqueConstraint") ?
                    $"ALTER TABLE {tableName} ADD CONSTRAINT {SqlName(indexName)} {constraintKind} {type} ({keyColumnsString})" :
                    string.IsNullOrEmpty(includedColumnsString) ?
                    $"CREATE {unique}{type} INDEX {SqlName(indexName)} ON {tableName}({keyColumnsString})" :
                    $"CREATE {unique}{type} INDEX {SqlName(indexName)} ON {tableName}({keyColumnsString}) INCLUDE ({includedColumnsString})";

                SqlHelper.ExecuteNonQuery(query, CONFIG.SystemConnectionString);
            }
        }


        /// <summary>
        /// Must run before the ALTER so it reads the column's current state. The result is " NOT
        /// NULL" only when is_nullable comes back as false. A missing row or NULL gives " NULL".
        /// </summary>
        private static string NullClause(string tableName, string columnName)
        {
            // Keeps the column's current nullability, since ALTER COLUMN without it may allow nulls.
            string query =
                "SELECT is_nullable FROM sys.columns " +
                "WHERE object_id = OBJECT_ID('" + SqlLiteral(tableName) + "') " +
                "AND name = '" + SqlLiteral(columnName) + "'";
            object result = SqlHelper.ExecuteScalar(query, CONFIG.SystemConnectionString);
            return result != null && result != DBNull.Value && !Convert.ToBoolean(result) ? " NOT NULL" : " NULL";
        }

        /// <summary>
        /// Builds a statement such as "ALTER TABLE t ALTER COLUMN [NUM_DOC] NUMERIC(11, 0) NOT
        /// NULL". The ALTER fails if a stored value has more integer digits than numeric(11,0) can
        /// hold.
        /// </summary>
        private static void ModifyColumnDataType(string tableName, string columnName)
        {
            string query =
                "ALTER TABLE " + tableName + " " +
                "ALTER COLUMN " + SqlName(columnName) + " NUMERIC(11, 0)" + NullClause(tableName, columnName);
            SqlHelper.ExecuteNonQuery(query, CONFIG.SystemConnectionString);
        }

        /// <summary>
        /// Builds exactly the same statement as ModifyColumnDataType, with the nullability of idDet
        /// kept as it was.
        /// </summary>
        private static void ModifyColumnDataTypeidDet(string tableName, string columnName)
        {
            string query =
                "ALTER TABLE " + tableName + " " +
                "ALTER COLUMN " + SqlName(columnName) + " NUMERIC(11, 0)" + NullClause(tableName, columnName);
            SqlHelper.ExecuteNonQuery(query, CONFIG.SystemConnectionString);
        }

        /// <summary>
        /// The table name is spliced in unquoted. Only the column name is bracketed.
        /// </summary>
        private static void ModifyColumnDataTypeBigInt(string tableName, string columnName)
        {
            string query =
                "ALTER TABLE " + tableName + " " +
                "ALTER COLUMN " + SqlName(columnName) + " BIGINT";
            SqlHelper.ExecuteNonQuery(query, CONFIG.SystemConnectionString);
        }
        /// <summary>
        /// The ALTER fails if existing text is longer than 250 characters.
        /// </summary>
        private static void ModifyColumnDataTypenvarchar(string tableName, string columnName)
        {
            string query = $"ALTER TABLE " + tableName + " ALTER COLUMN " + SqlName(columnName) + " nvarchar(250)";

            SqlHelper.ExecuteNonQuery(query, CONFIG.SystemConnectionString);
        }


        /// <summary>
        /// Takes a snapshot of each listed index with one row per column, holding the index name,
        /// type, key or included role, direction and constraint flags. Pertenece numbers the
        /// indexes 1, 2, 3 and so on, which lets RecreateIndexes group the rows back into indexes.
        /// </summary>
        private static DataTable GetIndexInfoTable(string tableName, string columnName, string[] indexNames)
        {
            try
            {
                // Crear una tabla DataTable para almacenar los datos de los índices
                DataTable indexDataTable = new DataTable();
                indexDataTable.Columns.Add("NameIndex", typeof(string));
                indexDataTable.Columns.Add("Type", typeof(string));
                indexDataTable.Columns.Add("Column", typeof(string));
                indexDataTable.Columns.Add("IsKeyColumn", typeof(bool));
                indexDataTable.Columns.Add("Pertenece", typeof(int)); // Columna para marcar a qué índice pertenece la fila
                indexDataTable.Columns.Add("IsDescending", typeof(bool));
                indexDataTable.Columns.Add("IsUnique", typeof(bool));
                indexDataTable.Columns.Add("IsPrimaryKey", typeof(bool));
                indexDataTable.Columns.Add("IsUniqueConstraint", typeof(bool));

                int indexCounter = 0;
                foreach (string indexName in indexNames)
                {
                    // For example, "IX_Doc (NONCLUSTERED)" splits into "IX_Doc" and
                    // "NONCLUSTERED)". TrimEnd then removes the closing parenthesis.
                    string[] nameAndType = indexName.Split(new string[] { " (" }, StringSplitOptions.RemoveEmptyEntries);
                    string name = nameAndType[0];
                    string type = nameAndType[1].TrimEnd(')');

                    // The counter is raised before any rows are read, so numbering starts at 1. An
                    // index that returns no rows still uses up a number but creates no group.
                    indexCounter++;

                    // Consulta para obtener las columnas del índice
                    string query =
                        "SELECT ic.index_column_id, c.name, ic.is_included_column, ic.is_descending_key, i.is_unique, i.is_primary_key, i.is_unique_constraint " +
                        "FROM sys.indexes i " +
                        "INNER JOIN sys.index_columns ic ON i.object_id = ic.object_id AND i.index_id = ic.index_id " +
                        "INNER JOIN sys.columns c ON i.object_id = c.object_id AND ic.column_id = c.column_id " +
                        "WHERE i.name = '" + SqlLiteral(name) + "' AND i.object_id = OBJECT_ID('" + SqlLiteral(tableName) + "') " +
                        "ORDER BY ic.is_included_column, ic.key_ordinal, ic.index_column_id";


                    // Key columns come first in key_ordinal order, followed by included columns.
                    // RecreateIndexes relies on this order to rebuild the key column list.
                    DataTable reader = SqlHelper.ExecuteDatatable(query, CONFIG.SystemConnectionString);

                    foreach (DataRow dr in reader.Rows)
                    {
                        DataRow row = indexDataTable.NewRow();

                        row["NameIndex"] = name;
                        row["Type"] = type;
                        row["Column"] = dr["name"].ToString();
                        // In sys.index_columns, is_included_column marks INCLUDE columns. Every
                        // other row is a key column.
                        row["IsKeyColumn"] = !Convert.ToBoolean(dr["is_included_column"]); // La columna está en los campos clave si is_included_column es falso
                        row["Pertenece"] = indexCounter; // Asignar el valor de indexCounter a la columna Pertenece
                        row["IsDescending"] = Convert.ToBoolean(dr["is_descending_key"]);
                        row["IsUnique"] = Convert.ToBoolean(dr["is_unique"]);
                        row["IsPrimaryKey"] = Convert.ToBoolean(dr["is_primary_key"]);
                        row["IsUniqueConstraint"] = Convert.ToBoolean(dr["is_unique_constraint"]);
                        indexDataTable.Rows.Add(row);
                    }
                }

                return indexDataTable;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Finds the name of the table's primary key if columnName is one of its columns. The
        /// variable stays NULL when no key matches, so the final SELECT still returns a single
        /// value. Callers use IsNullOrWhiteSpace on the result to cover both null and empty.
        /// </summary>
        private static string GetPrimaryKeyName(string tableName, string columnName)
        {
            try
            {
                string query =
                    "DECLARE @PrimaryKeyName NVARCHAR(128); " +
                    "SELECT @PrimaryKeyName = pk.name " +
                    "FROM sys.indexes AS pk " +
                    "INNER JOIN sys.index_columns AS ic ON pk.object_id = ic.object_id AND pk.index_id = ic.index_id " +
                    "INNER JOIN sys.columns AS c ON ic.object_id = c.object_id AND ic.column_id = c.column_id " +
                    "WHERE pk.object_id = OBJECT_ID('" + SqlLiteral(tableName) + "') " +
                    "AND c.name = '" + SqlLiteral(columnName) + "' " +
                    "AND pk.is_primary_key = 1; " +
                    "SELECT @PrimaryKeyName;";

                object result = SqlHelper.ExecuteScalar(query, CONFIG.SystemConnectionString);

                return result != null ? result.ToString() : null;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// The parameter holds a constraint name, not a column name. The lookup matches that name
        /// in any table of the database, and returns the helper's scalar as text, or null.
        /// </summary>
        private static string ExistsPrimaryKey(string columnName)
        {
            string query = "select * from INFORMATION_SCHEMA.TABLE_CONSTRAINTS where CONSTRAINT_NAME = '" + SqlLiteral(columnName) +"'";
            object result = SqlHelper.ExecuteScalar(query, CONFIG.SystemConnectionString);
            return result != null ? result.ToString() : null;
        }
        /// <summary>
        /// Keyed as "table|key", with values like "[idDet], [NUM_LIN] DESC". DropPrimaryKey writes
        /// an entry and RecreatePrimaryKey reads it. Nothing removes entries, so a later drop of
        /// the same key overwrites the stored list.
        /// </summary>
        private static readonly Dictionary<string, string> droppedPrimaryKeyColumns = new Dictionary<string, string>();

        /// <summary>
        /// Reads the key's columns and their directions before dropping it, because they disappear
        /// from sys.index_columns once the constraint is gone. A null or empty name does nothing.
        /// If the name is not a primary key on this table, an empty list is stored and the DROP
        /// CONSTRAINT still runs.
        /// </summary>
        private static void DropPrimaryKey(string tableName, string primaryKeyName)
        {
            try
            {
                if (!string.IsNullOrEmpty(primaryKeyName))
                {
                    string columnsQuery =
                        "SELECT c.name, ic.is_descending_key FROM sys.indexes i " +
                        "INNER JOIN sys.index_columns ic ON i.object_id = ic.object_id AND i.index_id = ic.index_id " +
                        "INNER JOIN sys.columns c ON ic.object_id = c.object_id AND ic.column_id = c.column_id " +
                        "WHERE i.object_id = OBJECT_ID('" + SqlLiteral(tableName) + "') AND i.name = '" + SqlLiteral(primaryKeyName) + "' AND i.is_primary_key = 1 " +
                        "ORDER BY ic.key_ordinal";
                    DataTable keyColumns = SqlHelper.ExecuteDatatable(columnsQuery, CONFIG.SystemConnectionString);
                    droppedPrimaryKeyColumns[tableName + "|" + primaryKeyName] = string.Join(", ", keyColumns.AsEnumerable().Select(r => SqlName(r["name"].ToString()) + (Convert.ToBoolean(r["is_descending_key"]) ? " DESC" : "")));

                    string query =
                        "    ALTER TABLE " + tableName + " DROP CONSTRAINT " + SqlName(primaryKeyName) + "; ";

                    SqlHelper.ExecuteNonQuery(query, CONFIG.SystemConnectionString);
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Re-adds the key under its old name. If DropPrimaryKey never ran for this table and key,
        /// or stored an empty list, the key is built on the single given column instead. The
        /// statement names no CLUSTERED or NONCLUSTERED, so SQL Server's default for a primary key
        /// applies.
        /// </summary>
        private static void RecreatePrimaryKey(string tableName, string primaryKeyName, string columnName)
        {
            try
            {
                // The key is rebuilt on the columns it had when it was dropped, or on the given
                // column when those are not known.
                if (!string.IsNullOrEmpty(primaryKeyName))
                {
                    string keyColumns;
                    // Example: after dropping PK_D on [idDet], [NUM_LIN], the rebuild uses both
                    // columns, not just idDet.
                    if (!droppedPrimaryKeyColumns.TryGetValue(tableName + "|" + primaryKeyName, out keyColumns) || string.IsNullOrEmpty(keyColumns))
                    {
                        keyColumns = SqlName(columnName);
                    }
                    string query =
                        "ALTER TABLE " + tableName + " ADD CONSTRAINT " + SqlName(primaryKeyName) + " PRIMARY KEY (" + keyColumns + "); ";

                    SqlHelper.ExecuteNonQuery(query, CONFIG.SystemConnectionString);
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }


    }
}
