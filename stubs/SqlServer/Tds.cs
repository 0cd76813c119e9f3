// Stand-in for SQL Server (stubs/SqlServer): the part of the TDS protocol that Mono's SqlClient and EF6 use.
// Packet framing, the tokens of a reply, and the data types of parameters and result columns.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;
using System.Text;

namespace SqlServerStandIn
{
    static class PacketType
    {
        public const byte SqlBatch = 0x01, Rpc = 0x03, Reply = 0x04, Attention = 0x06, TransactionManager = 0x0E, Login7 = 0x10, PreLogin = 0x12;
    }

    /// <summary>A whole client message: its packet type, status bits of the first packet, and body.</summary>
    class Message
    {
        public byte Type;
        public byte Status;
        public byte[] Body;
    }

    class TdsStream
    {
        readonly NetworkStream stream;
        public int PacketSize = 4096;

        public TdsStream(NetworkStream stream) { this.stream = stream; }

        void ReadExactly(byte[] buffer, int offset, int count)
        {
            while (count > 0)
            {
                int n = stream.Read(buffer, offset, count);
                if (n <= 0) throw new EndOfStreamException();
                offset += n; count -= n;
            }
        }

        /// <summary>Reads packets up to the one flagged end-of-message; null when the client has gone.</summary>
        public Message ReadMessage()
        {
            var body = new MemoryStream();
            var header = new byte[8];
            Message message = null;
            while (true)
            {
                try { ReadExactly(header, 0, 8); }
                catch (Exception) { return null; }
                int length = (header[2] << 8) | header[3];
                var data = new byte[length - 8];
                try { ReadExactly(data, 0, data.Length); }
                catch (Exception) { return null; }
                if (message == null) message = new Message { Type = header[0], Status = header[1] };
                body.Write(data, 0, data.Length);
                if ((header[1] & 0x01) != 0) break;
            }
            message.Body = body.ToArray();
            return message;
        }

        public void Send(byte type, byte[] data)
        {
            int max = PacketSize - 8, offset = 0, id = 1;
            do
            {
                int n = Math.Min(max, data.Length - offset);
                var packet = new byte[n + 8];
                packet[0] = type;
                packet[1] = (byte)(offset + n >= data.Length ? 0x01 : 0x00);
                // Bytes 4 and 5, which carry the server process ID in SQL Server's replies, stay 0
                // here.
                packet[2] = (byte)((n + 8) >> 8); packet[3] = (byte)(n + 8);
                packet[6] = (byte)(id++ & 0xFF);
                Buffer.BlockCopy(data, offset, packet, 8, n);
                stream.Write(packet, 0, packet.Length);
                offset += n;
            } while (offset < data.Length);
            stream.Flush();
        }
    }

    /// <summary>Reads the little-endian fields of a client message.</summary>
    class TdsReader
    {
        readonly byte[] data;
        public int Position;
        public TdsReader(byte[] data, int position = 0) { this.data = data; Position = position; }
        public bool AtEnd => Position >= data.Length;
        public byte Byte() => data[Position++];
        public ushort UShort() { var v = BitConverter.ToUInt16(data, Position); Position += 2; return v; }
        public int Int() { var v = BitConverter.ToInt32(data, Position); Position += 4; return v; }
        public long Long() { var v = BitConverter.ToInt64(data, Position); Position += 8; return v; }
        public byte[] Bytes(int n) { var v = new byte[n]; Buffer.BlockCopy(data, Position, v, 0, n); Position += n; return v; }
        public string Unicode(int chars) { var v = Encoding.Unicode.GetString(data, Position, chars * 2); Position += chars * 2; return v; }
        public string BVarChar() => Unicode(Byte());

        /// <summary>Skips ALL_HEADERS (transaction descriptor etc.) at the start of a request.</summary>
        public void SkipAllHeaders()
        {
            int total = BitConverter.ToInt32(data, Position);
            Position += total;
        }

        /// <summary>Reads a partially length-prefixed value (the max types).</summary>
        public byte[] Plp()
        {
            ulong total = (ulong)Long();
            if (total == 0xFFFFFFFFFFFFFFFF) return null;
            var result = new MemoryStream();
            while (true)
            {
                int chunk = Int();
                if (chunk == 0) break;
                result.Write(data, Position, chunk);
                Position += chunk;
            }
            return result.ToArray();
        }
    }

    /// <summary>Builds the token stream of a reply.</summary>
    class TokenWriter
    {
        public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 }; // Latin1_General, case-insensitive, LCID 1033
        readonly MemoryStream buffer = new MemoryStream();
        readonly BinaryWriter w;
        public TokenWriter() { w = new BinaryWriter(buffer, Encoding.Unicode); }
        public byte[] ToArray() => buffer.ToArray();

