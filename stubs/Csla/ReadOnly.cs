// Stand-in for CSLA .NET 3.x written for this project: read-only objects, lists and name/value lists.
using System;
using System.Collections.Generic;
using Csla.Core;

namespace Csla
{
    [Serializable]
    public abstract class ReadOnlyBase<T> : ICloneable where T : ReadOnlyBase<T>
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

        public bool CanReadProperty(string propertyName) { return true; }
        public bool CanReadProperty(string propertyName, bool throwOnFalse) { return true; }
        protected virtual void AddAuthorizationRules() { }

        public virtual T Clone() { return Utilities.DeepCopy((T)this); }
        object ICloneable.Clone() { return Clone(); }

        protected virtual void DataPortal_Fetch(object criteria)
        {
            throw new NotSupportedException("DataPortal_Fetch is not implemented by " + GetType().FullName + ".");
        }
    }

    [Serializable]
    public abstract class ReadOnlyListBase<T, C> : ReadOnlyBindingList<C>, ICloneable where T : ReadOnlyListBase<T, C>
    {
        protected ReadOnlyListBase() { }

        public virtual T Clone() { return Utilities.DeepCopy((T)this); }
        object ICloneable.Clone() { return Clone(); }

        protected virtual void DataPortal_Fetch(object criteria)
        {
            throw new NotSupportedException("DataPortal_Fetch is not implemented by " + GetType().FullName + ".");
        }
    }

    [Serializable]
    public abstract class NameValueListBase<K, V> : ReadOnlyBindingList<NameValueListBase<K, V>.NameValuePair>, ICloneable
    {
        [Serializable]
        public class NameValuePair
        {
            public NameValuePair(K key, V value) { Key = key; Value = value; }
            public K Key { get; }
            public V Value { get; }
            public override string ToString() { return Convert.ToString(Value); }
        }

        /// <summary>Criteria naming the list type, for lists fetched without further arguments.</summary>
        [Serializable]
        protected class Criteria : CriteriaBase
        {
            public Criteria(Type collectionType) : base(collectionType) { }
        }

        protected NameValueListBase() { }

        public bool ContainsKey(K key) { return GetItemByKey(key) != null; }

        public bool ContainsValue(V value) { return GetItemByValue(value) != null; }

        /// <summary>The value for the key, or the default value when the key is missing.</summary>
        public V Value(K key)
        {
            var item = GetItemByKey(key);
            return item == null ? default(V) : item.Value;
        }

        /// <summary>The key of the first item with this value, or the default key.</summary>
        public K Key(V value)
        {
            var item = GetItemByValue(value);
            return item == null ? default(K) : item.Key;
        }

        public NameValuePair GetItemByKey(K key)
        {
            foreach (var item in this) if (EqualityComparer<K>.Default.Equals(item.Key, key)) return item;
            return null;
        }

        public NameValuePair GetItemByValue(V value)
        {
            foreach (var item in this) if (EqualityComparer<V>.Default.Equals(item.Value, value)) return item;
            return null;
        }

        public virtual NameValueListBase<K, V> Clone() { return Utilities.DeepCopy(this); }
        object ICloneable.Clone() { return Clone(); }

        protected virtual void DataPortal_Fetch(object criteria)
        {
            throw new NotSupportedException("DataPortal_Fetch is not implemented by " + GetType().FullName + ".");
        }
    }

    [Serializable]
    public abstract class CriteriaBase
    {
        protected CriteriaBase() { }
        protected CriteriaBase(Type type) { ObjectType = type; }
        public Type ObjectType { get; protected set; }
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

        protected virtual void DataPortal_OnDataPortalInvoke(DataPortalEventArgs e) { }
        protected virtual void DataPortal_OnDataPortalInvokeComplete(DataPortalEventArgs e) { }
        protected virtual void DataPortal_OnDataPortalException(DataPortalEventArgs e, Exception ex) { }
    }
}
