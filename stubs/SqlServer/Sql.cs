// Stand-in for Microsoft SQL Server: the T-SQL that this project sends, rewritten for SQLite
// (Microsoft.Data.Sqlite does the real work). Schemas such as FileRep are SQLite databases
// attached under that name; one SQLite database serves every catalog.
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn;

enum ColumnKind { Int, BigInt, Float, NVarChar, NVarCharMax, VarBinaryMax }

sealed class ResultSet
{
    public readonly List<string> Columns = new();
    public readonly List<object[]> Rows = new();

    public static string Text(object value) => value is byte[] b ? Convert.ToBase64String(b) : Convert.ToString(value, CultureInfo.InvariantCulture);

    /// <summary>The column's type from its values: integers, reals, text or blobs; text when they are mixed or all NULL.</summary>
    public ColumnKind KindOf(int column)
    {
        // Column types come from the returned values, not the table definition. An empty result
        // set reports every column as nvarchar, and a BIGINT column whose values all fit in int is
        // sent as int. SQL Server sends the declared types.
        var values = Rows.Select(r => r[column]).Where(v => v != null && v is not DBNull).ToList();
        if (values.Count > 0 && values.All(v => v is long))
            return values.All(v => (long)v >= int.MinValue && (long)v <= int.MaxValue) ? ColumnKind.Int : ColumnKind.BigInt;
        if (values.Count > 0 && values.All(v => v is long || v is double)) return ColumnKind.Float;
        if (values.Count > 0 && values.All(v => v is byte[])) return ColumnKind.VarBinaryMax;
        return values.Any(v => Text(v).Length > 4000) ? ColumnKind.NVarCharMax : ColumnKind.NVarChar;
    }
}

/// <summary>One statement's outcome: a result set, or the rows it changed.</summary>
sealed record StatementResult(ResultSet Result, int RowsAffected);

sealed class Token
{
    public enum Kinds { Word, Quoted, String, Variable, Punct, Space }
    public Kinds Kind;
    public string Text;
    public bool Is(string word) => Kind == Kinds.Word && Text.Equals(word, StringComparison.OrdinalIgnoreCase);
    public override string ToString() => Text;
}

sealed class SqlEngine : IDisposable
{
    private static readonly string[] StatementStarts = { "INSERT", "UPDATE", "DELETE", "DECLARE", "CREATE", "SELECT", "SET" };
    private readonly string folder;
    private readonly SqliteConnection db;
    /// <summary>
    /// Variables live as long as the connection, because this engine and dictionary outlive each
    /// batch. In SQL Server a DECLAREd variable is gone when its batch ends.
    /// </summary>
    private readonly Dictionary<string, object> variables = new(StringComparer.OrdinalIgnoreCase);
    private SqliteTransaction transaction;

