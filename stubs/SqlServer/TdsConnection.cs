// Stand-in for SQL Server: one client connection speaking TDS 7.x as System.Data.SqlClient uses
// it: PRELOGIN (no encryption), LOGIN7 with a SQL login, SQL batches, RPC requests (sp_executesql
// and stored procedures), transaction-manager requests and attention. Replies are token streams:
// ENVCHANGE, LOGINACK, COLMETADATA/ROW, RETURNSTATUS, RETURNVALUE, INFO, ERROR and DONE.
using System.Net.Sockets;
using System.Text;

namespace SqlServerStandIn;

sealed class TdsConnection : ISink
{
    const byte DONE = 0xFD, DONEPROC = 0xFE, DONEINPROC = 0xFF;
    const ushort DoneMore = 0x01, DoneError = 0x02, DoneCount = 0x10, DoneAttn = 0x20;
    readonly TcpClient _client;
    readonly Options _opt;
    TdsStream _io;
    Session _session;
    string _loginDb;
    TdsWriter _w;
    uint _tdsVersion = 0x74000004;
    long _tranId;

    public int ProcDepth { get; set; }

    public TdsConnection(TcpClient client, Options opt) { _client = client; _opt = opt; }

    public void Run()
    {
        using var c = _client;
        _io = new TdsStream(c.GetStream());
        try
        {
            while (true)
            {
                var (type, status, data) = _io.ReadMessage();
                if (type == null) break;
                _w = new TdsWriter();
                ProcDepth = 0;
                switch (type)
                {
                    case TdsStream.PreLogin: PreLogin(data); _io.WriteMessage(TdsStream.TabularResult, _w.ToArray()); continue;
                    case TdsStream.Login7: if (!Login(data)) { _io.WriteMessage(TdsStream.TabularResult, _w.ToArray()); return; } break;
                    case TdsStream.Attention: DoneToken(DONE, DoneAttn, 0, 0); break;
                    default:
                        if (_session == null) return;
                        if ((status & 0x08) != 0) _session.Reset(_loginDb, this);
                        Request(type.Value, data);
                        break;
                }
                _io.WriteMessage(TdsStream.TabularResult, _w.ToArray());
            }
        }
        catch (IOException) { }
        catch (Exception e) { Console.Error.WriteLine("SqlServer stand-in: " + e); }
        finally { _session?.Dispose(); }
    }

    // ---- PRELOGIN / LOGIN7 ----

    void PreLogin(byte[] data)
    {
        // VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS (off)
        var opts = new (byte token, byte[] value)[]
        {
            (0x00, new byte[] { 16, 0, 0x07, 0xD0, 0, 0 }),
            (0x01, new byte[] { 0x02 }),
            (0x02, new byte[] { 0x00 }),
            (0x03, new byte[4]),
            (0x04, new byte[] { 0x00 }),
        };
        int offset = opts.Length * 5 + 1;
        foreach (var (token, value) in opts)
        {
            _w.Byte(token);
            _w.Byte((byte)(offset >> 8)); _w.Byte((byte)offset);
            _w.Byte((byte)(value.Length >> 8)); _w.Byte((byte)value.Length);
            offset += value.Length;
        }
        _w.Byte(0xFF);
        foreach (var (_, value) in opts) _w.Bytes(value);
    }

