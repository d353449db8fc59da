// Stands in for Microsoft SQL Server's wire protocol (TDS 7.4): packet framing, tokens and the column/parameter types.
using System;
using System.IO;
using System.Numerics;
using System.Text;

namespace SqlServerStandIn
{
    /// <summary>Reads client messages (one or more packets up to end-of-message) and writes server messages.</summary>
    class TdsConnection
    {
        readonly Stream _s;
        public int PacketSize = 4096;
        MemoryStream _out = new MemoryStream();
        byte _packetId;

        public TdsConnection(Stream s) { _s = s; }

        void ReadExact(byte[] b, int off, int n)
        {
            while (n > 0)
            {
                int r = _s.Read(b, off, n);
                if (r <= 0) throw new EndOfStreamException();
                off += r; n -= r;
            }
        }

        /// <summary>One whole message; Status keeps the first packet's status (0x08 = reset connection).</summary>
        public byte[] ReadMessage(out byte type, out byte status)
        {
            var ms = new MemoryStream();
            var h = new byte[8];
            type = 0; status = 0;
            bool first = true;
            while (true)
            {
                ReadExact(h, 0, 8);
                int len = (h[2] << 8) | h[3];
                var body = new byte[len - 8];
                ReadExact(body, 0, body.Length);
                ms.Write(body, 0, body.Length);
                if (first) { type = h[0]; status = h[1]; first = false; }
                if ((h[1] & 0x01) != 0) return ms.ToArray();
            }
        }

        public BinaryWriter W => _w ??= new BinaryWriter(_out, Encoding.Unicode);
        BinaryWriter _w;

        /// <summary>Sends what is buffered; full packets only unless final.</summary>
        public void Flush(bool final)
        {
            W.Flush();
            var data = _out.ToArray();
            int max = PacketSize - 8, pos = 0;
            while (data.Length - pos > max || (final && pos < data.Length) || (final && data.Length == 0 && pos == 0))
            {
                int n = Math.Min(max, data.Length - pos);
                bool last = final && pos + n == data.Length;
                // Header bytes 4 and 5 (the session's SPID) and the window byte are always written
                // as zero in this stub, whereas SQL Server puts the session's SPID into bytes 4
                // and 5 of each packet it sends.
                var h = new byte[] { 4, (byte)(last ? 1 : 0), (byte)((n + 8) >> 8), (byte)(n + 8), 0, 0, ++_packetId, 0 };
                _s.Write(h, 0, 8);
                _s.Write(data, pos, n);
                pos += n;
                if (last) break;
            }
            _out = new MemoryStream();
            _out.Write(data, pos, data.Length - pos);
            _w = null;
            if (final) _s.Flush();
        }

        // ---- tokens ----
        public void BVarChar(string s) { s ??= ""; W.Write((byte)s.Length); W.Write(Encoding.Unicode.GetBytes(s)); }
        public void UsVarChar(string s) { s ??= ""; W.Write((ushort)s.Length); W.Write(Encoding.Unicode.GetBytes(s)); }

        public void EnvChange(byte type, string newVal, string oldVal)
        {
            W.Write((byte)0xE3);
            W.Write((ushort)(1 + 1 + newVal.Length * 2 + 1 + oldVal.Length * 2));
            W.Write(type); BVarChar(newVal); BVarChar(oldVal);
        }

        public void EnvChangeBytes(byte type, byte[] newVal, byte[] oldVal)
        {
            W.Write((byte)0xE3);
            W.Write((ushort)(3 + newVal.Length + oldVal.Length));
            W.Write(type); W.Write((byte)newVal.Length); W.Write(newVal); W.Write((byte)oldVal.Length); W.Write(oldVal);
        }

        /// <summary>ERROR (0xAA) when cls &gt; 10, else INFO (0xAB).</summary>
        public void Message(int number, byte cls, string text, string proc = "", int line = 1)
        {
            W.Write((byte)(cls > 10 ? 0xAA : 0xAB));
            string server = Program.ServerName;
            W.Write((ushort)(4 + 1 + 1 + 2 + text.Length * 2 + 1 + server.Length * 2 + 1 + proc.Length * 2 + 4));
            // The state byte is always 1 here, whereas SQL Server sends a state value that depends
            // on the error or message raised.
            W.Write(number); W.Write((byte)1); W.Write(cls);
            UsVarChar(text); BVarChar(server); BVarChar(proc); W.Write(line);
        }

