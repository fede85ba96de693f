// Stand-in for SQL Server: the TDS wire format (packets, tokens, data types) that SqlClient speaks.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;
using System.Text;

namespace SqlServerStandIn
{
    /// <summary>SQL Server data types the stand-in sends and receives.</summary>
    public enum SqlT { Int, SmallInt, TinyInt, BigInt, Bit, Float, Money, Decimal, DateTime, NVarChar, VarBinary }

    /// <summary>A column or parameter type: the SQL type with its precision and scale.</summary>
    public class SqlType
    {
        public SqlT T;
        public byte Precision = 18, Scale;

        public SqlType(SqlT t, byte precision = 18, byte scale = 0) { T = t; Precision = precision; Scale = scale; }

        /// <summary>Maps a declared T-SQL type name, as kept by SQLite, to the type sent to clients.</summary>
        public static SqlType FromDecl(string decl)
        {
            if (string.IsNullOrEmpty(decl)) return null;
            string d = decl.ToLowerInvariant();
            if (d.Contains("bigint")) return new SqlType(SqlT.BigInt);
            if (d.Contains("smallint")) return new SqlType(SqlT.SmallInt);
            if (d.Contains("tinyint")) return new SqlType(SqlT.TinyInt);
            if (d.Contains("int")) return new SqlType(SqlT.Int);
            if (d.StartsWith("bit")) return new SqlType(SqlT.Bit);
            if (d.Contains("money")) return new SqlType(SqlT.Money);
            if (d.StartsWith("decimal") || d.StartsWith("numeric"))
            {
                byte p = 18, s = 0;
                int open = d.IndexOf('(');
                if (open > 0)
                {
                    string[] ps = d.Substring(open + 1).TrimEnd(')', ' ').Split(',');
                    p = byte.Parse(ps[0].Trim());
                    if (ps.Length > 1) s = byte.Parse(ps[1].Trim());
                }
                return new SqlType(SqlT.Decimal, p, s);
            }
            if (d.StartsWith("float") || d.StartsWith("real") || d.StartsWith("double")) return new SqlType(SqlT.Float);
            if (d.Contains("date") || d.StartsWith("time")) return new SqlType(SqlT.DateTime);
            if (d.Contains("char") || d.Contains("text") || d.Contains("clob") || d.StartsWith("uniqueidentifier") || d.StartsWith("xml") || d.StartsWith("sysname")) return new SqlType(SqlT.NVarChar);
            if (d.Contains("binary") || d.Contains("blob") || d.StartsWith("image")) return new SqlType(SqlT.VarBinary);
            return null;
        }
    }

    /// <summary>Reads TDS messages (one or more packets up to end-of-message) from a client.</summary>
    public class TdsReader
    {
        private readonly Stream stream;
        public TdsReader(Stream stream) { this.stream = stream; }

        /// <summary>Returns false when the client has closed the connection.</summary>
        public bool ReadMessage(out byte type, out byte status, out byte[] payload)
        {
            var data = new MemoryStream();
            type = 0; status = 0; payload = null;
            while (true)
            {
                byte[] header = ReadExactly(8);
                if (header == null) return false;
                type = header[0];
                status |= header[1];
                int length = (header[2] << 8) | header[3];
                byte[] body = ReadExactly(length - 8);
                if (body == null) return false;
                data.Write(body, 0, body.Length);
                if ((header[1] & 0x01) != 0) break;
            }
            payload = data.ToArray();
            return true;
        }

        private byte[] ReadExactly(int count)
        {
            byte[] buffer = new byte[count];
            int read = 0;
            while (read < count)
            {
                int n;
                try { n = stream.Read(buffer, read, count - read); }
                catch (IOException) { return null; }
                if (n == 0) return null;
                read += n;
            }
            return buffer;
        }
    }

