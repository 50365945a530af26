// Stand-in for SQL Server: one client connection's database state. The current database is a
// SQLite file in the data folder (one file per database name); the other databases are ATTACHed
// under their names, so that [Pass].[dbo].[t] reaches Pass's file. Stored procedures and table types are kept in
// tables of their database. Transactions are SQLite's.
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

sealed class TSqlError : Exception
{
    public int Number;
    public byte Class, State = 1;
    public TSqlError(int number, string message, byte cls = 16) : base(message) { Number = number; Class = cls; }
}

sealed class Options
{
    public int Port = 14330;
    public string DataDir = "data";
    public string InitDir;
    public string User = "sa";
    public string Password = "StandIn#1";
}

sealed class ColumnInfo
{
    public string Name;
    public TdsType Type;
    public string BaseTable, BaseColumn;   // browse-mode information (SET NO_BROWSETABLE ON)
    public bool IsKey;
}

/// <summary>Where statement results go: the TDS tokens of the reply.</summary>
interface ISink
{
    void Result(List<ColumnInfo> cols, List<object[]> rows);
    void Done(ushort curCmd, long count, bool hasCount);
    void Info(int number, string message);
    void DatabaseChanged(string oldDb, string newDb);
    void Transaction(byte envType);
    int ProcDepth { get; set; }
}

sealed class Session : IDisposable
{
    public const string ProcTable = "__procedures";
    public const string FuncTable = "__functions";
    public const string TypeTable = "__types";
    readonly Options _opt;
    SqliteConnection _conn;
    readonly HashSet<string> _attached = new(StringComparer.OrdinalIgnoreCase);
    public string Database { get; private set; }
    public int TranCount;
    public bool NoCount, FmtOnly, BrowseTable;
    public string DayOrder = "mdy";
    public TSqlError LastError;

    public Session(Options opt, string database)
    {
        _opt = opt;
        Open(database);
    }

    public SqliteConnection Connection => _conn;

    public static string FileOf(Options opt, string name)
    {
        Directory.CreateDirectory(opt.DataDir);
        foreach (var f in Directory.GetFiles(opt.DataDir, "*.db"))
            if (Path.GetFileNameWithoutExtension(f).Equals(name, StringComparison.OrdinalIgnoreCase)) return f;
        return Path.Combine(opt.DataDir, name + ".db");
    }

    public static bool Exists(Options opt, string name) => File.Exists(FileOf(opt, name));

    public static void Create(Options opt, string name)
    {
        if (Exists(opt, name)) throw new TSqlError(1801, $"Database '{name}' already exists. Choose a different database name.");
        using var c = new SqliteConnection($"Data Source={FileOf(opt, name)};Pooling=False");
        c.Open();
        using var cmd = c.CreateCommand();
        cmd.CommandText = $"PRAGMA journal_mode=WAL; CREATE TABLE {ProcTable} (name TEXT PRIMARY KEY COLLATE NOCASE, params TEXT, body TEXT)";
        cmd.ExecuteNonQuery();
    }