        public void LoginAck()
        {
            const string prog = "Microsoft SQL Server";
            W.Write((byte)0xAD);
            W.Write((ushort)(1 + 4 + 1 + prog.Length * 2 + 4));
            W.Write((byte)1);
            // The TDS version and the server version are fixed bytes in this stub, whereas SQL
            // Server reports the version agreed with the client and the build of the running
            // instance.
            W.Write(new byte[] { 0x74, 0, 0, 4 });
            BVarChar(prog);
            W.Write(new byte[] { 15, 0, 0x07, 0xD0 });
        }

        public const ushort DoneMore = 1, DoneError = 2, DoneCount = 0x10, DoneAttn = 0x20;
        public void Done(byte token, ushort status, long count, ushort curCmd = 0xC1)
        {
            W.Write(token); W.Write(status); W.Write(curCmd); W.Write(count);
        }

        public void ColMetadata(TdsType[] cols, string[] names)
        {
            W.Write((byte)0x81);
            W.Write((ushort)cols.Length);
            for (int i = 0; i < cols.Length; i++)
            {
                W.Write(0u);
                W.Write((ushort)0x0009); // fNullable | updateable-unknown: the nullable (N) type forms are always used
                cols[i].WriteInfo(W);
                BVarChar(names[i]);
            }
        }

        public void Row(TdsType[] cols, object[] vals)
        {
            W.Write((byte)0xD1);
            for (int i = 0; i < cols.Length; i++) cols[i].WriteValue(W, vals[i]);
        }

        public void ReturnStatus(int v) { W.Write((byte)0x79); W.Write(v); }

        public void ReturnValue(ushort ordinal, string name, TdsType t, object v)
        {
            W.Write((byte)0xAC); W.Write(ordinal); BVarChar(name); W.Write((byte)1);
            W.Write(0u); W.Write((ushort)0x0009);
            t.WriteInfo(W); t.WriteValue(W, v);
        }
    }

    /// <summary>A TDS TYPE_INFO: read from RPC parameters, made for result columns, and able to read/write values.</summary>
    class TdsType
    {
        public byte Id;
        public int MaxLen;      // length byte / ushort; 0xFFFF = PLP (max)
        public byte Prec, Scale;
        public byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
        public static readonly Encoding Ansi;
        static TdsType() { Encoding.RegisterProvider(CodePagesEncodingProvider.Instance); Ansi = Encoding.GetEncoding(1252); }

        public bool IsString => Id is 0xE7 or 0xEF or 0xA7 or 0xAF or 0x23 or 0x63 or 0xF1;
        public bool Plp => MaxLen == 0xFFFF && Id is 0xE7 or 0xA7 or 0xA5 or 0xEF or 0xAF or 0xAD || Id == 0xF1;
        bool Unicode => Id is 0xE7 or 0xEF or 0x63 or 0xF1;

        public static TdsType Int(int len) => new TdsType { Id = 0x26, MaxLen = len };
        public static TdsType NVarChar(int chars) => new TdsType { Id = 0xE7, MaxLen = chars <= 0 || chars > 4000 ? 0xFFFF : chars * 2 };

        /// <summary>The type a result column gets from its .NET type (as MariaDB/MySqlConnector reports it).</summary>
        public static TdsType For(Type t, string dbType, int size, int prec, int scale)
        {
            dbType = (dbType ?? "").ToUpperInvariant();
            if (t == typeof(bool) || dbType == "BIT" && size <= 1) return new TdsType { Id = 0x68, MaxLen = 1 };
            if (t == typeof(int) || t == typeof(ushort)) return Int(4);
            if (t == typeof(long) || t == typeof(uint)) return Int(8);
            if (t == typeof(short) || t == typeof(sbyte)) return Int(2);
            if (t == typeof(byte)) return Int(1);
            if (t == typeof(ulong)) return new TdsType { Id = 0x6C, MaxLen = 17, Prec = 20, Scale = 0 };
            if (t == typeof(decimal))
            {
                byte p = (byte)Math.Clamp(prec <= 0 ? 38 : prec, 1, 38);
                return new TdsType { Id = 0x6C, MaxLen = 17, Prec = p, Scale = (byte)Math.Clamp(scale < 0 ? 0 : scale, 0, p) };
            }
            if (t == typeof(double)) return new TdsType { Id = 0x6D, MaxLen = 8 };
            if (t == typeof(float)) return new TdsType { Id = 0x6D, MaxLen = 4 };
            if (t == typeof(DateTime)) return dbType == "DATE" ? new TdsType { Id = 0x28 } : new TdsType { Id = 0x6F, MaxLen = 8 };
            if (t == typeof(TimeSpan)) return new TdsType { Id = 0x29, Scale = 7 };
            if (t == typeof(DateTimeOffset)) return new TdsType { Id = 0x2B, Scale = 7 };
            if (t == typeof(Guid)) return new TdsType { Id = 0x24, MaxLen = 16 };
            if (t == typeof(byte[])) return new TdsType { Id = 0xA5, MaxLen = size <= 0 || size > 8000 ? 0xFFFF : size };
            return NVarChar(size);
        }

