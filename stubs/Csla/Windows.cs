// Stand-in for CSLA .NET 3.x written for this project: BindingSourceRefresh (Csla.Windows).
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace Csla.Windows
{
    /// <summary>Makes bound controls read their value back after writing it, so values changed by the object show.</summary>
    public class BindingSourceRefresh : Component
    {
        private readonly List<BindingSource> _sources = new List<BindingSource>();

        public BindingSourceRefresh(IContainer container)
        {
            container?.Add(this);
        }

        public void SetReadValuesOnChange(BindingSource source, bool value)
        {
            if (source == null || value == _sources.Contains(source)) return;
            if (value) { _sources.Add(source); source.BindingComplete += Source_BindingComplete; }
            else { _sources.Remove(source); source.BindingComplete -= Source_BindingComplete; }
        }

        private static void Source_BindingComplete(object sender, BindingCompleteEventArgs e)
        {
            if (e.BindingCompleteState == BindingCompleteState.Success
                && e.BindingCompleteContext == BindingCompleteContext.DataSourceUpdate)
                e.Binding.ReadValue();
        }
    }
}
