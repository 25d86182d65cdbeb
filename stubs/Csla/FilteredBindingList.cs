// Stand-in for CSLA .NET 3.x written for this project: a filtered view over a list.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;

namespace Csla
{
    /// <summary>Decides whether an item's value passes a filter.</summary>
    public delegate bool FilterProvider(object item, object filter);

    public class FilteredBindingList<T> : IList<T>, IList
    {
        private readonly IList<T> _source;
        private readonly List<int> _map = new List<int>();
        private bool _filtered;
        private string _propertyName;
        private object _filter;

        public FilteredBindingList(IList<T> list) : this(list, null) { }

        public FilteredBindingList(IList<T> list, FilterProvider filterProvider)
        {
            _source = list ?? throw new ArgumentNullException(nameof(list));
            FilterProvider = filterProvider;
            var bindingList = list as IBindingList;
            if (bindingList != null) bindingList.ListChanged += (s, e) => { if (_filtered) DoFilter(); };
        }

        public FilterProvider FilterProvider { get; set; }
        public IList<T> SourceList { get { return _source; } }
        public bool IsFiltered { get { return _filtered; } }
        public string FilterProperty { get { return _propertyName; } }

        /// <summary>Keeps the items whose property (or the item itself when no name) equals the filter or contains its text.</summary>
        public void ApplyFilter(string propertyName, object filter)
        {
            _propertyName = propertyName;
            _filter = filter;
            _filtered = true;
            DoFilter();
        }

        public void RemoveFilter() { _filtered = false; _map.Clear(); }

        private static bool DefaultFilter(object value, object filter)
        {
            if (filter == null) return value == null;
            if (value == null) return false;
            return value.Equals(filter) || value.ToString().Contains(filter.ToString());
        }

        private void DoFilter()
        {
            _map.Clear();
            FilterProvider test = FilterProvider ?? new FilterProvider(DefaultFilter);
            for (int i = 0; i < _source.Count; i++)
            {
                object item = _source[i];
                object value = string.IsNullOrEmpty(_propertyName) || item == null ? item : Core.Utilities.GetMemberValue(item, _propertyName);
                if (test(value, _filter)) _map.Add(i);
            }
        }

        private int SourceIndex(int index) { return _filtered ? _map[index] : index; }

        public int Count { get { return _filtered ? _map.Count : _source.Count; } }
        public T this[int index] { get { return _source[SourceIndex(index)]; } set { _source[SourceIndex(index)] = value; } }
        public bool IsReadOnly { get { return _source.IsReadOnly; } }
        public IEnumerator<T> GetEnumerator()
        {
            for (int i = 0; i < Count; i++) yield return this[i];
        }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }

        public int IndexOf(T item)
        {
            int i = _source.IndexOf(item);
            return _filtered ? _map.IndexOf(i) : i;
        }
        public bool Contains(T item) { return IndexOf(item) >= 0; }
        public void CopyTo(T[] array, int arrayIndex) { foreach (T item in this) array[arrayIndex++] = item; }

        public void Add(T item) { _source.Add(item); if (_filtered) DoFilter(); }
        public void Insert(int index, T item) { _source.Insert(index < Count ? SourceIndex(index) : _source.Count, item); if (_filtered) DoFilter(); }
        public bool Remove(T item) { bool r = _source.Remove(item); if (_filtered) DoFilter(); return r; }
        public void RemoveAt(int index) { _source.RemoveAt(SourceIndex(index)); if (_filtered) DoFilter(); }
        public void Clear() { foreach (T item in this.ToList()) _source.Remove(item); if (_filtered) DoFilter(); }

        object IList.this[int index] { get { return this[index]; } set { this[index] = (T)value; } }
        bool IList.IsFixedSize { get { return false; } }
        object ICollection.SyncRoot { get { return this; } }
        bool ICollection.IsSynchronized { get { return false; } }
        int IList.Add(object value) { Add((T)value); return IndexOf((T)value); }
        bool IList.Contains(object value) { return value is T && Contains((T)value); }
        int IList.IndexOf(object value) { return value is T ? IndexOf((T)value) : -1; }
        void IList.Insert(int index, object value) { Insert(index, (T)value); }
        void IList.Remove(object value) { if (value is T) Remove((T)value); }
        void ICollection.CopyTo(Array array, int index) { foreach (T item in this) array.SetValue(item, index++); }
    }
}
