// Stand-in for the Krypton Toolkit, written for this project from its callers: the enumerations.
// Only the values that the project's designers and code name are here, plus the few the stand-in
// uses itself (the default button glyph and label style, the palette's header and link styles,
// all border sides); their order and values are this stand-in's own. A property held only starts
// at the first value of its enumeration.
using System;

namespace ComponentFactory.Krypton.Toolkit
{
    /// <summary>Which palette a control draws with. The stand-in has one palette, so the value is only held.</summary>
    public enum PaletteMode
    {
        ProfessionalOffice2003,
    }

    /// <summary>The background looks a palette knows.</summary>
    public enum PaletteBackStyle
    {
        ButtonStandalone,
        ControlRibbonTabContext,
        PanelClient,
        PanelAlternate,
        PanelLayoutPanelTransparent,
        HeaderPrimary,
        HeaderSecondary,
    }

    /// <summary>The border looks a palette knows; held only.</summary>
    public enum PaletteBorderStyle
    {
        HeaderForm,
    }

    /// <summary>The text looks a palette knows.</summary>
    public enum PaletteContentStyle
    {
        ButtonStandalone,
        ButtonList,
        ButtonMDICaption,
        LabelNormalControl,
        HeaderPrimary,
        HeaderSecondary,
    }

    /// <summary>The state a palette value is asked for.</summary>
    public enum PaletteState
    {
        Normal,
        Disabled,
        LinkNotVisitedOverride,
    }

    /// <summary>How two colours fill an area; held only (one designer casts 12): the stand-in fills with one colour.</summary>
    public enum PaletteColorStyle
    {
        HalfCut,
        EarlyOneNote,
        RadialPath,
    }

    /// <summary>What a gradient is aligned to; held only.</summary>
    public enum PaletteRectangleAlign
    {
        Control,
    }

    /// <summary>Which sides of a border are drawn.</summary>
    [Flags]
    public enum PaletteDrawBorders
    {
        Top = 1,
        Bottom = 2,
        Left = 4,
        Right = 8,
        All = Top | Bottom | Left | Right,
    }

    /// <summary>Which end of a header a button spec sits at; held only: the stand-in puts every spec at the far (right) end.</summary>
    public enum PaletteRelativeEdgeAlign
    {
        Far,
    }

    /// <summary>The built-in kinds of button spec; each draws a small glyph when it has no text or image.</summary>
    public enum PaletteButtonSpecStyle
    {
        Generic,
        Close,
        Context,
        Next,
        Previous,
        ArrowLeft,
        ArrowRight,
        FormMin,
    }

    /// <summary>The look of a button; held only.</summary>
    public enum PaletteButtonStyle
    {
        Cluster,
    }

    /// <summary>The text looks of a KryptonLabel.</summary>
    public enum LabelStyle
    {
        NormalControl,
        TitleControl,
        BoldPanel,
    }

    /// <summary>Which side of its owner a bar lies on; held only.</summary>
    public enum VisualOrientation
    {
        Bottom,
    }
}
