// A stand-in for Microsoft SQL Server written for this project (not the real server): the TDS
// layer. Packet framing, the tokens of a reply, and the reading of LOGIN7 and RPC requests,
// following the public MS-TDS specification, as far as mono's System.Data.SqlClient needs it.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;

namespace SqlServerStandIn
{
    /// <summary>Reads whole TDS messages (packets up to end-of-message) and writes replies.</summary>
    class TdsStream
    {
        readonly Stream s;
        public const int PacketSize = 4096; // replies are always cut at 4096, which every client reads
        public TdsStream(Stream s) { this.s = s; }

        public byte[] ReadMessage(out byte type)
        {
            var ms = new MemoryStream(); var h = new byte[8]; type = 0;
            while (true)
            {
                if (!ReadFull(h, 8)) return null;
                type = h[0];
                var body = new byte[((h[2] << 8) | h[3]) - 8];
                if (!ReadFull(body, body.Length)) return null;
                ms.Write(body, 0, body.Length);
                if ((h[1] & 1) != 0) return ms.ToArray();
            }
        }

        bool ReadFull(byte[] b, int n)
        {
            for (int o = 0, r; o < n; o += r) if ((r = s.Read(b, o, n - o)) <= 0) return false;
            return true;
        }

        public void WriteMessage(byte type, byte[] data)
        {
            int off = 0; byte id = 1;
            do
            {
                int n = Math.Min(PacketSize - 8, data.Length - off);
                var p = new byte[n + 8];
                p[0] = type; p[1] = (byte)(off + n >= data.Length ? 1 : 0);
                p[2] = (byte)((n + 8) >> 8); p[3] = (byte)(n + 8); p[6] = id++;
                Buffer.BlockCopy(data, off, p, 8, n);
                s.Write(p, 0, p.Length); off += n;
            } while (off < data.Length);
            s.Flush();
        }
    }

    /// <summary>Builds the token stream of one reply. The last DONE is held back so that it can be
    /// sent with or without the DONE_MORE bit.</summary>
    class TdsOut
    {
        public const byte DONE = 0xFD, DONEPROC = 0xFE, DONEINPROC = 0xFF;
        public const ushort MORE = 1, ERROR = 2, COUNT = 0x10, ATTN = 0x20;
        static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 }; // Latin1_General_CI_AS
        readonly MemoryStream ms = new MemoryStream();
        readonly BinaryWriter w;
        bool pend; byte pType; ushort pStatus, pCmd; long pCount;

        public TdsOut() { w = new BinaryWriter(ms); }

        void Flush() { if (pend) { pend = false; WriteDone(pType, (ushort)(pStatus | MORE), pCmd, pCount); } }
        void WriteDone(byte t, ushort st, ushort cmd, long n) { w.Write(t); w.Write(st); w.Write(cmd); w.Write(n); }
        public void Done(byte t, ushort status, ushort cmd, long count)
        {
            Flush(); pend = true; pType = t; pStatus = status; pCmd = cmd; pCount = count;
        }
        /// <summary>Ends the reply; a language batch always ends with a plain DONE.</summary>
        public byte[] Finish(bool batch)
        {
            if (pend && (!batch || pType == DONE)) { pend = false; WriteDone(pType, pStatus, pCmd, pCount); }
            else { Flush(); WriteDone(DONE, 0, 0, 0); }
            return ms.ToArray();
        }

        void BStr(string v) { v = v ?? ""; w.Write((byte)v.Length); w.Write(Encoding.Unicode.GetBytes(v)); }
        void UsStr(string v) { v = v ?? ""; w.Write((ushort)v.Length); w.Write(Encoding.Unicode.GetBytes(v)); }
        /// <summary>Writes a token with a 2-byte length, the body produced by the callback.</summary>
        void Sized(byte token, Action body)
        {
            Flush(); w.Write(token); long at = ms.Position; w.Write((ushort)0); body();
            long end = ms.Position; ms.Position = at; w.Write((ushort)(end - at - 2)); ms.Position = end;
        }

        public void EnvChange(byte type, string nv, string ov) { Sized(0xE3, () => { w.Write(type); BStr(nv); BStr(ov); }); }
        /// <summary>Transaction begun (8), committed (9) or rolled back (10), with its 8-byte id.</summary>
        public void EnvTran(byte type, long id)
        {
            Sized(0xE3, () => { w.Write(type); if (type == 8) { w.Write((byte)8); w.Write(id); w.Write((byte)0); } else { w.Write((byte)0); w.Write((byte)8); w.Write(id); } });
        }
        public void EnvCollation() { Sized(0xE3, () => { w.Write((byte)7); w.Write((byte)5); w.Write(Collation); w.Write((byte)0); }); }
        public void LoginAck()
        {
            Sized(0xAD, () => { w.Write((byte)1); w.Write(new byte[] { 0x74, 0, 0, 4 }); BStr("SqlServerStandIn"); w.Write(new byte[] { 16, 0, 0, 1 }); });
        }
        public void Error(int number, string msg, string proc)
        {
            Sized(0xAA, () => { w.Write(number); w.Write((byte)1); w.Write((byte)16); UsStr(msg); BStr("SqlServerStandIn"); BStr(proc); w.Write(1); });
        }
        public void ReturnStatus(int v) { Flush(); w.Write((byte)0x79); w.Write(v); }