    bool Login(byte[] data)
    {
        var r = new TdsReader(data);
        r.Pos = 4;
        _tdsVersion = (uint)r.Int();
        int packetSize = r.Int();
        string Field(int at)
        {
            var f = new TdsReader(data, at);
            int off = f.UShort(), len = f.UShort();
            return Encoding.Unicode.GetString(data, off, len * 2);
        }
        string user = Field(40);
        var pw = new byte[BitConverter.ToUInt16(data, 46) * 2];
        Array.Copy(data, BitConverter.ToUInt16(data, 44), pw, 0, pw.Length);
        for (int i = 0; i < pw.Length; i++) { byte b = (byte)(pw[i] ^ 0xA5); pw[i] = (byte)((b << 4) | (b >> 4)); }
        string password = Encoding.Unicode.GetString(pw);
        string db = Field(68);
        if (string.IsNullOrEmpty(db)) db = "master";
        if (string.IsNullOrEmpty(user) || !user.Equals(_opt.User, StringComparison.OrdinalIgnoreCase) || password != _opt.Password)
        {
            Error(new TSqlError(18456, $"Login failed for user '{user}'.", 14));
            DoneToken(DONE, DoneError, 0, 0);
            return false;
        }
        try
        {
            if (db.Equals("master", StringComparison.OrdinalIgnoreCase) && !Session.Exists(_opt, db)) Session.Create(_opt, db);
            _session = new Session(_opt, db);
        }
        catch (TSqlError e)
        {
            Error(e);
            DoneToken(DONE, DoneError, 0, 0);
            return false;
        }
        _loginDb = _session.Database;
        if (packetSize >= 512 && packetSize <= 32767) _io.PacketSize = packetSize;
        EnvChange(1, _session.Database, "master");
        EnvChangeBytes(7, TdsType.DefaultCollation, Array.Empty<byte>());
        EnvChange(2, "us_english", "");
        EnvChange(4, _io.PacketSize.ToString(), _io.PacketSize.ToString());
        // LOGINACK
        var ack = new TdsWriter();
        ack.Byte(1);
        ack.Byte((byte)(_tdsVersion >> 24)); ack.Byte((byte)(_tdsVersion >> 16)); ack.Byte((byte)(_tdsVersion >> 8)); ack.Byte((byte)_tdsVersion);
        ack.BVarChar("Microsoft SQL Server");
        ack.Bytes(new byte[] { 16, 0, 0x07, 0xD0 });
        Token(0xAD, ack.ToArray());
        DoneToken(DONE, 0, 0, 0);
        return true;
    }

    // ---- requests ----

    void Request(byte type, byte[] data)
    {
        var r = new TdsReader(data);
        if (type is TdsStream.SqlBatch or TdsStream.Rpc or TdsStream.TransactionManager && _tdsVersion >= 0x72000000 && data.Length >= 4)
            r.Pos = BitConverter.ToInt32(data, 0);   // ALL_HEADERS
        var ex = new Executor(_session, this);
        try
        {
            switch (type)
            {
                case TdsStream.SqlBatch:
                    string text = r.Unicode((data.Length - r.Pos) / 2);
                    var bulk = System.Text.RegularExpressions.Regex.Match(text, @"^\s*insert\s+bulk\s+(\S+)", System.Text.RegularExpressions.RegexOptions.IgnoreCase);
                    if (bulk.Success) _bulkTable = bulk.Groups[1].Value.Split('.')[^1].Trim('[', ']', '"');   // the rows follow as a bulk load
                    else foreach (var batch in TSqlParser.Batches(text)) ex.RunBatch(batch);
                    DoneToken(DONE, 0, 0, 0);
                    break;
                case BulkLoad:
                    DoneToken(DONE, DoneCount, 0, BulkInsert(r, ex));
                    break;
                case TdsStream.Rpc:
                    Rpc(r, ex);
                    break;
                case TdsStream.TransactionManager:
                    TransactionManager(r);
                    DoneToken(DONE, 0, 0, 0);
                    break;
                default:
                    throw new TSqlError(50000, $"TDS message type {type} is not supported by the stand-in.");
            }
        }
        catch (TSqlError e)
        {
            Error(e);
            DoneToken(type == TdsStream.Rpc ? DONEPROC : DONE, DoneError, 0, 0);
        }
        catch (Exception e) when (e is not IOException)
        {
            Error(new TSqlError(50000, e.Message));
            DoneToken(type == TdsStream.Rpc ? DONEPROC : DONE, DoneError, 0, 0);
        }
    }

