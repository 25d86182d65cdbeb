// Stand-in for CSLA .NET 3.x written for this project: read-only objects, lists and name/value lists.
using System;
using System.Collections.Generic;
using Csla.Core;

namespace Csla
{
    [Serializable]
    public abstract class ReadOnlyBase<T> where T : ReadOnlyBase<T>
    {
        protected ReadOnlyBase() { }

        protected virtual object GetIdValue() { return null; }

        public override bool Equals(object obj)
        {
            if (ReferenceEquals(this, obj)) return true;
            if (!(obj is T)) return false;
            object id = GetIdValue();
            return id != null && id.Equals(((T)obj).GetIdValue());
        }

        public override int GetHashCode()
        {
            object id = GetIdValue();
            return id == null ? base.GetHashCode() : id.GetHashCode();
        }

        public override string ToString()
        {
            object id = GetIdValue();
            return id == null ? base.ToString() : id.ToString();
        }
    }

    [Serializable]
    public abstract class ReadOnlyListBase<T, C> : ReadOnlyBindingList<C> where T : ReadOnlyListBase<T, C>
    {
        protected ReadOnlyListBase() { }

        protected virtual void DataPortal_Fetch(object criteria)
        {
            throw new NotSupportedException("DataPortal_Fetch is not implemented by " + GetType().FullName + ".");
        }
    }

    [Serializable]
    public abstract class NameValueListBase<K, V> : ReadOnlyBindingList<NameValueListBase<K, V>.NameValuePair>
    {
        [Serializable]
        public class NameValuePair
        {
            public NameValuePair(K key, V value) { Key = key; Value = value; }
            public K Key { get; }
            public V Value { get; }
        }

        /// <summary>Criteria for lists fetched without further arguments.</summary>
        protected class Criteria
        {
            /// <summary>
            /// The collection type is discarded here. CSLA's Criteria keeps it as the object type,
            /// so the portal can tell which list class to fetch.
            /// </summary>
            public Criteria(Type collectionType) { }
        }

        protected NameValueListBase() { }

        public bool ContainsKey(K key) { return GetItemByKey(key) != null; }

        /// <summary>The value for the key, or the default value when the key is missing.</summary>
        public V Value(K key)
        {
            var item = GetItemByKey(key);
            return item == null ? default(V) : item.Value;
        }

        private NameValuePair GetItemByKey(K key)
        {
            foreach (var item in this) if (EqualityComparer<K>.Default.Equals(item.Key, key)) return item;
            return null;
        }

        protected virtual void DataPortal_Fetch(object criteria)
        {
            throw new NotSupportedException("DataPortal_Fetch is not implemented by " + GetType().FullName + ".");
        }
    }

    [Serializable]
    public abstract class CommandBase
    {
        protected CommandBase() { }

        protected virtual void DataPortal_Execute()
        {
            throw new NotSupportedException("DataPortal_Execute is not implemented by " + GetType().FullName + ".");
        }

        internal void ExecuteByPortal() { DataPortal_Execute(); }
    }
}