        // Column kinds sent: INTN(4), INTN(8), BITN, FLTN(8), DATETIMN(8), DECIMALN, NVARCHAR(4000),
        // NVARCHAR(MAX), VARBINARY(8000), VARBINARY(MAX).
        enum K { Int, BigInt, Bit, Float, Date, Dec, Str, StrMax, Bin, BinMax }

        /// <summary>Sends one result set: COLMETADATA and a ROW per row. The type of each column
        /// follows the values it holds, or the declared type when all are NULL.</summary>
        public void Result(string[] names, string[] decl, List<object[]> rows)
        {
            int n = names.Length; var kinds = new K[n]; var scales = new byte[n];
            for (int c = 0; c < n; c++) kinds[c] = Decide(c, decl[c], rows, out scales[c]);
            Flush(); w.Write((byte)0x81); w.Write((ushort)n);
            for (int c = 0; c < n; c++)
            {
                w.Write(0); w.Write((ushort)1); // user type, flags (nullable)
                switch (kinds[c])
                {
                    case K.Int: w.Write((byte)0x26); w.Write((byte)4); break;
                    case K.BigInt: w.Write((byte)0x26); w.Write((byte)8); break;
                    case K.Bit: w.Write((byte)0x68); w.Write((byte)1); break;
                    case K.Float: w.Write((byte)0x6D); w.Write((byte)8); break;
                    case K.Date: w.Write((byte)0x6F); w.Write((byte)8); break;
                    case K.Dec: w.Write((byte)0x6A); w.Write((byte)17); w.Write((byte)38); w.Write(scales[c]); break;
                    case K.Str: w.Write((byte)0xE7); w.Write((ushort)8000); w.Write(Collation); break;
                    case K.StrMax: w.Write((byte)0xE7); w.Write((ushort)0xFFFF); w.Write(Collation); break;
                    case K.Bin: w.Write((byte)0xA5); w.Write((ushort)8000); break;
                    case K.BinMax: w.Write((byte)0xA5); w.Write((ushort)0xFFFF); break;
                }
                BStr(names[c]);
            }
            foreach (var row in rows)
            {
                w.Write((byte)0xD1);
                for (int c = 0; c < n; c++) WriteValue(kinds[c], scales[c], row[c]);
            }
        }

        static K Decide(int c, string decl, List<object[]> rows, out byte scale)
        {
            bool i32 = false, i64 = false, bit = false, dbl = false, dec = false, date = false, bin = false, str = false;
            int maxLen = 0; scale = 0;
            foreach (var row in rows)
            {
                object v = row[c];
                if (v == null || v is DBNull) continue;
                if (v is int || v is short || v is byte) i32 = true;
                else if (v is long) { if ((long)v < int.MinValue || (long)v > int.MaxValue) i64 = true; else i32 = true; }
                else if (v is bool) bit = true;
                else if (v is double || v is float) dbl = true;
                else if (v is decimal) { dec = true; scale = Math.Max(scale, (byte)((decimal.GetBits((decimal)v)[3] >> 16) & 0xFF)); }
                else if (v is DateTime) date = true;
                else if (v is byte[]) { bin = true; maxLen = Math.Max(maxLen, ((byte[])v).Length); }
                else str = true;
            }
            bool number = i32 || i64 || dbl || dec;
            if (str || (number ? 1 : 0) + (bit ? 1 : 0) + (date ? 1 : 0) + (bin ? 1 : 0) > 1)
            {
                foreach (var row in rows) if (!(row[c] is DBNull || row[c] == null)) { row[c] = AsText(row[c]); maxLen = Math.Max(maxLen, ((string)row[c]).Length); }
                return maxLen > 4000 ? K.StrMax : K.Str;
            }
            string d = (decl ?? "").ToUpperInvariant();
            if (dbl) return K.Float;
            if (dec) return K.Dec;
            if (i32 || i64) return i64 || d.Contains("BIGINT") ? K.BigInt : K.Int;
            if (bit) return K.Bit;
            if (date) return K.Date;
            if (bin) return maxLen > 8000 ? K.BinMax : K.Bin;
            // every value NULL: go by the declared type
            if (d.Contains("BIGINT")) return K.BigInt;
            if (d.Contains("INT")) return K.Int;
            if (d.Contains("BIT") || d.Contains("BOOL")) return K.Bit;
            if (d.Contains("FLOAT") || d.Contains("REAL") || d.Contains("DOUBLE")) return K.Float;
            if (d.Contains("DEC") || d.Contains("NUMERIC") || d.Contains("MONEY")) return K.Dec;
            if (d.Contains("DATE") || d.Contains("TIME")) return K.Date;
            if (d.Contains("BLOB") || d.Contains("BINARY") || d.Contains("IMAGE")) return K.Bin;
            return K.Str;
        }

