// Stand-in for CSLA .NET 3.x written for this project: SafeDataReader and ObjectAdapter (Csla.Data).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Reflection;

namespace Csla.Data
{
    /// <summary>Wraps a data reader and turns DBNull into empty values ("" , 0, false, MinValue).</summary>
    public class SafeDataReader : IDataReader
    {
        private readonly IDataReader _reader;

        public SafeDataReader(IDataReader dataReader)
        {
            _reader = dataReader ?? throw new ArgumentNullException(nameof(dataReader));
        }

        protected IDataReader DataReader { get { return _reader; } }

        private TValue Get<TValue>(int i)
        {
            object v = _reader.GetValue(i);
            if (v == null || v is DBNull) return default(TValue);
            if (v is TValue) return (TValue)v;
            Type target = typeof(TValue);
            if (target == typeof(Guid)) return (TValue)(object)(v is byte[] ? new Guid((byte[])v) : new Guid(v.ToString()));
            return (TValue)Convert.ChangeType(v, target, CultureInfo.InvariantCulture);
        }

        public string GetString(int i)
        {
            object v = _reader.GetValue(i);
            if (v == null || v is DBNull) return string.Empty;
            return v as string ?? Convert.ToString(v, CultureInfo.InvariantCulture);
        }
        public string GetString(string name) { return GetString(GetOrdinal(name)); }

        public object GetValue(int i) { object v = _reader.GetValue(i); return v is DBNull ? null : v; }
        public object GetValue(string name) { return GetValue(GetOrdinal(name)); }
        public int GetInt32(int i) { return Get<int>(i); }
        public int GetInt32(string name) { return GetInt32(GetOrdinal(name)); }
        public short GetInt16(int i) { return Get<short>(i); }
        public short GetInt16(string name) { return GetInt16(GetOrdinal(name)); }
        public long GetInt64(int i) { return Get<long>(i); }
        public long GetInt64(string name) { return GetInt64(GetOrdinal(name)); }
        public bool GetBoolean(int i) { return Get<bool>(i); }
        public bool GetBoolean(string name) { return GetBoolean(GetOrdinal(name)); }
        public byte GetByte(int i) { return Get<byte>(i); }
        public byte GetByte(string name) { return GetByte(GetOrdinal(name)); }
        public char GetChar(int i) { return Get<char>(i); }
        public char GetChar(string name) { return GetChar(GetOrdinal(name)); }
        public DateTime GetDateTime(int i) { return Get<DateTime>(i); }
        public DateTime GetDateTime(string name) { return GetDateTime(GetOrdinal(name)); }
        public decimal GetDecimal(int i) { return Get<decimal>(i); }
        public decimal GetDecimal(string name) { return GetDecimal(GetOrdinal(name)); }
        public double GetDouble(int i) { return Get<double>(i); }
        public double GetDouble(string name) { return GetDouble(GetOrdinal(name)); }
        public float GetFloat(int i) { return Get<float>(i); }
        public float GetFloat(string name) { return GetFloat(GetOrdinal(name)); }
        public Guid GetGuid(int i) { return Get<Guid>(i); }
        public Guid GetGuid(string name) { return GetGuid(GetOrdinal(name)); }

        public SmartDate GetSmartDate(int i) { return GetSmartDate(i, true); }
        public SmartDate GetSmartDate(string name) { return GetSmartDate(GetOrdinal(name), true); }
        public SmartDate GetSmartDate(string name, bool minIsEmpty) { return GetSmartDate(GetOrdinal(name), minIsEmpty); }
        public SmartDate GetSmartDate(int i, bool minIsEmpty)
        {
            return _reader.IsDBNull(i) ? new SmartDate(minIsEmpty) : new SmartDate(GetDateTime(i), minIsEmpty);
        }

        public long GetBytes(int i, long fieldOffset, byte[] buffer, int bufferoffset, int length)
        {
            return _reader.IsDBNull(i) ? 0 : _reader.GetBytes(i, fieldOffset, buffer, bufferoffset, length);
        }
        public long GetChars(int i, long fieldoffset, char[] buffer, int bufferoffset, int length)
        {
            return _reader.IsDBNull(i) ? 0 : _reader.GetChars(i, fieldoffset, buffer, bufferoffset, length);
        }