        public void Byte(byte b) => w.Write(b);
        public void UShort(int v) => w.Write((ushort)v);
        public void Int(int v) => w.Write(v);
        public void Long(long v) => w.Write(v);
        public void Bytes(byte[] b) => w.Write(b);
        public void BVarChar(string s) { w.Write((byte)s.Length); w.Write(Encoding.Unicode.GetBytes(s)); }
        public void UsVarChar(string s) { w.Write((ushort)s.Length); w.Write(Encoding.Unicode.GetBytes(s)); }

        byte[] Sub(Action<TokenWriter> body) { var t = new TokenWriter(); body(t); return t.ToArray(); }

        public void EnvChange(byte type, byte[] newValue, byte[] oldValue)
        {
            var b = Sub(t => { t.Byte(type); t.Byte((byte)newValue.Length); t.Bytes(newValue); t.Byte((byte)oldValue.Length); t.Bytes(oldValue); });
            Byte(0xE3); UShort(b.Length); Bytes(b);
        }

        public void EnvChange(byte type, string newValue, string oldValue)
        {
            var b = Sub(t => { t.Byte(type); t.BVarChar(newValue); t.BVarChar(oldValue); });
            Byte(0xE3); UShort(b.Length); Bytes(b);
        }

        public void LoginAck()
        {
            var b = Sub(t => { t.Byte(1); t.Bytes(new byte[] { 0x74, 0x00, 0x00, 0x04 }); t.BVarChar("Microsoft SQL Server"); t.Bytes(new byte[] { 13, 0, 0x0F, 0xA1 }); });
            Byte(0xAD); UShort(b.Length); Bytes(b);
        }

        public void Error(int number, string message, byte severity = 16)
        {
            // The state is always 1, the server name is fixed and the line number is always 1,
            // where SQL Server reports the real state, server and line of the error.
            var b = Sub(t => { t.Int(number); t.Byte(1); t.Byte(severity); t.UsVarChar(message); t.BVarChar("standin"); t.BVarChar(""); t.Int(1); });
            Byte(0xAA); UShort(b.Length); Bytes(b);
        }

