// Stand-in for Microsoft SQL Server: the TDS 7.4 wire format, only as far as SqlClient uses it
// against this project (PRELOGIN without encryption, LOGIN7, SQL batches, RPC sp_executesql,
// transaction manager requests, and the result tokens that answer them).
using System.Text;

namespace SqlServerStandIn;

static class PacketType
{
    public const byte SqlBatch = 0x01, Rpc = 0x03, Reply = 0x04, Attention = 0x06,
        TransactionManager = 0x0E, Login7 = 0x10, PreLogin = 0x12;
}

/// <summary>Reads whole TDS messages and writes replies split into packets.</summary>
sealed class TdsStream
{
    private readonly Stream stream;
    public int PacketSize = 4096;

    public TdsStream(Stream stream) => this.stream = stream;

    /// <summary>Returns the next message's type and payload, or null when the client has gone.</summary>
    public (byte Type, byte[] Data)? ReadMessage()
    {
        var data = new MemoryStream();
        var header = new byte[8];
        while (true)
        {
            if (!ReadExactly(header)) return null;
            int length = (header[2] << 8) | header[3];
            var body = new byte[length - 8];
            if (!ReadExactly(body)) return null;
            data.Write(body);
            // Status bits other than end of message, such as the reset-connection flag that pooled
            // SqlClient connections send, are ignored, so nothing is reset where SQL Server would
            // reset the session.
            if ((header[1] & 0x01) != 0) return (header[0], data.ToArray());
        }
    }

    private bool ReadExactly(byte[] buffer)
    {
        int read = 0;
        while (read < buffer.Length)
        {
            int n = stream.Read(buffer, read, buffer.Length - read);
            if (n <= 0) return false;
            read += n;
        }
        return true;
    }

    public void WriteMessage(byte type, byte[] payload)
    {
        int chunk = PacketSize - 8, offset = 0;
        byte id = 1;
        do
        {
            int n = Math.Min(chunk, payload.Length - offset);
            bool last = offset + n >= payload.Length;
            // Header bytes 4 and 5 stay zero, where SQL Server puts the session id.
            var packet = new byte[n + 8];
            packet[0] = type;
            packet[1] = (byte)(last ? 0x01 : 0x00);
            packet[2] = (byte)((n + 8) >> 8);
            packet[3] = (byte)(n + 8);
            packet[6] = id++;
            Array.Copy(payload, offset, packet, 8, n);
            stream.Write(packet);
            offset += n;
        } while (offset < payload.Length);
        stream.Flush();
    }
}

/// <summary>Reads the little-endian fields of a request payload.</summary>
sealed class TdsReader
{
    public readonly byte[] Data;
    public int Pos;

    public TdsReader(byte[] data, int pos = 0)
    {
        Data = data;
        Pos = pos;
    }

    public bool AtEnd => Pos >= Data.Length;
    public byte Byte() => Data[Pos++];
    public ushort UShort() { var v = BitConverter.ToUInt16(Data, Pos); Pos += 2; return v; }
    public int Int() { var v = BitConverter.ToInt32(Data, Pos); Pos += 4; return v; }
    public ulong ULong() { var v = BitConverter.ToUInt64(Data, Pos); Pos += 8; return v; }
    public byte[] Bytes(int n) { var v = Data.AsSpan(Pos, n).ToArray(); Pos += n; return v; }
    public string Unicode(int chars) => Encoding.Unicode.GetString(Bytes(chars * 2));
    public string BVarChar() => Unicode(Byte());

    /// <summary>Skips ALL_HEADERS and returns the transaction descriptor it carries (0 when none).</summary>
    public ulong AllHeaders()
    {
        int start = Pos, total = Int();
        ulong descriptor = 0;
        while (Pos < start + total)
        {
            int headerStart = Pos, length = Int();
            if (UShort() == 2) descriptor = ULong();
            Pos = headerStart + length;
        }
        Pos = start + total;
        return descriptor;
    }

