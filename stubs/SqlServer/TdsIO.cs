// Stand-in for SQL Server: little-endian readers and writers for TDS messages, and the packet
// framing (8-byte header, EOM status bit) of the MS-TDS protocol.
using System.Net.Sockets;
using System.Text;

namespace SqlServerStandIn;

sealed class TdsReader
{
    readonly byte[] _buf;
    public int Pos;
    public TdsReader(byte[] buf, int pos = 0) { _buf = buf; Pos = pos; }
    public int Length => _buf.Length;
    public bool AtEnd => Pos >= _buf.Length;
    public byte Peek() => _buf[Pos];
    public byte Byte() => _buf[Pos++];
    public ushort UShort() { var v = BitConverter.ToUInt16(_buf, Pos); Pos += 2; return v; }
    public short Short() { var v = BitConverter.ToInt16(_buf, Pos); Pos += 2; return v; }
    public int Int() { var v = BitConverter.ToInt32(_buf, Pos); Pos += 4; return v; }
    public long Long() { var v = BitConverter.ToInt64(_buf, Pos); Pos += 8; return v; }
    public byte[] Bytes(int n) { var b = new byte[n]; Array.Copy(_buf, Pos, b, 0, n); Pos += n; return b; }
    public string Unicode(int chars) { var s = Encoding.Unicode.GetString(_buf, Pos, chars * 2); Pos += chars * 2; return s; }
    public string BVarChar() => Unicode(Byte());
    public string UsVarChar() => Unicode(UShort());
}

sealed class TdsWriter
{
    readonly MemoryStream _ms = new();
    public void Byte(byte b) => _ms.WriteByte(b);
    public void UShort(ushort v) => _ms.Write(BitConverter.GetBytes(v));
    public void Short(short v) => _ms.Write(BitConverter.GetBytes(v));
    public void Int(int v) => _ms.Write(BitConverter.GetBytes(v));
    public void Long(long v) => _ms.Write(BitConverter.GetBytes(v));
    public void Bytes(byte[] b) => _ms.Write(b);
    public void BVarChar(string s) { s ??= ""; Byte((byte)s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
    public void UsVarChar(string s) { s ??= ""; UShort((ushort)s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
    public byte[] ToArray() => _ms.ToArray();
    public int Length => (int)_ms.Length;
}

/// <summary>Reads and writes whole TDS messages (one or more packets) on a socket stream.</summary>
sealed class TdsStream
{
    public const byte SqlBatch = 1, Rpc = 3, TabularResult = 4, Attention = 6, TransactionManager = 14, Login7 = 16, PreLogin = 18;
    readonly NetworkStream _s;
    public int PacketSize = 4096;
    public TdsStream(NetworkStream s) { _s = s; }

    /// <summary>Returns the message type, the status bits of its first packet and its payload; null type at end of stream.</summary>
    public (byte? type, byte status, byte[] data) ReadMessage()
    {
        var data = new MemoryStream();
        byte? type = null; byte firstStatus = 0;
        var header = new byte[8];
        while (true)
        {
            if (!ReadExact(header, 8)) return (null, 0, null);
            int len = (header[2] << 8) | header[3];
            var body = new byte[len - 8];
            if (!ReadExact(body, body.Length)) return (null, 0, null);
            if (type == null) { type = header[0]; firstStatus = header[1]; }
            data.Write(body);
            if ((header[1] & 0x01) != 0) break;
        }
        return (type, firstStatus, data.ToArray());
    }

    bool ReadExact(byte[] buf, int n)
    {
        int got = 0;
        while (got < n)
        {
            int r = _s.Read(buf, got, n - got);
            if (r <= 0) return false;
            got += r;
        }
        return true;
    }

    public void WriteMessage(byte type, byte[] payload)
    {
        int max = PacketSize - 8, off = 0;
        byte id = 1;
        do
        {
            int n = Math.Min(max, payload.Length - off);
            bool last = off + n >= payload.Length;
            var pkt = new byte[n + 8];
            pkt[0] = type; pkt[1] = (byte)(last ? 1 : 0);
            pkt[2] = (byte)((n + 8) >> 8); pkt[3] = (byte)((n + 8) & 0xFF);
            pkt[6] = id++;
            Array.Copy(payload, off, pkt, 8, n);
            _s.Write(pkt);
            off += n;
        } while (off < payload.Length);
        _s.Flush();
    }
}
