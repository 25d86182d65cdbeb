// Stand-in for CSLA .NET 3.x written for this project: editable business object with n-level undo.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using Csla.Core;
using Csla.Validation;

namespace Csla
{
    [Serializable]
    public abstract class BusinessBase<T> : IEditableBusinessObject, IPortalTarget, IEditableObject,
        INotifyPropertyChanged, IDataErrorInfo
        where T : BusinessBase<T>
    {
        private bool _isNew = true;
        private bool _isDirty = true;
        private bool _isDeleted;
        [NotUndoable] private bool _isChild;
        [NotUndoable] private bool _bindingEdit;
        [NotUndoable] private Stack<byte[]> _undo = new Stack<byte[]>();
        [NotUndoable] private ValidationRules _validationRules;

        [field: NonSerialized]
        public event PropertyChangedEventHandler PropertyChanged;

        protected BusinessBase() { }

        #region State

        public bool IsNew { get { return _isNew; } }
        public bool IsDeleted { get { return _isDeleted; } }
        public virtual bool IsDirty { get { return _isDirty; } }
        public virtual bool IsValid { get { return ValidationRules.IsValid; } }
        public bool IsSavable { get { return IsDirty && IsValid; } }

        public BrokenRulesCollection BrokenRulesCollection { get { return ValidationRules.GetBrokenRules(); } }

        protected void MarkNew() { _isNew = true; _isDeleted = false; MarkDirty(); }
        protected void MarkOld() { _isNew = false; MarkClean(); }
        protected void MarkDirty() { MarkDirty(false); }
        private void MarkDirty(bool suppressEvent)
        {
            _isDirty = true;
            if (!suppressEvent) OnPropertyChanged(string.Empty);
        }
        protected void MarkClean() { _isDirty = false; OnPropertyChanged(string.Empty); }
        protected void MarkAsChild() { _isChild = true; }

        #endregion

        #region Properties, identity

        /// <summary>
        /// Both this method and CanWriteProperty always return true here, ignoring throwOnFalse and
        /// any authorization rules. CSLA checks the property's authorization rules instead and,
        /// when throwOnFalse is set, throws a security exception for a denied property.
        /// </summary>
        public bool CanReadProperty(string propertyName, bool throwOnFalse) { return true; }
        public bool CanWriteProperty(string propertyName, bool throwOnFalse) { return true; }

        /// <summary>Marks the object dirty, re-checks the property's rules and raises PropertyChanged.</summary>
        protected void PropertyHasChanged(string propertyName)
        {
            MarkDirty(true);
            foreach (var name in ValidationRules.CheckProperty(propertyName)) OnPropertyChanged(name);
        }

        private void OnPropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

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

        #endregion

        #region Rules

        /// <summary>Created on first use; AddBusinessRules runs once per instance (again after deserialization).</summary>
        protected ValidationRules ValidationRules
        {
            get
            {
                if (_validationRules == null) _validationRules = new ValidationRules(this);
                else if (_validationRules.IsAttached) return _validationRules;
                else _validationRules.Attach(this);
                AddBusinessRules();
                AddAuthorizationRules();
                return _validationRules;
            }
        }

        protected virtual void AddBusinessRules() { }
        protected virtual void AddAuthorizationRules() { }

        string IDataErrorInfo.Error
        {
            get { return IsValid ? string.Empty : string.Join(Environment.NewLine, BrokenRulesCollection.Select(r => r.Description)); }
        }

        string IDataErrorInfo.this[string columnName]
        {
            get
            {
                var rule = ValidationRules.GetBrokenRules().FirstOrDefault(r => r.Property == columnName);
                return rule == null ? string.Empty : rule.Description;
            }
        }

        #endregion

        #region N-level undo

        public void BeginEdit() { _undo.Push(Utilities.TakeSnapshot(this, ValidationRules.BrokenList)); }

        public void CancelEdit()
        {
            _bindingEdit = false;
            if (_undo.Count == 0) return;
            ValidationRules.BrokenList = (List<BrokenRule>)Utilities.RestoreSnapshot(this, _undo.Pop());
            OnPropertyChanged(string.Empty);
        }

        public void ApplyEdit()
        {
            _bindingEdit = false;
            if (_undo.Count > 0) _undo.Pop();
        }

        void IEditableObject.BeginEdit()
        {
            if (_bindingEdit) return;
            _bindingEdit = true;
            BeginEdit();
        }

        void IEditableObject.EndEdit() { if (_bindingEdit) ApplyEdit(); }
        void IEditableObject.CancelEdit() { if (_bindingEdit) CancelEdit(); }

        void IEditableBusinessObject.DeleteChild()
        {
            if (!_isChild) throw new NotSupportedException("Only a child object can be deleted through its collection.");
            _isDeleted = true;
            MarkDirty();
        }

        #endregion

        #region Clone, save, data portal

        public T Clone() { return Utilities.DeepCopy((T)this); }

        /// <summary>
        /// This Save has no edit-level check, so it saves while a BeginEdit is still open, and it
        /// requires IsValid even of a deleted object. CSLA refuses to save an object that is still
        /// being edited and lets a deleted object through without the validity check.
        /// </summary>
        public virtual T Save()
        {
            if (_isChild) throw new NotSupportedException("A child object can not be saved directly; save its parent.");
            if (!IsValid)
                throw new ValidationException("Object is not valid and can not be saved: " + BrokenRulesCollection);
            if (!IsDirty) return (T)this;
            return DataPortal.Update((T)this);
        }

        void IPortalTarget.MarkNewByPortal() { MarkNew(); }
        void IPortalTarget.MarkOldByPortal() { MarkOld(); }
        /// <summary>
        /// A deleted object is still inserted or updated here. The CSLA data portal instead calls
        /// DataPortal_DeleteSelf for a deleted object that is not new, and then marks it new.
        /// </summary>
        void IPortalTarget.UpdateByPortal()
        {
            if (_isNew) DataPortal_Insert();
            else DataPortal_Update();
            MarkOld();
        }

        protected virtual void DataPortal_Insert() { throw NotImplemented("DataPortal_Insert"); }
        protected virtual void DataPortal_Update() { throw NotImplemented("DataPortal_Update"); }
        protected virtual void DataPortal_DeleteSelf() { throw NotImplemented("DataPortal_DeleteSelf"); }

        private Exception NotImplemented(string method)
        {
            return new NotSupportedException(method + " is not implemented by " + GetType().FullName + ".");
        }

        #endregion
    }
}
