// Stand-in for SQL Server: rewrites one T-SQL statement into SQLite's dialect. Only the forms
// that the programs' SQL sends are handled: [names], N'...', dbo. and [db].[dbo]. prefixes, TOP n,
// COLLATE, ISNULL, GETDATE, LEFT/RIGHT, CONVERT/CAST, DATEADD-style date parts, SCOPE_IDENTITY and
// @@IDENTITY, OBJECT_ID, table hints, '+' joining strings, INFORMATION_SCHEMA views and the
// CREATE TABLE forms (IDENTITY, (MAX), CLUSTERED, ON [PRIMARY]), DELETE without FROM, INSERT without INTO.
namespace SqlServerStandIn;

sealed class SqliteRewriter
{
    static readonly HashSet<string> Schemas = new(StringComparer.OrdinalIgnoreCase) { "dbo", "sys", "guest" };
    static readonly HashSet<string> StringFunctions = new(StringComparer.OrdinalIgnoreCase)
    { "tsql_left", "tsql_right", "substring", "upper", "lower", "ltrim", "rtrim", "replace", "replicate", "space", "str" };
    static readonly HashSet<string> DateParts = new(StringComparer.OrdinalIgnoreCase)
    { "DATEADD", "DATEDIFF", "DATEPART", "DATENAME" };
    static readonly HashSet<string> TableHints = new(StringComparer.OrdinalIgnoreCase)
    { "NOLOCK", "READUNCOMMITTED", "UPDLOCK", "ROWLOCK", "HOLDLOCK", "READPAST", "TABLOCK", "TABLOCKX", "XLOCK", "PAGLOCK", "READCOMMITTED", "SERIALIZABLE", "REPEATABLEREAD", "NOWAIT" };

    static readonly HashSet<string> SysViews = new(StringComparer.OrdinalIgnoreCase) { "objects", "tables", "columns", "procedures", "views", "indexes" };

    readonly Session _db;
    readonly Func<string, bool> _isTextVariable;

    public SqliteRewriter(Session db, Func<string, bool> isTextVariable)
    {
        _db = db;
        _isTextVariable = isTextVariable;
    }

    public string Rewrite(List<Tok> toks)
    {
        var t = Names(toks);
        // DELETE a FROM t a WHERE ... becomes DELETE FROM t AS a WHERE ...
        if (t.Count > 4 && t[0].Is("DELETE") && t[1].IsName && !t[1].Is("FROM") && t[2].Is("FROM"))
        {
            int a = t.FindIndex(4, x => x.IsName && x.Text.Equals(t[1].Text, StringComparison.OrdinalIgnoreCase));
            if (a > 0 && !t[a - 1].Is("AS")) t.Insert(a, new Tok(TK.Word, "AS"));
            t.RemoveAt(1);
        }
        // INSERT ... OUTPUT inserted.c VALUES/SELECT ... becomes INSERT ... VALUES/SELECT ... RETURNING c
        int output = t.Count > 0 && t[0].Is("INSERT") ? t.FindIndex(x => x.Is("OUTPUT")) : -1;
        int source = output < 0 ? -1 : t.FindIndex(output, x => x.Is("VALUES") || x.Is("SELECT") || x.Is("DEFAULT"));
        if (source > 0)
        {
            var cols = t.GetRange(output + 1, source - output - 1).Where((x, k) => !x.Is("inserted") && !(x.IsOp(".") && t[output + k].Is("inserted"))).ToList();
            t = t.Take(output).Concat(t.Skip(source)).Append(new Tok(TK.Word, "RETURNING")).Concat(cols).ToList();
        }
        // T-SQL lets DELETE go without FROM and INSERT without INTO
        if (t.Count > 1 && t[0].Is("DELETE") && !t[1].Is("FROM")) t.Insert(1, new Tok(TK.Word, "FROM"));
        if (t.Count > 1 && t[0].Is("INSERT") && !t[1].Is("INTO")) t.Insert(1, new Tok(TK.Word, "INTO"));
        if (t.Count > 2 && t[0].Is("SELECT")) t = SelectInto(t);
        if (t.Count > 2 && t[0].Is("CREATE") && t[1].Is("TABLE")) t = CreateTable(t);
        else if (t.Count > 3 && t[0].Is("ALTER") && t[1].Is("TABLE") && t.Any(x => x.Is("ADD"))) t = AlterAdd(t);
        t = Functions(t);
        t = Concat(t);
        t = TopToLimit(t);
        return Tok.Join(t);
    }

