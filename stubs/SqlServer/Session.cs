// Stand-in for SQL Server (stubs/SqlServer): one client connection. It answers PRELOGIN and LOGIN7,
// runs SQL batches, sp_executesql calls and transaction requests on its own PostgreSQL connection,
// and sends the results back as TDS tokens.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using Npgsql;
using NpgsqlTypes;

namespace SqlServerStandIn
{
    class Session
    {
        readonly TcpClient client;
        readonly TdsStream tds;
        readonly string pgConnectionString;
        NpgsqlConnection pg;
        NpgsqlTransaction transaction;
        bool dateFirstSet;  // a SET LANGUAGE/DATEFIRST of this session, which a reset undoes
        long transactionId;
        static long nextTransactionId;

        public Session(TcpClient client, string pgConnectionString)
        {
            this.client = client;
            this.pgConnectionString = pgConnectionString;
            tds = new TdsStream(client.GetStream());
        }

        public void Run()
        {
            try
            {
                Message m;
                while ((m = tds.ReadMessage()) != null)
                {
                    // Either reset bit rolls back an open transaction and undoes only the
                    // DATEFIRST setting, where SQL Server resets the whole session state and, with
                    // bit 0x10, keeps the open transaction.
                    if ((m.Status & 0x08) != 0 || (m.Status & 0x10) != 0) Reset();
                    switch (m.Type)
                    {
                        case PacketType.PreLogin: PreLogin(); break;
                        case PacketType.Login7: Login(m.Body); break;
                        case PacketType.SqlBatch: Batch(m.Body); break;
                        case PacketType.Rpc: Rpc(m.Body); break;
                        case PacketType.TransactionManager: TransactionRequest(m.Body); break;
                        case PacketType.Attention: { var w = new TokenWriter(); w.Done(0xFD, TokenWriter.DoneAttention, 0, 0); tds.Send(PacketType.Reply, w.ToArray()); break; }
                        default: { var w = new TokenWriter(); w.Error(50000, "unsupported request " + m.Type); w.Done(0xFD, TokenWriter.DoneError, 0, 0); tds.Send(PacketType.Reply, w.ToArray()); break; }
                    }
                }
            }
            catch (Exception ex) when (ex is System.IO.IOException || ex is SocketException || ex is ObjectDisposedException) { }
            finally
            {
                try { transaction?.Rollback(); } catch { }
                pg?.Dispose();
                client.Close();
            }
        }

        void Reset()
        {
            if (transaction != null) { try { transaction.Rollback(); } catch { } transaction = null; }
            if (dateFirstSet) Exec("SELECT set_config('compat.datefirst', '7', false)");
            dateFirstSet = false;
        }

        void PreLogin()
        {
            // options: VERSION, ENCRYPTION (0x02: not supported, so LOGIN7 comes in clear), INSTOPT, THREADID, MARS
            var options = new List<(byte token, byte[] data)>
            {
                (0, new byte[] { 13, 0, 0x0F, 0xA1, 0, 0 }),
                (1, new byte[] { 0x02 }),
                (2, new byte[] { 0 }),
                (3, BitConverter.GetBytes(Thread.CurrentThread.ManagedThreadId)),
                (4, new byte[] { 0 }),
            };
            var w = new TokenWriter();
            int offset = options.Count * 5 + 1;
            foreach (var o in options)
            {
                w.Byte(o.token); w.Byte((byte)(offset >> 8)); w.Byte((byte)offset); w.Byte((byte)(o.data.Length >> 8)); w.Byte((byte)o.data.Length);
                offset += o.data.Length;
            }
            w.Byte(0xFF);
            foreach (var o in options) w.Bytes(o.data);
            tds.Send(PacketType.Reply, w.ToArray());
        }

