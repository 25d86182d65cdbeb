// Stand-in for the Krypton Toolkit, written for this project from its callers: button specs, the
// small buttons that a header or form shows beside its text, and their collections.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;

namespace ComponentFactory.Krypton.Toolkit
{
    /// <summary>A button shown by its owner; raises Click with itself as sender.</summary>
    [ToolboxItem(false)]
    public abstract class ButtonSpec : Component
    {
        private string _text = string.Empty, _extraText = string.Empty, _uniqueName;
        private Image _image;
        private PaletteButtonSpecStyle _type = PaletteButtonSpecStyle.Generic;
        private PaletteButtonStyle _style = PaletteButtonStyle.Inherit;
        private PaletteRelativeEdgeAlign _edge = PaletteRelativeEdgeAlign.Inherit;
        private bool _visible = true, _enabled = true;

        protected ButtonSpec() { _uniqueName = Guid.NewGuid().ToString("N").ToUpperInvariant(); }

        public string Text { get => _text; set => Set(ref _text, value ?? string.Empty); }
        public string ExtraText { get => _extraText; set => Set(ref _extraText, value ?? string.Empty); }
        public Image Image { get => _image; set => Set(ref _image, value); }
        public PaletteButtonSpecStyle Type { get => _type; set => Set(ref _type, value); }
        public PaletteButtonStyle Style { get => _style; set => Set(ref _style, value); }
        public PaletteRelativeEdgeAlign Edge { get => _edge; set => Set(ref _edge, value); }
        public string UniqueName { get => _uniqueName; set => _uniqueName = value; }
        public bool Visible { get => _visible; set => Set(ref _visible, value); }
        public bool Enabled { get => _enabled; set => Set(ref _enabled, value); }

        public event EventHandler Click;

        /// <summary>Raised when a property that changes the look is set.</summary>
        internal event EventHandler Changed;

        public void PerformClick() => OnClick(EventArgs.Empty);

        protected virtual void OnClick(EventArgs e) => Click?.Invoke(this, e);

        /// <summary>The caption the owner shows: text and extra text, or a glyph for the built-in kinds.</summary>
        internal string Caption
        {
            get
            {
                string s = string.IsNullOrEmpty(_extraText) ? _text : (_text + " " + _extraText).Trim();
                if (s.Trim().Length > 0 || _image != null) return s;
                switch (_type)
                {
                    case PaletteButtonSpecStyle.Close:
                    case PaletteButtonSpecStyle.FormClose: return "x";
                    case PaletteButtonSpecStyle.Context:
                    case PaletteButtonSpecStyle.ArrowDown: return "v";
                    case PaletteButtonSpecStyle.ArrowUp: return "^";
                    case PaletteButtonSpecStyle.Next: return ">";
                    case PaletteButtonSpecStyle.Previous: return "<";
                    case PaletteButtonSpecStyle.ArrowLeft: return "|<";
                    case PaletteButtonSpecStyle.ArrowRight: return ">|";
                    case PaletteButtonSpecStyle.FormMin: return "_";
                    case PaletteButtonSpecStyle.FormMax: return "[]";
                    default: return s;
                }
            }
        }

        internal bool AtNearEdge => _edge == PaletteRelativeEdgeAlign.Near;

        private void Set<T>(ref T field, T value)
        {
            if (Equals(field, value)) return;
            field = value;
            Changed?.Invoke(this, EventArgs.Empty);
        }

        public override string ToString() => _uniqueName;
    }

    /// <summary>A button spec for any owner.</summary>
    public class ButtonSpecAny : ButtonSpec
    {
    }

    /// <summary>A button spec shown on the primary header of a KryptonHeaderGroup.</summary>
    public class ButtonSpecHeaderGroup : ButtonSpecAny
    {
    }

    /// <summary>A list of button specs that tells its owner when it changes.</summary>
    public class ButtonSpecCollection<T> : Collection<T> where T : ButtonSpec
    {
        internal Action Owner;

        public void AddRange(T[] specs)
        {
            if (specs == null) return;
            foreach (T spec in specs) Items.Add(spec);
            Owner?.Invoke();
        }

        protected override void InsertItem(int index, T item) { base.InsertItem(index, item); Owner?.Invoke(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Owner?.Invoke(); }
        protected override void SetItem(int index, T item) { base.SetItem(index, item); Owner?.Invoke(); }
        protected override void ClearItems() { base.ClearItems(); Owner?.Invoke(); }
    }

    /// <summary>The button specs of a KryptonHeaderGroup.</summary>
    public class HeaderGroupButtonSpecCollection : ButtonSpecCollection<ButtonSpecHeaderGroup>
    {
    }

    /// <summary>The button specs of a KryptonForm.</summary>
    public class FormButtonSpecCollection : ButtonSpecCollection<ButtonSpecAny>
    {
    }
}