    // ---- names: [db].[dbo].[t], dbo.t, INFORMATION_SCHEMA.X, #temp ----

    List<Tok> Names(List<Tok> toks)
    {
        var o = new List<Tok>();
        for (int i = 0; i < toks.Count; i++)
        {
            var t = toks[i];
            bool chain = (t.IsName && i + 1 < toks.Count && toks[i + 1].IsOp(".")) && !(i > 0 && toks[i - 1].IsOp("."));
            if (!chain) { o.Add(t); continue; }
            var parts = new List<Tok> { t };
            int j = i + 1;
            while (j < toks.Count && toks[j].IsOp("."))
            {
                if (j + 1 < toks.Count && (toks[j + 1].IsName || toks[j + 1].IsOp("*"))) { parts.Add(toks[j + 1]); j += 2; if (parts[^1].IsOp("*")) break; }
                else if (j + 1 < toks.Count && toks[j + 1].IsOp(".")) { parts.Add(null); j += 1; }
                else break;
            }
            i = j - 1;
            o.AddRange(Resolve(parts, t.Space));
        }
        return o;
    }

    static bool IsSchema(Tok p) => p == null || (p.IsName && Schemas.Contains(p.Text));
    static bool IsInfoSchema(Tok p) => p != null && p.IsName && p.Text.Equals("INFORMATION_SCHEMA", StringComparison.OrdinalIgnoreCase);

    IEnumerable<Tok> Resolve(List<Tok> p, bool space)
    {
        Tok db = null, obj; List<Tok> rest = new();
        if (p.Count == 2 && IsInfoSchema(p[0])) return new[] { new Tok(TK.Word, "information_schema_" + p[1].Text.ToLowerInvariant(), space) };
        if (p.Count == 3 && IsInfoSchema(p[1])) return new[] { new Tok(TK.Word, "information_schema_" + p[2].Text.ToLowerInvariant(), space) };
        if (p.Count == 2 && p[0] != null && p[0].Text.Equals("sys", StringComparison.OrdinalIgnoreCase) && SysViews.Contains(p[1].Text))
            return new[] { new Tok(TK.Word, "sys_" + p[1].Text.ToLowerInvariant(), space) };
        if (p.Count == 2 && IsSchema(p[0])) obj = p[1];
        else if (p.Count == 3 && IsSchema(p[1])) { db = p[0]; obj = p[2]; }
        else if (p.Count == 3 && IsSchema(p[0])) { obj = p[1]; rest.Add(p[2]); }
        else if (p.Count == 4 && IsSchema(p[2])) { db = p[1]; obj = p[3]; }
        else if (p.Count == 4 && IsSchema(p[1])) { db = p[0]; obj = p[2]; rest.Add(p[3]); }
        else return Dotted(p, space);

        var o = new List<Tok>();
        string alias = db == null ? null : _db.SchemaFor(db.Text, obj.Text);
        if (alias != null) { o.Add(new Tok(TK.QIdent, alias, space)); o.Add(new Tok(TK.Op, ".", false)); }
        o.Add(new Tok(obj.K, obj.Text, alias == null && space));
        foreach (var r in rest) { o.Add(new Tok(TK.Op, ".", false)); o.Add(new Tok(r.K, r.Text, false)); }
        return o;
    }

    static IEnumerable<Tok> Dotted(List<Tok> p, bool space)
    {
        for (int k = 0; k < p.Count; k++)
        {
            if (k > 0) yield return new Tok(TK.Op, ".", false);
            if (p[k] != null) yield return new Tok(p[k].K, p[k].Text, k == 0 && space);
        }
    }

    // ---- SELECT ... INTO t FROM ... becomes CREATE TABLE t AS SELECT ... FROM ... ----

