// Part of the stand-in for SQL Server holding the retail database: a small T-SQL interpreter over SQLite.
// Statements are split at ';' outside quotes. DECLARE, SET @v, SELECT @v = ..., EXEC[UTE] and
// CREATE PROCEDURE are handled here; every other statement goes to SQLite with the variables bound as
// parameters. Variable names are case-insensitive; procedures are kept in the table __PROCEDURE.
using System.Globalization;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServer;

/// <summary>One item of what a batch sends back: a result set, a count of changed rows or an error.</summary>
sealed class Risultato
{
    public List<string>? Colonne;
    public List<object?[]> Righe = new();
    public int? Conteggio;
    public string? Errore;
}

sealed class Variabile
{
    public string Tipo = "";
    public object? Valore;
}

sealed class Interprete
{
    const RegexOptions Opz = RegexOptions.IgnoreCase | RegexOptions.Singleline;
    static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
    readonly SqliteConnection Db;

    public Interprete(string file)
    {
        bool nuovo = !File.Exists(file);
        Db = new SqliteConnection("Data Source=" + file);
        Db.Open();
        if (!nuovo) return;
        Sqlite("CREATE TABLE __PROCEDURE (NOME TEXT PRIMARY KEY COLLATE NOCASE, TESTO TEXT)", new(), null);
        var script = File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "retail.sql"));
        foreach (var batch in Regex.Split(script, @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase))
            Esegui(batch, new(StringComparer.OrdinalIgnoreCase), new());
    }

    /// <summary>Runs a batch; an error stops it and is the last item.</summary>
    public List<Risultato> Batch(string testo)
    {
        var uscita = new List<Risultato>();
        lock (Db)
        {
            try { Esegui(testo, new(StringComparer.OrdinalIgnoreCase), uscita); }
            catch (Exception ex) { uscita.Add(new Risultato { Errore = ex.Message }); }
        }
        return uscita;
    }

    /// <summary>Runs a stored procedure called by RPC; parameters bind by name, or by position when unnamed.</summary>
    public List<Risultato> Rpc(string nome, List<(string Nome, object? Valore)> parametri, Dictionary<string, object?> uscite)
    {
        var uscita = new List<Risultato>();
        lock (Db)
        {
            try { Procedura(nome, parametri, uscite, uscita); }
            catch (Exception ex) { uscita.Add(new Risultato { Errore = ex.Message }); }
        }
        return uscita;
    }

    void Esegui(string testo, Dictionary<string, Variabile> var, List<Risultato> uscita)
    {
        foreach (var (inizio, istruzione) in Dividi(testo))
        {
            var s = Normalizza(istruzione.Trim());
            if (s == "") continue;
            Match m;
            if (Regex.IsMatch(s, @"^CREATE\s+PROC", Opz))
            {
                var nome = Regex.Match(s, @"^CREATE\s+PROC(?:EDURE)?\s+(?:dbo\.)?(\w+)", Opz).Groups[1].Value;
                Sqlite("INSERT OR REPLACE INTO __PROCEDURE VALUES (@nome, @testo)",
                    new(StringComparer.OrdinalIgnoreCase) { ["nome"] = new() { Valore = nome }, ["testo"] = new() { Valore = testo.Substring(inizio) } }, null);
                // SQL Server rejects CREATE PROCEDURE anywhere but at the start of a batch. This
                // stub instead has already run the statements before it, and it stores the text
                // from it to the end of the batch as the body.
                return;
            }
            // An initializer such as DECLARE @n int = 5 stays in the type text and leaves the
            // variable null. DECLARE @a int, @b int makes a single variable. SQL Server assigns
            // the value and declares both.
            if ((m = Regex.Match(s, @"^DECLARE\s+@(\w+)\s+(.+)$", Opz)).Success)
                var[m.Groups[1].Value] = new Variabile { Tipo = m.Groups[2].Value };
            else if ((m = Regex.Match(s, @"^SET\s+@(\w+)\s*=\s*(.+)$", Opz)).Success)
                Assegna(var, m.Groups[1].Value, Sqlite("SELECT " + m.Groups[2].Value, var, null)?[0]);
            else if (Regex.IsMatch(s, @"^SELECT\s+@\w+\s*=", Opz))
            {
                var nomi = new List<string>();
                var sql = Regex.Replace(s, @"(?<=^SELECT\s+|,\s*)@(\w+)\s*=(?!=)", x => { nomi.Add(x.Groups[1].Value); return ""; }, Opz);
                var riga = Sqlite(sql, var, null);
                if (riga != null)
                    for (int i = 0; i < nomi.Count; i++) Assegna(var, nomi[i], riga[i]);
            }
            else if ((m = Regex.Match(s, @"^EXEC(?:UTE)?\s+(?:dbo\.)?(\w+)\s*(.*)$", Opz)).Success)
                Exec(m.Groups[1].Value, m.Groups[2].Value, var, uscita);
            else
                Sqlite(s, var, uscita);
        }
    }

    void Exec(string nome, string argomenti, Dictionary<string, Variabile> var, List<Risultato> uscita)
    {
        var arg = Dividi(argomenti, ',').Select(a => a.Testo.Trim()).Where(a => a != "").ToList();
        var output = new Dictionary<string, object?>(StringComparer.OrdinalIgnoreCase);
        var destinazioni = new Dictionary<int, string>();
        for (int i = 0; i < arg.Count; i++)
        {
            var m = Regex.Match(arg[i], @"^(@\w+)\s+OUT(?:PUT)?$", Opz);
            if (!m.Success) continue;
            arg[i] = m.Groups[1].Value;
            destinazioni[i] = m.Groups[1].Value.Substring(1);
        }
        var valori = arg.Count == 0 ? Array.Empty<object?>() : Sqlite("SELECT " + string.Join(", ", arg), var, null)!;
        var parametri = valori.Select((v, i) => (destinazioni.ContainsKey(i) ? "#" + i : "", v)).ToList();
        Procedura(nome, parametri, output, uscita);
        foreach (var (i, variabile) in destinazioni)
            if (output.TryGetValue("#" + i, out var v)) Assegna(var, variabile, v);
    }

    /// <summary>Runs a procedure; for each OUTPUT parameter, uscite gets its final value under the name
    /// the caller gave (or "#position" for a positional one marked with that name).</summary>
    void Procedura(string nome, List<(string Nome, object? Valore)> parametri, Dictionary<string, object?> uscite, List<Risultato> uscita)
    {
        var testo = Sqlite("SELECT TESTO FROM __PROCEDURE WHERE NOME = @nome",
            new(StringComparer.OrdinalIgnoreCase) { ["nome"] = new() { Valore = nome } }, null)?[0] as string
            ?? throw new Exception($"Could not find stored procedure '{nome}'.");
        var m = Regex.Match(testo, @"^\s*CREATE\s+PROC(?:EDURE)?\s+(?:dbo\.)?\w+\s*(.*?)\s+AS\s+(.*)$", Opz);
        var var = new Dictionary<string, Variabile>(StringComparer.OrdinalIgnoreCase);
        var formali = Dividi(m.Groups[1].Value, ',').Select(p => p.Testo.Trim()).Where(p => p != "").ToList();
        var legami = new List<(string Formale, string Chiamante)>();
        for (int i = 0; i < formali.Count; i++)
        {
            var p = Regex.Match(formali[i], @"^@(\w+)\s+(.*?)(\s+OUT(?:PUT)?)?$", Opz);
            var nomeFormale = p.Groups[1].Value;
            var tipo = p.Groups[2].Value;
            int k = parametri.FindIndex(a => a.Nome.TrimStart('@').Equals(nomeFormale, StringComparison.OrdinalIgnoreCase));
            if (k < 0 && i < parametri.Count && (parametri[i].Nome == "" || parametri[i].Nome.StartsWith('#'))) k = i;
            // A declared default such as @p int = 0 is not used, so an omitted parameter throws
            // here, where SQL Server would take the default.
            object? valore = k >= 0 ? parametri[k].Valore
                : throw new Exception($"Procedure or function '{nome}' expects parameter '@{nomeFormale}', which was not supplied.");
            var[nomeFormale] = new Variabile { Tipo = tipo, Valore = Converti(valore, tipo) };
            if (p.Groups[3].Success && parametri[k].Nome != "") legami.Add((nomeFormale, parametri[k].Nome));
        }
        Esegui(m.Groups[2].Value, var, uscita);
        foreach (var (formale, chiamante) in legami) uscite[chiamante] = var[formale].Valore;
    }

    void Assegna(Dictionary<string, Variabile> var, string nome, object? valore)
    {
        if (!var.TryGetValue(nome, out var v)) throw new Exception($"Must declare the scalar variable \"@{nome}\".");
        v.Valore = Converti(valore, v.Tipo);
    }

    /// <summary>Runs one statement on SQLite. A result set goes to uscita when it is given; a changed-row
    /// count too for INSERT, UPDATE and DELETE. Returns the last row read, if any.</summary>
    object?[]? Sqlite(string sql, Dictionary<string, Variabile> var, List<Risultato>? uscita)
    {
        using var cmd = Db.CreateCommand();
        cmd.CommandText = sql;
        foreach (Match m in Regex.Matches(sql, @"'(?:[^']|'')*'|@(\w+)"))
        {
            if (!m.Groups[1].Success || cmd.Parameters.Contains("@" + m.Groups[1].Value)) continue;
            if (!var.TryGetValue(m.Groups[1].Value, out var v)) throw new Exception($"Must declare the scalar variable \"{m.Value}\".");
            cmd.Parameters.AddWithValue("@" + m.Groups[1].Value, v.Valore ?? DBNull.Value);
        }
        using var r = cmd.ExecuteReader();
        object?[]? ultima = null;
        var ris = new Risultato();
        if (r.FieldCount > 0)
        {
            ris.Colonne = Enumerable.Range(0, r.FieldCount).Select(r.GetName).ToList();
            while (r.Read())
            {
                ultima = new object?[r.FieldCount];
                for (int i = 0; i < r.FieldCount; i++) ultima[i] = r.IsDBNull(i) ? null : r.GetValue(i);
                ris.Righe.Add(ultima);
            }
        }
        else if (Regex.IsMatch(sql, @"^(INSERT|UPDATE|DELETE)\b", Opz)) ris.Conteggio = r.RecordsAffected;
        else return null;
        uscita?.Add(ris);
        return ultima;
    }

    /// <summary>The value as a variable or parameter of that declared type holds it.</summary>
    static object? Converti(object? v, string tipo)
    {
        if (v == null || v is DBNull) return null;
        var t = tipo.Trim().ToUpperInvariant();
        if (t.StartsWith("BIT"))
            return v is string s ? (s.Trim().Equals("true", StringComparison.OrdinalIgnoreCase) || s.Trim() == "1" ? 1L : 0L)
                : Convert.ToDouble(v, Inv) != 0 ? 1L : 0L;
        if (Regex.IsMatch(t, "^(BIG|SMALL|TINY)?INT")) return (long)Math.Truncate(Convert.ToDecimal(v, Inv));
        // Exact numeric types are held as double here, while SQL Server keeps them exact.
        if (Regex.IsMatch(t, "^(DECIMAL|NUMERIC|FLOAT|REAL|MONEY)")) return Convert.ToDouble(v, Inv);
        // Declared lengths are not applied: SQL Server cuts a varchar(3) variable to three
        // characters, but this stub keeps the whole string.
        if (Regex.IsMatch(t, "CHAR|TEXT")) return Convert.ToString(v, Inv);
        return v is decimal d ? (double)d : v;
    }

    /// <summary>Variable names in lower case, outside string literals.</summary>
    static string Normalizza(string sql) =>
        Regex.Replace(sql, @"'(?:[^']|'')*'|@\w+", m => m.Value[0] == '@' ? m.Value.ToLowerInvariant() : m.Value);

    /// <summary>Splits at the separator outside quotes, parentheses and -- comments; each piece with its start.</summary>
    static List<(int Inizio, string Testo)> Dividi(string testo, char separatore = ';')
    {
        var pezzi = new List<(int, string)>();
        int inizio = 0, livello = 0;
        char? quote = null;
        for (int i = 0; i < testo.Length; i++)
        {
            char c = testo[i];
            if (quote != null) { if (c == quote) quote = null; }
            else if (c == '\'' || c == '"') quote = c;
            else if (c == '-' && i + 1 < testo.Length && testo[i + 1] == '-')
                while (i < testo.Length && testo[i] != '\n') i++;
            else if (c == '(') livello++;
            else if (c == ')') livello--;
            else if (c == separatore && livello == 0)
            {
                pezzi.Add((inizio, testo.Substring(inizio, i - inizio)));
                inizio = i + 1;
            }
        }
        pezzi.Add((inizio, testo.Substring(inizio)));
        return pezzi;
    }
}
