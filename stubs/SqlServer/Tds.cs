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
        public const ushort MORE = 1, ERROR = 2, COUNT = 0x10;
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

        // Column kinds sent: INTN(4) and NVARCHAR(4000), the kinds of the columns of db/velvatix.sql
        // and of count(*) and the like.
        enum K { Int, Str }

        /// <summary>Sends one result set: COLMETADATA and a ROW per row. The type of each column
        /// follows the values it holds, or the declared type when all are NULL.</summary>
        public void Result(string[] names, string[] decl, List<object[]> rows)
        {
            int n = names.Length; var kinds = new K[n];
            for (int c = 0; c < n; c++) kinds[c] = Decide(c, decl[c], rows);
            Flush(); w.Write((byte)0x81); w.Write((ushort)n);
            for (int c = 0; c < n; c++)
            {
                w.Write(0); w.Write((ushort)1); // user type, flags (nullable)
                if (kinds[c] == K.Int) { w.Write((byte)0x26); w.Write((byte)4); }
                else { w.Write((byte)0xE7); w.Write((ushort)8000); w.Write(Collation); }
                BStr(names[c]);
            }
            foreach (var row in rows)
            {
                w.Write((byte)0xD1);
                for (int c = 0; c < n; c++) WriteValue(kinds[c], row[c]);
            }
        }

        static K Decide(int c, string decl, List<object[]> rows)
        {
            bool number = false, str = false;
            foreach (var row in rows)
            {
                object v = row[c];
                if (v == null || v is DBNull) continue;
                if (v is int || v is long || v is short || v is byte) number = true;
                else str = true;
            }
            if (str)
            {
                foreach (var row in rows) if (!(row[c] is DBNull || row[c] == null)) row[c] = Convert.ToString(row[c], CultureInfo.InvariantCulture);
                return K.Str;
            }
            // every value NULL: go by the declared type
            return number || (decl ?? "").ToUpperInvariant().Contains("INT") ? K.Int : K.Str;
        }

        void WriteValue(K k, object v)
        {
            bool nul = v == null || v is DBNull;
            if (k == K.Int) { if (nul) w.Write((byte)0); else { w.Write((byte)4); w.Write(Convert.ToInt32(v)); } }
            else if (nul) w.Write((ushort)0xFFFF);
            else { var b = Encoding.Unicode.GetBytes((string)v); w.Write((ushort)b.Length); w.Write(b); }
        }
    }

    /// <summary>Reads the parts of a client request.</summary>
    class TdsIn
    {
        readonly byte[] b; public int P;
        public TdsIn(byte[] b) { this.b = b; }
        public bool More { get { return P < b.Length; } }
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

        /// <summary>Reads TYPE_INFO and a value of an RPC parameter, of the two types the project
        /// passes: INTN(4) (an Integer) or NVARCHAR (a String, PLP when it is NVARCHAR(MAX)). Gives
        /// DBNull, long or string.</summary>
        public object Value()
        {
            byte t = U8();
            switch (t)
            {
                case 0x26: { U8(); int n = U8(); return n == 0 ? (object)DBNull.Value : (long)I32(); }
                case 0xE7:
                    {
                        ushort max = U16(); P += 5; // collation
                        byte[] data;
                        if (max == 0xFFFF)
                        {
                            long total = I64(); if (total == -1) return DBNull.Value;
                            var ms = new MemoryStream();
                            for (int n; (n = I32()) != 0; ) ms.Write(Bytes(n), 0, n);
                            data = ms.ToArray();
                        }
                        else { int n = U16(); if (n == 0xFFFF) return DBNull.Value; data = Bytes(n); }
                        return Encoding.Unicode.GetString(data);
                    }
                default: throw new NotSupportedException("parameter type 0x" + t.ToString("X2") + " is not supported by the stand-in");
            }
        }
    }
}
