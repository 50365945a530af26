// Stand-in for SQL Server: splits a script into batches at its GO lines, a T-SQL batch into
// statements (T-SQL needs no ';' between them), and reads the control statements that SQLite has no equivalent for: IF/ELSE, WHILE, BEGIN/END,
// BEGIN TRY/CATCH, DECLARE, SET @v, SELECT @v = ..., RETURN, EXEC, PRINT, RAISERROR and
// CREATE PROCEDURE. Everything else stays a statement for SQLite.
namespace SqlServerStandIn;

abstract class Stmt { }
sealed class SqlStmt : Stmt { public List<Tok> Toks; }
sealed class BlockStmt : Stmt { public List<Stmt> Body = new(); }
sealed class IfStmt : Stmt { public List<Tok> Cond; public Stmt Then, Else; }
sealed class WhileStmt : Stmt { public List<Tok> Cond; public Stmt Body; }
sealed class TryStmt : Stmt { public BlockStmt Try, Catch; }
sealed class DeclareStmt : Stmt { public List<(string Name, string Type, List<Tok> Init)> Vars = new(); }
sealed class SetVarStmt : Stmt { public string Name, Op; public List<Tok> Expr; }
sealed class SetOptionStmt : Stmt { public List<Tok> Toks; }
sealed class SelectAssignStmt : Stmt { public List<(string Var, List<Tok> Expr)> Items = new(); public List<Tok> Rest; }
sealed class ReturnStmt : Stmt { public List<Tok> Expr; }
sealed class BreakStmt : Stmt { public bool Continue; }
sealed class PrintStmt : Stmt { public List<Tok> Expr; }
sealed class RaiseStmt : Stmt { public List<List<Tok>> Args; public bool Throw; }
sealed class ExecStmt : Stmt
{
    public string ReturnVar;
    public string Name;                 // procedure name, or null for EXEC (<sql>)
    public List<Tok> Dynamic;
    public List<(string Name, List<Tok> Value, bool Output)> Args = new();
}
sealed class CreateProcStmt : Stmt { public string Name; public string Params, Body; public bool Alter; }
sealed class CreateFuncStmt : Stmt { public string Name; public string Params, Returns, Body; public bool Alter; }

static class TSqlParser
{
    static readonly HashSet<string> Starters = new(StringComparer.OrdinalIgnoreCase)
    {
        "SELECT", "INSERT", "UPDATE", "DELETE", "SET", "DECLARE", "IF", "WHILE", "BEGIN", "RETURN", "EXEC", "EXECUTE",
        "PRINT", "RAISERROR", "THROW", "CREATE", "DROP", "ALTER", "TRUNCATE", "USE", "COMMIT", "ROLLBACK", "MERGE",
        "BREAK", "CONTINUE", "WITH", "END", "ELSE",
    };

    /// <summary>The batches of a script: a line holding only GO (any case) ends one, as client tools split scripts.</summary>
    public static string[] Batches(string script) =>
        System.Text.RegularExpressions.Regex.Split(script, @"^\s*GO\s*$", System.Text.RegularExpressions.RegexOptions.Multiline | System.Text.RegularExpressions.RegexOptions.IgnoreCase);

    public static List<Stmt> Parse(string src)
    {
        var toks = TSqlLexer.Lex(src);
        var list = new List<Stmt>();
        int i = 0;
        while (true)
        {
            while (i < toks.Count && toks[i].IsOp(";")) i++;
            if (i >= toks.Count) break;
            list.Add(Statement(toks, ref i, src));
        }
        return list;
    }

