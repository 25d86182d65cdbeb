// Stand-in for the Krypton Toolkit, written for this project from its callers: the palette and
// values property bags, the global palette, and the drawing helpers the controls share.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    #region Property bags

    /// <summary>
    /// Base of the bags whose values a control applies: holds what is set on it and tells its
    /// owning control, which applies the values where WinForms has the same thing.
    /// </summary>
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
    }

    /// <summary>A background's gradient settings; held only: the stand-in fills with one colour.</summary>
    public class PaletteBack
    {
        public Color Color2 { get; set; }
        public PaletteColorStyle ColorStyle { get; set; }
        public PaletteRectangleAlign ColorAlign { get; set; }
        public float ColorAngle { get; set; }
    }

    /// <summary>A border: colour, which sides, rounding and width.</summary>
    public class PaletteBorder : PaletteStorage
    {
        private Color _color1 = Color.Empty;
        private PaletteDrawBorders _drawBorders = PaletteDrawBorders.All;
        private int _width = -1;

        public PaletteBorder(Action owner) : base(owner) { }

        public Color Color1 { get => _color1; set => Set(ref _color1, value); }
        public PaletteDrawBorders DrawBorders { get => _drawBorders; set => Set(ref _drawBorders, value); }
        /// <summary>Held only: the stand-in draws square corners.</summary>
        public int Rounding { get; set; }
        /// <summary>Border width in pixels; -1 means 1.</summary>
        public int Width { get => _width; set => Set(ref _width, value); }

        internal int Thickness => _width < 0 ? 1 : _width;
    }

    /// <summary>The font of a control's text.</summary>
    public class PaletteContent : PaletteStorage
    {
        private Font _font;

        public PaletteContent(Action owner) : base(owner) { }

        public Font Font { get => _font; set => Set(ref _font, value); }
    }

    /// <summary>Border and text of a KryptonTextBox, common to its states or while it is active.</summary>
    public class PaletteTriple
    {
        public PaletteTriple(Action owner)
        {
            Border = new PaletteBorder(owner);
            Content = new PaletteContent(owner);
        }

        public PaletteBorder Border { get; }
        public PaletteContent Content { get; }
    }

    /// <summary>The look of the primary header of a KryptonHeaderGroup.</summary>
    public class PaletteHeaderPaddingRedirect
    {
        public PaletteHeaderPaddingRedirect(Action owner) { Border = new PaletteBorder(owner); }

        public PaletteBorder Border { get; }
    }

    /// <summary>The look of a KryptonHeaderGroup: its primary header.</summary>
    public class PaletteHeaderGroupRedirect
    {
        public PaletteHeaderGroupRedirect(Action owner) { HeaderPrimary = new PaletteHeaderPaddingRedirect(owner); }

        public PaletteHeaderPaddingRedirect HeaderPrimary { get; }
    }

    #endregion

    #region Values

    /// <summary>Text, extra text and image shown by a KryptonLabel, KryptonLinkLabel, KryptonButton or KryptonCheckBox.</summary>
    public class ContentValues : PaletteStorage
    {
        private string _text = string.Empty, _extraText = string.Empty;
        private Image _image;

        public ContentValues(Action owner) : base(owner) { }

        public string Text { get => _text; set => Set(ref _text, value ?? string.Empty); }
        public string ExtraText { get => _extraText; set => Set(ref _extraText, value ?? string.Empty); }
        public Image Image { get => _image; set => Set(ref _image, value); }
        /// <summary>Held only: the image is drawn as it is.</summary>
        public Color ImageTransparentColor { get; set; }

        /// <summary>Takes the owner's Text without telling the owner back.</summary>
        internal void SyncText(string text) => _text = text ?? string.Empty;
    }

    /// <summary>The images a KryptonButton shows in its checked states; held only.</summary>
    public class ButtonImageStates
    {
        public Image ImageCheckedNormal { get; set; }
        public Image ImageCheckedPressed { get; set; }
        public Image ImageCheckedTracking { get; set; }
    }

    /// <summary>The values of a KryptonButton.</summary>
    public class ButtonValues : ContentValues
    {
        public ButtonValues(Action owner) : base(owner) { }

        public ButtonImageStates ImageStates { get; } = new ButtonImageStates();
    }

    /// <summary>The heading, description and image of a header.</summary>
    public class HeaderValues : PaletteStorage
    {
        private string _heading = string.Empty, _description = string.Empty;
        private Image _image;

        public HeaderValues(Action owner) : base(owner) { }

        public string Heading { get => _heading; set => Set(ref _heading, value ?? string.Empty); }
        public string Description { get => _description; set => Set(ref _description, value ?? string.Empty); }
        public Image Image { get => _image; set => Set(ref _image, value); }
        /// <summary>Held only: the image is drawn as it is.</summary>
        public Color ImageTransparentColor { get; set; }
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
    public static class KryptonManager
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
                case PaletteBackStyle.PanelAlternate:
                case PaletteBackStyle.ControlRibbonTabContext: return SystemColors.ControlLight;
                case PaletteBackStyle.HeaderPrimary: return SystemColors.ActiveCaption;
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
        internal static void Content(Graphics g, Rectangle r, Image image, string text, Font font,
            string extra, Font extraFont, Color fore, bool mnemonic, bool enabled)
        {
            int x = r.X;
            if (image != null)
            {
                int y = r.Y + (r.Height - image.Height) / 2;
                if (enabled) g.DrawImage(image, new Rectangle(x, y, image.Width, image.Height));
                else ControlPaint.DrawImageDisabled(g, image, x, y, Color.Empty);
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

        /// <summary>Fills an area with one colour.</summary>
        internal static void Back(Graphics g, Rectangle r, Color color)
        {
            if (r.Width <= 0 || r.Height <= 0) return;
            using (var brush = new SolidBrush(color)) g.FillRectangle(brush, r);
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
