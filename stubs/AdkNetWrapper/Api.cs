// Stand-in for AdkNetWrapper.Api, the .NET wrapper of the Visma Administration API: a native
// Windows library over a desktop accounting program's company files. That program is not rebuilt.
// This plain stand-in keeps the records of each opened company in memory for the life of the
// process, so that the program's ADK code runs:
// - AdkOpen/AdkOpen2 open a company path that exists as a folder (there is no login: AdkIsLoginActivated
//   answers 0); AdkClose closes it, its records stay.
// - AdkCreateData(db) makes an empty record of database db and returns its handle; AdkSet* store a
//   value by field id, AdkGet* read it; a field's type is that of the value stored (text, number,
//   flag or date); a field never set is text, but field 0 of an invoice (6), a supplier invoice (8)
//   and a supplier (12) is a number, 0 until set. Text fields report a length of 255.
// - AdkAdd appends the record to its database; an invoice or supplier invoice whose field 0 the
//   caller did not set gets there the next number of its register (1 more than the highest so far).
//   AdkFind/AdkFind2/AdkFirst position on a stored record and load its fields; AdkUpdate replaces
//   the record found. AdkFind and AdkFirst match every field set (none set: the first record);
//   AdkFind2 matches text and flags exactly and numbers and dates from the value set upwards;
//   records are searched in the order they were added (AdkSetSortOrder changes nothing).
// - AdkGetTimestampField names the field that holds a record's change time (for vouchers their
//   creation date): AdkAdd sets it when the caller did not, AdkUpdate renews the change time.
// - AdkCreateDataRow/AdkGetDataRow/AdkSetData/AdkGetData/AdkDeleteRow handle the rows of a record.
// - Dates are longs: yyyyMMdd for a date, yyyyMMddHHmmss for a date and time.
// - Errors come back with lRc <> 0 and a text from AdkGetErrorText.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;

namespace AdkNetWrapper
{
    public class Api
    {
        public struct ADKERROR
        {
            public int lRc;
            internal string Text;
        }

        public enum ADK_ERROR_TEXT_TYPE { elRc }

        public enum ADK_SORT_ORDER { ADK_SORT_SEND_BOTH = 1 }

        public enum ADK_PERIOD_TYPE { }

        public enum ADK_FIELD_TYPE { ADK_STR, ADK_NUM, ADK_BOOL, ADK_DATE }

        public enum ADK_FIELD { ADKFLD_COMVERCRT_DATE = 10, ADKFLD_COMVERSENDSIE_DATE = 11 }

        public enum ADK_DATABASE { ADK_COMVER = 30 }

        private const int TextLength = 255;
        // The field that AdkAdd (when the caller set none) and AdkUpdate stamp with the time of the change.
        private const int ChangedField = 1000;
        // The databases whose field 0 is a number: invoices and supplier invoices (numbered by AdkAdd) and suppliers.
        private static readonly int[] NumberedDatabases = { 6, 8 };
        private static readonly int[] NumberZeroDatabases = { 6, 8, 12 };

        private sealed class Record
        {
            public int Db;
            public Dictionary<int, object> Fields = new Dictionary<int, object>();
            public int Position = -1;

            public Dictionary<int, object> Snapshot()
            {
                return Fields.ToDictionary(f => f.Key, f => f.Value is Rows rows ? rows.Copy() : f.Value);
            }
        }

        private sealed class Rows
        {
            public List<Record> Items = new List<Record>();

            public Rows Copy()
            {
                return new Rows { Items = Items.Select(r => new Record { Db = r.Db, Fields = r.Snapshot() }).ToList() };
            }
        }

        private static readonly object Sync = new object();
        private static readonly Dictionary<string, Dictionary<int, List<Dictionary<int, object>>>> Companies =
            new Dictionary<string, Dictionary<int, List<Dictionary<int, object>>>>();
        private static readonly Dictionary<int, object> Handles = new Dictionary<int, object>();
        private static int lastHandle;
        private static string openCompany;

        private static ADKERROR Ok => new ADKERROR();

        private static ADKERROR Fail(int code, string text)
        {
            return new ADKERROR { lRc = code, Text = text };
        }

        private static int Register(object item)
        {
            lock (Sync)
            {
                Handles[++lastHandle] = item;
                return lastHandle;
            }
        }