    static List<Tok> SelectInto(List<Tok> t)
    {
        int depth = 0;
        for (int i = 1; i + 1 < t.Count; i++)
        {
            if (t[i].IsOp("(")) depth++;
            else if (t[i].IsOp(")")) depth--;
            else if (depth == 0 && t[i].Is("FROM")) return t;
            else if (depth == 0 && t[i].Is("INTO"))
            {
                int end = i + 2;
                while (end + 1 < t.Count && t[end].IsOp(".")) end += 2;
                var name = t.GetRange(i + 1, end - i - 1);
                var o = new List<Tok> { new(TK.Word, "CREATE") };
                if (name[^1].Text.StartsWith('#')) o.Add(new Tok(TK.Word, "TEMP"));
                o.Add(new Tok(TK.Word, "TABLE"));
                o.AddRange(name);
                o.Add(new Tok(TK.Word, "AS"));
                o.AddRange(t.Take(i));
                o.AddRange(t.Skip(end));
                return o;
            }
        }
        return t;
    }

    // ---- CREATE TABLE / ALTER TABLE ADD ----

    List<Tok> CreateTable(List<Tok> t)
    {
        var o = new List<Tok> { t[0] };
        int i = 2;
        if (t[2].Text.StartsWith('#')) o.Add(new Tok(TK.Word, "TEMP"));
        o.Add(t[1]);
        while (i < t.Count && !t[i].IsOp("(")) o.Add(t[i++]);
        if (i >= t.Count) return t;
        int close = Match(t, i);
        o.Add(t[i]);
        var defs = Split(t, i + 1, close);
        string identity = null;
        var cols = new List<List<Tok>>();
        foreach (var d in defs)
        {
            if (d.Count == 0) continue;
            if (d[0].Is("CONSTRAINT") || d[0].Is("PRIMARY") || d[0].Is("UNIQUE") || d[0].Is("FOREIGN") || d[0].Is("CHECK"))
                cols.Add(Constraint(d));
            else
            {
                var c = Column(d, out bool isIdentity);
                if (isIdentity) identity = d[0].Text;
                cols.Add(c);
            }
        }
        // a PRIMARY KEY constraint on the identity column repeats what the column already says
        cols.RemoveAll(c => identity != null && (c[0].Is("CONSTRAINT") || c[0].Is("PRIMARY")) && IsKeyOn(c, identity));
        for (int k = 0; k < cols.Count; k++)
        {
            if (k > 0) o.Add(new Tok(TK.Op, ",", false));
            o.AddRange(cols[k]);
        }
        o.Add(t[close]);
        // ON [PRIMARY], TEXTIMAGE_ON [PRIMARY], WITH (...) after the column list are storage options
        return o;
    }

    List<Tok> AlterAdd(List<Tok> t)
    {
        int add = t.FindIndex(x => x.Is("ADD"));
        var o = t.Take(add + 1).ToList();
        var defs = Split(t, add + 1, t.Count);
        for (int k = 0; k < defs.Count; k++)
        {
            if (k > 0) o.AddRange(t.Take(add + 1).Select(x => new Tok(x.K, x.Text, true)).Prepend(new Tok(TK.Op, ";", false)));
            if (k > 0 && defs[k].Count > 0) defs[k][0] = new Tok(defs[k][0].K, defs[k][0].Text, true); // "a INT,b INT": b follows the repeated ADD
            o.AddRange(defs[k].Count > 0 && defs[k][0].Is("CONSTRAINT") ? defs[k] : Column(defs[k], out _));
        }
        return o;
    }

    static bool IsKeyOn(List<Tok> c, string column)
    {
        int p = c.FindIndex(x => x.Is("PRIMARY"));
        int open = p < 0 ? -1 : c.FindIndex(p, x => x.IsOp("("));
        if (open < 0) return false;
        var names = c.Skip(open + 1).TakeWhile(x => !x.IsOp(")")).Where(x => x.IsName && !x.Is("ASC") && !x.Is("DESC")).ToList();
        return names.Count == 1 && names[0].Text.Equals(column, StringComparison.OrdinalIgnoreCase);
    }

    static List<Tok> Constraint(List<Tok> d) =>
        d.Where(x => !x.Is("CLUSTERED") && !x.Is("NONCLUSTERED")).ToList();

