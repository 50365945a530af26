// Stand-in for SQL Server: splits T-SQL text into tokens (names, [quoted] names, 'strings',
// N'strings', numbers, @variables, operators); comments are dropped.
using System.Text;

namespace SqlServerStandIn;

enum TK { Word, QIdent, Str, Num, Var, Op }

sealed class Tok
{
    public TK K;
    public string Text;   // as written (Word, Num, Var, Op) or the unquoted value (QIdent, Str)
    public bool Space;    // whitespace before it
    public bool Unicode;  // N'...'
    public int Pos;       // offset of the token in the source text
    public Tok(TK k, string text, bool space = true) { K = k; Text = text; Space = space; }

    public bool Is(string word) => (K == TK.Word) && Text.Equals(word, StringComparison.OrdinalIgnoreCase);
    public bool IsOp(string op) => K == TK.Op && Text == op;
    public bool IsName => K == TK.Word || K == TK.QIdent;
    public override string ToString() => Sql();

    /// <summary>The token as SQLite reads it.</summary>
    public string Sql() => K switch
    {
        TK.QIdent => "\"" + Text.Replace("\"", "\"\"") + "\"",
        TK.Str => "'" + Text.Replace("'", "''") + "'",
        TK.Word when Text.StartsWith('#') => "\"" + Text + "\"",
        TK.Num when Text.StartsWith("0x", StringComparison.OrdinalIgnoreCase) => "X'" + (Text.Length % 2 == 1 ? "0" : "") + Text[2..] + "'",
        _ => Text,
    };

    public static string Join(IEnumerable<Tok> toks)
    {
        var sb = new StringBuilder();
        foreach (var t in toks)
        {
            if (sb.Length > 0 && t.Space) sb.Append(' ');
            sb.Append(t.Sql());
        }
        return sb.ToString();
    }
}

static class TSqlLexer
{
    public static List<Tok> Lex(string s)
    {
        var list = new List<Tok>();
        int i = 0, n = s.Length;
        bool space = true;
        while (i < n)
        {
            char c = s[i];
            if (char.IsWhiteSpace(c)) { space = true; i++; continue; }
            if (c == '-' && i + 1 < n && s[i + 1] == '-')
            {
                while (i < n && s[i] != '\n') i++;
                space = true; continue;
            }
            if (c == '/' && i + 1 < n && s[i + 1] == '*')
            {
                int depth = 0;
                while (i < n)
                {
                    if (s[i] == '/' && i + 1 < n && s[i + 1] == '*') { depth++; i += 2; }
                    else if (s[i] == '*' && i + 1 < n && s[i + 1] == '/') { depth--; i += 2; if (depth == 0) break; }
                    else i++;
                }
                space = true; continue;
            }
            Tok t;
            int start = i;
            if (c == '\'' || ((c == 'N' || c == 'n') && i + 1 < n && s[i + 1] == '\''))
            {
                bool uni = c != '\'';
                if (uni) i++;
                t = new Tok(TK.Str, Quoted(s, ref i, '\'', '\'')) { Unicode = uni };
            }
            else if (c == '[') t = new Tok(TK.QIdent, Quoted(s, ref i, '[', ']'));
            else if (c == '"') t = new Tok(TK.QIdent, Quoted(s, ref i, '"', '"'));
            else if (c == '@')
            {
                int st = i++;
                while (i < n && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '@' || s[i] == '#' || s[i] == '$')) i++;
                t = new Tok(TK.Var, s[st..i]);
            }
            else if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(s[i + 1])))
            {
                int st = i;
                if (c == '0' && i + 1 < n && (s[i + 1] == 'x' || s[i + 1] == 'X'))
                {
                    i += 2;
                    while (i < n && Uri.IsHexDigit(s[i])) i++;
                }
                else
                {
                    while (i < n && (char.IsDigit(s[i]) || s[i] == '.')) i++;
                    if (i < n && (s[i] == 'e' || s[i] == 'E') && i + 1 < n && (char.IsDigit(s[i + 1]) || ((s[i + 1] == '-' || s[i + 1] == '+') && i + 2 < n && char.IsDigit(s[i + 2]))))
                    {
                        i += 2;
                        while (i < n && char.IsDigit(s[i])) i++;
                    }
                }
                t = new Tok(TK.Num, s[st..i]);
            }
            else if (char.IsLetter(c) || c == '_' || c == '#')
            {
                int st = i;
                while (i < n && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '#' || s[i] == '$' || s[i] == '@')) i++;
                t = new Tok(TK.Word, s[st..i]);
            }
            else
            {
                string two = i + 1 < n ? s.Substring(i, 2) : "";
                if (two is "<=" or ">=" or "<>" or "!=" or "!<" or "!>" or "||" or "+=" or "-=" or "*=" or "/=" or "::")
                { t = new Tok(TK.Op, two); i += 2; }
                else { t = new Tok(TK.Op, c.ToString()); i++; }
            }
            t.Space = space;
            t.Pos = start;
            space = false;
            list.Add(t);
        }
        return list;
    }

    static string Quoted(string s, ref int i, char open, char close)
    {
        var sb = new StringBuilder();
        i++; // opening quote
        while (i < s.Length)
        {
            if (s[i] == close)
            {
                if (i + 1 < s.Length && s[i + 1] == close) { sb.Append(close); i += 2; continue; }
                i++;
                return sb.ToString();
            }
            sb.Append(s[i++]);
        }
        throw new TSqlError(105, $"Unclosed quotation mark after the character string '{sb}'.");
    }
}