        void Login(byte[] body)
        {
            var r = new TdsReader(body);
            r.Int(); r.Int();
            int packetSize = r.Int();
            bool packetSizeTaken = packetSize >= 512 && packetSize <= 32767;
            r.Position = 36 + 4 * 8; // after the offsets of HostName .. Language: the Database offset and length
            int dbOffset = r.UShort(), dbLength = r.UShort();
            // The database name is only echoed back in the ENVCHANGE; every session uses the same
            // PostgreSQL connection string, so the name selects nothing, unlike SQL Server, which
            // switches to that database.
            string database = dbLength > 0 ? Encoding.Unicode.GetString(body, dbOffset, dbLength * 2) : "master";
            var w = new TokenWriter();
            try
            {
                // User name and password are never read: any login succeeds when PostgreSQL
                // accepts the connection, whereas SQL Server checks them and answers 18456 when
                // they fail.
                pg = new NpgsqlConnection(pgConnectionString);
                pg.Open();
            }
            catch (Exception ex)
            {
                w.Error(18456, "Login failed: " + ex.Message, 14);
                w.Done(0xFD, TokenWriter.DoneError, 0, 0);
                tds.Send(PacketType.Reply, w.ToArray());
                return;
            }
            w.EnvChange(1, database, "master");
            w.EnvChange(7, TokenWriter.Collation, new byte[0]);
            w.EnvChange(2, "us_english", "");
            if (packetSizeTaken) w.EnvChange(4, packetSize.ToString(), "4096");
            w.LoginAck();
            w.Done(0xFD, 0, 0, 0);
            tds.Send(PacketType.Reply, w.ToArray());
            if (packetSizeTaken) tds.PacketSize = packetSize;
        }

        void Batch(byte[] body)
        {
            var r = new TdsReader(body);
            r.SkipAllHeaders();
            string sql = Encoding.Unicode.GetString(body, r.Position, body.Length - r.Position);
            var w = new TokenWriter();
            Execute(w, sql, new Dictionary<string, object>(), 0xFD);
            tds.Send(PacketType.Reply, w.ToArray());
        }