    /// <summary>Builds a response message out of tokens and sends it in packets.</summary>
    public class TdsWriter
    {
        public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 }; // Latin1_General_CI_AS
        private readonly MemoryStream buffer = new MemoryStream();
        private readonly BinaryWriter w;
        public int PacketSize = 4096;

        public TdsWriter() { w = new BinaryWriter(buffer, Encoding.Unicode); }

        public void Send(Stream stream, byte type = 0x04)
        {
            byte[] data = buffer.ToArray();
            int chunk = PacketSize - 8, packetId = 1;
            for (int offset = 0; offset < data.Length || offset == 0; offset += chunk)
            {
                int n = Math.Min(chunk, data.Length - offset);
                bool last = offset + n >= data.Length;
                // The two header bytes that follow the length are always zero in this stub,
                // whereas SQL Server puts the session's SPID there.
                byte[] header = { type, (byte)(last ? 1 : 0), (byte)((n + 8) >> 8), (byte)((n + 8) & 0xFF), 0, 0, (byte)packetId++, 0 };
                stream.Write(header, 0, 8);
                stream.Write(data, offset, n);
                if (last) break;
            }
            stream.Flush();
            buffer.SetLength(0);
        }

        public void Raw(byte[] bytes) { w.Write(bytes); }
        public void Byte(byte b) { w.Write(b); }
        public void UShort(int v) { w.Write((ushort)v); }
        public void Int(int v) { w.Write(v); }

        public void BVarChar(string s) { s = s ?? ""; w.Write((byte)s.Length); w.Write(Encoding.Unicode.GetBytes(s)); }
        public void USVarChar(string s) { s = s ?? ""; w.Write((ushort)s.Length); w.Write(Encoding.Unicode.GetBytes(s)); }

        /// <summary>A token whose body is prefixed by its ushort length.</summary>
        private void Sized(byte token, Action<BinaryWriter> body)
        {
            var m = new MemoryStream();
            var bw = new BinaryWriter(m, Encoding.Unicode);
            body(bw);
            w.Write(token);
            w.Write((ushort)m.Length);
            w.Write(m.ToArray());
        }

        private static void BV(BinaryWriter bw, string s) { bw.Write((byte)s.Length); bw.Write(Encoding.Unicode.GetBytes(s)); }

        public void EnvChange(byte kind, string newValue, string oldValue)
        {
            Sized(0xE3, bw => { bw.Write(kind); BV(bw, newValue); BV(bw, oldValue); });
        }

        public void EnvCollation()
        {
            Sized(0xE3, bw => { bw.Write((byte)7); bw.Write((byte)5); bw.Write(Collation); bw.Write((byte)0); });
        }

        public void LoginAck()
        {
            Sized(0xAD, bw =>
            {
                bw.Write((byte)1);
                bw.Write(new byte[] { 0x74, 0x00, 0x00, 0x04 });
                BV(bw, "Microsoft SQL Server");
                // The TDS and server version bytes are fixed in this stub, whatever the client
                // asked for in its login, whereas SQL Server acknowledges the TDS version it
                // settled on with the client.
                bw.Write(new byte[] { 11, 0, 0x0C, 0x38 });
            });
        }

        public void Message(bool error, int number, byte state, byte severity, string text, string proc = "", int line = 1)
        {
            Sized(error ? (byte)0xAA : (byte)0xAB, bw =>
            {
                bw.Write(number); bw.Write(state); bw.Write(severity);
                bw.Write((ushort)text.Length); bw.Write(Encoding.Unicode.GetBytes(text));
                // The server name in every info or error message is this fixed text, whereas SQL
                // Server sends its own instance name.
                BV(bw, "STANDIN"); BV(bw, proc ?? ""); bw.Write(line);
            });
        }

        public const ushort DoneMore = 0x01, DoneError = 0x02, DoneCount = 0x10;

        public void Done(byte token, ushort status, ushort curCmd, long rows)
        {
            w.Write(token); w.Write(status); w.Write(curCmd); w.Write(rows);
        }

