// Stand-in for CSLA .NET 3.x written for this project: SmartDate, a date that can be empty.
using System;
using System.Globalization;

namespace Csla
{
    [Serializable]
    public struct SmartDate : IComparable, IComparable<SmartDate>, IEquatable<SmartDate>
    {
        private DateTime _date;
        private bool _emptyIsMax;   // default(SmartDate) is an empty date at DateTime.MinValue
        private string _format;

        public SmartDate(bool emptyIsMin) { _emptyIsMax = !emptyIsMin; _format = null; _date = emptyIsMin ? DateTime.MinValue : DateTime.MaxValue; }
        public SmartDate(DateTime value) : this(value, true) { }
        public SmartDate(DateTime value, bool emptyIsMin) : this(emptyIsMin) { _date = value; }
        public SmartDate(string value) : this(value, true) { }
        public SmartDate(string value, bool emptyIsMin) : this(emptyIsMin) { Text = value; }

        public bool EmptyIsMin { get { return !_emptyIsMax; } }
        private DateTime EmptyValue { get { return _emptyIsMax ? DateTime.MaxValue : DateTime.MinValue; } }
        public bool IsEmpty { get { return _date == EmptyValue; } }
        public DateTime Date { get { return _date; } set { _date = value; } }
        public string FormatString { get { return _format ?? "d"; } set { _format = value; } }

        /// <summary>Empty string for an empty date; setting accepts "", t/today, +/tomorrow, -/yesterday or a date.</summary>
        public string Text
        {
            get { return ToString(FormatString); }
            set { _date = StringToDate(value, EmptyIsMin); }
        }

        /// <summary>DBNull for an empty date, else the date.</summary>
        public object DBValue { get { return IsEmpty ? (object)DBNull.Value : _date; } }

        public static DateTime StringToDate(string value, bool emptyIsMin)
        {
            value = (value ?? string.Empty).Trim();
            switch (value.ToLowerInvariant())
            {
                case "": return emptyIsMin ? DateTime.MinValue : DateTime.MaxValue;
                case "t": case "today": case ".": return DateTime.Today;
                case "+": case "tomorrow": return DateTime.Today.AddDays(1);
                case "-": case "yesterday": return DateTime.Today.AddDays(-1);
            }
            DateTime d;
            if (DateTime.TryParse(value, CultureInfo.CurrentCulture, DateTimeStyles.None, out d)) return d;
            if (DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, out d)) return d;
            throw new ArgumentException("String value can not be converted to a date: " + value);
        }

        public static SmartDate Parse(string value) { return new SmartDate(value); }

        public override string ToString() { return Text; }
        public string ToString(string format) { return IsEmpty ? string.Empty : _date.ToString(format); }

        public int CompareTo(SmartDate other)
        {
            if (IsEmpty && other.IsEmpty) return 0;
            return _date.CompareTo(other._date);
        }
        public int CompareTo(object obj) { return obj is SmartDate ? CompareTo((SmartDate)obj) : 1; }
        public bool Equals(SmartDate other) { return IsEmpty ? other.IsEmpty : _date == other._date; }
        public override bool Equals(object obj)
        {
            if (obj is SmartDate) return Equals((SmartDate)obj);
            if (obj is DateTime) return _date == (DateTime)obj;
            if (obj is string) return Text == (string)obj;
            return false;
        }
        public override int GetHashCode() { return _date.GetHashCode(); }

        public static bool operator ==(SmartDate a, SmartDate b) { return a.Equals(b); }
        public static bool operator !=(SmartDate a, SmartDate b) { return !a.Equals(b); }
        public static implicit operator SmartDate(DateTime value) { return new SmartDate(value); }
        public static explicit operator DateTime(SmartDate value) { return value._date; }
    }
}