    void Open(string database)
    {
        if (!Exists(_opt, database))
            throw new TSqlError(4060, $"Cannot open database \"{database}\" requested by the login. The login failed.", 11);
        _conn?.Dispose();
        _attached.Clear();
        _conn = new SqliteConnection($"Data Source={FileOf(_opt, database)};Pooling=False;Default Timeout=30");
        _conn.Open();
        SqlValues.Register(_conn, this);
        NonQuery($"CREATE TABLE IF NOT EXISTS main.{FuncTable} (name TEXT PRIMARY KEY COLLATE NOCASE, params TEXT, returns TEXT, body TEXT)");
        NonQuery($"CREATE TABLE IF NOT EXISTS main.{TypeTable} (name TEXT PRIMARY KEY COLLATE NOCASE, columns TEXT)");
        RegisterFunctions();
        Database = Path.GetFileNameWithoutExtension(FileOf(_opt, database));
        foreach (var f in Directory.GetFiles(_opt.DataDir, "*.db"))
        {
            var name = Path.GetFileNameWithoutExtension(f);
            if (!name.Equals(Database, StringComparison.OrdinalIgnoreCase)) Attach(name);
        }
        // A (MAX) column, kept without its length, answers CHARACTER_MAXIMUM_LENGTH -1 as SQL Server's does.
        NonQuery($@"CREATE TEMP VIEW sysobjects AS
  SELECT rowid AS id, name, CASE type WHEN 'table' THEN 'U' WHEN 'view' THEN 'V' WHEN 'trigger' THEN 'TR' ELSE 'K' END AS xtype,
         CASE type WHEN 'table' THEN 'U' WHEN 'view' THEN 'V' WHEN 'trigger' THEN 'TR' ELSE 'K' END AS type, 1 AS uid
  FROM main.sqlite_master WHERE name NOT LIKE 'sqlite_%' AND name <> '{ProcTable}' AND name <> '{FuncTable}' AND name <> '{TypeTable}' AND type IN ('table','view','trigger')
  UNION ALL SELECT -rowid, name, 'P', 'P', 1 FROM main.{ProcTable}
  UNION ALL SELECT -500000 - rowid, name, 'FN', 'FN', 1 FROM main.{FuncTable}
  UNION ALL SELECT -1000000 - rowid, name, 'U', 'U', 1 FROM temp.sqlite_master WHERE type = 'table';
CREATE TEMP VIEW sys_objects AS
  SELECT id AS object_id, name, xtype AS type, CASE xtype WHEN 'U' THEN 'USER_TABLE' WHEN 'V' THEN 'VIEW' WHEN 'P' THEN 'SQL_STORED_PROCEDURE' ELSE '' END AS type_desc
  FROM sysobjects;
CREATE TEMP VIEW sys_tables AS SELECT object_id, name, type FROM sys_objects WHERE type = 'U';
CREATE TEMP VIEW sys_views AS SELECT object_id, name, type FROM sys_objects WHERE type = 'V';
CREATE TEMP VIEW sys_procedures AS SELECT object_id, name, type FROM sys_objects WHERE type = 'P';
CREATE TEMP VIEW sys_indexes AS SELECT m.name AS name, (SELECT o.id FROM sysobjects o WHERE o.name = m.tbl_name) AS object_id FROM main.sqlite_master m WHERE m.type = 'index';
CREATE TEMP VIEW syscolumns AS
  SELECT m.rowid AS id, p.name AS name, p.cid + 1 AS colid, p.type AS typename,
         CAST(substr(p.type, instr(p.type, '(') + 1) AS INTEGER) AS length, CAST(substr(p.type, instr(p.type, '(') + 1) AS INTEGER) AS prec,
         1 - p.[notnull] AS isnullable
  FROM main.sqlite_master m JOIN pragma_table_info(m.name) p WHERE m.type IN ('table','view');
CREATE TEMP VIEW sys_columns AS
  SELECT id AS object_id, name, colid AS column_id, length AS max_length FROM syscolumns;
CREATE TEMP VIEW information_schema_tables AS
  SELECT '{Database}' AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, name AS TABLE_NAME, CASE type WHEN 'view' THEN 'VIEW' ELSE 'BASE TABLE' END AS TABLE_TYPE
  FROM main.sqlite_master WHERE type IN ('table','view') AND name NOT LIKE 'sqlite_%' AND name <> '{ProcTable}';
CREATE TEMP VIEW information_schema_columns AS
  SELECT '{Database}' AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, m.name AS TABLE_NAME, p.name AS COLUMN_NAME, p.cid + 1 AS ORDINAL_POSITION,
         lower(CASE WHEN instr(p.type, '(') > 0 THEN substr(p.type, 1, instr(p.type, '(') - 1) ELSE p.type END) AS DATA_TYPE,
         CASE WHEN p.""notnull"" THEN 'NO' ELSE 'YES' END AS IS_NULLABLE, p.dflt_value AS COLUMN_DEFAULT,
         CASE WHEN instr(p.type, '(') > 0 THEN CAST(substr(p.type, instr(p.type, '(') + 1) AS INTEGER)
              WHEN upper(p.type) IN ('NVARCHAR', 'VARCHAR', 'VARBINARY') THEN -1 END AS CHARACTER_MAXIMUM_LENGTH
  FROM main.sqlite_master m JOIN pragma_table_info(m.name) p WHERE m.type IN ('table','view') AND m.name <> '{ProcTable}';
CREATE TEMP VIEW information_schema_routines AS
  SELECT '{Database}' AS ROUTINE_CATALOG, 'dbo' AS ROUTINE_SCHEMA, name AS ROUTINE_NAME, name AS SPECIFIC_NAME, 'PROCEDURE' AS ROUTINE_TYPE, body AS ROUTINE_DEFINITION FROM main.{ProcTable};
CREATE TEMP VIEW information_schema_views AS
  SELECT '{Database}' AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, name AS TABLE_NAME, sql AS VIEW_DEFINITION FROM main.sqlite_master WHERE type = 'view';");
    }

    void Attach(string name)
    {
        using var cmd = _conn.CreateCommand();
        cmd.CommandText = "ATTACH DATABASE @f AS \"" + name.Replace("\"", "\"\"") + "\"";
        cmd.Parameters.AddWithValue("@f", FileOf(_opt, name));
        cmd.ExecuteNonQuery();
        _attached.Add(name);
    }

    /// <summary>The SQLite schema that holds database `db`'s objects, or null for the current database.</summary>
    public string SchemaFor(string db, string obj)
    {
        if (db.Equals(Database, StringComparison.OrdinalIgnoreCase)) return null;
        if (db.Equals("tempdb", StringComparison.OrdinalIgnoreCase)) return "temp";
        if (_attached.Contains(db)) return db;
        if (!Exists(_opt, db)) throw new TSqlError(208, $"Invalid object name '{db}.dbo.{obj}'.");
        if (TranCount > 0) throw new TSqlError(50000, $"The stand-in cannot open database '{db}' inside a transaction.");
        Attach(db);
        return db;
    }

    public void NonQuery(string sql)
    {
        using var cmd = _conn.CreateCommand();
        cmd.CommandText = sql;
        cmd.ExecuteNonQuery();
    }

    // ---- databases ----

    public void Use(string db, ISink sink)
    {
        if (db.Equals(Database, StringComparison.OrdinalIgnoreCase)) return;
        if (TranCount > 0) throw new TSqlError(50000, "The stand-in cannot change database inside a transaction.");
        if (!Exists(_opt, db)) throw new TSqlError(911, $"Database '{db}' does not exist. Make sure that the name is entered correctly.");
        string old = Database;
        Open(db);
        sink.DatabaseChanged(old, Database);
    }

    public void CreateDatabase(string db)
    {
        Create(_opt, db);
        if (TranCount == 0) Attach(db);
    }

    public void DropDatabase(string db)
    {
        if (db.Equals(Database, StringComparison.OrdinalIgnoreCase)) throw new TSqlError(3702, $"Cannot drop database \"{db}\" because it is currently in use.");
        if (!Exists(_opt, db)) throw new TSqlError(3701, $"Cannot drop the database '{db}', because it does not exist or you do not have permission.");
        if (_attached.Remove(db)) NonQuery("DETACH DATABASE \"" + db.Replace("\"", "\"\"") + "\"");
        SqliteConnection.ClearAllPools();
        var f = FileOf(_opt, db);
        foreach (var x in new[] { f, f + "-wal", f + "-shm" }) if (File.Exists(x)) File.Delete(x);
    }

    // ---- transactions ----

    public void Begin(ISink sink)
    {
        if (TranCount++ == 0)
        {
            NonQuery("BEGIN");
            sink.Transaction(8);
        }
    }

    public void Commit(ISink sink)
    {
        if (TranCount == 0) throw new TSqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.");
        if (--TranCount == 0)
        {
            NonQuery("COMMIT");
            sink.Transaction(9);
        }
    }

    public void Rollback(ISink sink)
    {
        if (TranCount == 0) throw new TSqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.");
        TranCount = 0;
        NonQuery("ROLLBACK");
        sink.Transaction(10);
    }

    /// <summary>The pooled-connection reset that SqlClient asks for: back to the login's state.</summary>
    public void Reset(string loginDb, ISink sink)
    {
        if (TranCount > 0) { TranCount = 0; NonQuery("ROLLBACK"); }
        NoCount = FmtOnly = BrowseTable = false;
        // temporary tables end with the (pooled) connection's session
        var temps = new List<string>();
        using (var cmd = _conn.CreateCommand())
        {
            cmd.CommandText = "SELECT name FROM temp.sqlite_master WHERE type = 'table'";
            using var r = cmd.ExecuteReader();
            while (r.Read()) temps.Add(r.GetString(0));
        }
        foreach (var t in temps) NonQuery("DROP TABLE temp.\"" + t.Replace("\"", "\"\"") + "\"");
        DayOrder = "mdy";
        if (!loginDb.Equals(Database, StringComparison.OrdinalIgnoreCase)) Open(loginDb);
    }

    // ---- stored procedures ----

    public (string Params, string Body)? FindProcedure(string name)
    {
        using var cmd = _conn.CreateCommand();
        cmd.CommandText = $"SELECT params, body FROM main.{ProcTable} WHERE name = @n";
        cmd.Parameters.AddWithValue("@n", name);
        using var r = cmd.ExecuteReader();
        if (!r.Read()) return null;
        return (r.GetString(0), r.GetString(1));
    }

    public void SaveProcedure(CreateProcStmt p)
    {
        bool exists = FindProcedure(p.Name) != null;
        if (exists && !p.Alter) throw new TSqlError(2714, $"There is already an object named '{p.Name}' in the database.");
        using var cmd = _conn.CreateCommand();
        cmd.CommandText = $"INSERT OR REPLACE INTO main.{ProcTable} (name, params, body) VALUES (@n, @p, @b)";
        cmd.Parameters.AddWithValue("@n", p.Name);
        cmd.Parameters.AddWithValue("@p", p.Params);
        cmd.Parameters.AddWithValue("@b", p.Body);
        cmd.ExecuteNonQuery();
    }

    // ---- scalar functions: kept by name, each registered with SQLite and run by the interpreter ----

    public void SaveFunction(CreateFuncStmt f, ISink sink)
    {
        using (var find = _conn.CreateCommand())
        {
            find.CommandText = $"SELECT COUNT(*) FROM main.{FuncTable} WHERE name = @n";
            find.Parameters.AddWithValue("@n", f.Name);
            bool exists = System.Convert.ToInt64(find.ExecuteScalar()) > 0;
            if (exists && !f.Alter) throw new TSqlError(2714, $"There is already an object named '{f.Name}' in the database.");
            if (!exists && f.Alter) throw new TSqlError(208, $"Invalid object name '{f.Name}'.");
        }
        using var cmd = _conn.CreateCommand();
        cmd.CommandText = $"INSERT OR REPLACE INTO main.{FuncTable} (name, params, returns, body) VALUES (@n, @p, @r, @b)";
        cmd.Parameters.AddWithValue("@n", f.Name);
        cmd.Parameters.AddWithValue("@p", f.Params);
        cmd.Parameters.AddWithValue("@r", f.Returns);
        cmd.Parameters.AddWithValue("@b", f.Body);
        cmd.ExecuteNonQuery();
        RegisterFunction(f.Name, f.Params, f.Returns, f.Body);
    }

    void RegisterFunctions()
    {
        var list = new List<(string, string, string, string)>();
        using (var cmd = _conn.CreateCommand())
        {
            cmd.CommandText = $"SELECT name, params, returns, body FROM main.{FuncTable}";
            using var r = cmd.ExecuteReader();
            while (r.Read()) list.Add((r.GetString(0), r.GetString(1), r.GetString(2), r.GetString(3)));
        }
        foreach (var (n, p, ret, b) in list) RegisterFunction(n, p, ret, b);
    }

    void RegisterFunction(string name, string paramText, string returns, string body) =>
        _conn.CreateFunction(name, (object[] args) => new Executor(this, new FunctionSink()).CallFunction(paramText, returns, body, args) ?? DBNull.Value, false);

    /// <summary>A function's body returns a value and sends nothing to the client.</summary>
    sealed class FunctionSink : ISink
    {
        public void Result(List<ColumnInfo> cols, List<object[]> rows) { }
        public void Done(ushort curCmd, long count, bool hasCount) { }
        public void Info(int number, string message) { }
        public void DatabaseChanged(string oldDb, string newDb) { }
        public void Transaction(byte envType) { }
        public int ProcDepth { get; set; }
    }

    // ---- table types (CREATE TYPE ... AS TABLE): their column definitions by name ----

    /// <summary>The table type of this name ([schema.]name), or null when there is none.</summary>
    public (long Id, string Columns)? TableType(string name)
    {
        using var cmd = _conn.CreateCommand();
        cmd.CommandText = $"SELECT rowid, columns FROM main.{TypeTable} WHERE name = @n";
        cmd.Parameters.AddWithValue("@n", name.Split('.')[^1].Trim('[', ']', '"'));
        using var r = cmd.ExecuteReader();
        return r.Read() ? (r.GetInt64(0), r.GetString(1)) : null;
    }

    public void SaveType(string name, string columns)
    {
        if (TableType(name) != null) throw new TSqlError(219, $"The type '{name}' already exists, or you do not have permission to create it.");
        using var cmd = _conn.CreateCommand();
        cmd.CommandText = $"INSERT INTO main.{TypeTable} (name, columns) VALUES (@n, @c)";
        cmd.Parameters.AddWithValue("@n", name);
        cmd.Parameters.AddWithValue("@c", columns);
        cmd.ExecuteNonQuery();
    }

    public void DropProcedure(string name)
    {
        using var cmd = _conn.CreateCommand();
        cmd.CommandText = $"DELETE FROM main.{ProcTable} WHERE name = @n";
        cmd.Parameters.AddWithValue("@n", name);
        if (cmd.ExecuteNonQuery() == 0) throw new TSqlError(3701, $"Cannot drop the procedure '{name}', because it does not exist or you do not have permission.");
    }

    public void Dispose()
    {
        try { if (TranCount > 0) NonQuery("ROLLBACK"); } catch { }
        _conn?.Dispose();
    }
}