    static List<Tok> Column(List<Tok> d, out bool identity)
    {
        identity = false;
        var o = new List<Tok> { d[0] };
        int i = 1;
        // the type: one or more words, then an optional (n[,m]) or (MAX)
        int typeStart = o.Count;
        while (i < d.Count && d[i].IsName && !IsColumnKeyword(d[i])) { o.Add(new Tok(TK.Word, d[i].Text, d[i].Space)); i++; }
        bool text = o.Skip(typeStart).Any(x => x.Text.Contains("CHAR", StringComparison.OrdinalIgnoreCase) || x.Text.Contains("TEXT", StringComparison.OrdinalIgnoreCase) || x.Is("SYSNAME"));
        if (i < d.Count && d[i].IsOp("("))
        {
            int close = Match(d, i);
            if (!(close == i + 2 && d[i + 1].Is("MAX"))) o.AddRange(d.GetRange(i, close - i + 1));
            i = close + 1;
        }
        int typeEnd = o.Count;
        bool collate = false;
        for (; i < d.Count; i++)
        {
            var x = d[i];
            if (x.Is("IDENTITY"))
            {
                identity = true;
                if (i + 1 < d.Count && d[i + 1].IsOp("(")) i = Match(d, i + 1);
                continue;
            }
            if (x.Is("CLUSTERED") || x.Is("NONCLUSTERED") || x.Is("ROWGUIDCOL")) continue;
            if (x.Is("NOT") && i + 2 < d.Count && d[i + 1].Is("FOR") && d[i + 2].Is("REPLICATION")) { i += 2; continue; }
            if (x.Is("COLLATE")) collate = true;
            o.Add(x);
        }
        if (identity)
        {
            o.RemoveRange(typeStart, typeEnd - typeStart);
            o.Insert(typeStart, new Tok(TK.Word, "INTEGER"));
            o.Insert(typeStart + 1, new Tok(TK.Word, "PRIMARY"));
            o.Insert(typeStart + 2, new Tok(TK.Word, "KEY"));
            o.Insert(typeStart + 3, new Tok(TK.Word, "AUTOINCREMENT"));
            for (int k = typeStart + 4; k + 1 < o.Count; k++)
                if (o[k].Is("PRIMARY") && o[k + 1].Is("KEY")) { o.RemoveRange(k, 2); break; }
        }
        else if (text && !collate)
        {
            // SQL Server's default collation compares text without regard to case
            o.Insert(typeEnd, new Tok(TK.Word, "COLLATE"));
            o.Insert(typeEnd + 1, new Tok(TK.Word, "NOCASE"));
        }
        return o;
    }

    internal static bool IsColumnKeyword(Tok t) =>
        t.Is("NOT") || t.Is("NULL") || t.Is("IDENTITY") || t.Is("PRIMARY") || t.Is("DEFAULT") || t.Is("CONSTRAINT")
        || t.Is("UNIQUE") || t.Is("REFERENCES") || t.Is("CHECK") || t.Is("COLLATE") || t.Is("CLUSTERED") || t.Is("NONCLUSTERED")
        || t.Is("FOREIGN") || t.Is("ROWGUIDCOL");

    // ---- functions and keywords ----