    public SqlEngine(string folder)
    {
        this.folder = folder;
        db = new SqliteConnection("Data Source=" + Path.Combine(folder, "main.db") + ";Default Timeout=30;Pooling=False");
        db.Open();
        Exec("PRAGMA busy_timeout = 30000");
        foreach (var file in Directory.GetFiles(folder, "*.schema.db"))
            Exec("ATTACH DATABASE '" + file.Replace("'", "''") + "' AS \"" + Path.GetFileName(file)[..^10] + "\"");
        // getdate returns local time as text with milliseconds, not a datetime value as in SQL
        // Server.
        db.CreateFunction("getdate", () => DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture));
        // year, month and day give NULL for text that does not parse, where SQL Server raises a
        // conversion error.
        db.CreateFunction("year", (string d) => Date(d)?.Year);
        db.CreateFunction("month", (string d) => Date(d)?.Month);
        db.CreateFunction("day", (string d) => Date(d)?.Day);
        db.CreateFunction("datepart", (string part, string d) => DatePart(part, Date(d)));
        db.CreateFunction("tsql_right", (string s, int n) => s == null ? null : s.Length <= n ? s : s[^n..]);
    }

    private static DateTime? Date(string text) =>
        DateTime.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.None, out var d) ? d : null;

    private static int? DatePart(string part, DateTime? d)
    {
        if (d == null) return null;
        switch (part.ToUpperInvariant())
        {
            case "HOUR": case "HH": return d.Value.Hour;
            case "MINUTE": case "MI": case "N": return d.Value.Minute;
            case "SECOND": case "SS": case "S": return d.Value.Second;
            // Only the hour, minute and second parts are known; SQL Server's DATEPART also takes
            // year, month, day and others.
            default: throw new ArgumentException("DATEPART " + part + " is not supported by the stand-in.");
        }
    }

    private void Exec(string sql)
    {
        using var cmd = db.CreateCommand();
        cmd.CommandText = sql;
        cmd.Transaction = transaction;
        cmd.ExecuteNonQuery();
    }

    public void Begin() => transaction ??= db.BeginTransaction();
    public void Commit() { transaction?.Commit(); transaction = null; }
    public void Rollback() { transaction?.Rollback(); transaction = null; }

    public void Dispose()
    {
        Rollback();
        db.Dispose();
    }

    /// <summary>Runs a batch statement by statement; parameters are those of sp_executesql.</summary>
    public IEnumerable<StatementResult> Run(string batch, IDictionary<string, object> parameters = null)
    {
        foreach (var statement in Split(Tokenize(batch)))
            yield return RunStatement(statement, parameters ?? new Dictionary<string, object>());
    }

    public static List<Token> Tokenize(string sql)
    {
        var tokens = new List<Token>();
        int i = 0;
        while (i < sql.Length)
        {
            char c = sql[i];
            int start = i;
            Token.Kinds kind;
            if (char.IsWhiteSpace(c)) { while (i < sql.Length && char.IsWhiteSpace(sql[i])) i++; kind = Token.Kinds.Space; }
            else if (c == '-' && i + 1 < sql.Length && sql[i + 1] == '-') { while (i < sql.Length && sql[i] != '\n') i++; kind = Token.Kinds.Space; }
            else if (c == '/' && i + 1 < sql.Length && sql[i + 1] == '*') { int end = sql.IndexOf("*/", i + 2, StringComparison.Ordinal); i = end < 0 ? sql.Length : end + 2; kind = Token.Kinds.Space; }
            else if (c == '\'' || ((c == 'N' || c == 'n') && i + 1 < sql.Length && sql[i + 1] == '\''))
            {
                if (c != '\'') i++;
                int open = i++;
                while (i < sql.Length && !(sql[i] == '\'' && (i + 1 >= sql.Length || sql[i + 1] != '\''))) i += sql[i] == '\'' ? 2 : 1;
                i++;
                tokens.Add(new Token { Kind = Token.Kinds.String, Text = sql[open..Math.Min(i, sql.Length)] });
                continue;
            }
            else if (c == '[')
            {
                int end = sql.IndexOf(']', i);
                i = end < 0 ? sql.Length : end + 1;
                tokens.Add(new Token { Kind = Token.Kinds.Quoted, Text = "\"" + sql[(start + 1)..(i - 1)] + "\"" });
                continue;
            }
            else if (c == '@' || char.IsLetterOrDigit(c) || c == '_' || c == '#')
            {
                i++;
                while (i < sql.Length && (char.IsLetterOrDigit(sql[i]) || sql[i] == '_' || sql[i] == '@' || sql[i] == '#' || sql[i] == '$')) i++;
                kind = c == '@' ? Token.Kinds.Variable : Token.Kinds.Word;
            }
            else { i++; kind = Token.Kinds.Punct; }
            tokens.Add(new Token { Kind = kind, Text = sql[start..i] });
        }
        return tokens;
    }

    /// <summary>Splits a batch at semicolons and, as SQL Server does without them, where a new statement starts.</summary>
    private static List<List<Token>> Split(List<Token> tokens)
    {
        var statements = new List<List<Token>>();
        var current = new List<Token>();
        int depth = 0;
        Token first = null, previousWord = null;
        foreach (var t in tokens)
        {
            if (t.Kind == Token.Kinds.Punct && t.Text == "(") depth++;
            if (t.Kind == Token.Kinds.Punct && t.Text == ")") depth--;
            bool split = false;
            if (depth == 0 && first != null && t.Kind == Token.Kinds.Word && StatementStarts.Any(t.Is))
            {
                if (t.Is("SELECT"))
                    split = !(first.Is("INSERT") || first.Is("CREATE") || (previousWord != null &&
                             (previousWord.Is("UNION") || previousWord.Is("ALL") || previousWord.Is("EXCEPT") || previousWord.Is("INTERSECT"))));
                else if (t.Is("SET"))
                    split = first.Is("DECLARE") || first.Is("SET");
                else
                    split = true;
            }
            if (split || (depth == 0 && t.Kind == Token.Kinds.Punct && t.Text == ";"))
            {
                if (current.Count > 0) statements.Add(current);
                current = new List<Token>();
                first = null;
                if (!split) continue;
            }
            if (t.Kind != Token.Kinds.Space && first == null) first = t;
            if (t.Kind == Token.Kinds.Word) previousWord = t;
            current.Add(t);
        }
        if (first != null) statements.Add(current);
        return statements.Where(s => s.Any(t => t.Kind != Token.Kinds.Space)).ToList();
    }

    private StatementResult RunStatement(List<Token> tokens, IDictionary<string, object> parameters)
    {
        var words = tokens.Where(t => t.Kind != Token.Kinds.Space).ToList();
        if (words[0].Is("DECLARE"))
        {
            // Types and any initial value after = are ignored. DECLARE @n INT = 5 leaves @n NULL
            // here, while SQL Server sets it to 5.
            for (int i = 1; i < words.Count; i++)
                if (words[i].Kind == Token.Kinds.Variable && (i == 1 || words[i - 1].Text == ","))
                    variables[words[i].Text] = DBNull.Value;
            return new StatementResult(null, -1);
        }
        if (words[0].Is("SET"))
        {
            if (words.Count > 2 && words[1].Kind == Token.Kinds.Variable && words[2].Text == "=")
            {
                int equals = tokens.IndexOf(words[2]);
                var value = Query("SELECT " + Translate(tokens.GetRange(equals + 1, tokens.Count - equals - 1)), parameters);
                variables[words[1].Text] = value.Rows.Count > 0 ? value.Rows[0][0] ?? DBNull.Value : DBNull.Value;
            }
            return new StatementResult(null, -1); // SET options such as NOCOUNT have nothing to do here
        }
        if (words[0].Is("CREATE") && words.Count > 2 && words[1].Is("SCHEMA"))
        {
            string name = words[2].Text.Trim('"');
            Exec("ATTACH DATABASE '" + Path.Combine(folder, name + ".schema.db").Replace("'", "''") + "' AS \"" + name + "\"");
            return new StatementResult(null, -1);
        }
        string sql = Translate(tokens);
        if (words[0].Is("CREATE") && words[1].Is("TABLE"))
        {
            // The IDENTITY seed and increment are dropped, so IDENTITY(100,5) still numbers new
            // rows 1, 2, 3 as SQLite's AUTOINCREMENT does, not 100, 105, 110 as in SQL Server.
            sql = Regex.Replace(sql, @"\b(BIG)?INT\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)(\s+NOT\s+NULL)?(\s+PRIMARY\s+KEY)?", "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase);
            sql = Regex.Replace(sql, @"\(\s*MAX\s*\)|\b(NON)?CLUSTERED\b", "", RegexOptions.IgnoreCase);
        }
        if (words[0].Is("INSERT"))
            sql = AddInsertColumns(words, sql);
        var result = Query(sql, parameters, out int affected);
        return new StatementResult(result, affected);
    }

    /// <summary>INSERT INTO t VALUES (...) that leaves out t's IDENTITY column gets the other columns named.</summary>
    private string AddInsertColumns(List<Token> words, string sql)
    {
        int i = words[1].Is("INTO") ? 2 : 1;
        string schema = "main", table = words[i].Text;
        if (i + 2 < words.Count && words[i + 1].Text == ".") { schema = words[i].Text; table = words[i + 2].Text; i += 2; }
        if (i + 1 >= words.Count || !words[i + 1].Is("VALUES")) return sql;
        var columns = new List<string>();
        bool identity = false;
        var info = Query("PRAGMA " + schema + ".table_info(" + table + ")", new Dictionary<string, object>());
        foreach (var row in info.Rows)
        {
            if (Convert.ToInt64(row[5]) == 1 && string.Equals(Convert.ToString(row[2]), "INTEGER", StringComparison.OrdinalIgnoreCase)) identity = true;
            else columns.Add("\"" + row[1] + "\"");
        }
        if (!identity) return sql;
        var match = Regex.Match(sql, @"\bVALUES\b", RegexOptions.IgnoreCase);
        return sql[..match.Index] + "(" + string.Join(",", columns) + ") " + sql[match.Index..];
    }

    private static Token Next(List<Token> tokens, int i, int step)
    {
        for (i += step; i >= 0 && i < tokens.Count; i += step)
            if (tokens[i].Kind != Token.Kinds.Space) return tokens[i];
        return null;
    }

    /// <summary>T-SQL forms rewritten for SQLite: [names], N'..', DATEPART, RIGHT, ISNULL and string +.</summary>
    public static string Translate(List<Token> tokens)
    {
        var sql = new StringBuilder();
        for (int i = 0; i < tokens.Count; i++)
        {
            var t = tokens[i];
            var next = Next(tokens, i, 1);
            bool call = next != null && next.Text == "(";
            if (t.Kind == Token.Kinds.String) sql.Append(t.Text[0] == '\'' ? t.Text : t.Text[1..]);
            else if (t.Is("ISNULL") && call) sql.Append("IFNULL");
            else if (t.Is("RIGHT") && call) sql.Append("tsql_right");
            else if (t.Is("DATEPART") && call)
            {
                int open = tokens.IndexOf(next, i);
                var part = Next(tokens, open, 1);
                sql.Append("DATEPART('").Append(part.Text).Append('\'');
                i = tokens.IndexOf(part, open);
            }
            else if (t.Kind == Token.Kinds.Punct && t.Text == "+" &&
                     (Next(tokens, i, -1)?.Kind == Token.Kinds.String || next?.Kind == Token.Kinds.String))
                sql.Append("||");
            else sql.Append(t.Text);
        }
        return sql.ToString();
    }

    private ResultSet Query(string sql, IDictionary<string, object> parameters) => Query(sql, parameters, out _);

    private ResultSet Query(string sql, IDictionary<string, object> parameters, out int affected)
    {
        using var cmd = db.CreateCommand();
        cmd.CommandText = sql;
        cmd.Transaction = transaction;
        foreach (var p in variables.Concat(parameters))
            if (Regex.IsMatch(sql, Regex.Escape(p.Key) + @"\b", RegexOptions.IgnoreCase))
                cmd.Parameters.AddWithValue(p.Key, p.Value ?? DBNull.Value);
        using var reader = cmd.ExecuteReader();
        ResultSet result = null;
        if (reader.FieldCount > 0)
        {
            result = new ResultSet();
            for (int c = 0; c < reader.FieldCount; c++) result.Columns.Add(reader.GetName(c));
            while (reader.Read())
            {
                var row = new object[reader.FieldCount];
                for (int c = 0; c < row.Length; c++) row[c] = reader.IsDBNull(c) ? DBNull.Value : reader.GetValue(c);
                result.Rows.Add(row);
            }
        }
        affected = reader.RecordsAffected;
        return result;
    }
}