        public IDataReader GetData(int i) { return _reader.GetData(i); }
        public string GetDataTypeName(int i) { return _reader.GetDataTypeName(i); }
        public Type GetFieldType(int i) { return _reader.GetFieldType(i); }
        public string GetName(int i) { return _reader.GetName(i); }
        public int GetOrdinal(string name) { return _reader.GetOrdinal(name); }
        public int GetValues(object[] values) { return _reader.GetValues(values); }
        public bool IsDBNull(int i) { return _reader.IsDBNull(i); }
        public bool IsDBNull(string name) { return _reader.IsDBNull(GetOrdinal(name)); }
        public int FieldCount { get { return _reader.FieldCount; } }
        public object this[int i] { get { return GetValue(i); } }
        public object this[string name] { get { return GetValue(name); } }

        public int Depth { get { return _reader.Depth; } }
        public bool IsClosed { get { return _reader.IsClosed; } }
        public int RecordsAffected { get { return _reader.RecordsAffected; } }
        public DataTable GetSchemaTable() { return _reader.GetSchemaTable(); }
        public bool NextResult() { return _reader.NextResult(); }
        public bool Read() { return _reader.Read(); }
        public void Close() { _reader.Close(); }

        public void Dispose() { Dispose(true); GC.SuppressFinalize(this); }
        protected virtual void Dispose(bool disposing) { if (disposing) _reader.Dispose(); }
    }

    /// <summary>Copies the public properties of objects into DataTable rows, one column per property.</summary>
    public class ObjectAdapter
    {
        private static readonly Type[] SimpleTypes =
        {
            typeof(string), typeof(bool), typeof(byte), typeof(sbyte), typeof(short), typeof(ushort), typeof(int), typeof(uint),
            typeof(long), typeof(ulong), typeof(float), typeof(double), typeof(decimal), typeof(char), typeof(DateTime),
            typeof(TimeSpan), typeof(Guid)
        };

        public void Fill(DataSet ds, object source) { Fill(ds, "Table", source); }

        public void Fill(DataSet ds, string tableName, object source)
        {
            DataTable table = ds.Tables[tableName] ?? ds.Tables.Add(tableName);
            Fill(table, source);
        }

        public void Fill(DataTable dt, object source)
        {
            if (dt == null) throw new ArgumentNullException(nameof(dt));
            if (source == null) return;
            var listSource = source as IListSource;
            if (listSource != null) source = listSource.GetList();

            List<object> items;
            Type itemType;
            if (source is IEnumerable && !(source is string))
            {
                items = ((IEnumerable)source).Cast<object>().ToList();
                itemType = items.Count > 0 ? items[0].GetType() : ElementType(source.GetType());
            }
            else
            {
                items = new List<object> { source };
                itemType = source.GetType();
            }
            if (itemType == null) return;

            if (typeof(DataRowView).IsAssignableFrom(itemType)) { FillFromRows(dt, items.Cast<DataRowView>()); return; }

            var props = itemType.GetProperties(BindingFlags.Instance | BindingFlags.Public)
                .Where(p => p.CanRead && p.GetIndexParameters().Length == 0 && p.GetGetMethod() != null).ToList();
            foreach (var p in props)
                if (!dt.Columns.Contains(p.Name)) dt.Columns.Add(p.Name, ColumnType(p.PropertyType));

            foreach (object item in items)
            {
                DataRow row = dt.NewRow();
                foreach (var p in props)
                {
                    DataColumn col = dt.Columns[p.Name];
                    object value;
                    try { value = p.GetValue(item, null); } catch { value = null; }
                    if (value != null && col.DataType == typeof(string) && !(value is string))
                        value = Convert.ToString(value, CultureInfo.InvariantCulture);
                    row[col] = value ?? DBNull.Value;
                }
                dt.Rows.Add(row);
            }
        }

        private static void FillFromRows(DataTable dt, IEnumerable<DataRowView> rows)
        {
            foreach (var view in rows)
            {
                foreach (DataColumn c in view.Row.Table.Columns)
                    if (!dt.Columns.Contains(c.ColumnName)) dt.Columns.Add(c.ColumnName, c.DataType);
                DataRow row = dt.NewRow();
                foreach (DataColumn c in view.Row.Table.Columns) row[c.ColumnName] = view.Row[c];
                dt.Rows.Add(row);
            }
        }

        private static Type ColumnType(Type t)
        {
            t = Nullable.GetUnderlyingType(t) ?? t;
            if (t.IsEnum) return typeof(string);
            return SimpleTypes.Contains(t) ? t : typeof(string);
        }

        private static Type ElementType(Type listType)
        {
            var ie = listType.GetInterfaces().Concat(new[] { listType })
                .FirstOrDefault(i => i.IsGenericType && i.GetGenericTypeDefinition() == typeof(IEnumerable<>));
            return ie?.GetGenericArguments()[0];
        }
    }
}