        public void ReturnStatus(int value) { w.Write((byte)0x79); w.Write(value); }

        public void ColMetadata(IList<string> names, IList<SqlType> types, IList<bool> plp)
        {
            w.Write((byte)0x81);
            w.Write((ushort)names.Count);
            for (int i = 0; i < names.Count; i++)
            {
                w.Write(0); // user type
                // Every column gets the same flags here, whatever its schema, whereas SQL Server
                // reports each column's actual nullability and updatability.
                w.Write((ushort)0x0009); // nullable, updatable
                TypeInfo(types[i], plp[i]);
                BVarChar(names[i]);
            }
        }

        public void Row(IList<object> values, IList<SqlType> types, IList<bool> plp)
        {
            w.Write((byte)0xD1);
            for (int i = 0; i < values.Count; i++) Value(types[i], plp[i], values[i]);
        }

        public void ReturnValue(int ordinal, string name, SqlType type, object value)
        {
            bool plp = type.T == SqlT.NVarChar || type.T == SqlT.VarBinary;
            w.Write((byte)0xAC);
            w.Write((ushort)ordinal);
            BVarChar(name);
            w.Write((byte)0x01);
            w.Write(0);
            w.Write((ushort)0x0009);
            TypeInfo(type, plp);
            Value(type, plp, value);
        }

        private void TypeInfo(SqlType t, bool plp)
        {
            switch (t.T)
            {
                case SqlT.Int: w.Write((byte)0x26); w.Write((byte)4); break;
                case SqlT.SmallInt: w.Write((byte)0x26); w.Write((byte)2); break;
                case SqlT.TinyInt: w.Write((byte)0x26); w.Write((byte)1); break;
                case SqlT.BigInt: w.Write((byte)0x26); w.Write((byte)8); break;
                case SqlT.Bit: w.Write((byte)0x68); w.Write((byte)1); break;
                case SqlT.Float: w.Write((byte)0x6D); w.Write((byte)8); break;
                case SqlT.Money: w.Write((byte)0x6E); w.Write((byte)8); break;
                case SqlT.Decimal: w.Write((byte)0x6A); w.Write((byte)17); w.Write(t.Precision); w.Write(t.Scale); break;
                case SqlT.DateTime: w.Write((byte)0x6F); w.Write((byte)8); break;
                case SqlT.NVarChar: w.Write((byte)0xE7); w.Write(plp ? (ushort)0xFFFF : (ushort)8000); w.Write(Collation); break;
                case SqlT.VarBinary: w.Write((byte)0xA5); w.Write(plp ? (ushort)0xFFFF : (ushort)8000); break;
            }
        }