        public static string AsText(object v)
        {
            if (v is DateTime) return Engine.DateText((DateTime)v);
            if (v is byte[]) return BitConverter.ToString((byte[])v).Replace("-", "");
            return Convert.ToString(v, CultureInfo.InvariantCulture);
        }

        void WriteValue(K k, byte scale, object v)
        {
            bool nul = v == null || v is DBNull;
            switch (k)
            {
                case K.Int: if (nul) w.Write((byte)0); else { w.Write((byte)4); w.Write(Convert.ToInt32(v)); } break;
                case K.BigInt: if (nul) w.Write((byte)0); else { w.Write((byte)8); w.Write(Convert.ToInt64(v)); } break;
                case K.Bit: if (nul) w.Write((byte)0); else { w.Write((byte)1); w.Write((byte)((bool)v ? 1 : 0)); } break;
                case K.Float: if (nul) w.Write((byte)0); else { w.Write((byte)8); w.Write(Convert.ToDouble(v)); } break;
                case K.Date:
                    if (nul) { w.Write((byte)0); break; }
                    var dt = (DateTime)v; int days = (int)(dt.Date - new DateTime(1900, 1, 1)).TotalDays;
                    long t = (long)Math.Round(dt.TimeOfDay.Ticks / 10000.0 * 0.3);
                    if (t >= 25920000) { days++; t = 0; }
                    w.Write((byte)8); w.Write(days); w.Write((uint)t); break;
                case K.Dec:
                    if (nul) { w.Write((byte)0); break; }
                    decimal m = Convert.ToDecimal(v); bool neg = m < 0; m = Math.Abs(m);
                    for (int i = 0; i < scale; i++) m *= 10;
                    var bits = decimal.GetBits(decimal.Truncate(m));
                    w.Write((byte)17); w.Write((byte)(neg ? 0 : 1)); w.Write(bits[0]); w.Write(bits[1]); w.Write(bits[2]); w.Write(0); break;
                case K.Str: case K.Bin:
                    if (nul) { w.Write((ushort)0xFFFF); break; }
                    var b = k == K.Str ? Encoding.Unicode.GetBytes((string)v) : (byte[])v;
                    w.Write((ushort)b.Length); w.Write(b); break;
                default: // PLP: total length, one chunk, terminator
                    if (nul) { w.Write(ulong.MaxValue); break; }
                    var p = k == K.StrMax ? Encoding.Unicode.GetBytes((string)v) : (byte[])v;
                    w.Write((long)p.Length); if (p.Length > 0) { w.Write(p.Length); w.Write(p); } w.Write(0); break;
            }
        }
    }

    /// <summary>Reads the parts of a client request.</summary>
    class TdsIn
    {
        readonly byte[] b; public int P;
        public TdsIn(byte[] b) { this.b = b; }
        public bool More { get { return P < b.Length; } }
        public byte Peek() { return b[P]; }
        public byte U8() { return b[P++]; }
        public ushort U16() { P += 2; return BitConverter.ToUInt16(b, P - 2); }
        public int I32() { P += 4; return BitConverter.ToInt32(b, P - 4); }
        public long I64() { P += 8; return BitConverter.ToInt64(b, P - 8); }
        public byte[] Bytes(int n) { var r = new byte[n]; Buffer.BlockCopy(b, P, r, 0, n); P += n; return r; }
        public string Chars(int n) { P += 2 * n; return Encoding.Unicode.GetString(b, P - 2 * n, 2 * n); }

        /// <summary>Skips ALL_HEADERS (TDS 7.2 and later) at the start of a batch or RPC.</summary>
        public void SkipHeaders() { int n = BitConverter.ToInt32(b, P); if (n >= 4 && n <= b.Length) P += n; }

        /// <summary>The database named in a LOGIN7 message.</summary>
        public static string LoginDatabase(byte[] m)
        {
            int off = BitConverter.ToUInt16(m, 68), len = BitConverter.ToUInt16(m, 70);
            return len == 0 ? "velvatix" : Encoding.Unicode.GetString(m, off, len * 2);
        }

        /// <summary>Reads TYPE_INFO and a value of an RPC parameter, giving a value SQLite can
        /// bind: DBNull, long, double, string or byte[].</summary>
        public object Value()
        {
            byte t = U8();
            switch (t)
            {
                case 0x1F: return DBNull.Value;
                case 0x30: return (long)U8();
                case 0x32: return (long)U8();
                case 0x34: return (long)(short)U16();
                case 0x38: return (long)I32();
                case 0x7F: return I64();
                case 0x3B: P += 4; return (double)BitConverter.ToSingle(b, P - 4);
                case 0x3E: P += 8; return BitConverter.ToDouble(b, P - 8);
                case 0x3A: case 0x3D: case 0x7A: case 0x3C: return Fixed(t, t == 0x3A || t == 0x7A ? 4 : 8);
                case 0x26: case 0x68: case 0x6D: case 0x6F: case 0x6E: case 0x24:
                    { U8(); int n = U8(); return n == 0 ? (object)DBNull.Value : Fixed(t, n); }
                case 0x6A: case 0x6C:
                    {
                        U8(); U8(); byte scale = U8(); int n = U8();
                        if (n == 0) return DBNull.Value;
                        bool pos = U8() == 1; var m = new byte[16]; Buffer.BlockCopy(b, P, m, 0, n - 1); P += n - 1;
                        var d = new decimal(BitConverter.ToInt32(m, 0), BitConverter.ToInt32(m, 4), BitConverter.ToInt32(m, 8), !pos, scale);
                        return (double)d;
                    }
                case 0x28: { int n = U8(); return n == 0 ? (object)DBNull.Value : Engine.DateText(DateOf(Bytes(3))); }
                case 0x29: case 0x2A: case 0x2B:
                    {
                        byte scale = U8(); int n = U8();
                        if (n == 0) return DBNull.Value;
                        var raw = Bytes(n); int tl = scale <= 2 ? 3 : scale <= 4 ? 4 : 5;
                        var tb = new byte[8]; Buffer.BlockCopy(raw, 0, tb, 0, tl);
                        long ticks = BitConverter.ToInt64(tb, 0); for (int i = scale; i < 7; i++) ticks *= 10;
                        if (t == 0x29) return new TimeSpan(ticks).ToString();
                        var date = new byte[3]; Buffer.BlockCopy(raw, tl, date, 0, 3);
                        return Engine.DateText(DateOf(date).AddTicks(ticks));
                    }
                case 0xE7: case 0xA7: case 0xEF: case 0xAF: case 0xA5: case 0xAD:
                    {
                        bool text = t != 0xA5 && t != 0xAD, uni = t == 0xE7 || t == 0xEF;
                        ushort max = U16(); if (text) P += 5;
                        byte[] data;
                        if (max == 0xFFFF)
                        {
                            long total = I64(); if (total == -1) return DBNull.Value;
                            var ms = new MemoryStream();
                            for (int n; (n = I32()) != 0; ) ms.Write(Bytes(n), 0, n);
                            data = ms.ToArray();
                        }
                        else { int n = U16(); if (n == 0xFFFF) return DBNull.Value; data = Bytes(n); }
                        return !text ? (object)data : uni ? Encoding.Unicode.GetString(data) : Latin1.GetString(data);
                    }
                case 0x63: case 0x23: case 0x22:
                    {
                        I32(); if (t != 0x22) P += 5;
                        int n = I32(); if (n == -1) return DBNull.Value;
                        var data = Bytes(n);
                        return t == 0x22 ? (object)data : t == 0x63 ? Encoding.Unicode.GetString(data) : Latin1.GetString(data);
                    }
                default: throw new NotSupportedException("parameter type 0x" + t.ToString("X2") + " is not supported by the stand-in");
            }
        }

        static readonly Encoding Latin1 = Encoding.GetEncoding(28591);
        static DateTime DateOf(byte[] d3) { return new DateTime(1, 1, 1).AddDays(d3[0] | d3[1] << 8 | d3[2] << 16); }

        object Fixed(byte t, int n)
        {
            var d = Bytes(n);
            switch (t)
            {
                case 0x26: return n == 1 ? d[0] : n == 2 ? BitConverter.ToInt16(d, 0) : n == 4 ? BitConverter.ToInt32(d, 0) : BitConverter.ToInt64(d, 0);
                case 0x68: return (long)d[0];
                case 0x6D: return n == 4 ? BitConverter.ToSingle(d, 0) : BitConverter.ToDouble(d, 0);
                case 0x24: return new Guid(d).ToString();
                case 0x3A: case 0x3D: case 0x6F:
                    var dt = n == 4 ? new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(d, 0)).AddMinutes(BitConverter.ToUInt16(d, 2))
                                    : new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(d, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(d, 4) / 0.3));
                    return Engine.DateText(dt);
                default: // money
                    long m = n == 4 ? BitConverter.ToInt32(d, 0) : ((long)BitConverter.ToInt32(d, 0) << 32) | BitConverter.ToUInt32(d, 4);
                    return m / 10000.0;
            }
        }
    }
}