    static Stmt Statement(List<Tok> t, ref int i, string src)
    {
        while (i < t.Count && t[i].IsOp(";")) i++;
        if (i >= t.Count) throw new TSqlError(102, "Incorrect syntax near the end of the batch.");
        var x = t[i];
        if (x.Is("IF"))
        {
            i++;
            var s = new IfStmt { Cond = Expr(t, ref i) };
            s.Then = Statement(t, ref i, src);
            int j = i;
            while (j < t.Count && t[j].IsOp(";")) j++;
            if (j < t.Count && t[j].Is("ELSE")) { i = j + 1; s.Else = Statement(t, ref i, src); }
            return s;
        }
        if (x.Is("WHILE"))
        {
            i++;
            var s = new WhileStmt { Cond = Expr(t, ref i) };
            s.Body = Statement(t, ref i, src);
            return s;
        }
        if (x.Is("BEGIN"))
        {
            if (i + 1 < t.Count && (t[i + 1].Is("TRAN") || t[i + 1].Is("TRANSACTION") || t[i + 1].Is("DISTRIBUTED")))
                return Plain(t, ref i, "BEGIN");
            if (i + 1 < t.Count && t[i + 1].Is("TRY"))
            {
                i += 2;
                var s = new TryStmt { Try = Block(t, ref i, src, "TRY") };
                if (!(i + 1 < t.Count && t[i].Is("BEGIN") && t[i + 1].Is("CATCH"))) throw new TSqlError(102, "Incorrect syntax: END TRY must be followed by BEGIN CATCH.");
                i += 2;
                s.Catch = Block(t, ref i, src, "CATCH");
                return s;
            }
            i++;
            return Block(t, ref i, src, null);
        }
        if (x.Is("DECLARE"))
        {
            i++;
            var s = new DeclareStmt();
            while (i < t.Count)
            {
                if (t[i].K != TK.Var) throw new TSqlError(102, $"Incorrect syntax near '{t[i]}'.");
                string name = t[i++].Text;
                if (i < t.Count && t[i].Is("AS")) i++;
                int typeStart = i, depth = 0;
                while (i < t.Count && (depth > 0 || !(t[i].IsOp("=") || t[i].IsOp(",") || t[i].IsOp(";") || (t[i].K == TK.Word && Starters.Contains(t[i].Text) && i > typeStart))))
                {
                    if (t[i].IsOp("(")) depth++;
                    if (t[i].IsOp(")")) depth--;
                    i++;
                }
                string type = string.Concat(t.GetRange(typeStart, i - typeStart).Select(k => k.Text)).ToUpperInvariant();
                if (type.StartsWith("TABLE")) throw new TSqlError(50000, "Table variables are not supported by the SQL Server stand-in.");
                List<Tok> init = null;
                if (i < t.Count && t[i].IsOp("=")) { i++; init = Expr(t, ref i, stopAtComma: true); }
                s.Vars.Add((name, type, init));
                if (i < t.Count && t[i].IsOp(",")) { i++; continue; }
                break;
            }
            return s;
        }
        if (x.Is("SET") && i + 1 < t.Count && t[i + 1].K == TK.Var && i + 2 < t.Count && t[i + 2].K == TK.Op)
        {
            var s = new SetVarStmt { Name = t[i + 1].Text, Op = t[i + 2].Text };
            i += 3;
            s.Expr = Expr(t, ref i);
            return s;
        }
        if (x.Is("SET"))
        {
            int st = i++;
            while (i < t.Count && !t[i].IsOp(";") && !(t[i].K == TK.Word && Starters.Contains(t[i].Text))) i++;
            return new SetOptionStmt { Toks = t.GetRange(st, i - st) };
        }
        if (x.Is("SELECT") && IsAssignment(t, i)) return SelectAssign(t, ref i);
        if (x.Is("RETURN"))
        {
            i++;
            return new ReturnStmt { Expr = EndOfStatement(t, i) ? null : Expr(t, ref i) };
        }
        if (x.Is("BREAK") || x.Is("CONTINUE")) { i++; return new BreakStmt { Continue = x.Is("CONTINUE") }; }
        if (x.Is("PRINT")) { i++; return new PrintStmt { Expr = Expr(t, ref i) }; }
        if (x.Is("RAISERROR"))
        {
            i++;
            int close = SqliteRewriter.Match(t, i);
            var s = new RaiseStmt { Args = SqliteRewriter.Split(t, i + 1, close) };
            i = close + 1;
            if (i < t.Count && t[i].Is("WITH")) { i++; while (i < t.Count && (t[i].K == TK.Word && !Starters.Contains(t[i].Text) || t[i].IsOp(","))) i++; }
            return s;
        }
        if (x.Is("THROW"))
        {
            i++;
            int st = i;
            var e = EndOfStatement(t, i) ? new List<Tok>() : Expr(t, ref i);
            return new RaiseStmt { Args = e.Count == 0 ? new() : SqliteRewriter.Split(e, 0, e.Count), Throw = true };
        }
        if (x.Is("EXEC") || x.Is("EXECUTE")) return Exec(t, ref i);
        if ((x.Is("CREATE") || x.Is("ALTER")) && i + 1 < t.Count && (t[i + 1].Is("PROCEDURE") || t[i + 1].Is("PROC")
            || (t[i + 1].Is("OR") && i + 3 < t.Count && (t[i + 3].Is("PROCEDURE") || t[i + 3].Is("PROC")))))
            return CreateProc(t, ref i, src);
        if ((x.Is("CREATE") || x.Is("ALTER")) && i + 1 < t.Count && t[i + 1].Is("FUNCTION") && IsScalarFunction(t, i))
            return CreateFunc(t, ref i, src);
        return Plain(t, ref i, x.Text.ToUpperInvariant());
    }