        private void Value(SqlType t, bool plp, object v)
        {
            if (v is DBNull) v = null;
            switch (t.T)
            {
                case SqlT.Int:
                case SqlT.SmallInt:
                case SqlT.TinyInt:
                case SqlT.BigInt:
                    int size = t.T == SqlT.Int ? 4 : t.T == SqlT.SmallInt ? 2 : t.T == SqlT.TinyInt ? 1 : 8;
                    if (v == null) { w.Write((byte)0); break; }
                    long l = Convert.ToInt64(Math.Round(Values.ToDouble(v)));
                    w.Write((byte)size);
                    if (size == 1) w.Write((byte)l); else if (size == 2) w.Write((short)l); else if (size == 4) w.Write((int)l); else w.Write(l);
                    break;
                case SqlT.Bit:
                    if (v == null) { w.Write((byte)0); break; }
                    w.Write((byte)1); w.Write((byte)(Values.ToDouble(v) != 0 ? 1 : 0));
                    break;
                case SqlT.Float:
                    if (v == null) { w.Write((byte)0); break; }
                    w.Write((byte)8); w.Write(Values.ToDouble(v));
                    break;
                case SqlT.Money:
                    if (v == null) { w.Write((byte)0); break; }
                    long money = (long)Math.Round(Values.ToDecimal(v) * 10000m);
                    w.Write((byte)8); w.Write((int)(money >> 32)); w.Write((uint)money);
                    break;
                case SqlT.Decimal:
                    if (v == null) { w.Write((byte)0); break; }
                    decimal d = Math.Round(Values.ToDecimal(v), t.Scale, MidpointRounding.AwayFromZero);
                    decimal unscaled = Math.Abs(d);
                    for (int i = 0; i < t.Scale; i++) unscaled *= 10;
                    int[] bits = decimal.GetBits(decimal.Truncate(unscaled));
                    w.Write((byte)17); w.Write((byte)(d < 0 ? 0 : 1));
                    w.Write(bits[0]); w.Write(bits[1]); w.Write(bits[2]); w.Write(0);
                    break;
                case SqlT.DateTime:
                    if (v == null) { w.Write((byte)0); break; }
                    DateTime dt = Values.ToDateTime(v);
                    w.Write((byte)8);
                    w.Write((int)(dt.Date - new DateTime(1900, 1, 1)).TotalDays);
                    w.Write((uint)Math.Round(dt.TimeOfDay.TotalMilliseconds * 0.3));
                    break;
                case SqlT.NVarChar:
                case SqlT.VarBinary:
                    byte[] bytes = v == null ? null : t.T == SqlT.VarBinary ? (v as byte[] ?? Encoding.UTF8.GetBytes(Values.ToText(v))) : Encoding.Unicode.GetBytes(Values.ToText(v));
                    if (plp)
                    {
                        if (bytes == null) { w.Write(ulong.MaxValue); break; }
                        w.Write((ulong)bytes.Length);
                        if (bytes.Length > 0) { w.Write(bytes.Length); w.Write(bytes); }
                        w.Write(0);
                    }
                    else if (bytes == null) w.Write((ushort)0xFFFF);
                    else { w.Write((ushort)bytes.Length); w.Write(bytes); }
                    break;
            }
        }
    }

    /// <summary>Conversions between SQLite values (long, double, string, byte[]) and T-SQL types.</summary>
    public static class Values
    {
        public static readonly System.Globalization.CultureInfo Inv = System.Globalization.CultureInfo.InvariantCulture;

        public static double ToDouble(object v)
        {
            if (v is string s) return double.Parse(s.Trim(), Inv);
            return Convert.ToDouble(v, Inv);
        }

        public static decimal ToDecimal(object v)
        {
            if (v is string s) return decimal.Parse(s.Trim(), System.Globalization.NumberStyles.Float, Inv);
            if (v is double dbl) return (decimal)dbl;
            return Convert.ToDecimal(v, Inv);
        }

        public static DateTime ToDateTime(object v)
        {
            if (v is DateTime d) return d;
            if (v is string s) return DateTime.Parse(s, Inv);
            return new DateTime(1900, 1, 1).AddDays(ToDouble(v));
        }

        public static string ToText(object v)
        {
            if (v is double d) return d.ToString("R", Inv);
            if (v is byte[] b) return Encoding.UTF8.GetString(b);
            return Convert.ToString(v, Inv);
        }

        public static string DateText(DateTime d) { return d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv); }

        /// <summary>Brings a value to what SQLite stores for the given type (numbers, text, blobs).</summary>
        public static object Coerce(object v, SqlType t)
        {
            if (v == null || v is DBNull || t == null) return v;
            switch (t.T)
            {
                case SqlT.Int: case SqlT.SmallInt: case SqlT.TinyInt: case SqlT.BigInt: case SqlT.Bit:
                    return Convert.ToInt64(Math.Round(ToDouble(v)));
                case SqlT.Float: case SqlT.Money: case SqlT.Decimal:
                    return ToDouble(v);
                case SqlT.DateTime:
                    return DateText(ToDateTime(v));
                case SqlT.NVarChar:
                    return ToText(v);
                default:
                    return v;
            }
        }
    }

    /// <summary>Decodes the parameters of an RPC request.</summary>
    public class RpcParam
    {
        public string Name;
        public bool Output;
        public SqlType Type;
        public object Value;
    }

    public class PayloadReader
    {
        private readonly byte[] data;
        public int Pos;
        public PayloadReader(byte[] data, int pos = 0) { this.data = data; Pos = pos; }

        public bool AtEnd => Pos >= data.Length;
        public byte Byte() => data[Pos++];
        public ushort UShort() { ushort v = BitConverter.ToUInt16(data, Pos); Pos += 2; return v; }
        public int Int() { int v = BitConverter.ToInt32(data, Pos); Pos += 4; return v; }
        public uint UInt() { uint v = BitConverter.ToUInt32(data, Pos); Pos += 4; return v; }
        public long Long() { long v = BitConverter.ToInt64(data, Pos); Pos += 8; return v; }
        public byte[] Bytes(int n) { byte[] b = new byte[n]; Array.Copy(data, Pos, b, 0, n); Pos += n; return b; }
        public string Unicode(int chars) { string s = Encoding.Unicode.GetString(data, Pos, chars * 2); Pos += chars * 2; return s; }

        public void SkipAllHeaders() { int total = BitConverter.ToInt32(data, Pos); Pos += total; }

        public RpcParam Param()
        {
            var p = new RpcParam { Name = Unicode(Byte()) };
            p.Output = (Byte() & 0x01) != 0;
            byte type = Byte();
            switch (type)
            {
                case 0x30: p.Type = new SqlType(SqlT.TinyInt); p.Value = (long)Byte(); break;
                case 0x32: p.Type = new SqlType(SqlT.Bit); p.Value = (long)Byte(); break;
                case 0x34: p.Type = new SqlType(SqlT.SmallInt); p.Value = (long)(short)UShort(); break;
                case 0x38: p.Type = new SqlType(SqlT.Int); p.Value = (long)Int(); break;
                case 0x7F: p.Type = new SqlType(SqlT.BigInt); p.Value = Long(); break;
                case 0x3E: p.Type = new SqlType(SqlT.Float); p.Value = BitConverter.Int64BitsToDouble(Long()); break;
                case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: case 0x24:
                    {
                        byte max = Byte();
                        byte len = Byte();
                        p.Type = type == 0x26 ? new SqlType(max == 8 ? SqlT.BigInt : max == 2 ? SqlT.SmallInt : max == 1 ? SqlT.TinyInt : SqlT.Int)
                            : type == 0x68 ? new SqlType(SqlT.Bit) : type == 0x6D ? new SqlType(SqlT.Float)
                            : type == 0x6E ? new SqlType(SqlT.Money) : type == 0x6F ? new SqlType(SqlT.DateTime) : new SqlType(SqlT.NVarChar);
                        if (len == 0) break;
                        byte[] b = Bytes(len);
                        if (type == 0x26) p.Value = len == 1 ? b[0] : len == 2 ? BitConverter.ToInt16(b, 0) : len == 4 ? BitConverter.ToInt32(b, 0) : BitConverter.ToInt64(b, 0);
                        else if (type == 0x68) p.Value = (long)b[0];
                        else if (type == 0x6D) p.Value = len == 4 ? BitConverter.ToSingle(b, 0) : BitConverter.ToDouble(b, 0);
                        else if (type == 0x6E) p.Value = len == 4 ? BitConverter.ToInt32(b, 0) / 10000.0 : (((long)BitConverter.ToInt32(b, 0) << 32) | BitConverter.ToUInt32(b, 4)) / 10000.0;
                        else if (type == 0x6F)
                        {
                            DateTime d = len == 4 ? new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                                : new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) / 0.3));
                            p.Value = Values.DateText(d);
                        }
                        else p.Value = new Guid(b).ToString();
                        if (p.Value is IConvertible && !(p.Value is string) && !(p.Value is double)) p.Value = Convert.ToInt64(p.Value);
                        if (p.Value is float f) p.Value = (double)f;
                        break;
                    }
                case 0x6A: case 0x6C:
                    {
                        Byte();
                        byte precision = Byte(), scale = Byte();
                        p.Type = new SqlType(SqlT.Decimal, precision, scale);
                        byte len = Byte();
                        if (len == 0) break;
                        byte sign = Byte();
                        byte[] mag = Bytes(len - 1);
                        System.Numerics.BigInteger big = new System.Numerics.BigInteger(mag, true);
                        decimal value = (decimal)big;
                        for (int i = 0; i < scale; i++) value /= 10;
                        p.Value = (double)(sign == 1 ? value : -value);
                        break;
                    }
                case 0x28: case 0x29: case 0x2A: case 0x2B:
                    {
                        byte scale = type == 0x28 ? (byte)0 : Byte();
                        p.Type = new SqlType(SqlT.DateTime);
                        byte len = Byte();
                        if (len == 0) break;
                        byte[] b = Bytes(len);
                        int timeLen = type == 0x28 ? 0 : scale <= 2 ? 3 : scale <= 4 ? 4 : 5;
                        long ticks = 0;
                        for (int i = timeLen - 1; i >= 0; i--) ticks = (ticks << 8) | b[i];
                        for (int i = scale; i < 7; i++) ticks *= 10;
                        DateTime d = DateTime.MinValue;
                        // For a datetimeoffset value, the last two bytes (the offset in minutes)
                        // are read but dropped, so only the UTC date and time are kept, whereas
                        // SQL Server stores the offset with the value.
                        if (type != 0x29) d = d.AddDays(b[timeLen] | (b[timeLen + 1] << 8) | (b[timeLen + 2] << 16));
                        p.Value = Values.DateText(d.AddTicks(ticks));
                        break;
                    }
                case 0xA5: case 0xA7: case 0xAD: case 0xAF: case 0xE7: case 0xEF:
                    {
                        ushort max = UShort();
                        bool text = type != 0xA5 && type != 0xAD;
                        // The five collation bytes are skipped. Non-Unicode text is then decoded
                        // as Latin-1 whatever collation the client sent, whereas SQL Server uses
                        // that collation's code page.
                        if (text) Bytes(5);
                        p.Type = new SqlType(text ? SqlT.NVarChar : SqlT.VarBinary);
                        byte[] b;
                        if (max == 0xFFFF)
                        {
                            ulong total = (ulong)Long();
                            if (total == ulong.MaxValue) break;
                            var m = new MemoryStream();
                            for (int chunk = Int(); chunk != 0; chunk = Int()) m.Write(Bytes(chunk), 0, chunk);
                            b = m.ToArray();
                        }
                        else
                        {
                            ushort len = UShort();
                            if (len == 0xFFFF) break;
                            b = Bytes(len);
                        }
                        p.Value = type == 0xE7 || type == 0xEF ? Encoding.Unicode.GetString(b) : text ? Encoding.Latin1.GetString(b) : (object)b;
                        break;
                    }
                case 0x23: case 0x63: case 0x22:
                    {
                        Int();
                        if (type != 0x22) Bytes(5);
                        p.Type = new SqlType(type == 0x22 ? SqlT.VarBinary : SqlT.NVarChar);
                        int len = Int();
                        if (len == -1) break;
                        byte[] b = Bytes(len);
                        p.Value = type == 0x63 ? Encoding.Unicode.GetString(b) : type == 0x23 ? Encoding.Latin1.GetString(b) : (object)b;
                        break;
                    }
                default:
                    throw new NotSupportedException("parameter type 0x" + type.ToString("X2"));
            }
            return p;
        }
    }
}
