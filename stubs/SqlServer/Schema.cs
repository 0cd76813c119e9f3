// Stand-in for SQL Server (stubs/SqlServer): prepares the PostgreSQL database it runs on.
// The compatibility schema carries the T-SQL functions that PostgreSQL lacks; the tables come from the
// store model (SSDL) of 008's EF model when the database is empty. Each ext table is also answered under dbo
// (an updatable view) where dbo has none of that name, as the program names them there. The columns that the
// program's own SQL (001, 015) names and the model lacks are added, typed by their name's prefix.
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using Npgsql;

namespace SqlServerStandIn
{
    static class Schema
    {
        /// <summary>
        /// These functions differ from SQL Server's: STR gives the rounded number without SQL
        /// Server's padding to ten characters; isnumeric accepts only plain decimal numbers, not
        /// the currency signs or exponent forms such as 1e5 that SQL Server accepts; datepart's
        /// week is the ISO week, not SQL Server's count from the week holding 1 January;
        /// scope_identity returns lastval(), the value most recently drawn from any sequence in the
        /// session, not just an identity in the current scope; convert_style returns an unlisted
        /// style's value as text where SQL Server raises an error; serverproperty answers three
        /// names with fixed values.
        /// </summary>
        const string Compat = @"
CREATE EXTENSION IF NOT EXISTS citext;
CREATE SCHEMA IF NOT EXISTS dbo; CREATE SCHEMA IF NOT EXISTS ext; CREATE SCHEMA IF NOT EXISTS compat; CREATE SCHEMA IF NOT EXISTS sys;
CREATE OR REPLACE VIEW sys.databases AS SELECT datname::text AS name, oid::int AS database_id FROM pg_database;
CREATE OR REPLACE FUNCTION compat.getdate() RETURNS timestamp LANGUAGE sql AS 'SELECT localtimestamp';
CREATE OR REPLACE FUNCTION compat.sysdatetime() RETURNS timestamp LANGUAGE sql AS 'SELECT localtimestamp';
CREATE OR REPLACE FUNCTION compat.getutcdate() RETURNS timestamp LANGUAGE sql AS $$SELECT now() AT TIME ZONE 'utc'$$;
CREATE OR REPLACE FUNCTION compat.len(anynonarray) RETURNS integer LANGUAGE sql AS 'SELECT length(rtrim($1::text))';
CREATE OR REPLACE FUNCTION compat.left(anynonarray, integer) RETURNS text LANGUAGE sql AS 'SELECT pg_catalog.left($1::text, $2)';
CREATE OR REPLACE FUNCTION compat.right(anynonarray, integer) RETURNS text LANGUAGE sql AS 'SELECT pg_catalog.right($1::text, $2)';
CREATE OR REPLACE FUNCTION compat.charindex(text, text) RETURNS integer LANGUAGE sql AS 'SELECT strpos(lower($2), lower($1))';
CREATE OR REPLACE FUNCTION compat.charindex(text, text, integer) RETURNS integer LANGUAGE sql AS
  'SELECT CASE WHEN strpos(lower(substr($2, greatest($3, 1))), lower($1)) = 0 THEN 0 ELSE strpos(lower(substr($2, greatest($3, 1))), lower($1)) + greatest($3, 1) - 1 END';
CREATE OR REPLACE FUNCTION compat.isnumeric(anynonarray) RETURNS integer LANGUAGE sql AS
  $$SELECT CASE WHEN $1::text ~ '^\s*[-+]?([0-9]+\.?[0-9]*|\.[0-9]+)\s*$' THEN 1 ELSE 0 END$$;
CREATE OR REPLACE FUNCTION compat.year(timestamp) RETURNS integer LANGUAGE sql AS 'SELECT extract(year FROM $1)::int';
CREATE OR REPLACE FUNCTION compat.month(timestamp) RETURNS integer LANGUAGE sql AS 'SELECT extract(month FROM $1)::int';
CREATE OR REPLACE FUNCTION compat.day(timestamp) RETURNS integer LANGUAGE sql AS 'SELECT extract(day FROM $1)::int';
CREATE OR REPLACE FUNCTION compat.power(integer, integer) RETURNS integer LANGUAGE sql AS 'SELECT (pg_catalog.power($1, $2))::int';
CREATE OR REPLACE FUNCTION compat.power(numeric, numeric) RETURNS numeric LANGUAGE sql AS 'SELECT pg_catalog.power($1, $2)';
CREATE OR REPLACE FUNCTION compat.newid() RETURNS uuid LANGUAGE sql AS 'SELECT gen_random_uuid()';
CREATE OR REPLACE FUNCTION compat.db_name() RETURNS text LANGUAGE sql AS 'SELECT current_database()::text';
CREATE OR REPLACE FUNCTION compat.space(integer) RETURNS text LANGUAGE sql AS $$SELECT repeat(' ', $1)$$;
CREATE OR REPLACE FUNCTION compat.str(numeric) RETURNS text LANGUAGE sql AS 'SELECT round($1)::text';
CREATE OR REPLACE FUNCTION compat.iif(boolean, anyelement, anyelement) RETURNS anyelement LANGUAGE sql AS 'SELECT CASE WHEN $1 THEN $2 ELSE $3 END';
CREATE OR REPLACE FUNCTION compat.serverproperty(text) RETURNS text LANGUAGE sql AS
  $$SELECT CASE lower($1) WHEN 'engineedition' THEN '3' WHEN 'productversion' THEN '13.0.4001.0' WHEN 'edition' THEN 'Standard Edition' ELSE NULL END$$;
CREATE OR REPLACE FUNCTION compat.scope_identity() RETURNS bigint LANGUAGE plpgsql AS
  $$BEGIN RETURN lastval(); EXCEPTION WHEN others THEN RETURN NULL; END$$;
CREATE OR REPLACE FUNCTION compat.datefirst() RETURNS integer LANGUAGE sql AS
  $$SELECT coalesce(nullif(current_setting('compat.datefirst', true), ''), '7')::int$$;
CREATE OR REPLACE FUNCTION compat.datepart(text, timestamp) RETURNS integer LANGUAGE sql AS $$
  SELECT CASE lower($1)
    WHEN 'dw' THEN ((extract(dow FROM $2)::int - (compat.datefirst() % 7) + 7) % 7) + 1
    WHEN 'weekday' THEN ((extract(dow FROM $2)::int - (compat.datefirst() % 7) + 7) % 7) + 1
    WHEN 'year' THEN extract(year FROM $2)::int WHEN 'yy' THEN extract(year FROM $2)::int WHEN 'yyyy' THEN extract(year FROM $2)::int
    WHEN 'quarter' THEN extract(quarter FROM $2)::int WHEN 'qq' THEN extract(quarter FROM $2)::int
    WHEN 'month' THEN extract(month FROM $2)::int WHEN 'mm' THEN extract(month FROM $2)::int WHEN 'm' THEN extract(month FROM $2)::int
    WHEN 'dayofyear' THEN extract(doy FROM $2)::int WHEN 'dy' THEN extract(doy FROM $2)::int
    WHEN 'day' THEN extract(day FROM $2)::int WHEN 'dd' THEN extract(day FROM $2)::int WHEN 'd' THEN extract(day FROM $2)::int
    WHEN 'week' THEN extract(week FROM $2)::int WHEN 'wk' THEN extract(week FROM $2)::int WHEN 'ww' THEN extract(week FROM $2)::int
    WHEN 'iso_week' THEN extract(week FROM $2)::int WHEN 'isowk' THEN extract(week FROM $2)::int
    WHEN 'hour' THEN extract(hour FROM $2)::int WHEN 'hh' THEN extract(hour FROM $2)::int
    WHEN 'minute' THEN extract(minute FROM $2)::int WHEN 'mi' THEN extract(minute FROM $2)::int WHEN 'n' THEN extract(minute FROM $2)::int
    WHEN 'second' THEN floor(extract(second FROM $2))::int WHEN 'ss' THEN floor(extract(second FROM $2))::int WHEN 's' THEN floor(extract(second FROM $2))::int
  END $$;
CREATE OR REPLACE FUNCTION compat.datename(text, timestamp) RETURNS text LANGUAGE sql AS $$
  SELECT CASE WHEN lower($1) IN ('month', 'mm', 'm') THEN trim(to_char($2, 'Month')) WHEN lower($1) IN ('dw', 'weekday') THEN trim(to_char($2, 'Day'))
    ELSE compat.datepart($1, $2)::text END $$;
CREATE OR REPLACE FUNCTION compat.datediff(text, timestamp, timestamp) RETURNS integer LANGUAGE sql AS $$
  SELECT CASE
    WHEN lower($1) IN ('year', 'yy', 'yyyy') THEN (extract(year FROM $3) - extract(year FROM $2))::int
    WHEN lower($1) IN ('quarter', 'qq', 'q') THEN ((extract(year FROM $3) - extract(year FROM $2)) * 4 + extract(quarter FROM $3) - extract(quarter FROM $2))::int
    WHEN lower($1) IN ('month', 'mm', 'm') THEN ((extract(year FROM $3) - extract(year FROM $2)) * 12 + extract(month FROM $3) - extract(month FROM $2))::int
    WHEN lower($1) IN ('week', 'wk', 'ww') THEN ((($3::date - extract(dow FROM $3)::int) - ($2::date - extract(dow FROM $2)::int)) / 7)::int
    WHEN lower($1) IN ('day', 'dd', 'd', 'dayofyear', 'dy', 'y') THEN ($3::date - $2::date)
    WHEN lower($1) IN ('hour', 'hh') THEN (extract(epoch FROM date_trunc('hour', $3) - date_trunc('hour', $2)) / 3600)::int
    WHEN lower($1) IN ('minute', 'mi', 'n') THEN (extract(epoch FROM date_trunc('minute', $3) - date_trunc('minute', $2)) / 60)::int
    WHEN lower($1) IN ('second', 'ss', 's') THEN extract(epoch FROM date_trunc('second', $3) - date_trunc('second', $2))::int
    WHEN lower($1) IN ('millisecond', 'ms') THEN (extract(epoch FROM date_trunc('milliseconds', $3) - date_trunc('milliseconds', $2)) * 1000)::int
  END $$;
CREATE OR REPLACE FUNCTION compat.dateadd(text, double precision, timestamp) RETURNS timestamp LANGUAGE sql AS $$
  SELECT CASE
    WHEN lower($1) IN ('year', 'yy', 'yyyy') THEN $3 + make_interval(years => trunc($2)::int)
    WHEN lower($1) IN ('quarter', 'qq', 'q') THEN $3 + make_interval(months => 3 * trunc($2)::int)
    WHEN lower($1) IN ('month', 'mm', 'm') THEN $3 + make_interval(months => trunc($2)::int)
    WHEN lower($1) IN ('week', 'wk', 'ww') THEN $3 + make_interval(weeks => trunc($2)::int)
    WHEN lower($1) IN ('day', 'dd', 'd', 'dayofyear', 'dy', 'y', 'weekday', 'dw') THEN $3 + make_interval(days => trunc($2)::int)
    WHEN lower($1) IN ('hour', 'hh') THEN $3 + make_interval(hours => trunc($2)::int)
    WHEN lower($1) IN ('minute', 'mi', 'n') THEN $3 + make_interval(mins => trunc($2)::int)
    WHEN lower($1) IN ('second', 'ss', 's') THEN $3 + make_interval(secs => trunc($2))
    WHEN lower($1) IN ('millisecond', 'ms') THEN $3 + make_interval(secs => trunc($2) / 1000)
  END $$;
CREATE OR REPLACE FUNCTION compat.convert_style(anynonarray, integer) RETURNS text LANGUAGE plpgsql AS $$
DECLARE fmt text := CASE $2 WHEN 120 THEN 'YYYY-MM-DD HH24:MI:SS' WHEN 20 THEN 'YYYY-MM-DD HH24:MI:SS' WHEN 121 THEN 'YYYY-MM-DD HH24:MI:SS.MS'
  WHEN 21 THEN 'YYYY-MM-DD HH24:MI:SS.MS' WHEN 126 THEN 'YYYY-MM-DD""T""HH24:MI:SS.MS' WHEN 112 THEN 'YYYYMMDD' WHEN 23 THEN 'YYYY-MM-DD'
  WHEN 108 THEN 'HH24:MI:SS' WHEN 8 THEN 'HH24:MI:SS' WHEN 101 THEN 'MM/DD/YYYY' WHEN 103 THEN 'DD/MM/YYYY' WHEN 104 THEN 'DD.MM.YYYY'
  WHEN 102 THEN 'YYYY.MM.DD' WHEN 105 THEN 'DD-MM-YYYY' WHEN 111 THEN 'YYYY/MM/DD' ELSE NULL END;
BEGIN
  IF fmt IS NULL THEN RETURN $1::text; END IF;
  RETURN to_char($1::text::timestamp, fmt);
EXCEPTION WHEN others THEN RETURN $1::text;
END $$;
-- FORMAT(date, '<.NET format>') for the date parts the code sends (e.g. 'yyMMdd')
CREATE OR REPLACE FUNCTION compat.format(timestamp, text) RETURNS text LANGUAGE sql AS
  $$SELECT to_char($1, replace(replace(replace(replace(replace($2, 'yy', 'YY'), 'dd', 'DD'), 'HH', 'HH24'), 'mm', 'MI'), 'ss', 'SS'))$$;
-- '' for an integer is 0, as on SQL Server: the translator types the empty literal as citext, which is assigned to
-- and compared with integers as its number
CREATE OR REPLACE FUNCTION compat.int_of(citext) RETURNS integer IMMUTABLE STRICT LANGUAGE sql AS
  $$SELECT CASE WHEN btrim($1::text) = '' THEN 0 ELSE int4in($1::text::cstring) END$$;
DO $$ BEGIN CREATE CAST (citext AS integer) WITH FUNCTION compat.int_of(citext) AS ASSIGNMENT; EXCEPTION WHEN duplicate_object THEN NULL; END $$;
-- text compared with citext compares without regard to case, as on SQL Server
DO $$ DECLARE op text; fn text; BEGIN
  FOREACH op IN ARRAY ARRAY['=', '<>', '<', '>', '<=', '>='] LOOP
    fn := 'ci_' || md5(op);
    EXECUTE format('CREATE OR REPLACE FUNCTION compat.%I(citext, integer) RETURNS boolean IMMUTABLE LANGUAGE sql AS %L', fn || '_ci', 'SELECT compat.int_of($1) ' || op || ' $2');
    EXECUTE format('CREATE OR REPLACE FUNCTION compat.%I(integer, citext) RETURNS boolean IMMUTABLE LANGUAGE sql AS %L', fn || '_ic', 'SELECT $1 ' || op || ' compat.int_of($2)');
    BEGIN EXECUTE format('CREATE OPERATOR compat.%s (LEFTARG = citext, RIGHTARG = integer, FUNCTION = compat.%I)', op, fn || '_ci'); EXCEPTION WHEN duplicate_function OR duplicate_object THEN NULL; END;
    BEGIN EXECUTE format('CREATE OPERATOR compat.%s (LEFTARG = integer, RIGHTARG = citext, FUNCTION = compat.%I)', op, fn || '_ic'); EXCEPTION WHEN duplicate_function OR duplicate_object THEN NULL; END;
    EXECUTE format('CREATE OR REPLACE FUNCTION compat.%I(citext, text) RETURNS boolean IMMUTABLE LANGUAGE sql AS %L', fn || '_ct', 'SELECT $1 ' || op || ' $2::citext');
    EXECUTE format('CREATE OR REPLACE FUNCTION compat.%I(text, citext) RETURNS boolean IMMUTABLE LANGUAGE sql AS %L', fn || '_tc', 'SELECT $1::citext ' || op || ' $2');
    BEGIN EXECUTE format('CREATE OPERATOR compat.%s (LEFTARG = citext, RIGHTARG = text, FUNCTION = compat.%I)', op, fn || '_ct'); EXCEPTION WHEN duplicate_function OR duplicate_object THEN NULL; END;
    BEGIN EXECUTE format('CREATE OPERATOR compat.%s (LEFTARG = text, RIGHTARG = citext, FUNCTION = compat.%I)', op, fn || '_tc'); EXCEPTION WHEN duplicate_function OR duplicate_object THEN NULL; END;
  END LOOP;
END $$;
-- bit values (booleans here) compared with 0 and 1, as in EF's CASE ... THEN cast(1 as bit) ... END = 0
CREATE OR REPLACE FUNCTION compat.bool_eq_int(boolean, integer) RETURNS boolean IMMUTABLE LANGUAGE sql AS 'SELECT $1 = ($2 <> 0)';
CREATE OR REPLACE FUNCTION compat.int_eq_bool(integer, boolean) RETURNS boolean IMMUTABLE LANGUAGE sql AS 'SELECT ($1 <> 0) = $2';
CREATE OR REPLACE FUNCTION compat.bool_ne_int(boolean, integer) RETURNS boolean IMMUTABLE LANGUAGE sql AS 'SELECT $1 <> ($2 <> 0)';
CREATE OR REPLACE FUNCTION compat.int_ne_bool(integer, boolean) RETURNS boolean IMMUTABLE LANGUAGE sql AS 'SELECT ($1 <> 0) <> $2';
DO $$ BEGIN CREATE OPERATOR compat.= (LEFTARG = boolean, RIGHTARG = integer, FUNCTION = compat.bool_eq_int); EXCEPTION WHEN duplicate_function OR duplicate_object THEN NULL; END $$;
DO $$ BEGIN CREATE OPERATOR compat.= (LEFTARG = integer, RIGHTARG = boolean, FUNCTION = compat.int_eq_bool); EXCEPTION WHEN duplicate_function OR duplicate_object THEN NULL; END $$;
DO $$ BEGIN CREATE OPERATOR compat.<> (LEFTARG = boolean, RIGHTARG = integer, FUNCTION = compat.bool_ne_int); EXCEPTION WHEN duplicate_function OR duplicate_object THEN NULL; END $$;
DO $$ BEGIN CREATE OPERATOR compat.<> (LEFTARG = integer, RIGHTARG = boolean, FUNCTION = compat.int_ne_bool); EXCEPTION WHEN duplicate_function OR duplicate_object THEN NULL; END $$;
DO $$ BEGIN
  CREATE OPERATOR compat.+ (LEFTARG = text, RIGHTARG = text, FUNCTION = textcat);
EXCEPTION WHEN duplicate_function THEN NULL; END $$;
";

