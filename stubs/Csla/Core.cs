// Stand-in for CSLA .NET 3.x written for this project: shared plumbing (Csla.Core, attributes, helpers).
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization.Formatters.Binary;

namespace Csla
{
    /// <summary>Marks a data-portal method as one to run on the client; the portal here always runs locally.</summary>
    [AttributeUsage(AttributeTargets.Method, AllowMultiple = false)]
    public sealed class RunLocalAttribute : Attribute { }

    /// <summary>Keeps a field out of the n-level undo snapshot.</summary>
    [AttributeUsage(AttributeTargets.Field, AllowMultiple = false)]
    internal sealed class NotUndoableAttribute : Attribute { }
}

namespace Csla.Core
{
    /// <summary>What BusinessListBase needs from its children.</summary>
    public interface IEditableBusinessObject
    {
        bool IsDirty { get; }
        bool IsValid { get; }
        void DeleteChild();
    }

    /// <summary>Hooks the data portal calls after the DataPortal_XYZ method itself.</summary>
    internal interface IPortalTarget
    {
        void MarkNewByPortal();
        void MarkOldByPortal();
        void UpdateByPortal();
    }

    public class RemovingItemEventArgs : EventArgs { }

    /// <summary>A BindingList that refuses changes while IsReadOnly is true.</summary>
    [Serializable]
    public abstract class ReadOnlyBindingList<C> : BindingList<C>
    {
        private bool _isReadOnly = true;

        protected ReadOnlyBindingList()
        {
            AllowNew = false; AllowEdit = false; AllowRemove = false;
        }

        protected bool IsReadOnly
        {
            set { _isReadOnly = value; AllowEdit = !value; AllowRemove = !value; }
        }

        private void CheckWritable()
        {
            if (_isReadOnly) throw new NotSupportedException("The list is read-only.");
        }

        protected override void InsertItem(int index, C item) { CheckWritable(); base.InsertItem(index, item); }
        protected override void RemoveItem(int index) { CheckWritable(); base.RemoveItem(index); }
        protected override void SetItem(int index, C item) { CheckWritable(); base.SetItem(index, item); }
        protected override void ClearItems() { CheckWritable(); base.ClearItems(); }
    }

    internal static class Utilities
    {
        private const BindingFlags All = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly;

        /// <summary>Reads a property (public or not, first found up the hierarchy), else a field of that name.</summary>
        public static object GetMemberValue(object target, string name)
        {
            if (target == null) throw new ArgumentNullException(nameof(target));
            for (Type t = target.GetType(); t != null; t = t.BaseType)
            {
                var p = t.GetProperties(All).FirstOrDefault(x => x.Name == name && x.CanRead && x.GetIndexParameters().Length == 0);
                if (p != null) return p.GetValue(target, null);
            }
            for (Type t = target.GetType(); t != null; t = t.BaseType)
            {
                var f = t.GetField(name, All);
                if (f != null) return f.GetValue(target);
            }
            throw new ArgumentException("No property or field named '" + name + "' on " + target.GetType().FullName + ".");
        }

        public static T DeepCopy<T>(T source)
        {
            if (source == null) return default(T);
            return (T)Deserialize(Serialize(source));
        }

        private static byte[] Serialize(object value)
        {
            using (var ms = new MemoryStream())
            {
                new BinaryFormatter().Serialize(ms, value);
                return ms.ToArray();
            }
        }

        private static object Deserialize(byte[] data)
        {
            using (var ms = new MemoryStream(data)) return new BinaryFormatter().Deserialize(ms);
        }

        /// <summary>The fields n-level undo takes: whole hierarchy, not [NonSerialized], not [NotUndoable], no delegates.</summary>
        private static List<FieldInfo> UndoableFields(Type type)
        {
            var list = new List<FieldInfo>();
            for (Type t = type; t != null && t != typeof(object); t = t.BaseType)
                foreach (var f in t.GetFields(All))
                    if (!f.IsNotSerialized && !f.IsDefined(typeof(NotUndoableAttribute), false)
                        && !typeof(Delegate).IsAssignableFrom(f.FieldType))
                        list.Add(f);
            return list;
        }

        /// <summary>Copies the undoable fields (plus one extra value) by serialization.</summary>
        public static byte[] TakeSnapshot(object target, object extra)
        {
            var fields = UndoableFields(target.GetType());
            var values = new object[fields.Count + 1];
            for (int i = 0; i < fields.Count; i++) values[i] = fields[i].GetValue(target);
            values[fields.Count] = extra;
            return Serialize(values);
        }

        /// <summary>Puts the snapshot's field values back and returns its extra value.</summary>
        public static object RestoreSnapshot(object target, byte[] snapshot)
        {
            var fields = UndoableFields(target.GetType());
            var values = (object[])Deserialize(snapshot);
            for (int i = 0; i < fields.Count; i++) fields[i].SetValue(target, values[i]);
            return values[fields.Count];
        }
    }
}