    static BlockStmt Block(List<Tok> t, ref int i, string src, string kind)
    {
        var b = new BlockStmt();
        while (true)
        {
            while (i < t.Count && t[i].IsOp(";")) i++;
            if (i >= t.Count) throw new TSqlError(102, "Incorrect syntax: missing END.");
            if (t[i].Is("END"))
            {
                i++;
                if (kind != null && i < t.Count && t[i].Is(kind)) i++;
                return b;
            }
            b.Body.Add(Statement(t, ref i, src));
        }
    }

    static bool IsAssignment(List<Tok> t, int i)
    {
        int k = i + 1;
        if (k < t.Count && t[k].Is("TOP")) k += t[k + 1].IsOp("(") ? SqliteRewriter.Match(t, k + 1) - k + 1 : 2;
        return k + 1 < t.Count && t[k].K == TK.Var && !t[k].Text.StartsWith("@@") && t[k + 1].IsOp("=");
    }

    static Stmt SelectAssign(List<Tok> t, ref int i)
    {
        var s = new SelectAssignStmt();
        var head = new List<Tok> { t[i++] };
        if (t[i].Is("TOP"))
        {
            int end = t[i + 1].IsOp("(") ? SqliteRewriter.Match(t, i + 1) : i + 1;
            head.AddRange(t.GetRange(i, end - i + 1));
            i = end + 1;
        }
        while (true)
        {
            string v = t[i].Text;
            i += 2;
            int st = i, depth = 0, cases = 0;
            for (; i < t.Count; i++)
            {
                var x = t[i];
                if (x.IsOp("(")) depth++;
                else if (x.IsOp(")")) depth--;
                else if (x.Is("CASE")) cases++;
                else if (x.Is("END") && cases > 0) { cases--; continue; }
                if (depth > 0 || cases > 0) continue;
                if (x.IsOp(",") || x.IsOp(";") || x.Is("FROM") || x.Is("WHERE") || x.Is("ORDER") || x.Is("GROUP") || x.Is("HAVING") || x.Is("UNION")
                    || (x.K == TK.Word && Starters.Contains(x.Text))) break;
            }
            s.Items.Add((v, t.GetRange(st, i - st)));
            if (i < t.Count && t[i].IsOp(",")) { i++; continue; }
            break;
        }
        var rest = new List<Tok>();
        if (i < t.Count && !t[i].IsOp(";") && !(t[i].K == TK.Word && Starters.Contains(t[i].Text)))
        {
            int st = i;
            Skip(t, ref i, "SELECT");
            rest = t.GetRange(st, i - st);
        }
        s.Rest = head.Concat(rest).ToList();
        return s;
    }