        public static TdsType ReadInfo(BinaryReader r)
        {
            var t = new TdsType { Id = r.ReadByte() };
            switch (t.Id)
            {
                case 0x30: case 0x32: t.MaxLen = 1; break;
                case 0x34: t.MaxLen = 2; break;
                case 0x38: case 0x3A: case 0x3B: case 0x7A: t.MaxLen = 4; break;
                case 0x3C: case 0x3D: case 0x3E: case 0x7F: t.MaxLen = 8; break;
                case 0x1F: t.MaxLen = 0; break;
                case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: case 0x24: t.MaxLen = r.ReadByte(); break;
                case 0x6A: case 0x6C: t.MaxLen = r.ReadByte(); t.Prec = r.ReadByte(); t.Scale = r.ReadByte(); break;
                case 0x28: break;
                case 0x29: case 0x2A: case 0x2B: t.Scale = r.ReadByte(); break;
                case 0xE7: case 0xEF: case 0xA7: case 0xAF: t.MaxLen = r.ReadUInt16(); t.Collation = r.ReadBytes(5); break;
                case 0xA5: case 0xAD: t.MaxLen = r.ReadUInt16(); break;
                case 0x23: case 0x63: t.MaxLen = r.ReadInt32(); t.Collation = r.ReadBytes(5); break;
                case 0x22: t.MaxLen = r.ReadInt32(); break;
                case 0xF1: if (r.ReadByte() != 0) { r.ReadBytes(r.ReadByte() * 2); r.ReadBytes(r.ReadByte() * 2); r.ReadBytes(r.ReadUInt16() * 2); } break;
                // Any type id not listed above throws here, whereas SQL Server also accepts
                // parameter types such as sql_variant (0x62) and table-valued parameters (0xF3).
                default: throw new NotSupportedException($"TDS type 0x{t.Id:X2} is not supported by the stand-in");
            }
            return t;
        }

        public void WriteInfo(BinaryWriter w)
        {
            w.Write(Id);
            switch (Id)
            {
                case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: case 0x24: w.Write((byte)MaxLen); break;
                case 0x6A: case 0x6C: w.Write((byte)17); w.Write(Prec); w.Write(Scale); break;
                case 0x29: case 0x2A: case 0x2B: w.Write(Scale); break;
                case 0xE7: case 0xEF: case 0xA7: case 0xAF: w.Write((ushort)MaxLen); w.Write(Collation); break;
                case 0xA5: case 0xAD: w.Write((ushort)MaxLen); break;
            }
        }

        static readonly DateTime Base1900 = new DateTime(1900, 1, 1);

        byte[] ReadPlp(BinaryReader r)
        {
            ulong total = r.ReadUInt64();
            if (total == ulong.MaxValue) return null;
            var ms = new MemoryStream();
            for (uint n; (n = r.ReadUInt32()) != 0;) ms.Write(r.ReadBytes((int)n));
            return ms.ToArray();
        }

