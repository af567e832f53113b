// Stand-in for SQL Server holding the retail system's database, for ImportSystem4 and LIQL.
// It speaks the part of TDS 7.4 that SqlClient uses (PRELOGIN without encryption, LOGIN7, SQL batches,
// RPC calls of stored procedures) on 127.0.0.1, and runs the T-SQL on a SQLite file made from retail.sql.
// Usage: dotnet SqlServer.dll [port, 1433 unless given] [database file, retail.db unless given]
using System.Net;
using System.Net.Sockets;
using System.Text;

namespace SqlServer;

static class Program
{
    const int Pacchetto = 4096;
    static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };

    static void Main(string[] args)
    {
        int porta = args.Length > 0 ? int.Parse(args[0]) : 1433;
        var db = new Interprete(args.Length > 1 ? args[1] : "retail.db");
        var server = new TcpListener(IPAddress.Loopback, porta);
        server.Start();
        Console.WriteLine($"SqlServer stand-in listening on 127.0.0.1:{porta}");
        while (true)
        {
            var client = server.AcceptTcpClient();
            new Thread(() => Sessione(client, db)) { IsBackground = true }.Start();
        }
    }

    static void Sessione(TcpClient client, Interprete db)
    {
        using var flusso = client.GetStream();
        // Any failure, such as a parameter type that Parametro does not read, closes the
        // connection without sending an ERROR token.
        try
        {
            while (Leggi(flusso) is var (tipo, dati))
            {
                var w = new BinaryWriter(new MemoryStream(), Encoding.Unicode);
                switch (tipo)
                {
                    case 0x12: Prelogin(w); break;
                    case 0x10: Login(w, dati); break;
                    case 0x01: Risultati(w, db.Batch(Encoding.Unicode.GetString(dati, Intestazioni(dati), dati.Length - Intestazioni(dati))), 0xFD); Done(w, 0xFD, 0, 0, 0); break;
                    case 0x03: Rpc(w, db, dati); break;
                    case 0x06: Done(w, 0xFD, 0x20, 0, 0); break;
                    default: Done(w, 0xFD, 0, 0, 0); break;
                }
                Invia(flusso, ((MemoryStream)w.BaseStream).ToArray());
            }
        }
        catch (Exception) { }
        finally { client.Close(); }
    }

    /// <summary>One message: its packets up to the one marked end of message.</summary>
    static (byte, byte[])? Leggi(Stream s)
    {
        var dati = new MemoryStream();
        var h = new byte[8];
        do
        {
            if (!Pieno(s, h)) return null;
            var corpo = new byte[(h[2] << 8 | h[3]) - 8];
            if (!Pieno(s, corpo)) return null;
            dati.Write(corpo);
        } while ((h[1] & 1) == 0);
        return (h[0], dati.ToArray());
    }

    static bool Pieno(Stream s, byte[] b)
    {
        for (int letti = 0, n; letti < b.Length; letti += n)
            if ((n = s.Read(b, letti, b.Length - letti)) == 0) return false;
        return true;
    }

    static void Invia(Stream s, byte[] dati)
    {
        byte id = 1;
        for (int i = 0; i < dati.Length || i == 0; i += Pacchetto - 8)
        {
            int n = Math.Min(Pacchetto - 8, dati.Length - i);
            bool ultimo = i + n >= dati.Length;
            s.Write(new byte[] { 0x04, (byte)(ultimo ? 1 : 0), (byte)((n + 8) >> 8), (byte)(n + 8), 0, 0, id++, 0 });
            s.Write(dati, i, n);
            if (ultimo) break;
        }
    }

    /// <summary>Length of the ALL_HEADERS that opens a batch or an RPC request.</summary>
    static int Intestazioni(byte[] dati) => dati.Length >= 4 ? BitConverter.ToInt32(dati, 0) : 0;

    static void Prelogin(BinaryWriter w)
    {
        // VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS; then their data
        byte[][] dati = { new byte[] { 11, 0, 0, 0, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[4], new byte[] { 0 } };
        int offset = dati.Length * 5 + 1;
        for (int i = 0; i < dati.Length; i++)
        {
            w.Write(new byte[] { (byte)i, (byte)(offset >> 8), (byte)offset, 0, (byte)dati[i].Length });
            offset += dati[i].Length;
        }
        w.Write((byte)0xFF);
        foreach (var d in dati) w.Write(d);
    }

    /// <summary>
    /// Any user name and password are accepted, and the database name is only echoed back. Whatever
    /// database a client names, every session works on the same SQLite file, whereas SQL Server
    /// checks both the login and the database.
    /// </summary>
    static void Login(BinaryWriter w, byte[] login)
    {
        var database = Encoding.Unicode.GetString(login, BitConverter.ToUInt16(login, 68), BitConverter.ToUInt16(login, 70) * 2);
        EnvChange(w, 1, BVarChar(database), BVarChar(database));
        EnvChange(w, 7, new byte[] { 5 }.Concat(Collation).ToArray(), new byte[] { 0 });
        EnvChange(w, 4, BVarChar(Pacchetto.ToString()), BVarChar(Pacchetto.ToString()));
        var nome = BVarChar("SqlServer stand-in");
        w.Write((byte)0xAD);
        w.Write((ushort)(1 + 4 + nome.Length + 4));
        w.Write(new byte[] { 1, 0x74, 0, 0, 4 });
        w.Write(nome);
        w.Write(new byte[] { 11, 0, 0, 0 });
        Done(w, 0xFD, 0, 0, 0);
    }

    static void EnvChange(BinaryWriter w, byte tipo, byte[] nuovo, byte[] vecchio)
    {
        w.Write((byte)0xE3);
        w.Write((ushort)(1 + nuovo.Length + vecchio.Length));
        w.Write(tipo);
        w.Write(nuovo);
        w.Write(vecchio);
    }

    static byte[] BVarChar(string s) => new[] { (byte)s.Length }.Concat(Encoding.Unicode.GetBytes(s)).ToArray();

    static void Done(BinaryWriter w, byte token, ushort stato, ushort comando, long righe)
    {
        w.Write(token);
        w.Write(stato);
        w.Write(comando);
        w.Write(righe);
    }

    /// <summary>Result sets with their DONE (SELECT, no count for ExecuteNonQuery), changed-row counts,
    /// and an error as an ERROR token.</summary>
    static void Risultati(BinaryWriter w, List<Risultato> risultati, byte done)
    {
        foreach (var r in risultati)
        {
            if (r.Errore != null)
            {
                var testo = Encoding.Unicode.GetBytes(r.Errore);
                var server = BVarChar("SqlServer");
                w.Write((byte)0xAA);
                w.Write((ushort)(4 + 1 + 1 + 2 + testo.Length + server.Length + 1 + 4));
                // Every error goes out as number 50000, state 1, severity 16, carrying the SQLite
                // or stub message rather than SQL Server's own number and text.
                w.Write(50000);
                w.Write((byte)1);
                w.Write((byte)16);
                w.Write((ushort)r.Errore.Length);
                w.Write(testo);
                w.Write(server);
                w.Write((byte)0);
                w.Write(1);
                Done(w, done, 0x03, 0, 0);
            }
            else if (r.Colonne != null)
            {
                // Each column's type comes from the values it holds, not from a declared type:
                // whole numbers go as bigint, other numbers as float, and an empty or all-null
                // column as nvarchar(max).
                var tipi = Enumerable.Range(0, r.Colonne.Count).Select(i => Tipo(r.Righe.Select(x => x[i]))).ToArray();
                w.Write((byte)0x81);
                w.Write((ushort)r.Colonne.Count);
                for (int i = 0; i < tipi.Length; i++)
                {
                    w.Write(0);
                    w.Write((ushort)1);
                    TipoInfo(w, tipi[i]);
                    w.Write(BVarChar(r.Colonne[i]));
                }
                foreach (var riga in r.Righe)
                {
                    w.Write((byte)0xD1);
                    for (int i = 0; i < tipi.Length; i++) Valore(w, tipi[i], riga[i]);
                }
                Done(w, done, 0x11, 0xC1, r.Righe.Count);
            }
            else Done(w, done, 0x11, 0xC5, r.Conteggio ?? 0);
        }
    }

    /// <summary>0x26 bigint, 0x6D float, 0xE7 nvarchar(max) for a column holding these values.</summary>
    static byte Tipo(IEnumerable<object?> valori)
    {
        var pieni = valori.Where(v => v != null).ToList();
        if (pieni.Count > 0 && pieni.All(v => v is long or int or bool)) return 0x26;
        if (pieni.Count > 0 && pieni.All(v => v is long or int or bool or double or float or decimal)) return 0x6D;
        return 0xE7;
    }

    static void TipoInfo(BinaryWriter w, byte tipo)
    {
        w.Write(tipo);
        if (tipo == 0xE7) { w.Write((ushort)0xFFFF); w.Write(Collation); }
        else w.Write((byte)8);
    }

    static void Valore(BinaryWriter w, byte tipo, object? v)
    {
        if (tipo == 0xE7)
        {
            if (v == null) { w.Write(ulong.MaxValue); return; }
            var b = Encoding.Unicode.GetBytes(v is byte[] blob ? Encoding.UTF8.GetString(blob) : Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture)!);
            w.Write((ulong)b.Length);
            if (b.Length > 0) { w.Write(b.Length); w.Write(b); }
            w.Write(0);
        }
        else if (v == null) w.Write((byte)0);
        else
        {
            w.Write((byte)8);
            if (tipo == 0x26) w.Write(Convert.ToInt64(v));
            else w.Write(Convert.ToDouble(v));
        }
    }

    static void Rpc(BinaryWriter w, Interprete db, byte[] dati)
    {
        var r = new BinaryReader(new MemoryStream(dati), Encoding.Unicode);
        r.BaseStream.Position = Intestazioni(dati);
        int lunghezza = r.ReadUInt16();
        // A procedure sent by number becomes "#n", which matches no stored procedure, so system
        // procedures called that way fail here.
        var nome = lunghezza == 0xFFFF ? "#" + r.ReadUInt16() : Encoding.Unicode.GetString(r.ReadBytes(lunghezza * 2));
        r.ReadUInt16();
        var parametri = new List<(string, object?)>();
        var output = new List<string>();
        while (r.BaseStream.Position < dati.Length)
        {
            var p = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2));
            if ((r.ReadByte() & 1) != 0) output.Add(p);
            parametri.Add((p, Parametro(r)));
        }
        var uscite = new Dictionary<string, object?>(StringComparer.OrdinalIgnoreCase);
        var risultati = db.Rpc(nome.Split('.').Last(), parametri, uscite);
        Risultati(w, risultati, 0xFF);
        if (risultati.Any(x => x.Errore != null)) { Done(w, 0xFE, 0x02, 0, 0); return; }
        w.Write((byte)0x79);
        // The return status sent is always 0.
        w.Write(0);
        for (int i = 0; i < parametri.Count; i++)
        {
            if (!output.Contains(parametri[i].Item1)) continue;
            var v = uscite.GetValueOrDefault(parametri[i].Item1);
            // Output parameters are also typed from their value rather than from their declared
            // type.
            var tipo = Tipo(new[] { v });
            w.Write((byte)0xAC);
            w.Write((ushort)i);
            w.Write(BVarChar(parametri[i].Item1));
            w.Write((byte)1);
            w.Write(0);
            w.Write((ushort)1);
            TipoInfo(w, tipo);
            Valore(w, tipo, v);
        }
        Done(w, 0xFE, 0, 0, 0);
    }

    /// <summary>A parameter's TYPE_INFO and value: integer, bit, float, decimal, datetime, nvarchar, varchar.</summary>
    static object? Parametro(BinaryReader r)
    {
        byte tipo = r.ReadByte();
        switch (tipo)
        {
            case 0x26 or 0x68 or 0x6D or 0x6F:
                r.ReadByte();
                int n = r.ReadByte();
                if (n == 0) return null;
                var b = r.ReadBytes(n);
                return tipo switch
                {
                    0x26 => n switch { 1 => b[0], 2 => BitConverter.ToInt16(b), 4 => BitConverter.ToInt32(b), _ => BitConverter.ToInt64(b) },
                    0x68 => b[0] != 0 ? 1L : 0L,
                    0x6D => BitConverter.ToDouble(b),
                    _ => new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b)).AddMilliseconds(BitConverter.ToUInt32(b, 4) * 10 / 3.0),
                };
            case 0x6A or 0x6C:
                r.ReadBytes(2);
                int scala = r.ReadByte(), lunghezza = r.ReadByte();
                if (lunghezza == 0) return null;
                int segno = r.ReadByte();
                var cifre = r.ReadBytes(lunghezza - 1).Concat(new byte[17 - lunghezza]).ToArray();
                var d = new decimal(BitConverter.ToInt32(cifre), BitConverter.ToInt32(cifre, 4), BitConverter.ToInt32(cifre, 8), segno == 0, (byte)scala);
                return d;
            case 0xE7 or 0xA7:
                var enc = tipo == 0xE7 ? Encoding.Unicode : Encoding.Latin1;
                int max = r.ReadUInt16();
                r.ReadBytes(5);
                if (max != 0xFFFF)
                {
                    int len = r.ReadUInt16();
                    return len == 0xFFFF ? null : enc.GetString(r.ReadBytes(len));
                }
                if (r.ReadUInt64() == ulong.MaxValue) return null;
                var testo = new MemoryStream();
                for (int pezzo; (pezzo = r.ReadInt32()) != 0;) testo.Write(r.ReadBytes(pezzo));
                return enc.GetString(testo.ToArray());
            default:
                throw new NotSupportedException($"TDS type 0x{tipo:X2}");
        }
    }
}
