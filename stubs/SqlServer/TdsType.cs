// Stand-in for SQL Server: the TDS data types (TYPE_INFO and values) that the programs'
// System.Data.SqlClient sends as parameters and reads back in result sets and output parameters.
// Written from the public MS-TDS protocol description.
using System.Numerics;
using System.Text;

namespace SqlServerStandIn;

/// <summary>One TDS TYPE_INFO: the type byte with its length, precision, scale and collation.</summary>
sealed class TdsType
{
    public const byte INTN = 0x26, BITN = 0x68, FLTN = 0x6D, MONEYN = 0x6E, DATETIMN = 0x6F,
        DECIMALN = 0x6A, NUMERICN = 0x6C, GUID = 0x24, DATEN = 0x28, TIMEN = 0x29, DATETIME2N = 0x2A,
        DATETIMEOFFSETN = 0x2B, BIGVARBINARY = 0xA5, BIGVARCHAR = 0xA7, BIGBINARY = 0xAD, BIGCHAR = 0xAF,
        NVARCHAR = 0xE7, NCHAR = 0xEF, TEXT = 0x23, IMAGE = 0x22, NTEXT = 0x63, TVP = 0xF3;

    /// <summary>SQL_Latin1_General_CP1_CI_AS, the server's default collation.</summary>
    public static readonly byte[] DefaultCollation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
    static readonly DateTime Base1900 = new DateTime(1900, 1, 1);

    public byte Code;
    public int MaxLen;          // length byte / USHORT length / LONGLEN; 0xFFFF marks a (max) type
    public byte Precision, Scale;
    public byte[] Collation;

    public bool IsPlp => (Code == NVARCHAR || Code == BIGVARCHAR || Code == BIGVARBINARY) && MaxLen == 0xFFFF;

    public static TdsType Int(int size) => new TdsType { Code = INTN, MaxLen = size };
    public static TdsType Bit() => new TdsType { Code = BITN, MaxLen = 1 };
    public static TdsType Float() => new TdsType { Code = FLTN, MaxLen = 8 };
    public static TdsType DateTime() => new TdsType { Code = DATETIMN, MaxLen = 8 };
    public static TdsType Decimal(int scale) => new TdsType { Code = DECIMALN, MaxLen = 17, Precision = 38, Scale = (byte)scale };
    public static TdsType NVarChar(bool max) => new TdsType { Code = NVARCHAR, MaxLen = max ? 0xFFFF : 8000, Collation = DefaultCollation };
    public static TdsType VarBinary(bool max) => new TdsType { Code = BIGVARBINARY, MaxLen = max ? 0xFFFF : 8000 };

    // ---- TYPE_INFO ----

    public static TdsType Read(TdsReader r)
    {
        var t = new TdsType { Code = r.Byte() };
        switch (t.Code)
        {
            case INTN: case BITN: case FLTN: case MONEYN: case DATETIMN: case GUID:
                t.MaxLen = r.Byte(); break;
            case DECIMALN: case NUMERICN:
                t.MaxLen = r.Byte(); t.Precision = r.Byte(); t.Scale = r.Byte(); break;
            case DATEN: break;
            case TIMEN: case DATETIME2N: case DATETIMEOFFSETN:
                t.Scale = r.Byte(); break;
            case BIGVARBINARY: case BIGBINARY:
                t.MaxLen = r.UShort(); break;
            case BIGVARCHAR: case BIGCHAR: case NVARCHAR: case NCHAR:
                t.MaxLen = r.UShort(); t.Collation = r.Bytes(5); break;
            case TEXT: case NTEXT:
                t.MaxLen = r.Int(); t.Collation = r.Bytes(5); break;
            case IMAGE:
                t.MaxLen = r.Int(); break;
            case TVP:   // database, schema and name of the table type (the procedure's declaration names it)
                r.BVarChar(); r.BVarChar(); r.BVarChar(); break;
            default:
                throw new NotSupportedException($"TDS type 0x{t.Code:X2} is not supported by the stand-in.");
        }
        return t;
    }