        public object ReadValue(BinaryReader r)
        {
            int len;
            switch (Id)
            {
                case 0x1F: return null;
                case 0x30: return r.ReadByte();
                case 0x32: return r.ReadByte() != 0;
                case 0x34: return r.ReadInt16();
                case 0x38: return r.ReadInt32();
                case 0x7F: return r.ReadInt64();
                case 0x3B: return r.ReadSingle();
                case 0x3E: return r.ReadDouble();
                case 0x3D: case 0x3A: case 0x3C: case 0x7A: len = MaxLen; break;
                case 0xE7: case 0xEF: case 0xA7: case 0xAF: case 0xA5: case 0xAD:
                    if (Plp) { var p = ReadPlp(r); return p == null ? null : Bytes(p); }
                    len = r.ReadUInt16();
                    if (len == 0xFFFF) return null;
                    return Bytes(r.ReadBytes(len));
                case 0x23: case 0x63: case 0x22:
                    len = r.ReadInt32();
                    if (len == -1) return null;
                    return Bytes(r.ReadBytes(len));
                case 0xF1: { var p = ReadPlp(r); return p == null ? null : Encoding.Unicode.GetString(p); }
                default: len = r.ReadByte(); if (len == 0) return null; break;
            }
            switch (Id)
            {
                case 0x26: return len switch { 1 => (object)r.ReadByte(), 2 => r.ReadInt16(), 4 => r.ReadInt32(), _ => r.ReadInt64() };
                case 0x68: return r.ReadByte() != 0;
                case 0x6D: return len == 4 ? r.ReadSingle() : r.ReadDouble();
                case 0x6E: case 0x3C: case 0x7A:
                    if (len == 4) return r.ReadInt32() / 10000m;
                    { long hi = r.ReadInt32(); long lo = r.ReadUInt32(); return ((hi << 32) | lo) / 10000m; }
                case 0x6F: case 0x3D: case 0x3A:
                    if (len == 4) { int d = r.ReadUInt16(); int m = r.ReadUInt16(); return Base1900.AddDays(d).AddMinutes(m); }
                    { int d = r.ReadInt32(); uint t = r.ReadUInt32(); return Base1900.AddDays(d).AddMilliseconds(Math.Round(t * 10 / 3.0)); }
                case 0x6A: case 0x6C:
                    {
                        bool pos = r.ReadByte() == 1;
                        var mag = new BigInteger(r.ReadBytes(len - 1), isUnsigned: true);
                        decimal v = (decimal)mag;
                        for (int i = 0; i < Scale; i++) v /= 10;
                        return pos ? v : -v;
                    }
                case 0x24: return new Guid(r.ReadBytes(16));
                case 0x28: return ReadDate(r);
                case 0x29: return ReadTime(r, len - 0);
                case 0x2A: { var t = ReadTime(r, len - 3); return ReadDate(r).Add(t); }
                case 0x2B:
                    {
                        var t = ReadTime(r, len - 5); var d = ReadDate(r).Add(t); short off = r.ReadInt16();
                        return new DateTimeOffset(d, TimeSpan.Zero).ToOffset(TimeSpan.FromMinutes(off));
                    }
            }
            throw new NotSupportedException();
        }

        object Bytes(byte[] b) => Id == 0xA5 || Id == 0xAD || Id == 0x22 ? b : (object)(Unicode ? Encoding.Unicode.GetString(b) : Ansi.GetString(b));
        static DateTime ReadDate(BinaryReader r) { var b = r.ReadBytes(3); return DateTime.MinValue.AddDays(b[0] | b[1] << 8 | b[2] << 16); }
        TimeSpan ReadTime(BinaryReader r, int n)
        {
            var b = r.ReadBytes(n); long v = 0;
            for (int i = n - 1; i >= 0; i--) v = (v << 8) | b[i];
            for (int i = Scale; i < 7; i++) v *= 10;
            return new TimeSpan(v);
        }

