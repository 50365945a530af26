// Stand-in for SQL Server: value conversions between T-SQL types and SQLite's storage classes,
// and the T-SQL functions that the programs' SQL calls, registered as SQLite functions.
using System.Globalization;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

static class SqlValues
{
    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
    public const string DateFormat = "yyyy-MM-dd HH:mm:ss.fff";

    /// <summary>The session's SET DATEFORMAT (mdy for us_english), used to read dates written as text.</summary>
    [ThreadStatic] public static string DayOrder;

    /// <summary>A .NET value as SQLite stores it: long, double, string, byte[] or DBNull.</summary>
    public static object ToSqlite(object v) => v switch
    {
        null or DBNull => DBNull.Value,
        bool b => b ? 1L : 0L,
        byte or short or int or long => System.Convert.ToInt64(v, Inv),
        float or double => System.Convert.ToDouble(v, Inv),
        decimal d when d == decimal.Truncate(d) && d >= long.MinValue && d <= long.MaxValue => (long)d, // 1, not 1.0, in a text column
        decimal d => (double)d,
        DateTime dt => dt.ToString(DateFormat, Inv),
        TimeSpan ts => ts.ToString(@"hh\:mm\:ss", Inv),
        Guid g => g.ToString().ToUpperInvariant(),
        _ => v,
    };

    public static string ToText(object v) => v switch
    {
        null or DBNull => null,
        string s => s,
        double d => d.ToString("0.###############", Inv),
        float f => f.ToString("0.#######", Inv),
        decimal m => m.ToString(Inv),
        DateTime dt => dt.ToString(DateFormat, Inv),
        bool b => b ? "1" : "0",
        byte[] bytes => System.Text.Encoding.Unicode.GetString(bytes),
        Guid g => g.ToString().ToUpperInvariant(),
        IFormattable f => f.ToString(null, Inv),
        _ => v.ToString(),
    };

    public static DateTime ParseDate(string s)
    {
        if (TryParseDate(s, out var d)) return d;
        throw new TSqlError(241, "Conversion failed when converting date and/or time from character string.");
    }

    static readonly string[] IsoFormats =
    {
        "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss.FFFFFFF",
        "yyyy-MM-ddTHH:mm:ss", "yyyyMMdd", "yyyyMMdd HH:mm:ss", "yyyyMMdd HH:mm:ss.FFF", "yyyy/MM/dd", "yyyy/MM/dd HH:mm:ss",
    };

    public static bool TryParseDate(string s, out DateTime d)
    {
        s = s?.Trim();
        d = default;
        if (string.IsNullOrEmpty(s)) return false;
        if (DateTime.TryParseExact(s, IsoFormats, Inv, DateTimeStyles.None, out d)) return true;
        string order = DayOrder ?? "mdy";
        string day = order == "dmy" ? "dd/MM/yyyy" : order == "ymd" ? "yyyy/MM/dd" : "MM/dd/yyyy";
        var formats = new[] { day, day + " HH:mm:ss", day + " HH:mm:ss.FFF", day + " HH:mm", day.Replace('/', '-'), day.Replace('/', '.'), day + " h:mm:ss tt" };
        var loose = formats.Concat(formats.Select(f => f.Replace("dd", "d").Replace("MM", "M"))).ToArray();
        return DateTime.TryParseExact(s, loose, Inv, DateTimeStyles.None, out d)
            || DateTime.TryParse(s, Inv, DateTimeStyles.None, out d);
    }

    static DateTime ToDate(object v) => v switch
    {
        DateTime dt => dt,
        long l => new DateTime(1900, 1, 1).AddDays(l),
        double x => new DateTime(1900, 1, 1).AddDays(x),
        _ => ParseDate(ToText(v)),
    };

