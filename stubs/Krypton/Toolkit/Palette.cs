// Stand-in for the Krypton Toolkit, written for this project from its callers: the palette and
// values property bags, the global palette, and the drawing helpers the controls share.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    #region Property bags

    /// <summary>
    /// Base of every bag: holds what is set on it and tells its owning control, which applies
    /// the values where WinForms has the same thing.
    /// </summary>
    [TypeConverter(typeof(ExpandableObjectConverter))]
    public abstract class PaletteStorage
    {
        internal Action Owner;

        protected PaletteStorage(Action owner) { Owner = owner; }

        protected void Set<T>(ref T field, T value)
        {
            if (EqualityComparer<T>.Default.Equals(field, value)) return;
            field = value;
            Owner?.Invoke();
        }

        public override string ToString() => string.Empty;
    }

    /// <summary>A background: one or two colours and how they blend.</summary>
    public class PaletteBack : PaletteStorage
    {
        private Color _color1 = Color.Empty, _color2 = Color.Empty;
        private PaletteColorStyle _colorStyle = PaletteColorStyle.Inherit;
        private PaletteRectangleAlign _colorAlign = PaletteRectangleAlign.Inherit;
        private float _colorAngle = -1f;

        public PaletteBack(Action owner) : base(owner) { }

        public Color Color1 { get => _color1; set => Set(ref _color1, value); }
        public Color Color2 { get => _color2; set => Set(ref _color2, value); }
        public PaletteColorStyle ColorStyle { get => _colorStyle; set => Set(ref _colorStyle, value); }
        public PaletteRectangleAlign ColorAlign { get => _colorAlign; set => Set(ref _colorAlign, value); }
        public float ColorAngle { get => _colorAngle; set => Set(ref _colorAngle, value); }

        internal bool IsSet => !_color1.IsEmpty;
    }

    /// <summary>The look that a KryptonBorderEdge draws.</summary>
    public class PaletteBorderEdgeRedirect : PaletteBack
    {
        public PaletteBorderEdgeRedirect(Action owner) : base(owner) { }
    }

    /// <summary>A border: colours, which sides, rounding and width.</summary>
    public class PaletteBorder : PaletteBack
    {
        private PaletteDrawBorders _drawBorders = PaletteDrawBorders.All;
        private int _rounding = -1, _width = -1;

        public PaletteBorder(Action owner) : base(owner) { }

        public PaletteDrawBorders DrawBorders { get => _drawBorders; set => Set(ref _drawBorders, value); }
        /// <summary>Held only: the stand-in draws square corners.</summary>
        public int Rounding { get => _rounding; set => Set(ref _rounding, value); }
        /// <summary>Border width in pixels; -1 means 1.</summary>
        public int Width { get => _width; set => Set(ref _width, value); }

        internal int Thickness => _width < 0 ? 1 : _width;
    }

    /// <summary>The font and colour of one kind of text.</summary>
    public class PaletteContentText : PaletteStorage
    {
        private Font _font;
        private Color _color1 = Color.Empty;

        public PaletteContentText(Action owner) : base(owner) { }

        public Font Font { get => _font; set => Set(ref _font, value); }
        public Color Color1 { get => _color1; set => Set(ref _color1, value); }
    }

    /// <summary>The text of a control: its own font and colour, or those of its short and long texts.</summary>
    public class PaletteContent : PaletteStorage
    {
        private Font _font;
        private Color _color1 = Color.Empty;

        public PaletteContent(Action owner) : base(owner)
        {
            ShortText = new PaletteContentText(owner);
            LongText = new PaletteContentText(owner);
        }

        public Font Font { get => _font; set => Set(ref _font, value); }
        public Color Color1 { get => _color1; set => Set(ref _color1, value); }
        public PaletteContentText ShortText { get; }
        public PaletteContentText LongText { get; }

        internal Font EffectiveFont => _font ?? ShortText.Font;
        internal Color EffectiveColor => _color1.IsEmpty ? ShortText.Color1 : _color1;
    }

    /// <summary>Background, border and text of a control in one state.</summary>
    public class PaletteTriple : PaletteStorage
    {
        public PaletteTriple(Action owner) : base(owner)
        {
            Back = new PaletteBack(owner);
            Border = new PaletteBorder(owner);
            Content = new PaletteContent(owner);
        }

        public PaletteBack Back { get; }
        public PaletteBorder Border { get; }
        public PaletteContent Content { get; }
    }

    /// <summary>The look of a KryptonTextBox in one state (StateActive, StateNormal, StateDisabled).</summary>
    public class PaletteInputControlTripleStates : PaletteTriple
    {
        public PaletteInputControlTripleStates(Action owner) : base(owner) { }
    }

    /// <summary>The look of a KryptonTextBox common to all its states.</summary>
    public class PaletteInputControlTripleRedirect : PaletteInputControlTripleStates
    {
        public PaletteInputControlTripleRedirect(Action owner) : base(owner) { }
    }

    /// <summary>The look of one header of a KryptonHeaderGroup.</summary>
    public class PaletteHeaderPaddingRedirect : PaletteTriple
    {
        public PaletteHeaderPaddingRedirect(Action owner) : base(owner) { }
    }

    /// <summary>The look of a KryptonHeaderGroup: its frame and its two headers.</summary>
    public class PaletteHeaderGroupRedirect : PaletteStorage
    {
        public PaletteHeaderGroupRedirect(Action owner) : base(owner)
        {
            Back = new PaletteBack(owner);
            Border = new PaletteBorder(owner);
            HeaderPrimary = new PaletteHeaderPaddingRedirect(owner);
            HeaderSecondary = new PaletteHeaderPaddingRedirect(owner);
        }

        public PaletteBack Back { get; }
        public PaletteBorder Border { get; }
        public PaletteHeaderPaddingRedirect HeaderPrimary { get; }
        public PaletteHeaderPaddingRedirect HeaderSecondary { get; }
    }

    #endregion

    #region Values

    /// <summary>Text, extra text and image shown by a control.</summary>
    public class ContentValues : PaletteStorage
    {
        private string _text = string.Empty, _extraText = string.Empty;
        private Image _image;
        private Color _imageTransparentColor = Color.Empty;

        public ContentValues(Action owner) : base(owner) { }

        public string Text { get => _text; set => Set(ref _text, value ?? string.Empty); }
        public string ExtraText { get => _extraText; set => Set(ref _extraText, value ?? string.Empty); }
        public Image Image { get => _image; set => Set(ref _image, value); }
        public Color ImageTransparentColor { get => _imageTransparentColor; set => Set(ref _imageTransparentColor, value); }

        /// <summary>Takes the owner's Text without telling the owner back.</summary>
        internal void SyncText(string text) => _text = text ?? string.Empty;
    }

    /// <summary>The values of a KryptonLabel, KryptonLinkLabel, KryptonCheckBox or KryptonRadioButton.</summary>
    public class LabelValues : ContentValues
    {
        public LabelValues(Action owner) : base(owner) { }
    }

    /// <summary>The images a KryptonButton shows in its checked states; held only.</summary>
    public class ButtonImageStates : PaletteStorage
    {
        private Image _checkedNormal, _checkedPressed, _checkedTracking;

        public ButtonImageStates(Action owner) : base(owner) { }

        public Image ImageCheckedNormal { get => _checkedNormal; set => Set(ref _checkedNormal, value); }
        public Image ImageCheckedPressed { get => _checkedPressed; set => Set(ref _checkedPressed, value); }
        public Image ImageCheckedTracking { get => _checkedTracking; set => Set(ref _checkedTracking, value); }
    }

    /// <summary>The values of a KryptonButton.</summary>
    public class ButtonValues : ContentValues
    {
        public ButtonValues(Action owner) : base(owner) { ImageStates = new ButtonImageStates(owner); }

        public ButtonImageStates ImageStates { get; }
    }

    /// <summary>The heading, description and image of a header.</summary>
    public class HeaderValues : PaletteStorage
    {
        private string _heading = string.Empty, _description = string.Empty;
        private Image _image;
        private Color _imageTransparentColor = Color.Empty;

        public HeaderValues(Action owner) : base(owner) { }

        public string Heading { get => _heading; set => Set(ref _heading, value ?? string.Empty); }
        public string Description { get => _description; set => Set(ref _description, value ?? string.Empty); }
        public Image Image { get => _image; set => Set(ref _image, value); }
        public Color ImageTransparentColor { get => _imageTransparentColor; set => Set(ref _imageTransparentColor, value); }
    }

    /// <summary>The values of the primary (top) header of a KryptonHeaderGroup.</summary>
    public class HeaderGroupValuesPrimary : HeaderValues
    {
        public HeaderGroupValuesPrimary(Action owner) : base(owner) { }
    }

    /// <summary>The values of the secondary (bottom) header of a KryptonHeaderGroup.</summary>
    public class HeaderGroupValuesSecondary : HeaderValues
    {
        public HeaderGroupValuesSecondary(Action owner) : base(owner) { }
    }

    #endregion

    #region Global palette

    /// <summary>The colours a palette gives for a style and state.</summary>
    public interface IPalette
    {
        Color GetBackColor1(PaletteBackStyle style, PaletteState state);
        Color GetContentShortTextColor1(PaletteContentStyle style, PaletteState state);
        Color GetContentLongTextColor1(PaletteContentStyle style, PaletteState state);
    }

    /// <summary>Gives access to the palette that every control draws with.</summary>
    public class KryptonManager : Component
    {
        private static readonly IPalette _palette = new SystemPalette();

        /// <summary>The stand-in's one palette, built on the system colours.</summary>
        public static IPalette CurrentGlobalPalette => _palette;
    }

    /// <summary>A palette made of the system colours.</summary>
    internal sealed class SystemPalette : IPalette
    {
        public Color GetBackColor1(PaletteBackStyle style, PaletteState state)
        {
            if (state == PaletteState.Disabled) return SystemColors.Control;
            switch (style)
            {
                case PaletteBackStyle.PanelLayoutPanelTransparent: return Color.Transparent;
                case PaletteBackStyle.InputControlStandalone: return SystemColors.Window;
                case PaletteBackStyle.PanelAlternate:
                case PaletteBackStyle.ControlAlternate:
                case PaletteBackStyle.ControlRibbonTabContext: return SystemColors.ControlLight;
                case PaletteBackStyle.HeaderPrimary:
                case PaletteBackStyle.HeaderForm: return SystemColors.ActiveCaption;
                case PaletteBackStyle.HeaderSecondary: return SystemColors.InactiveCaption;
                default: return SystemColors.Control;
            }
        }

        public Color GetContentShortTextColor1(PaletteContentStyle style, PaletteState state)
        {
            switch (state)
            {
                case PaletteState.Disabled: return SystemColors.GrayText;
                case PaletteState.LinkNotVisitedOverride: return Color.Blue;
                case PaletteState.LinkVisitedOverride: return Color.Purple;
            }
            switch (style)
            {
                case PaletteContentStyle.HeaderPrimary: return SystemColors.ActiveCaptionText;
                case PaletteContentStyle.HeaderSecondary: return SystemColors.InactiveCaptionText;
                default: return SystemColors.ControlText;
            }
        }

        public Color GetContentLongTextColor1(PaletteContentStyle style, PaletteState state) =>
            GetContentShortTextColor1(style, state);

        internal static Color BorderColor => SystemColors.ControlDark;
    }

    #endregion

    #region Drawing helpers

    internal static class Render
    {
        internal const int Gap = 3;

        private static TextFormatFlags Flags(bool mnemonic) =>
            TextFormatFlags.SingleLine | TextFormatFlags.VerticalCenter | TextFormatFlags.NoPadding |
            TextFormatFlags.EndEllipsis | (mnemonic ? 0 : TextFormatFlags.NoPrefix);

        /// <summary>Size of an image followed by a text and an extra text.</summary>
        internal static Size Measure(Image image, string text, Font font, string extra, Font extraFont, bool mnemonic)
        {
            int w = 0, h = font.Height;
            if (image != null) { w = image.Width; h = Math.Max(h, image.Height); }
            foreach (var (s, f) in new[] { (text, font), (extra, extraFont) })
            {
                if (string.IsNullOrEmpty(s)) continue;
                Size sz = TextRenderer.MeasureText(s, f, Size.Empty, Flags(mnemonic));
                w += (w > 0 ? Gap : 0) + sz.Width;
                h = Math.Max(h, sz.Height);
            }
            return new Size(w, h);
        }

        /// <summary>Draws an image followed by a text and an extra text, left aligned and vertically centred.</summary>
        internal static void Content(Graphics g, Rectangle r, Image image, Color transparent, string text, Font font,
            string extra, Font extraFont, Color fore, bool mnemonic, bool enabled)
        {
            int x = r.X;
            if (image != null)
            {
                Image(g, image, new Rectangle(x, r.Y + (r.Height - image.Height) / 2, image.Width, image.Height), transparent, enabled);
                x += image.Width + Gap;
            }
            Color color = enabled ? fore : SystemColors.GrayText;
            foreach (var (s, f) in new[] { (text, font), (extra, extraFont) })
            {
                if (string.IsNullOrEmpty(s) || x >= r.Right) continue;
                Size sz = TextRenderer.MeasureText(s, f, Size.Empty, Flags(mnemonic));
                TextRenderer.DrawText(g, s, f, new Rectangle(x, r.Y, r.Right - x, r.Height), color, Flags(mnemonic));
                x += sz.Width + Gap;
            }
        }

        internal static void Image(Graphics g, Image image, Rectangle r, Color transparent, bool enabled)
        {
            if (!enabled)
            {
                ControlPaint.DrawImageDisabled(g, image, r.X, r.Y, Color.Empty);
            }
            else if (transparent.IsEmpty || transparent.A == 0)
            {
                g.DrawImage(image, r);
            }
            else
            {
                using (var attributes = new ImageAttributes())
                {
                    attributes.SetColorKey(transparent, transparent);
                    g.DrawImage(image, r, 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, attributes);
                }
            }
        }

        /// <summary>Fills an area with one colour, or with a gradient to the second colour.</summary>
        internal static void Back(Graphics g, Rectangle r, Color c1, Color c2, PaletteColorStyle style, float angle)
        {
            if (r.Width <= 0 || r.Height <= 0 || c1.IsEmpty) return;
            if (c2.IsEmpty || style == PaletteColorStyle.Solid || style == PaletteColorStyle.Inherit)
            {
                using (var brush = new SolidBrush(c1)) g.FillRectangle(brush, r);
                return;
            }
            using (var brush = new LinearGradientBrush(r, c1, c2, angle < 0 ? 90f : angle))
                g.FillRectangle(brush, r);
        }

        /// <summary>Draws the chosen sides of a border inside a rectangle.</summary>
        internal static void Border(Graphics g, Rectangle r, Color color, int width, PaletteDrawBorders sides)
        {
            if (width <= 0 || r.Width <= 0 || r.Height <= 0) return;
            using (var brush = new SolidBrush(color))
            {
                if ((sides & PaletteDrawBorders.Top) != 0) g.FillRectangle(brush, r.X, r.Y, r.Width, width);
                if ((sides & PaletteDrawBorders.Bottom) != 0) g.FillRectangle(brush, r.X, r.Bottom - width, r.Width, width);
                if ((sides & PaletteDrawBorders.Left) != 0) g.FillRectangle(brush, r.X, r.Y, width, r.Height);
                if ((sides & PaletteDrawBorders.Right) != 0) g.FillRectangle(brush, r.Right - width, r.Y, width, r.Height);
            }
        }

        internal static Color Or(Color value, Color fallback) => value.IsEmpty ? fallback : value;
    }

    #endregion
}
