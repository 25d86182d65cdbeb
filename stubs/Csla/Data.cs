// Stand-in for CSLA .NET 3.x written for this project: SafeDataReader and ObjectAdapter (Csla.Data).
using System;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Reflection;

namespace Csla.Data
{
    /// <summary>Wraps a data reader and reads DBNull as "" or 0.</summary>
    public class SafeDataReader : IDisposable
    {
        private readonly IDataReader _reader;

        public SafeDataReader(IDataReader dataReader)
        {
            _reader = dataReader ?? throw new ArgumentNullException(nameof(dataReader));
        }

        private object Value(string name)
        {
            object v = _reader.GetValue(_reader.GetOrdinal(name));
            return v is DBNull ? null : v;
        }

        public string GetString(string name)
        {
            object v = Value(name);
            if (v == null) return string.Empty;
            // Here a non-string value is converted with the invariant culture. CSLA's
            // SafeDataReader calls the wrapped reader's GetString, which usually throws for a
            // column of another type.
            return v as string ?? Convert.ToString(v, CultureInfo.InvariantCulture);
        }

        public int GetInt32(string name)
        {
            object v = Value(name);
            if (v == null) return 0;
            // A long, decimal or numeric string is converted here as well, where CSLA would call
            // the wrapped reader's GetInt32.
            return v is int ? (int)v : Convert.ToInt32(v, CultureInfo.InvariantCulture);
        }

        public bool Read() { return _reader.Read(); }
        public bool NextResult() { return _reader.NextResult(); }
        public void Dispose() { _reader.Dispose(); }
    }

    /// <summary>Copies the public properties of an object into a new DataTable row, one column per property.</summary>
    public class ObjectAdapter
    {
        private static readonly Type[] SimpleTypes =
        {
            typeof(string), typeof(bool), typeof(byte), typeof(sbyte), typeof(short), typeof(ushort), typeof(int), typeof(uint),
            typeof(long), typeof(ulong), typeof(float), typeof(double), typeof(decimal), typeof(char), typeof(DateTime),
            typeof(TimeSpan), typeof(Guid)
        };

        public void Fill(DataTable dt, object source)
        {
            if (dt == null) throw new ArgumentNullException(nameof(dt));
            if (source == null) return;

            var props = source.GetType().GetProperties(BindingFlags.Instance | BindingFlags.Public)
                .Where(p => p.CanRead && p.GetIndexParameters().Length == 0 && p.GetGetMethod() != null).ToList();
            foreach (var p in props)
                if (!dt.Columns.Contains(p.Name)) dt.Columns.Add(p.Name, ColumnType(p.PropertyType));

            DataRow row = dt.NewRow();
            foreach (var p in props)
            {
                DataColumn col = dt.Columns[p.Name];
                object value;
                try { value = p.GetValue(source, null); } catch { value = null; }
                if (value != null && col.DataType == typeof(string) && !(value is string))
                    value = Convert.ToString(value, CultureInfo.InvariantCulture);
                row[col] = value ?? DBNull.Value;
            }
            dt.Rows.Add(row);
        }

        private static Type ColumnType(Type t)
        {
            t = Nullable.GetUnderlyingType(t) ?? t;
            if (t.IsEnum) return typeof(string);
            return SimpleTypes.Contains(t) ? t : typeof(string);
        }
    }
}