        private static T Lookup<T>(int handle) where T : class
        {
            lock (Sync) return Handles.TryGetValue(handle, out var item) ? item as T : null;
        }

        private static List<Dictionary<int, object>> Table(int db)
        {
            if (!Companies[openCompany].TryGetValue(db, out var table)) Companies[openCompany][db] = table = new List<Dictionary<int, object>>();
            return table;
        }

        // Runs an action on a record handle, with the errors every such call can give.
        private static ADKERROR OnRecord(int pData, Func<Record, ADKERROR> action)
        {
            var record = Lookup<Record>(pData);
            if (record == null) return Fail(2, "Invalid data handle " + pData);
            lock (Sync) return action(record);
        }

        private static ADKERROR InCompany(int pData, Func<Record, List<Dictionary<int, object>>, ADKERROR> action)
        {
            return OnRecord(pData, record => openCompany == null ? Fail(1, "No company is open") : action(record, Table(record.Db)));
        }

        #region Companies

        public static ADKERROR AdkOpen(string apiPath, string companyPath)
        {
            if (string.IsNullOrEmpty(companyPath) || !Directory.Exists(companyPath)) return Fail(1, "Company not found: " + companyPath);
            lock (Sync)
            {
                openCompany = Path.GetFullPath(companyPath);
                if (!Companies.ContainsKey(openCompany)) Companies[openCompany] = new Dictionary<int, List<Dictionary<int, object>>>();
            }
            return Ok;
        }

        public static ADKERROR AdkOpen2(string apiPath, string companyPath, string user, string password)
        {
            return AdkOpen(apiPath, companyPath);
        }

        public static ADKERROR AdkClose()
        {
            lock (Sync) openCompany = null;
            return Ok;
        }

        public static ADKERROR AdkIsLoginActivated(string apiPath, string companyPath, ref int loginActivated)
        {
            loginActivated = 0;
            return Ok;
        }

        public static ADKERROR AdkGetVariant(ref int childs, bool getChilds, ref string message, ref int index, string apiPath)
        {
            childs = 0;
            index = 0;
            message = "";
            return Ok;
        }

        #endregion

        #region Records

        public static int AdkCreateData(int db)
        {
            return Register(new Record { Db = db });
        }

        public static ADKERROR AdkDeleteStruct(int pData)
        {
            lock (Sync) return Handles.Remove(pData) ? Ok : Fail(2, "Invalid data handle " + pData);
        }

        public static ADKERROR AdkSetSortOrder(int pData, ADK_SORT_ORDER order)
        {
            return OnRecord(pData, r => Ok);
        }

        public static ADKERROR AdkAdd(int pData)
        {
            return InCompany(pData, (r, table) =>
            {
                Stamp(r);
                if (NumberedDatabases.Contains(r.Db) && !r.Fields.ContainsKey(0))
                    r.Fields[0] = table.Select(f => f.TryGetValue(0, out var no) && no is double d ? d : 0d).DefaultIfEmpty().Max() + 1;
                table.Add(r.Snapshot());
                r.Position = table.Count - 1;
                return Ok;
            });
        }

        public static ADKERROR AdkUpdate(int pData)
        {
            return InCompany(pData, (r, table) =>
            {
                if (r.Position < 0 || r.Position >= table.Count) return Fail(4, "No record is found to update");
                r.Fields.Remove(ChangedField);
                Stamp(r);
                table[r.Position] = r.Snapshot();
                return Ok;
            });
        }

        private static void Stamp(Record r)
        {
            var field = TimestampField(r.Db);
            if (!r.Fields.ContainsKey(field)) r.Fields[field] = long.Parse(DateTime.Now.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture), CultureInfo.InvariantCulture);
        }

        public static ADKERROR AdkFind(int pData)
        {
            return Position(pData, false);
        }

        public static ADKERROR AdkFind2(int pData, int direction)
        {
            return Position(pData, true);
        }

        public static ADKERROR AdkFirst(int pData)
        {
            return Position(pData, false);
        }

        private static ADKERROR Position(int pData, bool fromValue)
        {
            return InCompany(pData, (r, table) =>
            {
                var keys = r.Fields.Where(f => !(f.Value is Rows)).ToList();
                for (var i = 0; i < table.Count; i++)
                    if (keys.All(k => table[i].TryGetValue(k.Key, out var stored) && Matches(stored, k.Value, fromValue)))
                        return Load(r, table, i);
                return Fail(3, "No record found");
            });
        }