    /// <summary>CONVERT(type, value[, style]) and CAST(value AS type); the result as SQLite stores it.</summary>
    public static object Convert(string type, object v, long? style = null)
    {
        if (v == null || v is DBNull) return DBNull.Value;
        type = type.ToUpperInvariant().Replace(" ", "");
        string baseType = type.Split('(')[0];
        int? len = null, scale = null;
        if (type.Contains('('))
        {
            var nums = type[(type.IndexOf('(') + 1)..].TrimEnd(')').Split(',');
            if (int.TryParse(nums[0], out int a)) len = a;
            if (nums.Length > 1 && int.TryParse(nums[1], out int b)) scale = b;
        }
        switch (baseType)
        {
            case "INT": case "INTEGER": case "BIGINT": case "SMALLINT": case "TINYINT":
                if (v is string si)
                {
                    if (long.TryParse(si.Trim(), NumberStyles.Integer, Inv, out long l)) return l;
                    throw new TSqlError(245, $"Conversion failed when converting the varchar value '{si}' to data type int.");
                }
                return v is double di ? (long)Math.Truncate(di) : v is DateTime ddt ? (long)(ddt - new DateTime(1900, 1, 1)).TotalDays : System.Convert.ToInt64(v, Inv);
            case "BIT":
                if (v is string sb) return sb.Trim() == "0" || sb.Trim().Equals("false", StringComparison.OrdinalIgnoreCase) ? 0L : 1L;
                return System.Convert.ToDouble(v, Inv) != 0 ? 1L : 0L;
            case "DECIMAL": case "NUMERIC": case "MONEY": case "SMALLMONEY":
            {
                double d = v is string sd ? double.Parse(sd.Trim(), NumberStyles.Float, Inv) : System.Convert.ToDouble(v, Inv);
                int sc = baseType.EndsWith("MONEY") ? 4 : scale ?? 0;
                d = Math.Round(d, sc, MidpointRounding.AwayFromZero);
                // a whole number (DECIMAL(p, 0), as SqlClient declares a whole decimal parameter) is an integer: 1, not 1.0, in a text column
                return sc == 0 && Math.Abs(d) < 9e18 ? (object)(long)d : d;
            }
            case "FLOAT": case "REAL":
                return v is string sf ? double.Parse(sf.Trim(), NumberStyles.Float, Inv) : System.Convert.ToDouble(v, Inv);
            case "DATETIME": case "SMALLDATETIME": case "DATETIME2": case "DATE":
            {
                DateTime d = v is string ds && style != null ? ParseStyled(ds, style.Value) : ToDate(v);
                // a DATE is kept as its day alone, so that it equals and compares with a 'yyyy-MM-dd' literal
                return d.ToString(baseType == "DATE" ? "yyyy-MM-dd" : DateFormat, Inv);
            }
            case "CHAR": case "VARCHAR": case "NCHAR": case "NVARCHAR": case "TEXT": case "NTEXT": case "SYSNAME":
            {
                string s;
                if (style != null && (v is DateTime || (v is string ds2 && IsIsoDate(ds2)))) s = FormatStyled(ToDate(v), style.Value);
                else s = ToText(v);
                if (len != null && s.Length > len) s = s[..len.Value];
                if ((baseType == "CHAR" || baseType == "NCHAR") && len != null) s = s.PadRight(len.Value);
                return s;
            }
            case "UNIQUEIDENTIFIER":
                return Guid.Parse(ToText(v)).ToString().ToUpperInvariant();
            case "VARBINARY": case "BINARY": case "IMAGE":
                return v is byte[] ? v : System.Text.Encoding.Latin1.GetBytes(ToText(v));
        }
        return v;
    }

    static bool IsIsoDate(string s) => s.Length >= 10 && s[4] == '-' && s[7] == '-' && DateTime.TryParseExact(s[..10], "yyyy-MM-dd", Inv, DateTimeStyles.None, out _);

    static string StyleFormat(long style) => style switch
    {
        1 => "MM/dd/yy", 101 => "MM/dd/yyyy", 2 => "yy.MM.dd", 102 => "yyyy.MM.dd", 3 => "dd/MM/yy", 103 => "dd/MM/yyyy",
        4 => "dd.MM.yy", 104 => "dd.MM.yyyy", 5 => "dd-MM-yy", 105 => "dd-MM-yyyy", 106 => "dd MMM yyyy", 107 => "MMM dd, yyyy",
        8 or 108 => "HH:mm:ss", 10 => "MM-dd-yy", 110 => "MM-dd-yyyy", 11 => "yy/MM/dd", 111 => "yyyy/MM/dd", 12 => "yyMMdd",
        112 => "yyyyMMdd", 20 or 120 => "yyyy-MM-dd HH:mm:ss", 21 or 121 or 25 => "yyyy-MM-dd HH:mm:ss.fff", 23 => "yyyy-MM-dd",
        126 => "yyyy-MM-ddTHH:mm:ss.fff", 127 => "yyyy-MM-ddTHH:mm:ss.fffZ", 9 or 109 => "MMM dd yyyy hh:mm:ss:ffftt",
        13 or 113 => "dd MMM yyyy HH:mm:ss:fff", 14 or 114 => "HH:mm:ss:fff",
        _ => "MMM dd yyyy h:mmtt",
    };