        void Rpc(byte[] body)
        {
            var r = new TdsReader(body);
            r.SkipAllHeaders();
            int nameLength = r.UShort();
            string proc = nameLength == 0xFFFF ? "#" + r.UShort() : r.Unicode(nameLength);
            r.UShort(); // option flags
            var values = new List<(string name, object value)>();
            var w = new TokenWriter();
            try
            {
                while (!r.AtEnd)
                {
                    string name = r.BVarChar();
                    r.Byte(); // status
                    object value = ParameterReader.Read(r);
                    values.Add((name, value));
                }
            }
            catch (Exception ex)
            {
                w.Error(8000, "cannot read parameters: " + ex.Message);
                w.Done(0xFD, TokenWriter.DoneError, 0, 0);
                tds.Send(PacketType.Reply, w.ToArray());
                return;
            }
            // Only sp_executesql, by name or by its id 10, is run; any other procedure gets error
            // 2812 where SQL Server would run it, and the return status is 0 in every case.
            if (proc == "#10" || proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
            {
                var parameters = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
                foreach (var v in values.Skip(2)) parameters["p_" + v.name.TrimStart('@')] = v.value;
                Execute(w, (string)values[0].value, parameters, 0xFF);
            }
            else
            {
                w.Error(2812, "Could not find stored procedure '" + proc + "'.");
                w.Done(0xFF, TokenWriter.DoneError, 0, 0);
            }
            w.ReturnStatus(0);
            w.Done(0xFE, 0, 0, 0);
            tds.Send(PacketType.Reply, w.ToArray());
        }

        void TransactionRequest(byte[] body)
        {
            var r = new TdsReader(body);
            r.SkipAllHeaders();
            int request = r.UShort();
            var w = new TokenWriter();
            try
            {
                switch (request)
                {
                    case 5: // begin
                        if (transaction == null) transaction = pg.BeginTransaction();
                        transactionId = Interlocked.Increment(ref nextTransactionId);
                        w.EnvChange(8, BitConverter.GetBytes(transactionId), new byte[0]);
                        break;
                    case 7: // commit
                        transaction?.Commit(); transaction = null;
                        w.EnvChange(9, new byte[0], BitConverter.GetBytes(transactionId));
                        break;
                    case 8: // rollback
                        transaction?.Rollback(); transaction = null;
                        w.EnvChange(10, new byte[0], BitConverter.GetBytes(transactionId));
                        break;
                    // A save point request is acknowledged without creating a save point, unlike
                    // SQL Server.
                    case 9: // save point
                        break;
                }
                w.Done(0xFD, 0, 0, 0);
            }
            catch (Exception ex)
            {
                w.Error(3902, ex.Message);
                w.Done(0xFD, TokenWriter.DoneError, 0, 0);
            }
            tds.Send(PacketType.Reply, w.ToArray());
        }

        void Exec(string sql)
        {
            using (var cmd = new NpgsqlCommand(sql, pg)) cmd.ExecuteNonQuery();
        }

        static readonly bool Trace = Environment.GetEnvironmentVariable("STANDIN_TRACE") == "1";
        static readonly Regex VariablePattern = new Regex(@"@(p_[A-Za-z0-9_]+)");

        /// <summary>Runs every statement of the text; each result set or row count becomes tokens, the last DONE
        /// (token doneToken) closing the reply. A failing statement ends the batch with an ERROR token.</summary>
        void Execute(TokenWriter w, string sql, Dictionary<string, object> parameters, byte doneToken)
        {
            List<Statement> statements;
            try { statements = Translator.Translate(sql); }
            catch (Exception ex)
            {
                w.Error(102, "Incorrect syntax: " + ex.Message, 15);
                w.Done(doneToken, TokenWriter.DoneError, 0, 0);
                return;
            }
            if (Trace)
                Console.WriteLine("T-SQL: " + sql + "\n  PG: " + string.Join(" ;; ", statements.Select(s => s.Sql ?? ("SET " + s.SetOption))));
            if (statements.Count == 0) { w.Done(doneToken, 0, 0, 0); return; }
            for (int i = 0; i < statements.Count; i++)
            {
                var st = statements[i];
                int more = i < statements.Count - 1 ? TokenWriter.DoneMore : 0;
                try
                {
                    // Only LANGUAGE and DATEFIRST take effect, and LANGUAGE changes just the first
                    // day of the week; every other SET option is acknowledged and ignored, while
                    // SQL Server applies them.
                    if (st.SetOption != null)
                    {
                        if (st.SetOption == "LANGUAGE")
                        {
                            string lang = st.SetValue.Trim('\'', '[', ']', ' ').ToLowerInvariant();
                            Exec("SELECT set_config('compat.datefirst', '" + (lang == "swedish" || lang == "svenska" ? "1" : "7") + "', false)");
                        }
                        else if (st.SetOption == "DATEFIRST")
                        {
                            Exec("SELECT set_config('compat.datefirst', '" + int.Parse(st.SetValue.Trim()) + "', false)");
                        }
                        dateFirstSet |= st.SetOption == "LANGUAGE" || st.SetOption == "DATEFIRST";
                        w.Done(doneToken, more, 0xBE, 0);
                        continue;
                    }
                    RunStatement(w, st, parameters, doneToken, more);
                }
                catch (Exception ex)
                {
                    var pgError = ex as PostgresException;
                    // Only five PostgreSQL SQLSTATEs map to SQL Server error numbers and all
                    // others report 50000; the message text is PostgreSQL's, not the one SQL
                    // Server would send.
                    int number = pgError == null ? 50000 : pgError.SqlState == "23505" ? 2627 : pgError.SqlState == "42P01" ? 208 : pgError.SqlState == "42703" ? 207 : pgError.SqlState == "23502" ? 515 : pgError.SqlState == "57014" ? 0 : 50000;
                    string message = pgError != null ? pgError.MessageText : ex.Message;
                    if (Trace) Console.WriteLine("  ERROR: " + message + " in " + st.Sql);
                    if (transaction != null && transaction.IsCompleted) transaction = null;
                    w.Error(number, message);
                    w.Done(doneToken, TokenWriter.DoneError, 0, 0);
                    return;
                }
            }
        }

        void RunStatement(TokenWriter w, Statement st, Dictionary<string, object> parameters, byte doneToken, int more)
        {
            using (var cmd = new NpgsqlCommand(st.Sql, pg))
            {
                foreach (Match m in VariablePattern.Matches(st.Sql))
                {
                    string name = m.Groups[1].Value;
                    if (cmd.Parameters.Contains(name) || !parameters.ContainsKey(name)) continue;
                    cmd.Parameters.Add(ToPg(name, parameters[name]));
                }
                using (new CancelOnDisconnect(client, cmd))
                using (var reader = cmd.ExecuteReader())
                {
                    do
                    {
                        if (reader.FieldCount > 0)
                        {
                            var rows = new List<object[]>();
                            while (reader.Read())
                            {
                                var row = new object[reader.FieldCount];
                                for (int c = 0; c < row.Length; c++) row[c] = reader.IsDBNull(c) ? null : reader.GetValue(c);
                                rows.Add(row);
                            }
                            var columns = Enumerable.Range(0, reader.FieldCount).Select(c => Column(reader.GetName(c), reader.GetFieldType(c), rows, c)).ToList();
                            w.Byte(0x81); w.UShort(columns.Count);
                            foreach (var col in columns) col.WriteMetadata(w);
                            foreach (var row in rows)
                            {
                                w.Byte(0xD1);
                                for (int c = 0; c < columns.Count; c++) columns[c].WriteValue(w, row[c]);
                            }
                            w.Done(doneToken, more | TokenWriter.DoneCount, 0xC1, rows.Count);
                        }
                    } while (reader.NextResult());
                    if (reader.FieldCount == 0)
                    {
                        int curCmd = st.Verb == "INSERT" ? 0xC3 : st.Verb == "UPDATE" ? 0xC5 : st.Verb == "DELETE" ? 0xC4 : 0xC1;
                        w.Done(doneToken, more | TokenWriter.DoneCount, curCmd, Math.Max(0, reader.RecordsAffected));
                    }
                }
            }
        }

        static NpgsqlParameter ToPg(string name, object value)
        {
            var p = new NpgsqlParameter { ParameterName = name, Value = value ?? DBNull.Value };
            switch (value)
            {
                case null: p.NpgsqlDbType = NpgsqlDbType.Unknown; p.Value = DBNull.Value; break;
                case string s: p.NpgsqlDbType = s.Length == 0 ? NpgsqlDbType.Citext : NpgsqlDbType.Unknown; break;   // typed by PostgreSQL from where it is used; '' as the empty literal (0 for an integer)
                case int _: p.NpgsqlDbType = NpgsqlDbType.Integer; break;
                case long _: p.NpgsqlDbType = NpgsqlDbType.Bigint; break;
                case decimal _: p.NpgsqlDbType = NpgsqlDbType.Numeric; break;
                case double _: p.NpgsqlDbType = NpgsqlDbType.Double; break;
                case bool _: p.NpgsqlDbType = NpgsqlDbType.Boolean; break;
                case DateTime _: p.NpgsqlDbType = NpgsqlDbType.Timestamp; break;
                case TimeSpan _: p.NpgsqlDbType = NpgsqlDbType.Time; break;
                case Guid _: p.NpgsqlDbType = NpgsqlDbType.Uuid; break;
                case byte[] _: p.NpgsqlDbType = NpgsqlDbType.Bytea; break;
            }
            return p;
        }

        static ResultColumn Column(string name, Type type, List<object[]> rows, int index)
        {
            var col = new ResultColumn { Name = name == "?column?" ? "" : name };
            if (type == typeof(int)) { col.Kind = ColumnKind.Int; col.Size = 4; }
            else if (type == typeof(long)) { col.Kind = ColumnKind.Int; col.Size = 8; }
            else if (type == typeof(short)) { col.Kind = ColumnKind.Int; col.Size = 2; }
            else if (type == typeof(bool)) col.Kind = ColumnKind.Bit;
            else if (type == typeof(double) || type == typeof(float)) col.Kind = ColumnKind.Float;
            else if (type == typeof(decimal))
            {
                col.Kind = ColumnKind.Decimal;
                // The scale is the largest scale among the returned values, capped at 10, or 0
                // with no rows or only nulls, where SQL Server reports the scale the column
                // declares.
                col.Scale = (byte)Math.Min(10, rows.Select(r => r[index] == null ? 0 : (decimal.GetBits((decimal)r[index])[3] >> 16) & 0xFF).DefaultIfEmpty(0).Max());
            }
            else if (type == typeof(DateTime) || type == typeof(DateTimeOffset)) col.Kind = ColumnKind.DateTime;
            else if (type == typeof(Guid)) col.Kind = ColumnKind.Guid;
            else if (type == typeof(byte[])) col.Kind = ColumnKind.VarBinary;
            else
            {
                col.Kind = ColumnKind.NVarChar;
                int longest = rows.Select(r => r[index] == null ? 0 : Convert.ToString(r[index]).Length).DefaultIfEmpty(0).Max();
                // String columns of any declared type go out as nvarchar(4000), or nvarchar(max)
                // once a value is longer than 4000 characters, unlike SQL Server, which sends the
                // column's declared type and length.
                col.Size = longest > 4000 ? -1 : 4000;
            }
            return col;
        }

        /// <summary>Cancels the running PostgreSQL command when the client drops the connection (its timeout) or sends an attention.</summary>
        sealed class CancelOnDisconnect : IDisposable
        {
            readonly Timer timer;
            public CancelOnDisconnect(TcpClient client, NpgsqlCommand cmd)
            {
                timer = new Timer(_ =>
                {
                    try
                    {
                        var s = client.Client;
                        if (s.Poll(0, SelectMode.SelectRead)) { timer.Dispose(); cmd.Cancel(); }
                    }
                    catch { }
                }, null, 500, 500);
            }
            public void Dispose() => timer.Dispose();
        }
    }
}