    /// <summary>Reads a parameter value after its TYPE_INFO, as a .NET value for SQLite.</summary>
    public object Value()
    {
        byte type = Byte();
        switch (type)
        {
            case 0x26: // INTN
            {
                Byte();
                int length = Byte();
                if (length == 0) return DBNull.Value;
                var bytes = Bytes(length);
                long v = 0;
                for (int i = length - 1; i >= 0; i--) v = (v << 8) | bytes[i];
                if (length == 4) v = (int)v; else if (length == 2) v = (short)v;
                return v;
            }
            case 0xE7: case 0xEF: case 0xA7: case 0xAF: case 0xA5: case 0xAD: // (N)VARCHAR, (N)CHAR, VARBINARY, BINARY
            {
                int maxLength = UShort();
                if (type != 0xA5 && type != 0xAD) Bytes(5); // collation
                byte[] bytes;
                if (maxLength == 0xFFFF)
                {
                    if (ULong() == ulong.MaxValue) return DBNull.Value;
                    var all = new MemoryStream();
                    for (int chunk = Int(); chunk != 0; chunk = Int()) all.Write(Bytes(chunk));
                    bytes = all.ToArray();
                }
                else
                {
                    int length = UShort();
                    if (length == 0xFFFF) return DBNull.Value;
                    bytes = Bytes(length);
                }
                if (type == 0xA5 || type == 0xAD) return bytes;
                // VARCHAR and CHAR bytes are read as Latin-1 whatever collation was sent, whereas
                // SQL Server decodes them with the collation's code page.
                return type == 0xE7 || type == 0xEF ? Encoding.Unicode.GetString(bytes) : Encoding.Latin1.GetString(bytes);
            }
            // Other types that SQL Server accepts, such as BIT, FLTN, DATETIMEN or DECIMALN, throw
            // here. Rpc does not catch the exception, so Session.Run logs it and the connection
            // closes.
            default:
                throw new NotSupportedException("Parameter type 0x" + type.ToString("X2") + " is not supported by the stand-in.");
        }
    }
}

/// <summary>Builds the tokens of a reply.</summary>
sealed class TokenWriter
{
    public const ushort DoneMore = 0x01, DoneError = 0x02, DoneCount = 0x10, DoneAttention = 0x20;
    private static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
    private readonly MemoryStream ms = new();

    public byte[] ToArray() => ms.ToArray();
    private void B(byte v) => ms.WriteByte(v);
    private void U16(int v) => ms.Write(BitConverter.GetBytes((ushort)v));
    private void I32(int v) => ms.Write(BitConverter.GetBytes(v));
    private void U64(ulong v) => ms.Write(BitConverter.GetBytes(v));
    private void Raw(byte[] v) => ms.Write(v);
    private void BVarChar(string s) { B((byte)s.Length); Raw(Encoding.Unicode.GetBytes(s)); }
    private void USVarChar(string s) { U16(s.Length); Raw(Encoding.Unicode.GetBytes(s)); }

