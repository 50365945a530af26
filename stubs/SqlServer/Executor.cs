// Stand-in for SQL Server: runs parsed T-SQL statements. Control flow, variables and stored
// procedures are run here; every query is rewritten for SQLite and run there, with the variables
// bound as SQLite parameters, and its rows are typed from the columns' declared types. ALTER TABLE
// ... ALTER COLUMN changes only the column's declared type. A table-valued parameter is a temporary table of its
// type's columns, which the procedure's body reads under the parameter's name.
using System.Globalization;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

sealed class Variable
{
    public string Type;
    public object Value;   // as SQLite stores it: long, double, string, byte[] or null
    public string Table;   // a table-valued parameter: the temporary table that holds its rows
}

sealed class ReturnSignal : Exception { public int Value; public ReturnSignal(int v) { Value = v; } }
sealed class FunctionResult : Exception { public object Value; }
sealed class BreakSignal : Exception { public bool Continue; }

sealed class Executor
{
    const ushort CmdSelect = 0xC1, CmdInsert = 0xC3, CmdDelete = 0xC4, CmdUpdate = 0xC5;
    readonly Session _s;
    readonly ISink _sink;

    public Executor(Session s, ISink sink) { _s = s; _sink = sink; }

    bool _function;

    /// <summary>Runs a scalar function's body with its arguments; returns what its RETURN gives.</summary>
    public object CallFunction(string paramText, string returns, string body, object[] args)
    {
        _function = true;
        var scope = NewScope();
        var ps = ParseParams(paramText);
        for (int k = 0; k < ps.Count; k++)
            scope[ps[k].Name] = new Variable { Type = ps[k].Type, Value = Coerce(ps[k].Type, k < args.Length ? SqlValues.ToSqlite(args[k]) : null) };
        try
        {
            foreach (var st in TSqlParser.Parse(body)) Run(st, scope);
        }
        catch (FunctionResult r) { return Coerce(returns, r.Value); }
        return null;
    }

    static Dictionary<string, Variable> NewScope() => new(StringComparer.OrdinalIgnoreCase);

    /// <summary>Runs a batch; returns the value of a RETURN, if one ran.</summary>
    public int? RunBatch(string sql, Dictionary<string, Variable> vars = null)
    {
        vars ??= NewScope();
        SqlValues.DayOrder = _s.DayOrder;
        try
        {
            foreach (var st in TSqlParser.Parse(sql)) Run(st, vars);
        }
        catch (ReturnSignal r) { return r.Value; }
        return null;
    }

    /// <summary>
    /// sp_executesql: the statement with its declared parameters bound, by name or (as T-SQL's
    /// EXEC sp_executesql @sql, N'@a INT', @x sends them) by position; output ones are handed back.
    /// </summary>
    public void ExecuteSql(string stmt, string decl, List<RpcParam> args)
    {
        var scope = NewScope();
        var ps = decl == null ? new() : ParseParams(decl);
        var positional = args.Where(x => x.Name == null).ToList();
        var bound = new List<(RpcParam Arg, Param Par)>();
        for (int k = 0; k < ps.Count; k++)
        {
            var p = ps[k];
            var a = args.FirstOrDefault(x => Same(x.Name, p.Name)) ?? (k < positional.Count ? positional[k] : null);
            if (a == null && p.Default == null) throw new TSqlError(8178, $"The parameterized query expects the parameter '{p.Name}', which was not supplied.");
            scope[p.Name] = new Variable { Type = p.Type, Value = a != null ? Coerce(p.Type, SqlValues.ToSqlite(a.Value)) : Eval(p.Default, NewScope()) };
            if (a != null) bound.Add((a, p));
        }
        RunBatch(stmt, scope);
        foreach (var (a, p) in bound.Where(x => x.Arg.Output))
            a.Value = scope[p.Name].Value;
    }