        /// <summary>The columns that the program's SQL names beyond the model: table, column.</summary>
        static readonly string[][] AddedColumns = { new[] { "dbo.crm", "int_salesman" } };

        static string PrefixType(string column)
        {
            switch (column.Split('_')[0])
            {
                case "int": return "integer";
                case "dec": return "numeric(18,2)";
                case "time": return "timestamp";
                // bit becomes boolean here, unlike SQL Server's bit, which holds 0 and 1 as a
                // number; arithmetic on it fails, and the compat schema adds only = and <> against
                // integers.
                case "bit": return "boolean";
                default: return "citext";
            }
        }

        const string ExtUnderDbo = @"
DO $$ DECLARE t text; BEGIN
  FOR t IN SELECT table_name FROM information_schema.tables WHERE table_schema = 'ext' AND table_type = 'BASE TABLE' AND table_name NOT IN
    (SELECT table_name FROM information_schema.tables WHERE table_schema = 'dbo' AND table_type = 'BASE TABLE') LOOP
    EXECUTE format('CREATE OR REPLACE VIEW dbo.%I AS SELECT * FROM ext.%I', t, t);
  END LOOP;
END $$;";

        /// <summary>Creates the compatibility schema, and the tables of the store model when dbo holds none.</summary>
        public static void Prepare(string connectionString, string ssdlPath)
        {
            using (var conn = new NpgsqlConnection(connectionString))
            {
                conn.Open();
                Execute(conn, Compat);
                long tables;
                using (var cmd = new NpgsqlCommand("SELECT count(*) FROM information_schema.tables WHERE table_schema IN ('dbo', 'ext')", conn))
                    tables = (long)cmd.ExecuteScalar();
                if (tables == 0 && ssdlPath != null && File.Exists(ssdlPath))
                {
                    Execute(conn, TablesFromStoreModel(XDocument.Load(ssdlPath)));
                    Console.WriteLine("created the tables of " + ssdlPath);
                }
                Execute(conn, string.Concat(AddedColumns.Select(c => "ALTER TABLE " + c[0] + " ADD COLUMN IF NOT EXISTS " + c[1] + " " + PrefixType(c[1]) + ";")));
                Execute(conn, ExtUnderDbo);
                conn.ReloadTypes(); // citext may be new to this database: let every later connection know it
            }
        }