    static Stmt Exec(List<Tok> t, ref int i)
    {
        var s = new ExecStmt();
        i++;
        if (i < t.Count && t[i].IsOp("("))
        {
            int close = SqliteRewriter.Match(t, i);
            s.Dynamic = t.GetRange(i + 1, close - i - 1);
            i = close + 1;
            return s;
        }
        if (i + 1 < t.Count && t[i].K == TK.Var && t[i + 1].IsOp("=")) { s.ReturnVar = t[i].Text; i += 2; }
        var name = new List<string>();
        while (i < t.Count && (t[i].IsName || t[i].IsOp(".")))
        {
            if (t[i].IsName) name.Add(t[i].Text);
            i++;
            if (i < t.Count && !t[i].IsOp(".") && t[i - 1].IsName) break;
        }
        if (name.Count == 0 && i < t.Count && t[i].K == TK.Var) { s.Dynamic = new List<Tok> { t[i++] }; return s; }
        s.Name = name[^1];
        if (EndOfStatement(t, i)) return s;
        var args = Expr(t, ref i);
        foreach (var a in SqliteRewriter.Split(args, 0, args.Count))
        {
            string pname = null;
            var v = a;
            if (v.Count >= 2 && v[0].K == TK.Var && v[1].IsOp("=")) { pname = v[0].Text; v = v.Skip(2).ToList(); }
            bool output = v.Count > 1 && (v[^1].Is("OUTPUT") || v[^1].Is("OUT"));
            if (output) v = v.Take(v.Count - 1).ToList();
            s.Args.Add((pname, v, output));
        }
        return s;
    }

    static Stmt CreateProc(List<Tok> t, ref int i, string src)
    {
        var s = new CreateProcStmt { Alter = t[i].Is("ALTER") || t[i + 1].Is("OR") };
        i += t[i + 1].Is("OR") ? 4 : 2;
        var name = new List<string>();
        while (i < t.Count && (t[i].IsName || t[i].IsOp(".")))
        {
            if (t[i].IsName) name.Add(t[i].Text);
            i++;
            if (i < t.Count && !t[i].IsOp(".") && t[i - 1].IsName) break;
        }
        s.Name = name[^1];
        int ps = i;
        while (i < t.Count && !t[i].Is("AS")) i++;
        if (i >= t.Count) throw new TSqlError(102, "Incorrect syntax: CREATE PROCEDURE needs AS.");
        var p = t.GetRange(ps, i - ps);
        if (p.Count > 1 && p[0].IsOp("(") && p[^1].IsOp(")")) p = p.GetRange(1, p.Count - 2);
        // the parameter text as written, up to the end of its last token
        s.Params = src.Substring(p.Count == 0 ? 0 : p[0].Pos, p.Count == 0 ? 0 : TokenEnd(src, p[^1]) - p[0].Pos);
        i++;
        s.Body = i < t.Count ? src[t[i].Pos..] : "";
        i = t.Count;
        return s;
    }

    /// <summary>A scalar function: RETURNS names a type, not TABLE or @table TABLE.</summary>
    static bool IsScalarFunction(List<Tok> t, int i)
    {
        int r = t.FindIndex(i, x => x.Is("RETURNS"));
        return r > 0 && r + 1 < t.Count && !t[r + 1].Is("TABLE") && t[r + 1].K != TK.Var;
    }

    static Stmt CreateFunc(List<Tok> t, ref int i, string src)
    {
        var s = new CreateFuncStmt { Alter = t[i].Is("ALTER") };
        i += 2;
        while (i + 1 < t.Count && t[i + 1].IsOp(".")) i += 2;
        s.Name = t[i++].Text;
        int open = i, depth = 0;
        do
        {
            if (t[i].IsOp("(")) depth++;
            else if (t[i].IsOp(")")) depth--;
            i++;
        } while (i < t.Count && depth > 0);
        s.Params = i - open > 2 ? src.Substring(t[open + 1].Pos, TokenEnd(src, t[i - 2]) - t[open + 1].Pos) : "";
        i++;   // RETURNS
        int rs = i;
        while (i < t.Count && !t[i].Is("AS") && !t[i].Is("BEGIN")) i++;
        s.Returns = string.Concat(t.GetRange(rs, i - rs).Select(k => k.Text)).ToUpperInvariant();
        if (i < t.Count && t[i].Is("AS")) i++;
        s.Body = i < t.Count ? src[t[i].Pos..] : "";
        i = t.Count;
        return s;
    }

    static int TokenEnd(string src, Tok last)
    {
        // lex from the token's start and take the length of the first token found
        var one = TSqlLexer.Lex(src[last.Pos..]);
        return one.Count > 1 ? last.Pos + one[1].Pos : src.Length;
    }