    static string FormatStyled(DateTime d, long style) => d.ToString(StyleFormat(style), Inv);

    static DateTime ParseStyled(string s, long style)
    {
        if (DateTime.TryParseExact(s.Trim(), StyleFormat(style), Inv, DateTimeStyles.None, out var d)) return d;
        return ParseDate(s);
    }

    static DateTime? Date(object v) => v == null || v is DBNull ? null : ToDate(v);

    static string Part(object p) => (ToText(p) ?? "").ToLowerInvariant() switch
    {
        "year" or "yy" or "yyyy" => "year", "quarter" or "qq" or "q" => "quarter", "month" or "mm" or "m" => "month",
        "dayofyear" or "dy" or "y" => "dayofyear", "day" or "dd" or "d" => "day", "week" or "wk" or "ww" => "week",
        "weekday" or "dw" => "weekday", "hour" or "hh" => "hour", "minute" or "mi" or "n" => "minute",
        "second" or "ss" or "s" => "second", "millisecond" or "ms" => "millisecond",
        var x => throw new TSqlError(155, $"'{x}' is not a recognized datepart option."),
    };

    static object DateAdd(object part, object n, object d)
    {
        var dt = Date(d);
        if (dt == null || n == null || n is DBNull) return DBNull.Value;
        int k = System.Convert.ToInt32(n, Inv);
        var r = Part(part) switch
        {
            "year" => dt.Value.AddYears(k), "quarter" => dt.Value.AddMonths(3 * k), "month" => dt.Value.AddMonths(k),
            "week" => dt.Value.AddDays(7 * k), "hour" => dt.Value.AddHours(k), "minute" => dt.Value.AddMinutes(k),
            "second" => dt.Value.AddSeconds(k), "millisecond" => dt.Value.AddMilliseconds(k), _ => dt.Value.AddDays(k),
        };
        return r.ToString(DateFormat, Inv);
    }

    static object DateDiff(object part, object a, object b)
    {
        var x = Date(a); var y = Date(b);
        if (x == null || y == null) return DBNull.Value;
        DateTime s = x.Value, e = y.Value;
        return Part(part) switch
        {
            "year" => (long)(e.Year - s.Year),
            "quarter" => (long)((e.Year - s.Year) * 4 + (e.Month - 1) / 3 - (s.Month - 1) / 3),
            "month" => (long)((e.Year - s.Year) * 12 + e.Month - s.Month),
            "week" => (long)Math.Floor(((e.Date - s.Date).TotalDays + (int)s.DayOfWeek) / 7.0) - (long)Math.Floor((int)s.DayOfWeek / 7.0),
            "hour" => (long)Math.Floor((Trunc(e, 60) - Trunc(s, 60)).TotalHours),
            "minute" => (long)Math.Floor((Trunc(e, 1) - Trunc(s, 1)).TotalMinutes),
            "second" => (long)Math.Floor((e - s).TotalSeconds),
            "millisecond" => (long)(e - s).TotalMilliseconds,
            _ => (long)(e.Date - s.Date).TotalDays,
        };
    }

    static DateTime Trunc(DateTime d, int minutes) =>
        new DateTime(d.Year, d.Month, d.Day, d.Hour, minutes == 60 ? 0 : d.Minute, 0);

    static object DatePart(object part, object d)
    {
        var x = Date(d);
        if (x == null) return DBNull.Value;
        var v = x.Value;
        return Part(part) switch
        {
            "year" => v.Year, "quarter" => (v.Month - 1) / 3 + 1, "month" => v.Month, "dayofyear" => v.DayOfYear,
            "week" => Inv.Calendar.GetWeekOfYear(v, CalendarWeekRule.FirstDay, DayOfWeek.Sunday),
            "weekday" => (int)v.DayOfWeek + 1, "hour" => v.Hour, "minute" => v.Minute, "second" => v.Second,
            "millisecond" => v.Millisecond, _ => (long)v.Day,
        };
    }

