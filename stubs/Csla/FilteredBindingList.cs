// Stand-in for CSLA .NET 3.x written for this project: a filtered view over a list.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Csla
{
    public class FilteredBindingList<T> : IEnumerable<T>
    {
        private readonly IList<T> _source;
        private IEnumerable<T> _view;

        public FilteredBindingList(IList<T> list)
        {
            _view = _source = list ?? throw new ArgumentNullException(nameof(list));
        }

        /// <summary>Keeps the items whose property (or the item itself when no name) equals the filter or contains its text.</summary>
        public void ApplyFilter(string propertyName, object filter)
        {
            _view = _source.Where(item =>
            {
                object value = string.IsNullOrEmpty(propertyName) || item == null ? item : Core.Utilities.GetMemberValue(item, propertyName);
                if (filter == null) return value == null;
                if (value == null) return false;
                return value.Equals(filter) || value.ToString().Contains(filter.ToString());
            }).ToList();
        }

        public IEnumerator<T> GetEnumerator() { return _view.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}