        public void WriteValue(BinaryWriter w, object v)
        {
            if (v is DBNull) v = null;
            if (Plp)
            {
                if (v == null) { w.Write(ulong.MaxValue); return; }
                var b = ToBytes(v);
                w.Write((ulong)b.Length);
                if (b.Length > 0) { w.Write(b.Length); w.Write(b); }
                w.Write(0);
                return;
            }
            switch (Id)
            {
                case 0xE7: case 0xEF: case 0xA7: case 0xAF: case 0xA5: case 0xAD:
                    if (v == null) { w.Write((ushort)0xFFFF); return; }
                    {
                        var b = ToBytes(v);
                        if (b.Length > MaxLen) Array.Resize(ref b, MaxLen);
                        w.Write((ushort)b.Length); w.Write(b); return;
                    }
            }
            if (v == null) { w.Write((byte)0); return; }
            var ci = System.Globalization.CultureInfo.InvariantCulture;
            switch (Id)
            {
                case 0x26:
                    w.Write((byte)MaxLen);
                    long l = Convert.ToInt64(v is bool bb ? (bb ? 1 : 0) : v, ci);
                    if (MaxLen == 1) w.Write((byte)l); else if (MaxLen == 2) w.Write((short)l); else if (MaxLen == 4) w.Write((int)l); else w.Write(l);
                    return;
                case 0x68: w.Write((byte)1); w.Write((byte)(Convert.ToBoolean(v is string s ? s != "0" && s != "" : v, ci) ? 1 : 0)); return;
                case 0x6D:
                    w.Write((byte)MaxLen);
                    if (MaxLen == 4) w.Write(Convert.ToSingle(v, ci)); else w.Write(Convert.ToDouble(v, ci));
                    return;
                case 0x6E:
                    {
                        w.Write((byte)MaxLen);
                        long m = (long)Math.Round(Convert.ToDecimal(v, ci) * 10000m);
                        if (MaxLen == 4) w.Write((int)m); else { w.Write((int)(m >> 32)); w.Write((uint)m); }
                        return;
                    }
                case 0x6F:
                    {
                        var d = ToDateTime(v);
                        w.Write((byte)MaxLen);
                        if (MaxLen == 4) { w.Write((ushort)(d.Date - Base1900).Days); w.Write((ushort)d.TimeOfDay.TotalMinutes); return; }
                        long ticks = (long)Math.Round(d.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond);
                        int days = (d.Date - Base1900).Days;
                        if (ticks >= 300L * 86400) { ticks = 0; days++; }
                        w.Write(days); w.Write((uint)ticks);
                        return;
                    }
                case 0x6A: case 0x6C:
                    {
                        decimal d = Math.Round(Convert.ToDecimal(v, ci), Scale, MidpointRounding.AwayFromZero);
                        var digits = Math.Abs(d).ToString("F" + Scale, ci).Replace(".", "");
                        var mag = BigInteger.Parse(digits, ci).ToByteArray(isUnsigned: true);
                        var b = new byte[16]; Array.Copy(mag, b, Math.Min(16, mag.Length));
                        w.Write((byte)17); w.Write((byte)(d < 0 ? 0 : 1)); w.Write(b);
                        return;
                    }
                case 0x24:
                    w.Write((byte)16);
                    w.Write((v is Guid g ? g : Guid.Parse(v.ToString())).ToByteArray());
                    return;
                case 0x28: w.Write((byte)3); WriteDate(w, ToDateTime(v)); return;
                case 0x29:
                    {
                        var t = v is TimeSpan ts ? ts : ToDateTime(v).TimeOfDay;
                        w.Write((byte)TimeLen); WriteTime(w, t); return;
                    }
                case 0x2A: { var d = ToDateTime(v); w.Write((byte)(TimeLen + 3)); WriteTime(w, d.TimeOfDay); WriteDate(w, d); return; }
                case 0x2B:
                    {
                        var o = v is DateTimeOffset dto ? dto : new DateTimeOffset(ToDateTime(v), TimeSpan.Zero);
                        var u = o.UtcDateTime;
                        w.Write((byte)(TimeLen + 5)); WriteTime(w, u.TimeOfDay); WriteDate(w, u); w.Write((short)o.Offset.TotalMinutes); return;
                    }
            }
            throw new NotSupportedException($"writing TDS type 0x{Id:X2}");
        }

        static DateTime ToDateTime(object v) => v is DateTime d ? d : v is DateTimeOffset o ? o.DateTime
            : DateTime.Parse(v.ToString(), System.Globalization.CultureInfo.InvariantCulture);
        static void WriteDate(BinaryWriter w, DateTime d) { int n = (d.Date - DateTime.MinValue).Days; w.Write((byte)n); w.Write((byte)(n >> 8)); w.Write((byte)(n >> 16)); }
        int TimeLen => Scale <= 2 ? 3 : Scale <= 4 ? 4 : 5;
        void WriteTime(BinaryWriter w, TimeSpan t)
        {
            long v = t.Ticks;
            for (int i = Scale; i < 7; i++) v /= 10;
            for (int i = 0; i < TimeLen; i++) { w.Write((byte)v); v >>= 8; }
        }

        byte[] ToBytes(object v)
        {
            // Byte arrays bound to a character type are decoded as UTF-8 and re-encoded as UTF-16
            // or code page 1252 in this stub, whereas SQL Server converts binary to character data
            // byte for byte, with no text decoding.
            if (v is byte[] b) return Id is 0xA5 or 0xAD ? b : (Unicode ? Encoding.Unicode : Ansi).GetBytes(Encoding.UTF8.GetString(b));
            string s = v switch
            {
                DateTime d => d.ToString(d.TimeOfDay == TimeSpan.Zero ? "yyyy-MM-dd" : "yyyy-MM-dd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture),
                bool x => x ? "1" : "0",
                IFormattable f => f.ToString(null, System.Globalization.CultureInfo.InvariantCulture),
                _ => v.ToString()
            };
            if (Id is 0xA5 or 0xAD) return Encoding.UTF8.GetBytes(s);
            return (Unicode ? Encoding.Unicode : Ansi).GetBytes(s);
        }
    }
}