        public const int DoneMore = 0x01, DoneError = 0x02, DoneCount = 0x10, DoneAttention = 0x20;
        public void Done(byte token, int status, int curCmd, long rows) { Byte(token); UShort(status); UShort(curCmd); Long(rows); }
        public void ReturnStatus(int value) { Byte(0x79); Int(value); }
    }

    /// <summary>The TDS type a result column is sent as.</summary>
    enum ColumnKind { Int, Bit, Float, Decimal, DateTime, NVarChar, VarBinary, Guid }

    class ResultColumn
    {
        public string Name;
        public ColumnKind Kind;
        public int Size;     // bytes for Int/Float; max chars for NVarChar (-1 = max)
        public byte Scale;   // Decimal

        public void WriteMetadata(TokenWriter w)
        {
            // Every column is flagged nullable whatever its definition, unlike SQL Server, which
            // reports each column's real nullability.
            w.Int(0); w.UShort(0x0009); // user type; flags: nullable, updateable unknown
            switch (Kind)
            {
                case ColumnKind.Int: w.Byte(0x26); w.Byte((byte)Size); break;
                case ColumnKind.Bit: w.Byte(0x68); w.Byte(1); break;
                case ColumnKind.Float: w.Byte(0x6D); w.Byte(8); break;
                // Precision is always 38, whatever precision the column declares.
                case ColumnKind.Decimal: w.Byte(0x6A); w.Byte(17); w.Byte(38); w.Byte(Scale); break;
                // Date and timestamp columns all go out as legacy DATETIME, with 1/300 second
                // precision and any offset dropped, where SQL Server would send date, datetime2 or
                // datetimeoffset as declared.
                case ColumnKind.DateTime: w.Byte(0x6F); w.Byte(8); break;
                case ColumnKind.Guid: w.Byte(0x24); w.Byte(16); break;
                case ColumnKind.NVarChar: w.Byte(0xE7); w.UShort(Size < 0 ? 0xFFFF : Math.Max(2, Size * 2)); w.Bytes(TokenWriter.Collation); break;
                // Binary columns are always sent as varbinary(max), whatever length the column
                // declares.
                case ColumnKind.VarBinary: w.Byte(0xA5); w.UShort(0xFFFF); break;
            }
            w.BVarChar(Name ?? "");
        }

        public void WriteValue(TokenWriter w, object value)
        {
            bool isNull = value == null || value is DBNull;
            switch (Kind)
            {
                case ColumnKind.Int:
                    if (isNull) { w.Byte(0); break; }
                    w.Byte((byte)Size);
                    long l = Convert.ToInt64(value);
                    if (Size == 1) w.Byte((byte)l); else if (Size == 2) w.UShort((ushort)(short)l); else if (Size == 4) w.Int((int)l); else w.Long(l);
                    break;
                case ColumnKind.Bit:
                    if (isNull) { w.Byte(0); break; }
                    w.Byte(1); w.Byte((byte)(Convert.ToBoolean(value) ? 1 : 0));
                    break;
                case ColumnKind.Float:
                    if (isNull) { w.Byte(0); break; }
                    w.Byte(8); w.Bytes(BitConverter.GetBytes(Convert.ToDouble(value)));
                    break;
                case ColumnKind.Decimal:
                    if (isNull) { w.Byte(0); break; }
                    {
                        decimal d = Math.Round(Convert.ToDecimal(value), Scale);
                        var scaled = System.Numerics.BigInteger.Parse(Math.Abs(d).ToString("F" + Scale, System.Globalization.CultureInfo.InvariantCulture).Replace(".", ""));
                        var bytes = scaled.ToByteArray();
                        var magnitude = new byte[16];
                        Buffer.BlockCopy(bytes, 0, magnitude, 0, Math.Min(16, bytes.Length));
                        w.Byte(17); w.Byte((byte)(d < 0 ? 0 : 1)); w.Bytes(magnitude);
                    }
                    break;
                case ColumnKind.DateTime:
                    if (isNull) { w.Byte(0); break; }
                    {
                        var dt = value is DateTimeOffset dto ? dto.DateTime : Convert.ToDateTime(value);
                        int days = (int)(dt.Date - new DateTime(1900, 1, 1)).TotalDays;
                        uint ticks = (uint)Math.Round(dt.TimeOfDay.Ticks / (TimeSpan.TicksPerSecond / 300.0));
                        w.Byte(8); w.Int(days); w.Int((int)ticks);
                    }
                    break;
                case ColumnKind.Guid:
                    if (isNull) { w.Byte(0); break; }
                    w.Byte(16); w.Bytes(((Guid)value).ToByteArray());
                    break;
                case ColumnKind.NVarChar:
                    {
                        string s = isNull ? null : Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture);
                        if (Size >= 0)
                        {
                            if (s == null) { w.UShort(0xFFFF); break; }
                            var b = Encoding.Unicode.GetBytes(s); w.UShort(b.Length); w.Bytes(b);
                        }
                        else WritePlp(w, s == null ? null : Encoding.Unicode.GetBytes(s));
                    }
                    break;
                case ColumnKind.VarBinary:
                    WritePlp(w, isNull ? null : (byte[])value);
                    break;
            }
        }

        static void WritePlp(TokenWriter w, byte[] b)
        {
            if (b == null) { w.Long(-1); return; }
            w.Long(b.Length);
            if (b.Length > 0) { w.Int(b.Length); w.Bytes(b); }
            w.Int(0);
        }
    }

    /// <summary>Reads the TYPE_INFO and value of one RPC parameter into a CLR value.</summary>
    static class ParameterReader
    {
        public static object Read(TdsReader r)
        {
            byte type = r.Byte();
            switch (type)
            {
                case 0x26: { r.Byte(); int n = r.Byte(); if (n == 0) return null; return n == 1 ? (object)(int)r.Byte() : n == 2 ? (object)(int)(short)r.UShort() : n == 4 ? (object)r.Int() : r.Long(); }
                case 0x68: { r.Byte(); int n = r.Byte(); if (n == 0) return null; return r.Byte() != 0; }
                case 0x6D: { r.Byte(); int n = r.Byte(); if (n == 0) return null; return n == 4 ? (double)BitConverter.ToSingle(r.Bytes(4), 0) : BitConverter.ToDouble(r.Bytes(8), 0); }
                case 0x6A: case 0x6C:
                    {
                        r.Byte(); r.Byte(); byte scale = r.Byte();
                        int n = r.Byte(); if (n == 0) return null;
                        bool positive = r.Byte() == 1;
                        var mag = r.Bytes(n - 1);
                        var big = new System.Numerics.BigInteger(Concat(mag, new byte[] { 0 }));
                        decimal d = (decimal)big;
                        for (int i = 0; i < scale; i++) d /= 10m;
                        return positive ? d : -d;
                    }
                case 0x6E: { r.Byte(); int n = r.Byte(); if (n == 0) return null; if (n == 4) return r.Int() / 10000m; long hi = (uint)r.Int(); long lo = (uint)r.Int(); return ((hi << 32) | lo) / 10000m; }
                case 0x6F:
                    {
                        r.Byte(); int n = r.Byte(); if (n == 0) return null;
                        if (n == 4) { int d = r.UShort(); int m = r.UShort(); return new DateTime(1900, 1, 1).AddDays(d).AddMinutes(m); }
                        return DateTime1900(r);
                    }
                case 0x28: { int n = r.Byte(); if (n == 0) return null; return new DateTime(1, 1, 1).AddDays(Days(r)); }
                case 0x29: { byte scale = r.Byte(); int n = r.Byte(); if (n == 0) return null; return TimeSpan.FromTicks(TimeTicks(r, n, scale)); }
                case 0x2A:
                    {
                        byte scale = r.Byte(); int n = r.Byte(); if (n == 0) return null;
                        long t = TimeTicks(r, n - 3, scale);
                        return new DateTime(1, 1, 1).AddDays(Days(r)).AddTicks(t);
                    }
                case 0x2B:
                    {
                        byte scale = r.Byte(); int n = r.Byte(); if (n == 0) return null;
                        long t = TimeTicks(r, n - 5, scale);
                        var utc = new DateTime(1, 1, 1).AddDays(Days(r)).AddTicks(t);
                        short offset = (short)r.UShort();
                        // Only the local date and time are kept and the offset is lost, whereas
                        // SQL Server keeps a datetimeoffset together with its offset.
                        return utc.AddMinutes(offset);
                    }
                case 0x24: { r.Byte(); int n = r.Byte(); if (n == 0) return null; return new Guid(r.Bytes(16)); }
                case 0xE7: case 0xEF: case 0xA7: case 0xAF:
                    {
                        int max = r.UShort(); r.Bytes(5);
                        // Non-Unicode text is decoded as code page 1252 whatever collation the
                        // five skipped bytes name, where SQL Server uses the collation's code
                        // page.
                        bool unicode = type == 0xE7 || type == 0xEF;
                        byte[] b;
                        if (max == 0xFFFF) b = r.Plp();
                        else { int n = r.UShort(); b = n == 0xFFFF ? null : r.Bytes(n); }
                        return b == null ? null : Text(b, unicode);
                    }
                case 0xA5: case 0xAD:
                    {
                        int max = r.UShort();
                        if (max == 0xFFFF) return r.Plp();
                        int n = r.UShort(); return n == 0xFFFF ? null : r.Bytes(n);
                    }
                case 0x38: return r.Int();
                case 0x7F: return r.Long();
                case 0x34: return (int)(short)r.UShort();
                case 0x30: return (int)r.Byte();
                case 0x32: return r.Byte() != 0;
                case 0x3E: return BitConverter.ToDouble(r.Bytes(8), 0);
                case 0x3D: return DateTime1900(r);
                case 0x63: case 0x23: case 0x22:
                    {
                        // NTEXT/TEXT/IMAGE: SqlClient sends long strings so
                        r.Int(); if (type != 0x22) r.Bytes(5);
                        int n = r.Int(); if (n == -1) return null;
                        var b = r.Bytes(n);
                        return type == 0x22 ? (object)b : Text(b, type == 0x63);
                    }
                case 0x1F: return null;
                // Types not listed here, such as xml or sql_variant, are refused, and Session
                // reports that as error 8000, where SQL Server accepts them.
                default: throw new NotSupportedException("parameter type 0x" + type.ToString("X2"));
            }
        }

        static byte[] Concat(byte[] a, byte[] b) { var c = new byte[a.Length + b.Length]; a.CopyTo(c, 0); b.CopyTo(c, a.Length); return c; }
        static string Text(byte[] b, bool unicode) => unicode ? Encoding.Unicode.GetString(b) : Encoding.GetEncoding(1252).GetString(b);

        /// <summary>DATETIME: days since 1900-01-01, then 1/300 seconds since midnight.</summary>
        static DateTime DateTime1900(TdsReader r)
        {
            int days = r.Int(); uint ticks = (uint)r.Int();
            return new DateTime(1900, 1, 1).AddDays(days).AddTicks((long)Math.Round(ticks * (TimeSpan.TicksPerSecond / 300.0)));
        }
        static int Days(TdsReader r) { var b = r.Bytes(3); return b[0] | (b[1] << 8) | (b[2] << 16); }
        static long TimeTicks(TdsReader r, int n, byte scale)
        {
            var b = r.Bytes(n); long v = 0;
            for (int i = n - 1; i >= 0; i--) v = (v << 8) | b[i];
            for (int i = scale; i < 7; i++) v *= 10;
            for (int i = 7; i < scale; i++) v /= 10;
            return v;
        }
    }
}