    public void Write(TdsWriter w)
    {
        w.Byte(Code);
        switch (Code)
        {
            case INTN: case BITN: case FLTN: case MONEYN: case DATETIMN: case GUID:
                w.Byte((byte)MaxLen); break;
            case DECIMALN: case NUMERICN:
                w.Byte((byte)MaxLen); w.Byte(Precision); w.Byte(Scale); break;
            case DATEN: break;
            case TIMEN: case DATETIME2N: case DATETIMEOFFSETN:
                w.Byte(Scale); break;
            case BIGVARBINARY: case BIGBINARY:
                w.UShort((ushort)MaxLen); break;
            case BIGVARCHAR: case BIGCHAR: case NVARCHAR: case NCHAR:
                w.UShort((ushort)MaxLen); w.Bytes(Collation ?? DefaultCollation); break;
            default:
                throw new NotSupportedException($"TDS type 0x{Code:X2} cannot be sent by the stand-in.");
        }
    }

    // ---- values ----

    public object ReadValue(TdsReader r)
    {
        switch (Code)
        {
            case INTN:
            {
                int n = r.Byte();
                return n switch { 0 => null, 1 => (long)r.Byte(), 2 => (long)r.Short(), 4 => (long)r.Int(), _ => r.Long() };
            }
            case BITN:
                return r.Byte() == 0 ? null : r.Byte() != 0;
            case FLTN:
            {
                int n = r.Byte();
                return n switch { 0 => null, 4 => (double)BitConverter.Int32BitsToSingle(r.Int()), _ => BitConverter.Int64BitsToDouble(r.Long()) };
            }
            case MONEYN:
            {
                int n = r.Byte();
                if (n == 0) return null;
                if (n == 4) return r.Int() / 10000m;
                long hi = r.Int(); long lo = (uint)r.Int();
                return ((hi << 32) | lo) / 10000m;
            }
            case DATETIMN:
            {
                int n = r.Byte();
                if (n == 0) return null;
                if (n == 4) { int days = r.UShort(); int mins = r.UShort(); return Base1900.AddDays(days).AddMinutes(mins); }
                int d = r.Int(); uint ticks = (uint)r.Int();
                return Base1900.AddDays(d).AddMilliseconds(Math.Round(ticks * 10 / 3.0));
            }
            case DECIMALN: case NUMERICN:
            {
                int n = r.Byte();
                if (n == 0) return null;
                bool positive = r.Byte() == 1;
                var mag = new BigInteger(r.Bytes(n - 1), isUnsigned: true);
                decimal v = (decimal)mag / Pow10(Scale);
                return positive ? v : -v;
            }
            case GUID:
                return r.Byte() == 0 ? null : new Guid(r.Bytes(16));
            case DATEN:
            {
                int n = r.Byte();
                if (n == 0) return null;
                return new DateTime(1, 1, 1).AddDays(ReadUInt(r, 3));
            }
            case TIMEN: case DATETIME2N: case DATETIMEOFFSETN:
            {
                int n = r.Byte();
                if (n == 0) return null;
                int timeLen = Scale <= 2 ? 3 : Scale <= 4 ? 4 : 5;
                long units = ReadUInt(r, timeLen);
                var time = TimeSpan.FromTicks(units * (long)Math.Pow(10, 7 - Scale));
                if (Code == TIMEN) return time;
                var date = new DateTime(1, 1, 1).AddDays(ReadUInt(r, 3)).Add(time);
                if (Code == DATETIMEOFFSETN) { short offset = r.Short(); return date.AddMinutes(offset); }
                return date;
            }
            case BIGVARBINARY: case BIGBINARY: case BIGVARCHAR: case BIGCHAR: case NVARCHAR: case NCHAR:
            {
                byte[] data;
                if (MaxLen == 0xFFFF) data = ReadPlp(r);
                else { int n = r.UShort(); data = n == 0xFFFF ? null : r.Bytes(n); }
                return Decode(data);
            }
            case TEXT: case NTEXT: case IMAGE:
            {
                int n = r.Int();
                return n == -1 ? null : Decode(r.Bytes(n));
            }
            case TVP:
            {
                // a table-valued parameter's rows: its columns' metadata (or the null token), optional ordering
                // tokens up to an end token, then each row's values (none for a column sent as default) up to another
                int n = r.UShort();
                var cols = new List<(TdsType Type, bool Default)>();
                for (int i = 0; n != 0xFFFF && i < n; i++)
                {
                    r.Int();
                    bool isDefault = (r.UShort() & 0x0200) != 0;
                    cols.Add((Read(r), isDefault));
                    r.BVarChar();
                }
                for (byte token; (token = r.Byte()) != 0;)
                    for (int k = r.UShort(); k > 0; k--) { r.UShort(); if (token == 0x10) r.Byte(); }
                var rows = new List<object[]>();
                while (r.Byte() == 0x01)
                    rows.Add(cols.Select(c => c.Default ? null : c.Type.ReadValue(r)).ToArray());
                return n == 0xFFFF ? null : rows;
            }
        }
        throw new NotSupportedException($"TDS type 0x{Code:X2}");
    }