    static Stmt Plain(List<Tok> t, ref int i, string first)
    {
        int st = i;
        i++;
        if (first == "BEGIN" || first == "COMMIT" || first == "ROLLBACK")
        {
            while (i < t.Count && (t[i].Is("TRAN") || t[i].Is("TRANSACTION") || t[i].Is("WORK") || t[i].Is("DISTRIBUTED"))) i++;
            if (i < t.Count && (t[i].K == TK.Var || (t[i].K == TK.Word && !Starters.Contains(t[i].Text)))) i++;
            return new SqlStmt { Toks = t.GetRange(st, i - st) };
        }
        if (first == "USE") { i++; return new SqlStmt { Toks = t.GetRange(st, 2) }; }
        if ((first == "CREATE" || first == "ALTER") && i < t.Count && (t[i].Is("VIEW") || t[i].Is("FUNCTION") || t[i].Is("TRIGGER")))
        {
            // these take the rest of the batch, as in SQL Server
            i = t.Count;
            return new SqlStmt { Toks = t.GetRange(st, i - st) };
        }
        Skip(t, ref i, first);
        return new SqlStmt { Toks = t.GetRange(st, i - st) };
    }

    /// <summary>Moves past the rest of a plain statement whose first word was `first`.</summary>
    static void Skip(List<Tok> t, ref int i, string first)
    {
        int depth = 0, cases = 0;
        bool selectSeen = first == "SELECT", setSeen = false, valuesSeen = false;
        for (; i < t.Count; i++)
        {
            var x = t[i];
            if (x.IsOp("(")) { depth++; continue; }
            if (x.IsOp(")")) { depth--; continue; }
            if (x.Is("CASE")) { cases++; continue; }
            if (x.Is("END") && cases > 0) { cases--; continue; }
            if (depth > 0) continue;
            if (x.IsOp(";")) return;
            if (x.K != TK.Word || !Starters.Contains(x.Text)) { if (x.Is("VALUES")) valuesSeen = true; continue; }
            var prev = i > 0 ? t[i - 1] : null;
            if (x.Is("END") || x.Is("ELSE")) { if (cases > 0) continue; return; }
            if (x.Is("SELECT"))
            {
                if (prev != null && (prev.Is("UNION") || prev.Is("ALL") || prev.Is("EXCEPT") || prev.Is("INTERSECT"))) continue;
                if ((first == "INSERT" || first == "WITH") && !selectSeen && !valuesSeen) { selectSeen = true; continue; }
                return;
            }
            if (x.Is("SET") && ((first == "UPDATE" && !setSeen) || first == "MERGE" || (prev != null && prev.Is("UPDATE")))) { setSeen = true; continue; }
            if ((x.Is("INSERT") || x.Is("UPDATE") || x.Is("DELETE")) && prev != null && (prev.Is("THEN") || prev.Is("ON") || prev.Is("FOR") || prev.Is("OF") || prev.IsOp(","))) continue;
            if ((x.Is("DROP") || x.Is("ALTER")) && first == "ALTER") continue;
            if (x.Is("WITH") && i + 1 < t.Count && t[i + 1].IsOp("(")) continue;
            if ((x.Is("INSERT") || x.Is("UPDATE") || x.Is("DELETE") || x.Is("SELECT")) && first == "WITH" && !selectSeen) { selectSeen = true; continue; }
            if (x.Is("SET") && first == "DELETE") return;
            return;
        }
    }

    static bool EndOfStatement(List<Tok> t, int i) =>
        i >= t.Count || t[i].IsOp(";") || (t[i].K == TK.Word && Starters.Contains(t[i].Text));

    /// <summary>An expression: up to ';', a statement keyword at the outer level, or (optionally) a comma.</summary>
    static List<Tok> Expr(List<Tok> t, ref int i, bool stopAtComma = false)
    {
        int st = i, depth = 0, cases = 0;
        for (; i < t.Count; i++)
        {
            var x = t[i];
            if (x.IsOp("(")) { depth++; continue; }
            if (x.IsOp(")")) { depth--; continue; }
            if (x.Is("CASE")) { cases++; continue; }
            if (x.Is("END") && cases > 0) { cases--; continue; }
            if (x.Is("ELSE") && cases > 0) continue;
            if (depth > 0) continue;
            if (x.IsOp(";") || (stopAtComma && x.IsOp(","))) break;
            if (x.K == TK.Word && Starters.Contains(x.Text) && i > st) break;
        }
        return t.GetRange(st, i - st);
    }
}