    void Rpc(TdsReader r, Executor ex)
    {
        while (!r.AtEnd)
        {
            int len = r.UShort();
            string name;
            if (len == 0xFFFF)
            {
                int id = r.UShort();
                name = id switch { 10 => "sp_executesql", _ => throw new TSqlError(50000, $"RPC procedure id {id} is not supported by the stand-in.") };
            }
            else name = r.Unicode(len);
            r.UShort(); // option flags
            var ps = new List<RpcParam>();
            while (!r.AtEnd && r.Peek() != 0x80 && r.Peek() != 0xFF)
            {
                var p = new RpcParam { Name = r.BVarChar() };
                if (p.Name.Length == 0) p.Name = null;
                byte status = r.Byte();
                p.Output = (status & 0x01) != 0;
                p.IsDefault = (status & 0x02) != 0;
                p.Type = TdsType.Read(r);
                p.Value = p.Type.ReadValue(r);
                ps.Add(p);
            }
            bool more = !r.AtEnd;
            if (more) r.Byte();
            var procName = name.Split('.')[^1].Trim('[', ']');
            ProcDepth = 1;
            int ret = ex.CallProcedure(procName, ps);
            ProcDepth = 0;
            if (!procName.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
            {
                _w.Byte(0x79); _w.Int(ret);
            }
            ushort ordinal = 0;
            foreach (var p in ps)
            {
                if (p.Output)
                {
                    var t = new TdsWriter();
                    t.UShort(ordinal);
                    t.BVarChar(p.Name ?? "");
                    t.Byte(0x01);
                    t.Int(0); t.UShort(0x0001);
                    var type = p.Type.Code switch
                    {
                        TdsType.NTEXT or TdsType.TEXT => TdsType.NVarChar(true),
                        TdsType.IMAGE => TdsType.VarBinary(true),
                        _ => p.Type,
                    };
                    type.Write(t);
                    type.WriteValue(t, p.Value);
                    _w.Byte(0xAC); _w.Bytes(t.ToArray());
                }
                ordinal++;
            }
            DoneToken(DONEPROC, more ? DoneMore : (ushort)0, 0, 0);
        }
    }

    const byte BulkLoad = 7;
    string _bulkTable;

    /// <summary>
    /// The rows of a bulk load (COLMETADATA, then a ROW token each) into the table of the "insert bulk" statement
    /// before it, each inserted by column name; returns how many.
    /// </summary>
    long BulkInsert(TdsReader r, Executor ex)
    {
        if (r.Byte() != 0x81) throw new TSqlError(4804, "The bulk load holds no column metadata.");
        var cols = new List<(string Name, TdsType Type)>();
        for (int n = r.UShort(), i = 0; i < n; i++)
        {
            r.Int(); r.UShort();                                    // user type, flags
            var t = TdsType.Read(r);
            if (t.Code is TdsType.TEXT or TdsType.NTEXT or TdsType.IMAGE)
                for (int parts = r.Byte(); parts > 0; parts--) r.Unicode(r.UShort());
            cols.Add((r.BVarChar(), t));
        }
        string sql = $"INSERT INTO [{_bulkTable}] ({string.Join(", ", cols.Select(c => $"[{c.Name}]"))}) VALUES ({string.Join(", ", cols.Select((c, i) => "@p" + i))})";
        string decl = string.Join(", ", cols.Select((c, i) => "@p" + i));
        long count = 0;
        ProcDepth = 1;
        while (!r.AtEnd && r.Peek() == 0xD1)
        {
            r.Byte();
            ex.ExecuteSql(sql, decl, cols.Select((c, i) => new RpcParam { Name = "@p" + i, Value = c.Type.ReadValue(r) }).ToList());
            count++;
        }
        ProcDepth = 0;
        return count;
    }

    void TransactionManager(TdsReader r)
    {
        int request = r.UShort();
        switch (request)
        {
            case 5: _session.Begin(this); break;                 // TM_BEGIN_XACT
            case 7:                                              // TM_COMMIT_XACT
            case 8:                                              // TM_ROLLBACK_XACT
            {
                string name = r.AtEnd ? "" : r.BVarChar();
                byte flags = r.AtEnd ? (byte)0 : r.Byte();
                if (request == 7) _session.Commit(this); else if (_session.TranCount > 0) _session.Rollback(this);
                if ((flags & 0x01) != 0) _session.Begin(this);   // fBeginXact: start the next one
                break;
            }
            case 9: break;                                       // TM_SAVE_XACT: savepoints are not kept
            default: throw new TSqlError(50000, $"Transaction request {request} is not supported by the stand-in.");
        }
    }

    // ---- ISink: tokens ----

    public void Result(List<ColumnInfo> cols, List<object[]> rows)
    {
        _w.Byte(0x81);
        _w.UShort((ushort)cols.Count);
        foreach (var c in cols)
        {
            _w.Int(0);
            _w.UShort(0x0001 | 0x0008);  // nullable, updateable
            c.Type.Write(_w);
            _w.BVarChar(c.Name);
        }
        if (_session.BrowseTable) BrowseInfo(cols);
        foreach (var row in rows)
        {
            _w.Byte(0xD1);
            for (int i = 0; i < cols.Count; i++) cols[i].Type.WriteValue(_w, row[i]);
        }
        Done(0xC1, rows.Count, true);
    }

    /// <summary>TABNAME and COLINFO: the base table and key of each column, which SqlCommandBuilder needs.</summary>
    void BrowseInfo(List<ColumnInfo> cols)
    {
        var tables = cols.Where(c => c.BaseTable != null).Select(c => c.BaseTable).Distinct(StringComparer.OrdinalIgnoreCase).ToList();
        var t = new TdsWriter();
        foreach (var name in tables) { t.Byte(1); t.UsVarChar(name); }
        Token(0xA4, t.ToArray());
        var info = new TdsWriter();
        for (int i = 0; i < cols.Count; i++)
        {
            var c = cols[i];
            int table = c.BaseTable == null ? 0 : tables.FindIndex(x => x.Equals(c.BaseTable, StringComparison.OrdinalIgnoreCase)) + 1;
            bool renamed = c.BaseColumn != null && c.BaseColumn != c.Name;
            byte status = (byte)((table == 0 ? 0x04 : 0) | (c.IsKey ? 0x08 : 0) | (renamed ? 0x20 : 0));
            info.Byte((byte)(i + 1)); info.Byte((byte)table); info.Byte(status);
            if (renamed) info.BVarChar(c.BaseColumn);
        }
        Token(0xA5, info.ToArray());
    }

    public void Done(ushort curCmd, long count, bool hasCount) =>
        DoneToken(ProcDepth > 0 ? DONEINPROC : DONE, (ushort)(DoneMore | (hasCount ? DoneCount : 0)), curCmd, count);

    public void Info(int number, string message)
    {
        var t = new TdsWriter();
        t.Int(number); t.Byte(1); t.Byte(0);
        t.UsVarChar(message); t.BVarChar("STANDIN"); t.BVarChar(""); t.Int(1);
        Token(0xAB, t.ToArray());
    }

    void Error(TSqlError e)
    {
        var t = new TdsWriter();
        t.Int(e.Number); t.Byte(e.State); t.Byte(e.Class);
        t.UsVarChar(e.Message); t.BVarChar("STANDIN"); t.BVarChar(""); t.Int(1);
        Token(0xAA, t.ToArray());
    }

    public void DatabaseChanged(string oldDb, string newDb)
    {
        EnvChange(1, newDb, oldDb);
        Info(5701, $"Changed database context to '{newDb}'.");
    }

    public void Transaction(byte envType)
    {
        var id = BitConverter.GetBytes(envType == 8 ? ++_tranId : _tranId);
        if (envType == 8) EnvChangeBytes(8, id, Array.Empty<byte>());
        else EnvChangeBytes(envType, Array.Empty<byte>(), id);
    }

    void EnvChange(byte type, string newValue, string oldValue)
    {
        var t = new TdsWriter();
        t.Byte(type); t.BVarChar(newValue); t.BVarChar(oldValue);
        Token(0xE3, t.ToArray());
    }

    void EnvChangeBytes(byte type, byte[] newValue, byte[] oldValue)
    {
        var t = new TdsWriter();
        t.Byte(type);
        t.Byte((byte)newValue.Length); t.Bytes(newValue);
        t.Byte((byte)oldValue.Length); t.Bytes(oldValue);
        Token(0xE3, t.ToArray());
    }

    void Token(byte token, byte[] body)
    {
        _w.Byte(token); _w.UShort((ushort)body.Length); _w.Bytes(body);
    }

    void DoneToken(byte token, ushort status, ushort curCmd, long count)
    {
        _w.Byte(token); _w.UShort(status); _w.UShort(curCmd); _w.Long(count);
    }
}