    object Decode(byte[] data)
    {
        if (data == null) return null;
        return Code switch
        {
            NVARCHAR or NCHAR or NTEXT => Encoding.Unicode.GetString(data),
            BIGVARCHAR or BIGCHAR or TEXT => Encoding.Latin1.GetString(data),
            _ => data,
        };
    }

    static long ReadUInt(TdsReader r, int len)
    {
        long v = 0;
        for (int i = 0; i < len; i++) v |= (long)r.Byte() << (8 * i);
        return v;
    }

    static byte[] ReadPlp(TdsReader r)
    {
        ulong total = (ulong)r.Long();
        if (total == 0xFFFFFFFFFFFFFFFF) return null;
        var ms = new MemoryStream();
        while (true)
        {
            int chunk = r.Int();
            if (chunk == 0) break;
            ms.Write(r.Bytes(chunk));
        }
        return ms.ToArray();
    }

    static decimal Pow10(int n)
    {
        decimal p = 1;
        for (int i = 0; i < n; i++) p *= 10;
        return p;
    }

    /// <summary>Whether WriteValue can send the value in this type (used to pick a column's type).</summary>
    public bool Accepts(object v)
    {
        if (v == null) return true;
        try { Convert(v); return true; } catch { return false; }
    }

    /// <summary>Turns a value as SQLite gives it (long, double, string, byte[]) into this type's .NET value.</summary>
    public object Convert(object v)
    {
        if (v == null || v is DBNull) return null;
        var inv = System.Globalization.CultureInfo.InvariantCulture;
        switch (Code)
        {
            case INTN:
            {
                long l = v is string s ? long.Parse(s.Trim(), inv) : v is double d ? checked((long)d) : v is bool b ? (b ? 1 : 0) : System.Convert.ToInt64(v, inv);
                if (MaxLen == 4) return checked((int)l);
                if (MaxLen == 2) return checked((short)l);
                if (MaxLen == 1) return checked((byte)l);
                return l;
            }
            case BITN:
                if (v is string bs) return bs == "1" || bs.Equals("true", StringComparison.OrdinalIgnoreCase) ? true
                    : bs == "0" || bs.Equals("false", StringComparison.OrdinalIgnoreCase) ? false : throw new FormatException(bs);
                return System.Convert.ToDouble(v, inv) != 0;
            case FLTN:
                return v is string fs ? double.Parse(fs.Trim(), inv) : System.Convert.ToDouble(v, inv);
            case DECIMALN: case NUMERICN: case MONEYN:
                return v is string ds ? decimal.Parse(ds.Trim(), System.Globalization.NumberStyles.Float, inv)
                    : v is double dd ? (decimal)dd : System.Convert.ToDecimal(v, inv);
            case DATETIMN: case DATEN: case DATETIME2N: case DATETIMEOFFSETN:
                return v is DateTime dt ? dt : SqlValues.ParseDate(v as string ?? throw new FormatException());
            case GUID:
                return v is Guid g ? g : Guid.Parse(v.ToString());
            case BIGVARBINARY: case BIGBINARY: case IMAGE:
                return v as byte[] ?? throw new FormatException();
            default:
                return SqlValues.ToText(v);
        }
    }