    /// <summary>Runs a stored procedure by name; output arguments get the parameters' final values.</summary>
    public int CallProcedure(string name, List<RpcParam> args)
    {
        if (name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
        {
            ExecuteSql(SqlValues.ToText(args[0].Value), args.Count > 1 ? SqlValues.ToText(args[1].Value) : null, args.Skip(2).ToList());
            return 0;
        }
        if (name.Split('.')[^1].Equals("sp_tablecollations_100", StringComparison.OrdinalIgnoreCase))
        {
            // SqlBulkCopy asks for the destination's columns in order; one collation serves them all
            string table = SqlValues.ToText(args[0].Value).Split('.')[^1].Trim('[', ']', '"');
            using var cmd = _s.Connection.CreateCommand();
            cmd.CommandText = "SELECT cid + 1, name FROM pragma_table_xinfo(@t) WHERE hidden <> 1 ORDER BY cid";   // computed columns too, as SELECT * gives them
            cmd.Parameters.AddWithValue("@t", table);
            var rows = new List<object[]>();
            using (var r = cmd.ExecuteReader())
                while (r.Read()) rows.Add(new object[] { r.GetInt64(0), r.GetString(1), null, "SQL_Latin1_General_CP1_CI_AS" });
            _sink.Result(new List<ColumnInfo> {
                new() { Name = "colid", Type = TdsType.Int(4) }, new() { Name = "name", Type = TdsType.NVarChar(false) },
                new() { Name = "tds_collation", Type = TdsType.VarBinary(false) }, new() { Name = "collation_name", Type = TdsType.NVarChar(false) } }, rows);
            return 0;
        }
        var proc = _s.FindProcedure(name) ?? throw new TSqlError(2812, $"Could not find stored procedure '{name}'.");
        var ps = ParseParams(proc.Params);
        foreach (var a in args.Where(a => a.Name != null && !ps.Any(p => Same(p.Name, a.Name))))
            throw new TSqlError(8145, $"{a.Name} is not a parameter for procedure {name}.");
        var scope = NewScope();
        var positional = args.Where(a => a.Name == null).ToList();
        for (int k = 0; k < ps.Count; k++)
        {
            var p = ps[k];
            var a = args.FirstOrDefault(x => Same(x.Name, p.Name)) ?? (k < positional.Count ? positional[k] : null);
            if (_s.TableType(p.Type) is { } tableType)
            {
                scope[p.Name] = new Variable { Type = p.Type, Table = TableParameter(p.Name, tableType.Columns, a?.Value as List<object[]>) };
                continue;
            }
            object v;
            if (a != null && !a.IsDefault) v = Coerce(p.Type, SqlValues.ToSqlite(a.Value));
            else if (p.Default != null) v = Coerce(p.Type, Eval(p.Default, NewScope()));
            else if (p.Output && a != null) v = null;
            else throw new TSqlError(201, $"Procedure or function '{name}' expects parameter '{p.Name}', which was not supplied.");
            scope[p.Name] = new Variable { Type = p.Type, Value = v };
        }
        int ret = 0;
        _sink.ProcDepth++;
        try
        {
            foreach (var st in TSqlParser.Parse(proc.Body)) Run(st, scope);
        }
        catch (ReturnSignal r) { ret = r.Value; }
        finally
        {
            _sink.ProcDepth--;
            foreach (var t in scope.Values.Where(x => x.Table != null)) _s.NonQuery($"DROP TABLE IF EXISTS temp.\"{t.Table}\"");
        }
        for (int k = 0; k < ps.Count; k++)
        {
            var a = args.FirstOrDefault(x => Same(x.Name, ps[k].Name)) ?? (k < positional.Count ? positional[k] : null);
            if (a != null && a.Output) a.Value = scope[ps[k].Name].Value;
        }
        return ret;
    }

    static int _tables;

    /// <summary>A table-valued parameter's temporary table, of its type's columns and with the rows sent.</summary>
    string TableParameter(string name, string columns, List<object[]> rows)
    {
        string table = $"#{name.TrimStart('@')}_{Interlocked.Increment(ref _tables)}";
        Plain(TSqlLexer.Lex($"CREATE TABLE {table} ({columns})"), NewScope());
        foreach (var row in rows ?? new List<object[]>())
        {
            using var cmd = _s.Connection.CreateCommand();
            cmd.CommandText = $"INSERT INTO temp.\"{table}\" VALUES ({string.Join(", ", row.Select((_, k) => "@c" + k))})";
            for (int k = 0; k < row.Length; k++) cmd.Parameters.AddWithValue("@c" + k, SqlValues.ToSqlite(row[k]));
            cmd.ExecuteNonQuery();
        }
        return table;
    }

    static bool Same(string a, string b) =>
        a != null && b != null && a.TrimStart('@').Equals(b.TrimStart('@'), StringComparison.OrdinalIgnoreCase);

    sealed record Param(string Name, string Type, List<Tok> Default, bool Output);

    static List<Param> ParseParams(string text)
    {
        var toks = TSqlLexer.Lex(text);
        var list = new List<Param>();
        foreach (var p in SqliteRewriter.Split(toks, 0, toks.Count).Where(p => p.Count > 0))
        {
            int i = 1;
            if (i < p.Count && p[i].Is("AS")) i++;
            int ts = i;
            while (i < p.Count && !p[i].IsOp("=") && !p[i].Is("OUTPUT") && !p[i].Is("OUT") && !p[i].Is("READONLY")) i++;
            string type = string.Concat(p.GetRange(ts, i - ts).Select(x => x.Text)).ToUpperInvariant();
            List<Tok> def = null;
            if (i < p.Count && p[i].IsOp("="))
            {
                int ds = ++i;
                while (i < p.Count && !p[i].Is("OUTPUT") && !p[i].Is("OUT") && !p[i].Is("READONLY")) i++;
                def = p.GetRange(ds, i - ds);
            }
            bool output = p.Skip(i).Any(x => x.Is("OUTPUT") || x.Is("OUT"));
            list.Add(new Param(p[0].Text, type, def, output));
        }
        return list;
    }

    // ---- statements ----

    void Run(Stmt st, Dictionary<string, Variable> vars)
    {
        try
        {
            RunOne(st, vars);
        }
        catch (SqliteException e)
        {
            throw Map(e);
        }
    }

    void RunOne(Stmt st, Dictionary<string, Variable> vars)
    {
        switch (st)
        {
            case BlockStmt b:
                foreach (var x in b.Body) Run(x, vars);
                break;
            case IfStmt f:
                if (Truth(f.Cond, vars)) Run(f.Then, vars);
                else if (f.Else != null) Run(f.Else, vars);
                break;
            case WhileStmt w:
                for (int guard = 0; Truth(w.Cond, vars); guard++)
                {
                    if (guard > 1_000_000) throw new TSqlError(50000, "WHILE loop ran too long in the stand-in.");
                    try { Run(w.Body, vars); }
                    catch (BreakSignal b) { if (!b.Continue) break; }
                }
                break;
            case TryStmt t:
                try { Run(t.Try, vars); }
                catch (TSqlError e)
                {
                    _s.LastError = e;
                    Run(t.Catch, vars);
                }
                break;
            case DeclareStmt d:
                foreach (var (name, type, init) in d.Vars)
                    vars[name] = new Variable { Type = type, Value = init == null ? null : Coerce(type, Eval(init, vars)) };
                break;
            case SetVarStmt s:
            {
                var v = Var(vars, s.Name);
                object val = Eval(s.Expr, vars);
                if (s.Op != "=")
                {
                    var op = s.Op[..1];
                    val = Eval(TSqlLexer.Lex($"@__a {(op == "+" && IsText(v.Type) ? "||" : op)} @__b"), new Dictionary<string, Variable>(StringComparer.OrdinalIgnoreCase)
                        { ["@__a"] = new Variable { Value = v.Value }, ["@__b"] = new Variable { Value = val } });
                }
                v.Value = Coerce(v.Type, val);
                break;
            }
            case SetOptionStmt o:
                SetOption(o.Toks);
                break;
            case SelectAssignStmt a:
                SelectAssign(a, vars);
                break;
            case ReturnStmt r when _function:
                throw new FunctionResult { Value = r.Expr == null ? null : Eval(r.Expr, vars) };
            case ReturnStmt r:
                throw new ReturnSignal(r.Expr == null ? 0 : Convert.ToInt32(Eval(r.Expr, vars) ?? 0L, CultureInfo.InvariantCulture));
            case BreakStmt br:
                throw new BreakSignal { Continue = br.Continue };
            case PrintStmt p:
                _sink.Info(0, SqlValues.ToText(Eval(p.Expr, vars)) ?? "");
                break;
            case RaiseStmt r:
                Raise(r, vars);
                break;
            case ExecStmt e:
                Exec(e, vars);
                break;
            case CreateProcStmt c:
                _s.SaveProcedure(c);
                break;
            case CreateFuncStmt f:
                _s.SaveFunction(f, _sink);
                break;
            case SqlStmt q:
                Plain(q.Toks, vars);
                break;
        }
    }

    void SetOption(List<Tok> t)
    {
        if (t.Count < 2) return;
        string opt = t[1].Text.ToUpperInvariant();
        bool on = t.Count > 2 && t[^1].Is("ON");
        switch (opt)
        {
            case "NOCOUNT": _s.NoCount = on; break;
            case "FMTONLY": _s.FmtOnly = on; break;
            case "NO_BROWSETABLE": _s.BrowseTable = on; break;
            case "DATEFORMAT":
                if (t.Count > 2) SqlValues.DayOrder = _s.DayOrder = t[2].Text.ToLowerInvariant();
                break;
        }
    }

    void SelectAssign(SelectAssignStmt a, Dictionary<string, Variable> vars)
    {
        var toks = new List<Tok> { a.Rest[0] };
        int head = a.Rest.Count > 1 && a.Rest[1].Is("TOP") ? (a.Rest[2].IsOp("(") ? SqliteRewriter.Match(a.Rest, 2) + 1 : 3) : 1;
        toks.AddRange(a.Rest.GetRange(1, head - 1));
        for (int k = 0; k < a.Items.Count; k++)
        {
            if (k > 0) toks.Add(new Tok(TK.Op, ",", false));
            toks.Add(new Tok(TK.Op, "(")); toks.AddRange(a.Items[k].Expr); toks.Add(new Tok(TK.Op, ")", false));
        }
        toks.AddRange(a.Rest.Skip(head));
        using var cmd = Command(toks, vars);
        using var r = cmd.ExecuteReader();
        while (r.Read())
            for (int k = 0; k < a.Items.Count; k++)
            {
                var v = Var(vars, a.Items[k].Var);
                v.Value = Coerce(v.Type, r.IsDBNull(k) ? null : r.GetValue(k));
            }
    }

    void Raise(RaiseStmt r, Dictionary<string, Variable> vars)
    {
        if (r.Throw && r.Args.Count == 0)
            throw _s.LastError ?? new TSqlError(10704, "To rethrow an error, a THROW statement must be used inside a CATCH block.");
        var vals = r.Args.Select(a => Eval(a, vars)).ToList();
        if (r.Throw)
            throw new TSqlError(Convert.ToInt32(vals[0], CultureInfo.InvariantCulture), SqlValues.ToText(vals[1])) { State = Convert.ToByte(vals[2], CultureInfo.InvariantCulture) };
        string msg = SqlValues.ToText(vals[0]) ?? "";
        int next = 3;
        msg = System.Text.RegularExpressions.Regex.Replace(msg, "%[-+ 0#]*\\d*(\\.\\d+)?(s|d|i|u|x|X|o|I64d)", m =>
            next < vals.Count ? SqlValues.ToText(vals[next++]) ?? "(null)" : m.Value);
        int severity = vals.Count > 1 ? Convert.ToInt32(vals[1], CultureInfo.InvariantCulture) : 16;
        if (severity <= 10) { _sink.Info(50000, msg); return; }
        throw new TSqlError(50000, msg, (byte)Math.Min(severity, 25));
    }

    void Exec(ExecStmt e, Dictionary<string, Variable> vars)
    {
        if (e.Dynamic != null)
        {
            RunBatch(SqlValues.ToText(Eval(e.Dynamic, vars)) ?? "");
            return;
        }
        var args = e.Args.Select(a => new RpcParam
        {
            Name = a.Name,
            Output = a.Output,
            IsDefault = a.Value.Count == 1 && a.Value[0].Is("DEFAULT"),
            Value = a.Value.Count == 1 && a.Value[0].Is("DEFAULT") ? null
                  : a.Value.Count == 1 && a.Value[0].K == TK.Word ? a.Value[0].Text // EXEC p abc passes 'abc'
                  : Eval(a.Value, vars),
        }).ToList();
        int ret = CallProcedure(e.Name, args);
        for (int k = 0; k < e.Args.Count; k++)
            if (e.Args[k].Output && e.Args[k].Value.Count == 1 && e.Args[k].Value[0].K == TK.Var)
            {
                var v = Var(vars, e.Args[k].Value[0].Text);
                v.Value = Coerce(v.Type, args[k].Value);
            }
        if (e.ReturnVar != null) Var(vars, e.ReturnVar).Value = (long)ret;
    }

    void Plain(List<Tok> t, Dictionary<string, Variable> vars)
    {
        var first = t[0];
        var second = t.Count > 1 ? t[1] : null;
        if (first.Is("USE")) { _s.Use(second.Text, _sink); return; }
        if (first.Is("BEGIN")) { _s.Begin(_sink); return; }
        if (first.Is("COMMIT")) { _s.Commit(_sink); return; }
        if (first.Is("ROLLBACK")) { _s.Rollback(_sink); return; }
        if (first.Is("CREATE") && second.Is("DATABASE")) { _s.CreateDatabase(t[2].Text); return; }
        if (first.Is("DROP") && second.Is("DATABASE")) { _s.DropDatabase(t[2].Text); return; }
        if (first.Is("CREATE") && second.Is("TYPE"))
        {
            // CREATE TYPE [dbo.]name AS TABLE (columns): kept by name for the procedures' table-valued parameters
            int a = t.FindIndex(x => x.Is("AS"));
            if (a < 3 || a + 2 >= t.Count || !t[a + 1].Is("TABLE") || !t[a + 2].IsOp("("))
                throw new TSqlError(50000, "The SQL Server stand-in takes CREATE TYPE only as a table type.");
            _s.SaveType(t[a - 1].Text, Tok.Join(t.GetRange(a + 3, SqliteRewriter.Match(t, a + 2) - a - 3)));
            return;
        }
        if (first.Is("DROP") && (second.Is("PROCEDURE") || second.Is("PROC")))
        {
            bool ifExists = t.Count > 3 && t[2].Is("IF") && t[3].Is("EXISTS");
            string name = t[^1].Text;
            if (!ifExists || _s.FindProcedure(name) != null) _s.DropProcedure(name);
            return;
        }
        if (first.Is("TRUNCATE"))
        {
            t = new List<Tok> { new(TK.Word, "DELETE"), new(TK.Word, "FROM") }.Concat(t.Skip(2)).ToList();
            first = t[0];
        }
        if (first.Is("ALTER") && second.Is("VIEW"))
        {
            var drop = new List<Tok> { new(TK.Word, "DROP"), new(TK.Word, "VIEW"), t[2] };
            Query(drop, vars, "DROP");
            t = new List<Tok> { new(TK.Word, "CREATE") }.Concat(t.Skip(1)).ToList();
        }
        int alter = first.Is("ALTER") && second.Is("TABLE") ? t.FindIndex(3, x => x.Is("ALTER")) : -1;
        if (alter > 0 && alter + 2 < t.Count && t[alter + 1].Is("COLUMN"))
        {
            // ALTER COLUMN c <type> [COLLATE x] [NULL | NOT NULL]: SQLite's columns take any length and the
            // collation is chosen per comparison, so the column keeps its values, collation and nullability; it
            // must exist, and its declared type (which INFORMATION_SCHEMA answers from) becomes the new one.
            var column = new List<Tok> { new(TK.Word, "SELECT"), t[alter + 2], new(TK.Word, "FROM") }.Concat(t.GetRange(2, alter - 2));
            using var check = Command(column.Append(new Tok(TK.Word, "WHERE")).Append(new Tok(TK.Num, "0")).ToList(), vars);
            check.ExecuteNonQuery();
            AlterColumnType(t[alter - 1].Text, t[alter + 2].Text, t.GetRange(alter + 3, t.Count - alter - 3));
            return;
        }
        if (first.Is("CREATE") && (t.Any(x => x.Is("INDEX"))))
            t = t.Where(x => !x.Is("CLUSTERED") && !x.Is("NONCLUSTERED")).ToList();
        Query(t, vars, first.Text.ToUpperInvariant());
        if (first.Is("CREATE") && second.Is("VIEW")) UpdatableView(t);
    }

    /// <summary>
    /// Writes the column's new type (as CREATE TABLE keeps it: no (MAX)) into the table's definition in the
    /// current database, as SQLite's ALTER TABLE documentation does for changes that leave the stored rows alone.
    /// </summary>
    void AlterColumnType(string table, string column, List<Tok> type)
    {
        using var cmd = _s.Connection.CreateCommand();
        cmd.CommandText = "SELECT sql FROM main.sqlite_master WHERE type = 'table' AND name = @t COLLATE NOCASE";
        cmd.Parameters.AddWithValue("@t", table);
        if (cmd.ExecuteScalar() is not string sql) return;
        var toks = TSqlLexer.Lex(sql);
        int open = toks.FindIndex(x => x.IsOp("("));
        var def = SqliteRewriter.Split(toks, open + 1, SqliteRewriter.Match(toks, open)).FirstOrDefault(d => d.Count > 0 && d[0].Text.Equals(column, StringComparison.OrdinalIgnoreCase));
        if (def == null) return;
        int from = toks.IndexOf(def[0]) + 1, to = TypeEnd(toks, from);
        string text = SqliteRewriter.TypeText(type.Take(TypeEnd(type, 0)).ToList());
        cmd.CommandText = "PRAGMA schema_version";
        long version = (long)cmd.ExecuteScalar();
        cmd.CommandText = "PRAGMA writable_schema = ON; UPDATE main.sqlite_master SET sql = @sql WHERE type = 'table' AND name = @t COLLATE NOCASE; " +
                          $"PRAGMA schema_version = {version + 1}; PRAGMA writable_schema = OFF";
        cmd.Parameters.AddWithValue("@sql", sql[..toks[from].Pos] + text + " " + sql[toks[to].Pos..]);
        cmd.ExecuteNonQuery();
    }

    /// <summary>The token after a column's type (its words, then an optional (n[,m]) or (MAX)) that starts at i.</summary>
    static int TypeEnd(List<Tok> t, int i)
    {
        while (i < t.Count && t[i].IsName && !SqliteRewriter.IsColumnKeyword(t[i])) i++;
        return i < t.Count && t[i].IsOp("(") ? SqliteRewriter.Match(t, i) + 1 : i;
    }

    /// <summary>
    /// A view that selects columns of one table, as SQL Server lets them be updated through it:
    /// an UPDATE of the view writes the named columns of the table's row.
    /// </summary>
    void UpdatableView(List<Tok> t)
    {
        int a = t.FindIndex(x => x.Is("AS"));
        if (a < 3 || a + 1 >= t.Count || !t[a + 1].Is("SELECT")) return;
        int from = -1, depth = 0;
        for (int k = a + 2; k < t.Count && from < 0; k++)
        {
            if (t[k].IsOp("(")) depth++;
            else if (t[k].IsOp(")")) depth--;
            else if (depth == 0 && t[k].Is("FROM")) from = k;
        }
        if (from < 0 || from + 1 >= t.Count || !t[from + 1].IsName) return;
        if (from + 2 < t.Count && !t[from + 2].Is("WHERE")) return;
        var set = new List<string>();
        var key = new List<string>();
        foreach (var item in SqliteRewriter.Split(t, a + 2, from))
        {
            if (item.Count == 0 || !item[0].IsName) continue;
            if (!(item.Count == 1 || (item.Count == 3 && item[1].Is("AS") && item[2].IsName) || (item.Count == 2 && item[1].IsName))) continue;
            string column = item[0].Sql(), alias = "\"" + item[^1].Text + "\"";
            set.Add($"{column} = NEW.{alias}");
            key.Add($"{column} IS OLD.{alias}");
        }
        if (set.Count == 0) return;
        using var cmd = _s.Connection.CreateCommand();
        cmd.CommandText = $"CREATE TRIGGER \"{t[2].Text}_update\" INSTEAD OF UPDATE ON {t[2].Sql()} FOR EACH ROW BEGIN " +
                          $"UPDATE {t[from + 1].Sql()} SET {string.Join(", ", set)} WHERE {string.Join(" AND ", key)}; END";
        cmd.ExecuteNonQuery();
    }

    // ---- SQLite ----

    SqliteCommand Command(List<Tok> toks, Dictionary<string, Variable> vars)
    {
        var rw = new SqliteRewriter(_s, name => vars.TryGetValue(name, out var v) && IsText(v.Type));
        toks = toks.Select(x => x.K == TK.Var && vars.TryGetValue(x.Text, out var v) && v.Table != null ? new Tok(TK.Word, v.Table, x.Space) : x).ToList();
        var cmd = _s.Connection.CreateCommand();
        cmd.CommandText = rw.Rewrite(toks);
        foreach (var name in toks.Where(x => x.K == TK.Var && !x.Text.StartsWith("@@")).Select(x => x.Text).Distinct(StringComparer.OrdinalIgnoreCase))
        {
            if (!vars.TryGetValue(name, out var v)) throw new TSqlError(137, $"Must declare the scalar variable \"{name}\".", 15);
            cmd.Parameters.AddWithValue(name, v.Value ?? DBNull.Value);
        }
        return cmd;
    }

    void Query(List<Tok> toks, Dictionary<string, Variable> vars, string first)
    {
        bool select = first == "SELECT" || first == "WITH";
        if (_s.FmtOnly && !select) return;
        using var cmd = Command(toks, vars);
        using var r = cmd.ExecuteReader();
        bool rows = false;
        do
        {
            if (r.FieldCount > 0) { rows = true; _sink.Result(Columns(r, out var data), data); }
        } while (r.NextResult());
        ushort cmdCode = first switch { "INSERT" => CmdInsert, "UPDATE" => CmdUpdate, "DELETE" => CmdDelete, "MERGE" => CmdUpdate, _ => 0 };
        if (!rows && cmdCode != 0 && !_s.NoCount) _sink.Done(cmdCode, r.RecordsAffected, true);
    }

    List<ColumnInfo> Columns(SqliteDataReader r, out List<object[]> data)
    {
        int n = r.FieldCount;
        System.Data.DataTable schema = null;
        try { schema = r.GetSchemaTable(); } catch { }
        var decl = new string[n];
        var names = new string[n];
        var bases = new (string Table, string Column, bool Key)[n];
        var tables = new Dictionary<string, Dictionary<string, string>>(StringComparer.OrdinalIgnoreCase);
        for (int i = 0; i < n; i++)
        {
            names[i] = r.GetName(i);
            if (schema == null) continue;
            var row = schema.Rows[i];
            // an expression without an alias has no name in SQL Server (SQLite names it by its text)
            if (row["IsExpression"] is true && UnnamedExpression.IsMatch(names[i])) names[i] = "";
            if (row["BaseTableName"] is string table && table.Length > 0 && row["BaseColumnName"] is string col)
            {
                decl[i] = DeclaredType(tables, row["BaseCatalogName"] as string ?? "main", table, col);
                bases[i] = (table, col, row["IsKey"] is true);
            }
        }
        data = new List<object[]>();
        if (!_s.FmtOnly)
            while (r.Read())
            {
                var vals = new object[n];
                for (int i = 0; i < n; i++) vals[i] = r.IsDBNull(i) ? null : r.GetValue(i);
                data.Add(vals);
            }
        var cols = new List<ColumnInfo>();
        for (int i = 0; i < n; i++)
        {
            int k = i;
            cols.Add(new ColumnInfo
            {
                Name = names[i], Type = PickType(decl[i], data.Select(v => v[k]).ToList()),
                BaseTable = bases[i].Table, BaseColumn = bases[i].Column, IsKey = bases[i].Key,
            });
        }
        return cols;
    }

    string DeclaredType(Dictionary<string, Dictionary<string, string>> cache, string schema, string table, string column)
    {
        string key = schema + "." + table;
        if (!cache.TryGetValue(key, out var cols))
        {
            cols = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            using var cmd = _s.Connection.CreateCommand();
            cmd.CommandText = $"SELECT name, type FROM pragma_table_info(@t, @s)";
            cmd.Parameters.AddWithValue("@t", table);
            cmd.Parameters.AddWithValue("@s", schema);
            using var r = cmd.ExecuteReader();
            while (r.Read()) cols[r.GetString(0)] = r.GetString(1);
            cache[key] = cols;
        }
        return cols.TryGetValue(column, out var t) && t.Length > 0 ? t.ToUpperInvariant() : null;
    }

    static TdsType PickType(string decl, List<object> values)
    {
        var t = decl == null ? null : FromDeclared(decl, values);
        if (t != null && values.All(t.Accepts)) return t;
        return Infer(values);
    }

    static TdsType FromDeclared(string d, List<object> values)
    {
        bool Long(int chars) => values.Any(v => v is string s && s.Length > chars || v is byte[] b && b.Length > chars * 2);
        if (d.Contains("CHAR") || d.Contains("TEXT") || d.Contains("XML") || d.Contains("UNIQUEIDENTIFIER") || d.Contains("SYSNAME") || d == "TIME")
            return TdsType.NVarChar(Long(4000));
        if (d.Contains("BIGINT")) return TdsType.Int(8);
        if (d.Contains("SMALLINT")) return TdsType.Int(2);
        if (d.Contains("TINYINT")) return TdsType.Int(1);
        if (d.Contains("INT")) return TdsType.Int(4);
        if (d.Contains("BIT")) return TdsType.Bit();
        if (d.Contains("MONEY")) return TdsType.Decimal(4);
        if (d.Contains("DECIMAL") || d.Contains("NUMERIC"))
        {
            int comma = d.IndexOf(',');
            int scale = comma > 0 && int.TryParse(d[(comma + 1)..].TrimEnd(')', ' '), out int s) ? s : 0;
            return TdsType.Decimal(scale);
        }
        if (d.Contains("FLOAT") || d.Contains("REAL") || d.Contains("DOUBLE")) return TdsType.Float();
        if (d.Contains("DATE") || d.Contains("TIME")) return TdsType.DateTime();
        if (d.Contains("BINARY") || d.Contains("IMAGE") || d.Contains("BLOB") || d.Contains("ROWVERSION")) return TdsType.VarBinary(Long(4000));
        return null;
    }

    static readonly System.Text.RegularExpressions.Regex UnnamedExpression = new(@"[()'+*/<>=-]|^[\d.]+$");
    static readonly System.Text.RegularExpressions.Regex IsoDateTime = new(@"^\d{4}-\d\d-\d\d( \d\d:\d\d:\d\d\.\d{3})?$");

    static TdsType Infer(List<object> values)
    {
        var nn = values.Where(v => v != null).ToList();
        if (nn.Count == 0) return TdsType.Int(4);
        if (nn.All(v => v is long)) return TdsType.Int(nn.All(v => (long)v is >= int.MinValue and <= int.MaxValue) ? 4 : 8);
        if (nn.All(v => v is long || v is double)) return TdsType.Float();
        if (nn.All(v => v is string s && IsoDateTime.IsMatch(s))) return TdsType.DateTime();
        if (nn.All(v => v is byte[])) return TdsType.VarBinary(nn.Any(v => ((byte[])v).Length > 8000));
        return TdsType.NVarChar(nn.Any(v => SqlValues.ToText(v).Length > 4000));
    }

    // ---- expressions and variables ----

    object Eval(List<Tok> expr, Dictionary<string, Variable> vars)
    {
        var toks = new List<Tok> { new(TK.Word, "SELECT") };
        toks.AddRange(expr);
        using var cmd = Command(toks, vars);
        using var r = cmd.ExecuteReader();
        return r.Read() && !r.IsDBNull(0) ? r.GetValue(0) : null;
    }

    bool Truth(List<Tok> cond, Dictionary<string, Variable> vars)
    {
        var toks = new List<Tok> { new(TK.Word, "CASE"), new(TK.Word, "WHEN"), new(TK.Op, "(") };
        toks.AddRange(cond);
        toks.AddRange(new[] { new Tok(TK.Op, ")"), new Tok(TK.Word, "THEN"), new Tok(TK.Num, "1"), new Tok(TK.Word, "ELSE"), new Tok(TK.Num, "0"), new Tok(TK.Word, "END") });
        return Convert.ToInt64(Eval(toks, vars), CultureInfo.InvariantCulture) == 1;
    }

    static Variable Var(Dictionary<string, Variable> vars, string name) =>
        vars.TryGetValue(name, out var v) ? v : throw new TSqlError(137, $"Must declare the scalar variable \"{name}\".", 15);

    static bool IsText(string type) => type != null && (type.Contains("CHAR") || type.Contains("TEXT") || type.Contains("SYSNAME"));

    static object Coerce(string type, object v)
    {
        if (v == null || v is DBNull) return null;
        if (string.IsNullOrEmpty(type)) return v;
        var r = SqlValues.Convert(type, v);
        return r is DBNull ? null : r;
    }

    static TSqlError Map(SqliteException e)
    {
        string m = e.Message.Replace("SQLite Error " + e.SqliteErrorCode + ": ", "").Trim('\'', ' ', '.');
        if (m.StartsWith("no such table: ")) return new TSqlError(208, $"Invalid object name '{m[15..]}'.");
        if (m.StartsWith("no such column: ")) return new TSqlError(207, $"Invalid column name '{m[16..]}'.");
        if (m.StartsWith("UNIQUE constraint failed") || m.StartsWith("PRIMARY KEY")) return new TSqlError(2627, $"Violation of PRIMARY KEY or UNIQUE KEY constraint. Cannot insert duplicate key ({m[(m.IndexOf(':') + 1)..].Trim()}).", 14);
        if (m.StartsWith("NOT NULL constraint failed: ")) return new TSqlError(515, $"Cannot insert the value NULL into column '{m[28..]}'; column does not allow nulls.");
        if (m.Contains("already exists")) return new TSqlError(2714, $"There is already an object named '{m.Split(' ')[1]}' in the database.");
        if (m.Contains("syntax error")) return new TSqlError(102, "Incorrect syntax: " + m, 15);
        return new TSqlError(50000, m);
    }
}

/// <summary>A parameter of an RPC request or of an EXEC.</summary>
sealed class RpcParam
{
    public string Name;        // with its '@', or null when given by position
    public TdsType Type;       // as the client sent it (null for EXEC arguments)
    public object Value;
    public bool Output, IsDefault;
}
