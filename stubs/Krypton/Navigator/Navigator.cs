// Stand-in for the Krypton Navigator, written for this project from its callers: the types and
// properties that UIPart names to set up a navigator and find a control's page. The project
// creates no navigator or page, so the settings are held only and nothing is drawn.
using System.Collections.Generic;
using System.Windows.Forms;
using ComponentFactory.Krypton.Toolkit;

namespace ComponentFactory.Krypton.Navigator
{
    public enum NavigatorMode
    {
        BarCheckButtonGroupInside,
    }

    public enum BarItemSizing
    {
        SameWidthAndHeight,
    }

    public enum ButtonDisplayLogic
    {
        None,
    }

    public enum CloseButtonAction
    {
        None,
    }

    public enum ButtonDisplay
    {
        Hide,
    }

    /// <summary>Settings of the bar that holds the page buttons.</summary>
    public class NavigatorBar
    {
        public VisualOrientation BarOrientation { get; set; }
        public BarItemSizing ItemSizing { get; set; }
    }

    /// <summary>Settings of the navigator's own buttons.</summary>
    public class NavigatorButton
    {
        public ButtonDisplayLogic ButtonDisplayLogic { get; set; }
        public CloseButtonAction CloseButtonAction { get; set; }
        public ButtonDisplay CloseButtonDisplay { get; set; }
    }

    /// <summary>Settings of the group frame around the pages.</summary>
    public class NavigatorGroup
    {
        public PaletteBorderStyle GroupBorderStyle { get; set; }
    }

    /// <summary>One page of a KryptonNavigator, a scrollable panel with a caption (its Text).</summary>
    public class KryptonPage : Panel
    {
    }

    /// <summary>A control that shows one of its pages at a time.</summary>
    public class KryptonNavigator : Control
    {
        public List<KryptonPage> Pages { get; } = new List<KryptonPage>();
        public NavigatorBar Bar { get; } = new NavigatorBar();
        public NavigatorButton Button { get; } = new NavigatorButton();
        public NavigatorGroup Group { get; } = new NavigatorGroup();
        public NavigatorMode NavigatorMode { get; set; }
        public bool AllowTabFocus { get; set; }
        public KryptonPage SelectedPage { get; set; }
    }
}
