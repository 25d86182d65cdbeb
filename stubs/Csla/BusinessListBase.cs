// Stand-in for CSLA .NET 3.x written for this project: editable list of child business objects.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Runtime.Serialization;
using Csla.Core;
using Csla.Validation;

namespace Csla
{
    [Serializable]
    public abstract class BusinessListBase<T, C> : BindingList<C>, IPortalTarget, ICloneable
        where T : BusinessListBase<T, C>
        where C : IEditableBusinessObject
    {
        [Serializable]
        private sealed class ListState { public C[] Items; public C[] Deleted; }

        private List<C> _deletedList = new List<C>();
        private bool _isChild;
        private Stack<ListState> _undo = new Stack<ListState>();
        [NonSerialized] private bool _restoring;

        [field: NonSerialized]
        public event EventHandler<RemovingItemEventArgs> RemovingItem;

        protected BusinessListBase() { AllowNew = false; }

        #region State

        /// <summary>Children removed from the list; the parent deletes them from the database on save.</summary>
        protected List<C> DeletedList { get { return _deletedList ?? (_deletedList = new List<C>()); } }

        public bool IsChild { get { return _isChild; } }
        protected void MarkAsChild() { _isChild = true; }
        protected int EditLevel { get { return _undo.Count; } }

        public virtual bool IsDirty { get { return DeletedList.Count > 0 || this.Any(c => c.IsDirty); } }
        public virtual bool IsValid { get { return this.All(c => c.IsValid); } }
        public virtual bool IsSavable { get { return IsDirty && IsValid; } }

        public bool ContainsDeleted(C item) { return DeletedList.Contains(item); }

        #endregion

        #region List changes

        protected virtual void OnRemovingItem(C item) { RemovingItem?.Invoke(this, new RemovingItemEventArgs(item)); }

        private void MoveToDeleted(C child)
        {
            child.DeleteChild();
            if (!DeletedList.Contains(child)) DeletedList.Add(child);
        }

        protected override void InsertItem(int index, C item)
        {
            if (!_restoring)
                while (item.EditLevel < EditLevel) item.CopyState();
            base.InsertItem(index, item);
        }

        protected override void RemoveItem(int index)
        {
            if (!_restoring)
            {
                C child = this[index];
                OnRemovingItem(child);
                MoveToDeleted(child);
            }
            base.RemoveItem(index);
        }

        protected override void SetItem(int index, C item)
        {
            if (!_restoring)
            {
                C old = this[index];
                if (!ReferenceEquals(old, item))
                {
                    OnRemovingItem(old);
                    MoveToDeleted(old);
                    while (item.EditLevel < EditLevel) item.CopyState();
                }
            }
            base.SetItem(index, item);
        }

        protected override void ClearItems()
        {
            if (!_restoring)
                foreach (C child in this.ToList()) { OnRemovingItem(child); MoveToDeleted(child); }
            base.ClearItems();
        }

        #endregion

        #region N-level undo (children keep their identity)

        public void BeginEdit()
        {
            var state = new ListState { Items = this.ToArray(), Deleted = DeletedList.ToArray() };
            _undo.Push(state);
            foreach (C child in state.Items.Concat(state.Deleted)) child.CopyState();
        }

        public void CancelEdit()
        {
            if (_undo.Count == 0) return;
            ListState state = _undo.Pop();
            int level = _undo.Count;
            foreach (C child in Everyone()) while (child.EditLevel > level) child.UndoChanges();
            foreach (C child in state.Items.Concat(state.Deleted)) while (child.EditLevel > level) child.UndoChanges();
            bool raise = RaiseListChangedEvents;
            _restoring = true;
            try
            {
                RaiseListChangedEvents = false;
                base.ClearItems();
                foreach (C child in state.Items) base.InsertItem(Count, child);
                _deletedList = state.Deleted.ToList();
            }
            finally { _restoring = false; RaiseListChangedEvents = raise; }
            if (raise) ResetBindings();
        }

        public void ApplyEdit()
        {
            if (_undo.Count == 0) return;
            _undo.Pop();
            int level = _undo.Count;
            foreach (C child in Everyone()) while (child.EditLevel > level) child.AcceptChanges();
        }

        private IEnumerable<C> Everyone() { return this.Concat(DeletedList).ToList(); }

        #endregion

        #region Clone, save, data portal

        public virtual T Clone() { return Utilities.DeepCopy((T)this); }
        object ICloneable.Clone() { return Clone(); }

        public virtual T Save()
        {
            if (_isChild) throw new NotSupportedException("A child collection can not be saved directly; save its parent.");
            if (!IsValid) throw new ValidationException("Collection is not valid and can not be saved.");
            return DataPortal.Update((T)this);
        }

        void IPortalTarget.MarkNewByPortal() { }
        void IPortalTarget.MarkOldByPortal() { }
        void IPortalTarget.UpdateByPortal() { DataPortal_Update(); }

        protected virtual void DataPortal_Create(object criteria) { throw NotImplemented("DataPortal_Create"); }
        protected virtual void DataPortal_Fetch(object criteria) { throw NotImplemented("DataPortal_Fetch"); }
        protected virtual void DataPortal_Update() { throw NotImplemented("DataPortal_Update"); }
        protected virtual void DataPortal_Delete(object criteria) { throw NotImplemented("DataPortal_Delete"); }
        protected virtual void DataPortal_OnDataPortalInvoke(DataPortalEventArgs e) { }
        protected virtual void DataPortal_OnDataPortalInvokeComplete(DataPortalEventArgs e) { }
        protected virtual void DataPortal_OnDataPortalException(DataPortalEventArgs e, Exception ex) { }

        private Exception NotImplemented(string method)
        {
            return new NotSupportedException(method + " is not implemented by " + GetType().FullName + ".");
        }

        [OnDeserialized]
        private void OnDeserializedHandler(StreamingContext context) { OnDeserialized(context); }
        protected virtual void OnDeserialized(StreamingContext context) { }

        #endregion
    }
}