        private static bool Matches(object stored, object wanted, bool fromValue)
        {
            if (stored is double d && wanted is double w) return fromValue ? d >= w : d == w;
            if (stored is long l && wanted is long v) return fromValue ? l >= v : l == v;
            return Equals(stored, wanted);
        }

        private static ADKERROR Load(Record r, List<Dictionary<int, object>> table, int index)
        {
            r.Fields = new Record { Fields = table[index] }.Snapshot();
            r.Position = index;
            return Ok;
        }

        public static ADKERROR AdkGetTimestampField(int pData, ref int field)
        {
            var found = 0;
            var result = OnRecord(pData, r => { found = TimestampField(r.Db); return Ok; });
            field = found;
            return result;
        }

        private static int TimestampField(int db)
        {
            return db == (int)ADK_DATABASE.ADK_COMVER ? (int)ADK_FIELD.ADKFLD_COMVERCRT_DATE : ChangedField;
        }

        #endregion

        #region Rows

        public static int AdkCreateDataRow(int db, int count)
        {
            var rows = new Rows();
            for (var i = 0; i < count; i++) rows.Items.Add(new Record { Db = db });
            return Register(rows);
        }

        public static int AdkGetDataRow(int rowsHandle, int index)
        {
            var rows = Lookup<Rows>(rowsHandle);
            return rows == null || index < 0 || index >= rows.Items.Count ? 0 : Register(rows.Items[index]);
        }

        public static ADKERROR AdkSetData(int pData, int field, int rowsHandle)
        {
            var rows = Lookup<Rows>(rowsHandle);
            return rows == null ? Fail(2, "Invalid row handle " + rowsHandle) : OnRecord(pData, r => { r.Fields[field] = rows; return Ok; });
        }

        public static ADKERROR AdkGetData(int pData, int field, int index, ref int rowData)
        {
            Record row = null;
            var result = OnRecord(pData, r =>
            {
                if (!r.Fields.TryGetValue(field, out var value) || !(value is Rows rows)) return Fail(5, "Field " + field + " holds no rows");
                if (index < 0 || index >= rows.Items.Count) return Fail(6, "No row " + index);
                row = rows.Items[index];
                return Ok;
            });
            if (row != null) rowData = Register(row);
            return result;
        }

        /// <summary>Removes row number n (1 is the first) from the rows of the record.</summary>
        public static ADKERROR AdkDeleteRow(int pData, int row)
        {
            return OnRecord(pData, r =>
            {
                var rows = r.Fields.Values.OfType<Rows>().FirstOrDefault();
                if (rows == null || row < 1 || row > rows.Items.Count) return Fail(6, "No row " + row);
                rows.Items.RemoveAt(row - 1);
                return Ok;
            });
        }

        #endregion

        #region Field values

        private static ADKERROR Set(int pData, int field, object value)
        {
            return OnRecord(pData, r => { r.Fields[field] = value; return Ok; });
        }

        private static ADKERROR Get<T>(int pData, int field, T unset, Action<T> read)
        {
            return OnRecord(pData, r =>
            {
                var value = ValueOf(r, field) ?? unset;
                if (!(value is T typed)) return Fail(7, "Field " + field + " is not of type " + typeof(T).Name);
                read(typed);
                return Ok;
            });
        }

        // The value stored in a field; for a field never set 0 where it is a number, else null.
        private static object ValueOf(Record r, int field)
        {
            return r.Fields.TryGetValue(field, out var value) ? value : field == 0 && NumberZeroDatabases.Contains(r.Db) ? (object)0d : null;
        }

        public static ADKERROR AdkSetStr(int pData, int field, string value)
        {
            return Set(pData, field, value ?? "");
        }

        public static ADKERROR AdkSetDouble(int pData, int field, double value)
        {
            return Set(pData, field, value);
        }

        public static ADKERROR AdkSetBool(int pData, int field, int value)
        {
            return Set(pData, field, value != 0);
        }

        public static ADKERROR AdkSetDate(int pData, int field, long value)
        {
            return Set(pData, field, value);
        }

        public static ADKERROR AdkGetStr(int pData, int field, ref string value, int length)
        {
            var text = "";
            var result = Get<string>(pData, field, "", v => text = v);
            value = text.Length > length && length >= 0 ? text.Substring(0, length) : text;
            return result;
        }