    List<Tok> Functions(List<Tok> t)
    {
        var o = new List<Tok>();
        for (int i = 0; i < t.Count; i++)
        {
            var x = t[i];
            bool call = x.K == TK.Word && i + 1 < t.Count && t[i + 1].IsOp("(");
            if (x.K == TK.Var && x.Text.StartsWith("@@"))
            {
                switch (x.Text.ToUpperInvariant())
                {
                    case "@@IDENTITY": o.Add(new Tok(TK.Word, "last_insert_rowid()", x.Space)); continue;
                    case "@@ROWCOUNT": o.Add(new Tok(TK.Word, "changes()", x.Space)); continue;
                    case "@@ERROR": o.Add(new Tok(TK.Num, "0", x.Space)); continue;
                    case "@@TRANCOUNT": o.Add(new Tok(TK.Num, _db.TranCount.ToString(), x.Space)); continue;
                    case "@@SPID": o.Add(new Tok(TK.Num, "51", x.Space)); continue;
                    case "@@VERSION": o.Add(new Tok(TK.Str, "SQL Server stand-in on SQLite", x.Space)); continue;
                    // the version the login acknowledgement announces, 16.0.2000: major << 24 | minor << 16 | build
                    case "@@MICROSOFTVERSION": o.Add(new Tok(TK.Num, ((16 << 24) | 2000).ToString(), x.Space)); continue;
                }
            }
            if (x.Is("CURRENT_TIMESTAMP") && !call) { o.Add(new Tok(TK.Word, "getdate()", x.Space)); continue; }
            if (x.Is("COLLATE") && i + 1 < t.Count)
            {
                string name = t[i + 1].Text.ToUpperInvariant();
                o.Add(x);
                o.Add(new Tok(TK.Word, name.Contains("_CS") || name.Contains("_BIN") ? "BINARY" : "NOCASE"));
                i++;
                continue;
            }
            // table hints: WITH (NOLOCK) or (NOLOCK)
            if (x.Is("WITH") && i + 2 < t.Count && t[i + 1].IsOp("(") && TableHints.Contains(t[i + 2].Text)) { i = Match(t, i + 1); continue; }
            if (x.IsOp("(") && i + 1 < t.Count && t[i + 1].K == TK.Word && TableHints.Contains(t[i + 1].Text) && i > 0 && t[i - 1].IsName) { i = Match(t, i); continue; }
            if (!call) { o.Add(x); continue; }

            string fn = x.Text.ToUpperInvariant();
            int close = Match(t, i + 1);
            switch (fn)
            {
                case "ISNULL": o.Add(new Tok(TK.Word, "IFNULL", x.Space)); continue;
                case "GETDATE": case "SYSDATETIME": o.Add(new Tok(TK.Word, "getdate", x.Space)); continue;
                case "GETUTCDATE": case "SYSUTCDATETIME": o.Add(new Tok(TK.Word, "getutcdate", x.Space)); continue;
                case "LEFT": o.Add(new Tok(TK.Word, "tsql_left", x.Space)); continue;
                case "RIGHT": o.Add(new Tok(TK.Word, "tsql_right", x.Space)); continue;
                case "SCOPE_IDENTITY": o.Add(new Tok(TK.Word, "last_insert_rowid", x.Space)); continue;
                case "CONVERT":
                {
                    var args = Split(t, i + 2, close);
                    if (args.Count < 2) break;
                    o.Add(new Tok(TK.Word, "tsql_convert", x.Space));
                    o.Add(new Tok(TK.Op, "(", false));
                    o.Add(new Tok(TK.Str, TypeText(args[0]), false));
                    for (int k = 1; k < args.Count; k++) { o.Add(new Tok(TK.Op, ",", false)); o.AddRange(Functions(args[k])); }
                    o.Add(new Tok(TK.Op, ")", false));
                    i = close;
                    continue;
                }
                case "CAST":
                {
                    int asAt = -1, depth = 0;
                    for (int k = i + 2; k < close; k++)
                    {
                        if (t[k].IsOp("(")) depth++;
                        else if (t[k].IsOp(")")) depth--;
                        else if (depth == 0 && t[k].Is("AS")) asAt = k;
                    }
                    if (asAt < 0) break;
                    o.Add(new Tok(TK.Word, "tsql_convert", x.Space));
                    o.Add(new Tok(TK.Op, "(", false));
                    o.Add(new Tok(TK.Str, TypeText(t.GetRange(asAt + 1, close - asAt - 1)), false));
                    o.Add(new Tok(TK.Op, ",", false));
                    o.AddRange(Functions(t.GetRange(i + 2, asAt - i - 2)));
                    o.Add(new Tok(TK.Op, ")", false));
                    i = close;
                    continue;
                }
                case "OBJECT_ID":
                {
                    var args = Split(t, i + 2, close);
                    var q = new List<Tok>
                    {
                        new(TK.Op, "(", x.Space), new(TK.Word, "SELECT"), new(TK.Word, "id"), new(TK.Word, "FROM"), new(TK.Word, "sysobjects"),
                        new(TK.Word, "WHERE"), new(TK.Word, "name"), new(TK.Op, "="), new(TK.Word, "tsql_objname"), new(TK.Op, "(", false),
                    };
                    q.AddRange(Functions(args[0]));
                    q.Add(new Tok(TK.Op, ")", false));
                    if (args.Count > 1)
                    {
                        q.AddRange(new[] { new Tok(TK.Word, "AND"), new Tok(TK.Word, "xtype"), new Tok(TK.Op, "="), new Tok(TK.Word, "trim"), new Tok(TK.Op, "(", false) });
                        q.AddRange(Functions(args[1]));
                        q.Add(new Tok(TK.Op, ")", false));
                    }
                    q.Add(new Tok(TK.Op, ")", false));
                    o.AddRange(q);
                    i = close;
                    continue;
                }
                case "IDENT_CURRENT":
                {
                    var args = Split(t, i + 2, close);
                    o.AddRange(new[] { new Tok(TK.Op, "(", x.Space), new Tok(TK.Word, "SELECT"), new Tok(TK.Word, "seq"), new Tok(TK.Word, "FROM"),
                        new Tok(TK.Word, "sqlite_sequence"), new Tok(TK.Word, "WHERE"), new Tok(TK.Word, "name"), new Tok(TK.Op, "="),
                        new Tok(TK.Word, "tsql_objname"), new Tok(TK.Op, "(", false) });
                    o.AddRange(Functions(args[0]));
                    o.Add(new Tok(TK.Op, ")", false));
                    o.Add(new Tok(TK.Op, ")", false));
                    i = close;
                    continue;
                }
                case "COLUMNPROPERTY":
                {
                    // only the property 'AllowsNull': 1 or 0, NULL when the object has no such column
                    var args = Split(t, i + 2, close);
                    if (args.Count != 3 || args[2].Count != 1 || !args[2][0].Text.Equals("AllowsNull", StringComparison.OrdinalIgnoreCase)) break;
                    o.AddRange(TSqlLexer.Lex("(SELECT isnullable FROM syscolumns WHERE id = "));
                    o.AddRange(Functions(args[0]));
                    o.AddRange(TSqlLexer.Lex(" AND name COLLATE NOCASE = "));
                    o.AddRange(Functions(args[1]));
                    o.Add(new Tok(TK.Op, ")", false));
                    i = close;
                    continue;
                }
                case "COL_LENGTH":
                {
                    // the column's declared length (0 for types without one), NULL when the table has no such column;
                    // the table's id, not a procedure's of another schema with the same name
                    var args = Split(t, i + 2, close);
                    o.AddRange(TSqlLexer.Lex("(SELECT length FROM syscolumns WHERE id = (SELECT id FROM sysobjects WHERE xtype IN ('U', 'V') AND name = tsql_objname("));
                    o.AddRange(Functions(args[0]));
                    o.AddRange(TSqlLexer.Lex(")) AND name COLLATE NOCASE = "));
                    o.AddRange(Functions(args[1]));
                    o.Add(new Tok(TK.Op, ")", false));
                    i = close;
                    continue;
                }
                case "OBJECT_DEFINITION":
                {
                    // the text of the object of that id (sysobjects' ids): a procedure's or function's body as kept, a view's or trigger's SQL
                    o.AddRange(TSqlLexer.Lex($"(SELECT CAST(d AS TEXT) FROM (SELECT -rowid AS id, body AS d FROM main.{Session.ProcTable} UNION ALL SELECT -500000 - rowid, body FROM main.{Session.FuncTable} " +
                        "UNION ALL SELECT rowid, sql FROM main.sqlite_master WHERE type IN ('view', 'trigger')) WHERE id = "));
                    o.AddRange(Functions(t.GetRange(i + 2, close - i - 2)));
                    o.Add(new Tok(TK.Op, ")", false));
                    i = close;
                    continue;
                }
            }
            if (DateParts.Contains(fn) && i + 2 < t.Count && t[i + 2].K == TK.Word)
            {
                o.Add(x); o.Add(t[i + 1]);
                o.Add(new Tok(TK.Str, t[i + 2].Text, t[i + 2].Space));
                i += 2;
                continue;
            }
            o.Add(x);
        }
        return o;
    }