    public void WriteValue(TdsWriter w, object v)
    {
        v = Convert(v);
        switch (Code)
        {
            case INTN:
                if (v == null) { w.Byte(0); return; }
                w.Byte((byte)MaxLen);
                switch (MaxLen)
                {
                    case 1: w.Byte((byte)v); break;
                    case 2: w.Short((short)v); break;
                    case 4: w.Int((int)v); break;
                    default: w.Long((long)v); break;
                }
                return;
            case BITN:
                if (v == null) { w.Byte(0); return; }
                w.Byte(1); w.Byte((bool)v ? (byte)1 : (byte)0); return;
            case FLTN:
                if (v == null) { w.Byte(0); return; }
                if (MaxLen == 4) { w.Byte(4); w.Int(BitConverter.SingleToInt32Bits((float)(double)v)); return; }
                w.Byte(8); w.Long(BitConverter.DoubleToInt64Bits((double)v)); return;
            case MONEYN:
            {
                if (v == null) { w.Byte(0); return; }
                long units = (long)Math.Round((decimal)v * 10000m);
                if (MaxLen == 4) { w.Byte(4); w.Int((int)units); return; }
                w.Byte(8); w.Int((int)(units >> 32)); w.Int((int)(units & 0xFFFFFFFF)); return;
            }
            case DECIMALN: case NUMERICN:
            {
                if (v == null) { w.Byte(0); return; }
                decimal d = Math.Round((decimal)v, Scale, MidpointRounding.AwayFromZero);
                var mag = new BigInteger(Math.Abs(d) * Pow10(Scale));
                int len = MaxLen > 0 ? MaxLen : 17;
                var bytes = new byte[len - 1];
                var mb = mag.ToByteArray(isUnsigned: true);
                Array.Copy(mb, bytes, Math.Min(mb.Length, bytes.Length));
                w.Byte((byte)len); w.Byte(d < 0 ? (byte)0 : (byte)1); w.Bytes(bytes); return;
            }
            case DATETIMN:
            {
                if (v == null) { w.Byte(0); return; }
                var dt = (DateTime)v;
                if (MaxLen == 4)
                {
                    w.Byte(4); w.UShort((ushort)(dt.Date - Base1900).TotalDays); w.UShort((ushort)dt.TimeOfDay.TotalMinutes); return;
                }
                w.Byte(8); w.Int((int)(dt.Date - Base1900).TotalDays);
                w.Int((int)Math.Round(dt.TimeOfDay.TotalMilliseconds * 0.3)); return;
            }
            case DATEN:
            {
                if (v == null) { w.Byte(0); return; }
                int days = (int)(((System.DateTime)v).Date - System.DateTime.MinValue).TotalDays;
                w.Byte(3); w.Byte((byte)days); w.Byte((byte)(days >> 8)); w.Byte((byte)(days >> 16)); return;
            }
            case DATETIME2N:
            {
                if (v == null) { w.Byte(0); return; }
                var dt = (DateTime)v;
                int timeLen = Scale <= 2 ? 3 : Scale <= 4 ? 4 : 5;
                long units = dt.TimeOfDay.Ticks / (long)Math.Pow(10, 7 - Scale);
                int days = (int)(dt.Date - System.DateTime.MinValue).TotalDays;
                w.Byte((byte)(timeLen + 3));
                for (int i = 0; i < timeLen; i++) w.Byte((byte)(units >> (8 * i)));
                w.Byte((byte)days); w.Byte((byte)(days >> 8)); w.Byte((byte)(days >> 16)); return;
            }
            case GUID:
                if (v == null) { w.Byte(0); return; }
                w.Byte(16); w.Bytes(((Guid)v).ToByteArray()); return;
            case NVARCHAR: case NCHAR: case BIGVARCHAR: case BIGCHAR: case BIGVARBINARY: case BIGBINARY:
            {
                byte[] data = v == null ? null : v is byte[] b ? b
                    : (Code == NVARCHAR || Code == NCHAR) ? Encoding.Unicode.GetBytes((string)v) : Encoding.Latin1.GetBytes((string)v);
                if (MaxLen == 0xFFFF)
                {
                    if (data == null) { w.Long(-1); return; }
                    w.Long(data.Length);
                    if (data.Length > 0) { w.Int(data.Length); w.Bytes(data); }
                    w.Int(0);
                    return;
                }
                if (data == null) { w.UShort(0xFFFF); return; }
                if (data.Length > MaxLen) Array.Resize(ref data, MaxLen);
                w.UShort((ushort)data.Length); w.Bytes(data); return;
            }
        }
        throw new NotSupportedException($"TDS type 0x{Code:X2} cannot be sent by the stand-in.");
    }
}
