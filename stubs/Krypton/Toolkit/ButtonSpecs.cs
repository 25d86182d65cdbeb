// Stand-in for the Krypton Toolkit, written for this project from its callers: button specs, the
// small buttons that a header or form shows beside its text, and their collections.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;

namespace ComponentFactory.Krypton.Toolkit
{
    /// <summary>A button shown by its owner; raises Click with itself as sender.</summary>
    public class ButtonSpecAny : Component
    {
        private string _text = string.Empty, _extraText = string.Empty;
        private Image _image;
        private PaletteButtonSpecStyle _type = PaletteButtonSpecStyle.Generic;
        private bool _visible = true;

        public string Text { get => _text; set => Set(ref _text, value ?? string.Empty); }
        public string ExtraText { get => _extraText; set => Set(ref _extraText, value ?? string.Empty); }
        public Image Image { get => _image; set => Set(ref _image, value); }
        public PaletteButtonSpecStyle Type { get => _type; set => Set(ref _type, value); }
        /// <summary>Held only.</summary>
        public PaletteButtonStyle Style { get; set; }
        /// <summary>Held only: every spec sits at the far end.</summary>
        public PaletteRelativeEdgeAlign Edge { get; set; }
        public string UniqueName { get; set; }
        public bool Visible { get => _visible; set => Set(ref _visible, value); }

        public event EventHandler Click;

        /// <summary>Raised when a property that changes the look is set.</summary>
        internal event EventHandler Changed;

        /// <summary>Raises Click; the owner's button calls it when it is clicked.</summary>
        public void PerformClick() => Click?.Invoke(this, EventArgs.Empty);

        /// <summary>The caption the owner shows: text and extra text, or a glyph for the built-in kinds.</summary>
        internal string Caption
        {
            get
            {
                string s = string.IsNullOrEmpty(_extraText) ? _text : (_text + " " + _extraText).Trim();
                if (s.Trim().Length > 0 || _image != null) return s;
                switch (_type)
                {
                    case PaletteButtonSpecStyle.Close: return "x";
                    case PaletteButtonSpecStyle.Context: return "v";
                    case PaletteButtonSpecStyle.Next: return ">";
                    case PaletteButtonSpecStyle.Previous: return "<";
                    case PaletteButtonSpecStyle.ArrowLeft: return "|<";
                    case PaletteButtonSpecStyle.ArrowRight: return ">|";
                    case PaletteButtonSpecStyle.FormMin: return "_";
                    default: return s;
                }
            }
        }

        private void Set<T>(ref T field, T value)
        {
            if (Equals(field, value)) return;
            field = value;
            Changed?.Invoke(this, EventArgs.Empty);
        }
    }

    /// <summary>A button spec shown on the primary header of a KryptonHeaderGroup.</summary>
    public class ButtonSpecHeaderGroup : ButtonSpecAny
    {
    }

    /// <summary>A list of button specs that tells its owner when specs are added.</summary>
    public class ButtonSpecCollection<T> : Collection<T> where T : ButtonSpecAny
    {
        internal Action Owner;

        public void AddRange(T[] specs)
        {
            if (specs == null) return;
            foreach (T spec in specs) Items.Add(spec);
            Owner?.Invoke();
        }
    }
}
