// Stand-in for CSLA .NET 3.x written for this project: BindingSourceRefresh (Csla.Windows).
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace Csla.Windows
{
    /// <summary>Makes bound controls read their value back after writing it, so values changed by the object show.</summary>
    [ProvideProperty("ReadValuesOnChange", typeof(BindingSource))]
    public class BindingSourceRefresh : Component, IExtenderProvider
    {
        private readonly Dictionary<BindingSource, bool> _sources = new Dictionary<BindingSource, bool>();

        public BindingSourceRefresh() { }

        public BindingSourceRefresh(IContainer container) : this()
        {
            container?.Add(this);
        }

        public bool CanExtend(object extendee) { return extendee is BindingSource; }

        [Category("Csla")]
        public bool GetReadValuesOnChange(BindingSource source)
        {
            bool value;
            return source != null && _sources.TryGetValue(source, out value) && value;
        }

        public void SetReadValuesOnChange(BindingSource source, bool value)
        {
            if (source == null) return;
            bool old = GetReadValuesOnChange(source);
            _sources[source] = value;
            if (value && !old) source.BindingComplete += Source_BindingComplete;
            else if (!value && old) source.BindingComplete -= Source_BindingComplete;
        }

        private static void Source_BindingComplete(object sender, BindingCompleteEventArgs e)
        {
            if (e.BindingCompleteState == BindingCompleteState.Success
                && e.BindingCompleteContext == BindingCompleteContext.DataSourceUpdate)
                e.Binding.ReadValue();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                foreach (var pair in _sources) if (pair.Value) pair.Key.BindingComplete -= Source_BindingComplete;
                _sources.Clear();
            }
            base.Dispose(disposing);
        }
    }
}