        static void Execute(NpgsqlConnection conn, string sql)
        {
            using (var cmd = new NpgsqlCommand(sql, conn)) cmd.ExecuteNonQuery();
        }

        /// <summary>CREATE TABLE statements for every entity set of an SSDL document: schema, table, columns, key, identity.</summary>
        public static string TablesFromStoreModel(XDocument ssdl)
        {
            XNamespace ns = ssdl.Root.Name.Namespace;
            var types = ssdl.Root.Elements(ns + "EntityType").ToDictionary(e => (string)e.Attribute("Name"));
            var sql = new StringBuilder();
            foreach (var set in ssdl.Root.Descendants(ns + "EntitySet"))
            {
                string typeName = ((string)set.Attribute("EntityType")).Split('.').Last();
                var type = types[typeName];
                string schema = ((string)set.Attribute("Schema") ?? "dbo").ToLowerInvariant();
                // Names are lower-cased so that unquoted names, which PostgreSQL folds to lower
                // case, find them; SQL Server matches names without regard to case under its
                // default collation.
                string table = ((string)set.Attribute("Table") ?? (string)set.Attribute("Name")).ToLowerInvariant();
                var keys = type.Element(ns + "Key")?.Elements(ns + "PropertyRef").Select(p => ((string)p.Attribute("Name")).ToLowerInvariant()).ToList();
                var columns = type.Elements(ns + "Property").Select(p =>
                {
                    string name = ((string)p.Attribute("Name")).ToLowerInvariant();
                    string column = "\"" + name + "\" " + StoreType(p);
                    // Identity columns here also accept an explicit value, as BY DEFAULT allows,
                    // where SQL Server rejects an explicit identity value unless IDENTITY_INSERT
                    // is on for that table.
                    if ((string)p.Attribute("StoreGeneratedPattern") == "Identity") column += " GENERATED BY DEFAULT AS IDENTITY";
                    if ((string)p.Attribute("Nullable") == "false" && (keys == null || !keys.Contains(name))) column += " NOT NULL";
                    return column;
                }).ToList();
                if (keys != null && keys.Count > 0) columns.Add("PRIMARY KEY (" + string.Join(", ", keys.Select(k => "\"" + k + "\"")) + ")");
                sql.AppendLine("CREATE TABLE IF NOT EXISTS \"" + schema + "\".\"" + table + "\" (" + string.Join(", ", columns) + ");");
            }
            return sql.ToString();
        }

        /// <summary>A column's type: the store type's PostgreSQL twin, with strings as citext (compared without regard to case).</summary>
        static string StoreType(XElement p)
        {
            string name = ((string)p.Attribute("Type")).Split('(')[0].ToLowerInvariant();
            // A decimal with no Precision or Scale becomes numeric(18,2) here, where SQL Server's
            // decimal defaults to precision 18 and scale 0, so values keep two decimals that SQL
            // Server would round away.
            string args = name == "decimal" || name == "numeric"
                ? "(" + ((string)p.Attribute("Precision") ?? "18") + "," + ((string)p.Attribute("Scale") ?? "2") + ")" : "";
            string pg = Translator.PgType(name, args) ?? "text";
            return pg == "text" ? "citext" : pg;
        }
    }
}