        public static ADKERROR AdkGetDouble(int pData, int field, ref double value)
        {
            var number = 0d;
            var result = Get<double>(pData, field, 0d, v => number = v);
            value = number;
            return result;
        }

        public static ADKERROR AdkGetBool(int pData, int field, ref int value)
        {
            var flag = false;
            var result = Get<bool>(pData, field, false, v => flag = v);
            value = flag ? 1 : 0;
            return result;
        }

        public static ADKERROR AdkGetDate(int pData, int field, ref long value)
        {
            var date = 0L;
            var result = Get<long>(pData, field, 0L, v => date = v);
            value = date;
            return result;
        }

        public static ADKERROR AdkGetType(int pData, int field, ref ADK_FIELD_TYPE type)
        {
            var found = ADK_FIELD_TYPE.ADK_STR;
            var result = OnRecord(pData, r =>
            {
                var value = ValueOf(r, field);
                if (value == null) return Ok;
                if (value is Rows) return Fail(5, "Field " + field + " holds rows");
                found = TypeOf(value);
                return Ok;
            });
            type = found;
            return result;
        }

        private static ADK_FIELD_TYPE TypeOf(object value)
        {
            return value is double ? ADK_FIELD_TYPE.ADK_NUM : value is bool ? ADK_FIELD_TYPE.ADK_BOOL : value is long ? ADK_FIELD_TYPE.ADK_DATE : ADK_FIELD_TYPE.ADK_STR;
        }

        /// <summary>Text fields report 255; a date 8 (date only) or 14 (date and time); numbers and flags 8.</summary>
        public static ADKERROR AdkGetLength(int pData, int field, ref int length)
        {
            var found = TextLength;
            var result = OnRecord(pData, r =>
            {
                var value = ValueOf(r, field);
                if (value != null && !(value is string))
                    found = value is long date && date >= 100000000L ? 14 : 8;
                return Ok;
            });
            length = found;
            return result;
        }

        public static ADKERROR AdkGetFieldName(int db, int field, ref string name, int length)
        {
            name = "ADKFLD_" + db + "_" + field;
            return Ok;
        }

        public static ADKERROR AdkGetErrorText(ADKERROR error, ADK_ERROR_TEXT_TYPE type, ref string text, int length)
        {
            text = error.lRc == 0 ? "" : error.Text ?? "Error " + error.lRc;
            return Ok;
        }

        #endregion

        #region Dates

        public static ADKERROR AdkDateToLong(string date, ref long value)
        {
            if (string.IsNullOrWhiteSpace(date))
            {
                value = 0;
                return Ok;
            }
            if (!TryParse(date, out var parsed)) return Fail(8, "Not a date: " + date);
            value = long.Parse(parsed.ToString("yyyyMMdd", CultureInfo.InvariantCulture), CultureInfo.InvariantCulture);
            return Ok;
        }

        public static ADKERROR AdkDateTimeToLong(string dateTime, ref long value)
        {
            if (!TryParse(dateTime, out var parsed)) return Fail(8, "Not a date and time: " + dateTime);
            value = long.Parse(parsed.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture), CultureInfo.InvariantCulture);
            return Ok;
        }

        public static ADKERROR AdkLongToDate(long value, ref string date, int length)
        {
            return FromLong(value, "yyyy-MM-dd", out date) ? Ok : Fail(8, "Not a date: " + value);
        }

        public static ADKERROR AdkLongToDateTime(long value, ref string dateTime, int length)
        {
            return FromLong(value, "yyyy-MM-dd HH:mm:ss", out dateTime) ? Ok : Fail(8, "Not a date: " + value);
        }

        private static bool TryParse(string text, out DateTime value)
        {
            return DateTime.TryParseExact(text?.Trim(), new[] { "yyyy-MM-dd", "yyyyMMdd", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm" }, CultureInfo.InvariantCulture, DateTimeStyles.None, out value)
                || DateTime.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, out value);
        }

        private static bool FromLong(long value, string format, out string text)
        {
            var digits = value.ToString(CultureInfo.InvariantCulture);
            var ok = DateTime.TryParseExact(digits, digits.Length > 8 ? "yyyyMMddHHmmss" : "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, out var date);
            text = value == 0 || !ok ? "" : date.ToString(format, CultureInfo.InvariantCulture);
            return value == 0 || ok;
        }

        #endregion
    }
}