    internal static string TypeText(List<Tok> type) =>
        string.Concat(type.Select(x => x.K == TK.Op ? x.Text : x.Text.ToUpperInvariant())).Replace("(MAX)", "");

    // ---- '+' between strings becomes '||' ----

    List<Tok> Concat(List<Tok> t)
    {
        var o = new List<Tok>(t.Count);
        for (int i = 0; i < t.Count; i++)
        {
            var x = t[i];
            if (x.IsOp("+") && i > 0 && i + 1 < t.Count && (IsTextEnd(t, i - 1) || IsTextStart(t, i + 1)))
            {
                o.Add(new Tok(TK.Op, "||", x.Space));
                continue;
            }
            o.Add(x);
        }
        return o;
    }

    bool IsTextStart(List<Tok> t, int i)
    {
        var x = t[i];
        if (x.K == TK.Str) return true;
        if (x.K == TK.Var) return _isTextVariable(x.Text);
        if (x.K == TK.Word && i + 1 < t.Count && t[i + 1].IsOp("(")) return IsTextCall(t, i);
        return false;
    }

    bool IsTextEnd(List<Tok> t, int i)
    {
        var x = t[i];
        if (x.K == TK.Str) return true;
        if (x.K == TK.Var) return _isTextVariable(x.Text);
        if (!x.IsOp(")")) return false;
        int depth = 0;
        for (int k = i; k >= 0; k--)
        {
            if (t[k].IsOp(")")) depth++;
            else if (t[k].IsOp("(") && --depth == 0) return k > 0 && t[k - 1].K == TK.Word && IsTextCall(t, k - 1);
        }
        return false;
    }