    static object Text1(object v, Func<string, object> f) => v == null || v is DBNull ? DBNull.Value : f(ToText(v));

    /// <summary>Registers the T-SQL functions on a SQLite connection.</summary>
    public static void Register(SqliteConnection c, Session session)
    {
        // SQL Server's default collation: case-insensitive (beyond ASCII) and blind to trailing spaces
        c.CreateCollation("NOCASE", (a, b) => string.Compare(a.TrimEnd(' '), b.TrimEnd(' '), Inv, CompareOptions.IgnoreCase));
        c.CreateFunction("getdate", () => DateTime.Now.ToString(DateFormat, Inv), false);
        c.CreateFunction("getutcdate", () => DateTime.UtcNow.ToString(DateFormat, Inv), false);
        c.CreateFunction("len", (object v) => Text1(v, s => (object)(long)s.TrimEnd(' ').Length));
        c.CreateFunction("datalength", (object v) => v is byte[] b ? b.Length : Text1(v, s => (object)(long)(s.Length * 2)));
        c.CreateFunction("tsql_left", (object v, object n) => Text1(v, s => s[..Math.Min(s.Length, System.Convert.ToInt32(n, Inv))]));
        c.CreateFunction("tsql_right", (object v, object n) => Text1(v, s => s[Math.Max(0, s.Length - System.Convert.ToInt32(n, Inv))..]));
        c.CreateFunction("charindex", (object f, object v) => v is null or DBNull || f is null or DBNull ? DBNull.Value : (object)(long)(ToText(v).IndexOf(ToText(f), StringComparison.OrdinalIgnoreCase) + 1));
        c.CreateFunction("charindex", (object f, object v, object st) => v is null or DBNull || f is null or DBNull ? DBNull.Value
            : (object)(long)(ToText(v).IndexOf(ToText(f), Math.Max(0, System.Convert.ToInt32(st, Inv) - 1), StringComparison.OrdinalIgnoreCase) + 1));
        c.CreateFunction("replicate", (object v, object n) => Text1(v, s => string.Concat(Enumerable.Repeat(s, Math.Max(0, System.Convert.ToInt32(n, Inv))))));
        c.CreateFunction("space", (object n) => new string(' ', System.Convert.ToInt32(n, Inv)));
        c.CreateFunction("newid", () => Guid.NewGuid().ToString().ToUpperInvariant(), false);
        c.CreateFunction("isnumeric", (object v) => v is long or double ? 1L : double.TryParse(ToText(v), NumberStyles.Float, Inv, out _) ? 1L : 0L);
        c.CreateFunction("isdate", (object v) => TryParseDate(ToText(v), out _) ? 1L : 0L);
        c.CreateFunction("ceiling", (object v) => v is null or DBNull ? DBNull.Value : (object)Math.Ceiling(System.Convert.ToDouble(v, Inv)));
        c.CreateFunction("floor", (object v) => v is null or DBNull ? DBNull.Value : (object)Math.Floor(System.Convert.ToDouble(v, Inv)));
        c.CreateFunction("tsql_convert", (string t, object v) => Convert(t, v));
        c.CreateFunction("tsql_convert", (string t, object v, object style) => Convert(t, v, style == null ? null : System.Convert.ToInt64(style, Inv)));
        c.CreateFunction("tsql_objname", (object v) => Text1(v, s => s.Split('.')[^1].Trim('[', ']', '"')));
        c.CreateFunction("dateadd", (object p, object n, object d) => DateAdd(p, n, d));
        c.CreateFunction("datediff", (object p, object a, object b) => DateDiff(p, a, b));
        c.CreateFunction("datepart", (object p, object d) => DatePart(p, d));
        c.CreateFunction("year", (object d) => DatePart("year", d));
        c.CreateFunction("month", (object d) => DatePart("month", d));
        c.CreateFunction("day", (object d) => DatePart("day", d));
        c.CreateFunction("error_message", () => session.LastError?.Message);
        c.CreateFunction("error_number", () => (long?)session.LastError?.Number);
        c.CreateFunction("db_name", () => session.Database);
        c.CreateFunction("type_id", (object v) => Text1(v, s => (object)session.TableType(s)?.Id ?? DBNull.Value));
    }
}
