// Stand-in for CSLA .NET 3.x written for this project: editable list of child business objects.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using Csla.Core;

namespace Csla
{
    [Serializable]
    public abstract class BusinessListBase<T, C> : BindingList<C>
        where T : BusinessListBase<T, C>
        where C : IEditableBusinessObject
    {
        private List<C> _deletedList = new List<C>();

        protected BusinessListBase() { AllowNew = false; }

        /// <summary>Children removed from the list; the parent deletes them from the database on save.</summary>
        protected List<C> DeletedList { get { return _deletedList ?? (_deletedList = new List<C>()); } }

        /// <summary>A child list is saved by its parent; this list has no save of its own.</summary>
        protected void MarkAsChild() { }

        public bool IsDirty { get { return DeletedList.Count > 0 || this.Any(c => c.IsDirty); } }
        public bool IsValid { get { return this.All(c => c.IsValid); } }

        /// <summary>A removed child is marked deleted and kept in DeletedList.</summary>
        protected override void RemoveItem(int index)
        {
            C child = this[index];
            child.DeleteChild();
            if (!DeletedList.Contains(child)) DeletedList.Add(child);
            base.RemoveItem(index);
        }

        public T Clone() { return Utilities.DeepCopy((T)this); }

        protected virtual void DataPortal_Fetch(object criteria)
        {
            throw new NotSupportedException("DataPortal_Fetch is not implemented by " + GetType().FullName + ".");
        }
    }
}