    static bool IsTextCall(List<Tok> t, int i)
    {
        if (StringFunctions.Contains(t[i].Text)) return true;
        if (t[i].Is("IFNULL") || t[i].Is("COALESCE"))
            return Split(t, i + 2, Match(t, i + 1)).Any(a => a.Count == 1 && a[0].K == TK.Str);
        return t[i].Text.Equals("tsql_convert", StringComparison.OrdinalIgnoreCase) && i + 2 < t.Count && t[i + 2].K == TK.Str
               && (t[i + 2].Text.Contains("CHAR") || t[i + 2].Text.Contains("TEXT"));
    }

    // ---- SELECT TOP n ... becomes SELECT ... LIMIT n ----

    static List<Tok> TopToLimit(List<Tok> t)
    {
        if (!t.Any(x => x.Is("TOP"))) return t;
        var o = new List<Tok>();
        var pending = new Dictionary<int, List<Tok>>();
        int depth = 0;
        for (int i = 0; i < t.Count; i++)
        {
            var x = t[i];
            if (x.IsOp("(")) { depth++; o.Add(x); continue; }
            if (x.IsOp(")"))
            {
                if (pending.Remove(depth, out var lim)) { o.Add(new Tok(TK.Word, "LIMIT")); o.AddRange(lim); }
                depth--; o.Add(x); continue;
            }
            if (x.Is("TOP") && i > 0 && (t[i - 1].Is("SELECT") || t[i - 1].Is("DISTINCT") || t[i - 1].Is("ALL")))
            {
                List<Tok> lim;
                if (i + 1 < t.Count && t[i + 1].IsOp("(")) { int c = Match(t, i + 1); lim = t.GetRange(i + 1, c - i); i = c; }
                else { lim = new List<Tok> { t[i + 1] }; i++; }
                if (i + 1 < t.Count && t[i + 1].Is("PERCENT")) i++;
                if (i + 2 < t.Count && t[i + 1].Is("WITH") && t[i + 2].Is("TIES")) i += 2;
                pending[depth] = lim;
                continue;
            }
            o.Add(x);
        }
        if (pending.Remove(0, out var last)) { o.Add(new Tok(TK.Word, "LIMIT")); o.AddRange(last); }
        return o;
    }

    // ---- helpers ----

    /// <summary>Index of the ')' that closes the '(' at open.</summary>
    public static int Match(List<Tok> t, int open)
    {
        int depth = 0;
        for (int k = open; k < t.Count; k++)
        {
            if (t[k].IsOp("(")) depth++;
            else if (t[k].IsOp(")") && --depth == 0) return k;
        }
        throw new TSqlError(102, "Incorrect syntax near '('.");
    }

    /// <summary>The comma-separated parts of t[from..to) at the outer level.</summary>
    public static List<List<Tok>> Split(List<Tok> t, int from, int to)
    {
        var parts = new List<List<Tok>> { new() };
        int depth = 0;
        for (int k = from; k < to; k++)
        {
            if (t[k].IsOp("(")) depth++;
            else if (t[k].IsOp(")")) depth--;
            if (depth == 0 && t[k].IsOp(",")) { parts.Add(new List<Tok>()); continue; }
            parts[^1].Add(t[k]);
        }
        return parts;
    }
}