    public void PreLoginReply()
    {
        // VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS, terminator.
        byte[][] values = { new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }, new byte[] { 0x02 }, new byte[] { 0 }, new byte[4], new byte[] { 0 } };
        int offset = values.Length * 5 + 1;
        for (int i = 0; i < values.Length; i++)
        {
            B((byte)i);
            B((byte)(offset >> 8)); B((byte)offset);
            B((byte)(values[i].Length >> 8)); B((byte)values[i].Length);
            offset += values[i].Length;
        }
        B(0xFF);
        foreach (var v in values) Raw(v);
    }

    private void EnvChange(byte type, Action values)
    {
        B(0xE3);
        var saved = ms.Position;
        U16(0);
        var start = ms.Position;
        B(type);
        values();
        var end = ms.Position;
        ms.Position = saved;
        U16((int)(end - start));
        ms.Position = end;
    }

    public void EnvString(byte type, string newValue, string oldValue) =>
        EnvChange(type, () => { BVarChar(newValue); BVarChar(oldValue); });

    public void EnvCollation() => EnvChange(7, () => { B(5); Raw(Collation); B(0); });

    /// <summary>Begin (8), commit (9) or rollback (10) of the transaction with this descriptor.</summary>
    public void EnvTransaction(byte type, ulong descriptor) => EnvChange(type, () =>
    {
        if (type == 8) { B(8); U64(descriptor); B(0); }
        else { B(0); B(8); U64(descriptor); }
    });

    public void LoginAck()
    {
        B(0xAD);
        const string program = "SQL Server stand-in";
        U16(1 + 4 + 1 + program.Length * 2 + 4);
        B(1);
        Raw(new byte[] { 0x74, 0x00, 0x00, 0x04 });
        BVarChar(program);
        Raw(new byte[] { 15, 0, 0x07, 0xD0 });
    }

    public void Error(int number, string message, byte severity = 16)
    {
        B(0xAA);
        const string server = "STANDIN";
        U16(4 + 1 + 1 + 2 + message.Length * 2 + 1 + server.Length * 2 + 1 + 4);
        I32(number);
        B(1);
        B(severity);
        USVarChar(message);
        BVarChar(server);
        BVarChar("");
        // The line number is always 1 and the server name fixed, where SQL Server reports the
        // failing line and its own name.
        I32(1);
    }

    public void Done(ushort status, long rowCount, byte token = 0xFD, ushort command = 0xC1)
    {
        B(token);
        U16(status);
        U16(command);
        U64((ulong)rowCount);
    }

    public void ReturnStatus(int value) { B(0x79); I32(value); }

    /// <summary>COLMETADATA and ROW tokens for a result set, typed from the SQLite values.</summary>
    public void ResultSet(ResultSet result)
    {
        B(0x81);
        U16(result.Columns.Count);
        var kinds = new ColumnKind[result.Columns.Count];
        for (int c = 0; c < kinds.Length; c++)
        {
            kinds[c] = result.KindOf(c);
            I32(0);
            // Every column is flagged nullable with user type 0, whatever its definition, unlike
            // SQL Server, which reports each column's real nullability.
            U16(0x0001);
            switch (kinds[c])
            {
                case ColumnKind.Int: B(0x26); B(4); break;
                case ColumnKind.BigInt: B(0x26); B(8); break;
                case ColumnKind.Float: B(0x6D); B(8); break;
                case ColumnKind.NVarChar: B(0xE7); U16(8000); Raw(Collation); break;
                case ColumnKind.NVarCharMax: B(0xE7); U16(0xFFFF); Raw(Collation); break;
                case ColumnKind.VarBinaryMax: B(0xA5); U16(0xFFFF); break;
            }
            BVarChar(result.Columns[c]);
        }
        foreach (var row in result.Rows)
        {
            B(0xD1);
            for (int c = 0; c < kinds.Length; c++) Value(kinds[c], row[c]);
        }
    }

    private void Value(ColumnKind kind, object value)
    {
        bool isNull = value == null || value is DBNull;
        switch (kind)
        {
            case ColumnKind.Int:
                if (isNull) B(0); else { B(4); I32((int)Convert.ToInt64(value)); }
                break;
            case ColumnKind.BigInt:
                if (isNull) B(0); else { B(8); U64((ulong)Convert.ToInt64(value)); }
                break;
            case ColumnKind.Float:
                if (isNull) B(0); else { B(8); Raw(BitConverter.GetBytes(Convert.ToDouble(value))); }
                break;
            case ColumnKind.NVarChar:
                if (isNull) U16(0xFFFF);
                else { var bytes = Encoding.Unicode.GetBytes(SqlServerStandIn.ResultSet.Text(value)); U16(bytes.Length); Raw(bytes); }
                break;
            default:
                if (isNull) { U64(ulong.MaxValue); break; }
                var data = kind == ColumnKind.VarBinaryMax ? (byte[])value : Encoding.Unicode.GetBytes(SqlServerStandIn.ResultSet.Text(value));
                U64((ulong)data.Length);
                if (data.Length > 0) { I32(data.Length); Raw(data); }
                I32(0);
                break;
        }
    }
}
