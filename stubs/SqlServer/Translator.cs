// Stand-in for SQL Server (stubs/SqlServer): turns the T-SQL that the code sends into PostgreSQL statements.
// It covers the forms found in the project's SQL and in EF6's generated SQL, not all of T-SQL.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace SqlServerStandIn
{
    /// <summary>
    /// Turns a T-SQL batch into PostgreSQL text. Tokenize cuts the batch into tokens. Split groups
    /// those tokens into statements at top-level semicolons and at new statement keywords.
    /// Translate then sets aside SET options whose second token is a word and passes every other
    /// statement through Rewrite, which quotes and lowercases bracketed names, renames variables,
    /// maps T-SQL functions and types and moves TOP to a LIMIT.
    /// </summary>
    enum TokenKind { Space, Word, Ident, String, Number, Variable, Symbol }

    class Token
    {
        public TokenKind Kind;
        public string Text;
        public Token(TokenKind kind, string text) { Kind = kind; Text = text; }
        public bool Is(string word) => (Kind == TokenKind.Word) && string.Equals(Text, word, StringComparison.OrdinalIgnoreCase);
        public bool IsSymbol(string s) => Kind == TokenKind.Symbol && Text == s;
        public override string ToString() => Text;
    }

    /// <summary>One translated statement, or a session setting (SET ...) that PostgreSQL does not run.</summary>
    class Statement
    {
        public string Sql;
        public string Verb;          // SELECT, INSERT, UPDATE, DELETE, SET, ...
        public string SetOption;     // for SET: the option name (e.g. LANGUAGE) and its value
        public string SetValue;
    }

    static class Translator
    {
        public static List<Token> Tokenize(string sql)
        {
            var tokens = new List<Token>();
            int i = 0, n = sql.Length;
            while (i < n)
            {
                char c = sql[i];
                int start = i;
                if (char.IsWhiteSpace(c))
                {
                    while (i < n && char.IsWhiteSpace(sql[i])) i++;
                    tokens.Add(new Token(TokenKind.Space, " "));
                }
                else if (c == '-' && i + 1 < n && sql[i + 1] == '-')
                {
                    while (i < n && sql[i] != '\n') i++;
                    tokens.Add(new Token(TokenKind.Space, " "));
                }
                else if (c == '/' && i + 1 < n && sql[i + 1] == '*')
                {
                    int end = sql.IndexOf("*/", i + 2, StringComparison.Ordinal);
                    i = end < 0 ? n : end + 2;
                    tokens.Add(new Token(TokenKind.Space, " "));
                }
                else if (c == '\'' || ((c == 'N' || c == 'n') && i + 1 < n && sql[i + 1] == '\''))
                {
                    if (c != '\'') i++;
                    var sb = new StringBuilder();
                    i++;
                    while (i < n)
                    {
                        if (sql[i] == '\'')
                        {
                            if (i + 1 < n && sql[i + 1] == '\'') { sb.Append('\''); i += 2; continue; }
                            i++; break;
                        }
                        sb.Append(sql[i++]);
                    }
                    tokens.Add(new Token(TokenKind.String, "'" + sb.ToString().Replace("'", "''") + "'"));
                }
                else if (c == '[' || c == '"')
                {
                    char close = c == '[' ? ']' : '"';
                    // A bracketed name ends at the first ] here, whereas SQL Server reads ]]
                    // inside brackets as one literal ].
                    int end = sql.IndexOf(close, i + 1);
                    if (end < 0) end = n;
                    tokens.Add(new Token(TokenKind.Ident, sql.Substring(i + 1, end - i - 1)));
                    i = Math.Min(n, end + 1);
                }
                else if (c == '@')
                {
                    i++;
                    while (i < n && (char.IsLetterOrDigit(sql[i]) || sql[i] == '_' || sql[i] == '@' || sql[i] == '#' || sql[i] == '$')) i++;
                    tokens.Add(new Token(TokenKind.Variable, sql.Substring(start, i - start)));
                }
                else if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(sql[i + 1])))
                {
                    while (i < n && (char.IsDigit(sql[i]) || sql[i] == '.')) i++;
                    if (i < n && (sql[i] == 'e' || sql[i] == 'E') && i + 1 < n && (char.IsDigit(sql[i + 1]) || sql[i + 1] == '-' || sql[i + 1] == '+'))
                    {
                        i += 2;
                        while (i < n && char.IsDigit(sql[i])) i++;
                    }
                    tokens.Add(new Token(TokenKind.Number, sql.Substring(start, i - start)));
                }
                else if (char.IsLetter(c) || c == '_' || c == '#')
                {
                    while (i < n && (char.IsLetterOrDigit(sql[i]) || sql[i] == '_' || sql[i] == '#' || sql[i] == '$')) i++;
                    tokens.Add(new Token(TokenKind.Word, sql.Substring(start, i - start)));
                }
                else
                {
                    string two = i + 1 < n ? sql.Substring(i, 2) : null;
                    if (two == "<>" || two == "<=" || two == ">=" || two == "!=" || two == "||") { tokens.Add(new Token(TokenKind.Symbol, two)); i += 2; }
                    else { tokens.Add(new Token(TokenKind.Symbol, c.ToString())); i++; }
                }
            }
            return tokens;
        }

        static readonly HashSet<string> StatementStarts = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        { "SELECT", "INSERT", "UPDATE", "DELETE", "SET", "DECLARE", "EXEC", "EXECUTE", "WITH" };

        /// <summary>Splits a batch into statements: at ';' and where a new statement keyword starts at the top level.</summary>
        public static List<List<Token>> Split(List<Token> tokens)
        {
            var result = new List<List<Token>>();
            var current = new List<Token>();
            int depth = 0;
            string verb = null;
            bool sawValues = false, afterSetOperator = false;
            foreach (var t in tokens)
            {
                if (t.IsSymbol("(")) depth++;
                else if (t.IsSymbol(")")) depth--;
                if (depth == 0 && t.IsSymbol(";"))
                {
                    if (current.Any(x => x.Kind != TokenKind.Space)) result.Add(current);
                    current = new List<Token>(); verb = null; sawValues = false;
                    continue;
                }
                if (depth == 0 && t.Kind == TokenKind.Word && verb != null && verb != "CREATE" && verb != "ALTER" && StatementStarts.Contains(t.Text))
                {
                    bool continues =
                        (t.Is("SELECT") && ((verb == "INSERT" && !sawValues) || afterSetOperator || verb == "WITH")) ||
                        (t.Is("SET") && verb == "UPDATE") ||
                        t.Is("WITH") ||
                        ((t.Is("INSERT") || t.Is("UPDATE") || t.Is("DELETE")) && verb == "WITH");
                    if (!continues)
                    {
                        result.Add(current);
                        current = new List<Token>(); verb = null; sawValues = false;
                    }
                }
                if (verb == null && t.Kind == TokenKind.Word) verb = t.Text.ToUpperInvariant();
                if (t.Is("VALUES")) sawValues = true;
                if (t.Kind != TokenKind.Space) afterSetOperator = t.Is("UNION") || t.Is("ALL") && afterSetOperator || t.Is("EXCEPT") || t.Is("INTERSECT");
                current.Add(t);
            }
            if (current.Any(x => x.Kind != TokenKind.Space)) result.Add(current);
            return result;
        }

        public static List<Statement> Translate(string sql)
        {
            var statements = new List<Statement>();
            foreach (var raw in Split(Tokenize(sql)))
            {
                var words = raw.Where(t => t.Kind != TokenKind.Space).ToList();
                var st = new Statement { Verb = words.FirstOrDefault()?.Text.ToUpperInvariant() };
                if (st.Verb == "SET" && words.Count >= 2 && words[1].Kind == TokenKind.Word)
                {
                    // The option is only recorded on the Statement and no SQL is produced for it,
                    // whereas SQL Server changes the session as soon as the SET runs.
                    st.SetOption = words[1].Text.ToUpperInvariant();
                    st.SetValue = string.Join(" ", words.Skip(2).Select(w => w.Text));
                    statements.Add(st);
                    continue;
                }
                st.Sql = string.Concat(Rewrite(raw).Select(t => t.Text)).Trim();
                statements.Add(st);
            }
            return statements;
        }

        static int NextNonSpace(List<Token> t, int i) { i++; while (i < t.Count && t[i].Kind == TokenKind.Space) i++; return i; }

        /// <summary>Index of the ')' that closes the '(' at open.</summary>
        static int Close(List<Token> t, int open)
        {
            int depth = 0;
            for (int i = open; i < t.Count; i++)
            {
                if (t[i].IsSymbol("(")) depth++;
                else if (t[i].IsSymbol(")") && --depth == 0) return i;
            }
            return t.Count - 1;
        }

        /// <summary>Splits the arguments between '(' at open and its ')' at top level commas.</summary>
        static List<List<Token>> Arguments(List<Token> t, int open, int close)
        {
            var args = new List<List<Token>> { new List<Token>() };
            int depth = 0;
            for (int i = open + 1; i < close; i++)
            {
                if (t[i].IsSymbol("(")) depth++;
                else if (t[i].IsSymbol(")")) depth--;
                if (depth == 0 && t[i].IsSymbol(",")) { args.Add(new List<Token>()); continue; }
                args[args.Count - 1].Add(t[i]);
            }
            return args;
        }

        static string MapType(List<Token> type)
        {
            var words = type.Where(x => x.Kind != TokenKind.Space).ToList();
            string name = words.Count > 0 ? words[0].Text : "text", args = string.Concat(words.Skip(1).Select(x => x.Text));
            return PgType(name, args) ?? name.ToLowerInvariant() + args;
        }

        /// <summary>The PostgreSQL type of a SQL Server type name and its arguments, e.g. ("decimal", "(18,2)"); null for a name it does not know.</summary>
        public static string PgType(string name, string args)
        {
            name = name.ToLowerInvariant();
            switch (name)
            {
                // The length in varchar(n) and its kin is dropped, so CAST('abcdef' AS varchar(3))
                // keeps all six characters here, where SQL Server returns 'abc'.
                case "varchar": case "nvarchar": case "char": case "nchar": case "text": case "ntext": case "sysname": return "text";
                case "int": case "integer": return "integer";
                case "bigint": return "bigint";
                case "smallint": case "tinyint": return "smallint";
                case "bit": return "boolean";
                case "decimal": case "numeric": return "numeric" + args;
                case "money": case "smallmoney": return "numeric(19,4)";
                case "float": return "double precision";
                case "real": return "real";
                // datetimeoffset becomes timestamp, which keeps no offset, while SQL Server keeps
                // the offset with the value.
                case "datetime": case "datetime2": case "smalldatetime": case "datetimeoffset": return "timestamp";
                case "date": return "date";
                case "time": return "time";
                case "uniqueidentifier": return "uuid";
                case "varbinary": case "binary": case "image": case "rowversion": case "timestamp": return "bytea";
                default: return null;
            }
        }

        static List<Token> Rewrite(List<Token> t)
        {
            var o = new List<Token>();
            for (int i = 0; i < t.Count; i++)
            {
                var tok = t[i];
                if (tok.Kind == TokenKind.Ident)
                {
                    o.Add(new Token(TokenKind.Ident, "\"" + tok.Text.ToLowerInvariant().Replace("\"", "") + "\""));
                    continue;
                }
                if (tok.Kind == TokenKind.String && tok.Text == "''")
                {
                    o.Add(new Token(TokenKind.String, "''::citext")); // '' is 0 for an integer (see compat.int_of)
                    continue;
                }
                if (tok.Kind == TokenKind.Variable)
                {
                    string v = tok.Text.ToLowerInvariant();
                    if (v == "@@identity") { o.Add(new Token(TokenKind.Word, "scope_identity()")); continue; }
                    if (v == "@@rowcount")
                    {
                        // EF's insert reads "WHERE @@ROWCOUNT > 0 AND ...": the INSERT before it has either inserted or thrown.
                        int a = NextNonSpace(t, i), b = NextNonSpace(t, a), c = NextNonSpace(t, b);
                        if (c < t.Count && t[a].IsSymbol(">") && t[b].Text == "0" && t[c].Is("AND")) { i = c; continue; }
                    }
                    o.Add(new Token(TokenKind.Variable, "@p_" + tok.Text.Substring(1))); // EF names them @0, @1 ...
                    continue;
                }
                if (tok.Kind == TokenKind.Word)
                {
                    int next = NextNonSpace(t, i);
                    bool call = next < t.Count && t[next].IsSymbol("(");
                    // WITH (NOLOCK) and other table hints
                    if (tok.Is("WITH") && call && IsHint(t, next))
                    {
                        // The hint and its parentheses are skipped, so the locking or index choice
                        // it asks SQL Server for has no effect here.
                        i = Close(t, next);
                        continue;
                    }
                    if (tok.Is("TOP"))
                    {
                        // TOP n / TOP (n): moved to a LIMIT at the end of this SELECT
                        int j = next; string count;
                        if (t[j].IsSymbol("(")) { int c = Close(t, j); count = string.Concat(Rewrite(t.Skip(j + 1).Take(c - j - 1).ToList()).Select(x => x.Text)); j = c; }
                        else count = t[j].Text;
                        int end = EndOfSelect(t, j + 1);
                        var inner = Rewrite(t.Skip(j + 1).Take(end - j - 1).ToList());
                        o.AddRange(inner);
                        o.Add(new Token(TokenKind.Word, " LIMIT " + count + " "));
                        i = end - 1;
                        continue;
                    }
                    if (call && (tok.Is("CONVERT") || tok.Is("TRY_CONVERT")))
                    {
                        int c = Close(t, next);
                        var args = Arguments(t, next, c);
                        string type = MapType(args[0]);
                        string expr = string.Concat(Rewrite(args[1]).Select(x => x.Text));
                        // With a style argument the target type is dropped and only the expression
                        // and style reach compat.convert_style, whereas SQL Server converts to the
                        // named type using that style.
                        if (args.Count > 2)
                            o.Add(new Token(TokenKind.Word, "compat.convert_style(" + expr + ", " + string.Concat(args[2].Select(x => x.Text)) + ")"));
                        else
                            o.Add(new Token(TokenKind.Word, "CAST(" + expr + " AS " + type + ")"));
                        i = c;
                        continue;
                    }
                    if (call && (tok.Is("CAST") || tok.Is("TRY_CAST")))
                    {
                        int c = Close(t, next);
                        var inner = t.Skip(next + 1).Take(c - next - 1).ToList();
                        int depth = 0, asAt = -1;
                        for (int k = 0; k < inner.Count; k++)
                        {
                            if (inner[k].IsSymbol("(")) depth++; else if (inner[k].IsSymbol(")")) depth--;
                            else if (depth == 0 && inner[k].Is("AS")) asAt = k;
                        }
                        if (asAt > 0)
                        {
                            string expr = string.Concat(Rewrite(inner.Take(asAt).ToList()).Select(x => x.Text));
                            o.Add(new Token(TokenKind.Word, "CAST(" + expr + " AS " + MapType(inner.Skip(asAt + 1).ToList()) + ")"));
                            i = c;
                            continue;
                        }
                    }
                    if (call && (tok.Is("DATEDIFF") || tok.Is("DATEADD") || tok.Is("DATEPART") || tok.Is("DATENAME")))
                    {
                        int unit = NextNonSpace(t, next);
                        o.Add(new Token(TokenKind.Word, "compat." + tok.Text.ToLowerInvariant() + "('" + t[unit].Text.ToLowerInvariant() + "'"));
                        i = unit;
                        continue;
                    }
                    if (call && tok.Is("ISNULL")) { o.Add(new Token(TokenKind.Word, "coalesce")); continue; }
                    if (call && tok.Is("CHAR")) { o.Add(new Token(TokenKind.Word, "chr")); continue; }
                    if (call && tok.Is("COUNT"))
                    {
                        int c = Close(t, next);
                        o.Add(new Token(TokenKind.Word, "CAST(count" + string.Concat(Rewrite(t.Skip(next).Take(c - next + 1).ToList()).Select(x => x.Text)) + " AS integer)"));
                        i = c;
                        continue;
                    }
                    if (call && tok.Is("COUNT_BIG")) { o.Add(new Token(TokenKind.Word, "count")); continue; }
                    if (call && (tok.Is("GETDATE") || tok.Is("LEN") || tok.Is("LEFT") || tok.Is("RIGHT") || tok.Is("CHARINDEX") || tok.Is("ISNUMERIC") || tok.Is("YEAR") || tok.Is("MONTH") || tok.Is("DAY") || tok.Is("POWER") || tok.Is("NEWID") || tok.Is("SCOPE_IDENTITY") || tok.Is("SERVERPROPERTY") || tok.Is("GETUTCDATE") || tok.Is("SYSDATETIME") || tok.Is("IIF") || tok.Is("STR") || tok.Is("SPACE") || tok.Is("DB_NAME") || tok.Is("FORMAT")))
                    {
                        o.Add(new Token(TokenKind.Word, "compat." + tok.Text.ToLowerInvariant()));
                        continue;
                    }
                    if (next < t.Count && ((tok.Is("INSERT") && !t[next].Is("INTO")) || (tok.Is("DELETE") && !t[next].Is("FROM") && !t[next].IsSymbol("("))))
                    {
                        // T-SQL lets INSERT go without INTO and DELETE without FROM
                        o.Add(tok); o.Add(new Token(TokenKind.Word, tok.Is("INSERT") ? " INTO" : " FROM"));
                        continue;
                    }
                }
                if (tok.IsSymbol("(") && IsBareHint(t, i))
                {
                    i = Close(t, i);
                    continue;
                }
                o.Add(tok);
            }
            return o;
        }

        static readonly HashSet<string> Hints = new HashSet<string>(StringComparer.OrdinalIgnoreCase) { "NOLOCK", "ROWLOCK", "READPAST", "UPDLOCK", "HOLDLOCK", "READUNCOMMITTED", "TABLOCK", "TABLOCKX", "PAGLOCK", "XLOCK", "INDEX" };

        static bool IsHint(List<Token> t, int open)
        {
            int w = NextNonSpace(t, open);
            return w < t.Count && t[w].Kind == TokenKind.Word && Hints.Contains(t[w].Text);
        }

        /// <summary>The old hint form "table (nolock)" without WITH.</summary>
        static bool IsBareHint(List<Token> t, int open)
        {
            int w = NextNonSpace(t, open);
            if (!(w < t.Count && t[w].Kind == TokenKind.Word && Hints.Contains(t[w].Text))) return false;
            int c = NextNonSpace(t, w);
            return c < t.Count && t[c].IsSymbol(")");
        }

        /// <summary>Where the SELECT that a TOP belongs to ends: its closing parenthesis, a UNION, or the end.</summary>
        static int EndOfSelect(List<Token> t, int from)
        {
            int depth = 0;
            for (int i = from; i < t.Count; i++)
            {
                if (t[i].IsSymbol("(")) depth++;
                else if (t[i].IsSymbol(")")) { if (depth == 0) return i; depth--; }
                else if (depth == 0 && (t[i].Is("UNION") || t[i].Is("EXCEPT") || t[i].Is("INTERSECT"))) return i;
            }
            return t.Count;
        }
    }
}
