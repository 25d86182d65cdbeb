// Stand-in for the Krypton Toolkit, written for this project from its callers: the enumerations.
// Only the members that the project's designers and code name are here (plus a few that the
// stand-in uses itself); their order and values are this stand-in's own.
using System;

namespace ComponentFactory.Krypton.Toolkit
{
    /// <summary>Which palette a control draws with. The stand-in has one palette, so the value is only held.</summary>
    public enum PaletteMode
    {
        Global,
        ProfessionalSystem,
        ProfessionalOffice2003,
        Office2007Blue,
        Office2007Silver,
        Office2007Black,
        Custom,
    }

    /// <summary>The background looks a palette knows.</summary>
    public enum PaletteBackStyle
    {
        ButtonStandalone,
        ButtonCluster,
        ControlClient,
        ControlAlternate,
        ControlRibbon,
        ControlRibbonTabContext,
        PanelClient,
        PanelAlternate,
        PanelLayoutPanelTransparent,
        HeaderPrimary,
        HeaderSecondary,
        HeaderForm,
        InputControlStandalone,
    }

    /// <summary>The border looks a palette knows.</summary>
    public enum PaletteBorderStyle
    {
        ButtonStandalone,
        ControlClient,
        HeaderPrimary,
        HeaderSecondary,
        HeaderForm,
        InputControlStandalone,
    }

    /// <summary>The text looks a palette knows.</summary>
    public enum PaletteContentStyle
    {
        ButtonStandalone,
        ButtonList,
        ButtonMDICaption,
        LabelNormalControl,
        LabelTitleControl,
        HeaderPrimary,
        HeaderSecondary,
        InputControlStandalone,
    }

    /// <summary>The state a palette value is asked for.</summary>
    public enum PaletteState
    {
        Normal,
        Disabled,
        Tracking,
        Pressed,
        CheckedNormal,
        LinkNotVisitedOverride,
        LinkVisitedOverride,
        FocusOverride,
    }

    /// <summary>
    /// How two colours fill an area. Solid uses the first colour; every other value, named or
    /// not (one designer casts 12), fills a linear gradient from the first colour to the second.
    /// </summary>
    public enum PaletteColorStyle
    {
        Inherit = -1,
        Solid = 0,
        Linear = 1,
        HalfCut = 2,
        EarlyOneNote = 3,
        RadialPath = 4,
    }

    /// <summary>What a gradient is aligned to; held only.</summary>
    public enum PaletteRectangleAlign
    {
        Inherit,
        Local,
        Control,
        Form,
    }

    /// <summary>Which sides of a border are drawn.</summary>
    [Flags]
    public enum PaletteDrawBorders
    {
        None = 0,
        Top = 1,
        Bottom = 2,
        Left = 4,
        Right = 8,
        TopBottom = Top | Bottom,
        LeftRight = Left | Right,
        All = Top | Bottom | Left | Right,
    }

    /// <summary>Which end of a header a button spec sits at; Inherit is the far (right) end.</summary>
    public enum PaletteRelativeEdgeAlign
    {
        Inherit,
        Near,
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
        ArrowUp,
        ArrowDown,
        FormClose,
        FormMin,
        FormMax,
    }

    /// <summary>The look of a button; held only.</summary>
    public enum PaletteButtonStyle
    {
        Inherit,
        Standalone,
        Alternate,
        LowProfile,
        ButtonSpec,
        Cluster,
    }

    /// <summary>The text looks of a KryptonLabel.</summary>
    public enum LabelStyle
    {
        NormalControl,
        BoldControl,
        ItalicControl,
        TitleControl,
        NormalPanel,
        BoldPanel,
        ItalicPanel,
        TitlePanel,
    }

    /// <summary>Which side of its owner a bar or header lies on.</summary>
    public enum VisualOrientation
    {
        Top,
        Bottom,
        Left,
        Right,
    }
}
