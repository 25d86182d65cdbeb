// Stand-in for the Krypton Navigator, written for this project from its callers: KryptonNavigator,
// a tab-like control that shows one of its pages at a time and a bar of check buttons to choose
// it, with KryptonPage, the page collection, the bar/button/group settings and their enums.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ComponentFactory.Krypton.Toolkit;

namespace ComponentFactory.Krypton.Navigator
{
    #region Enums

    /// <summary>How the navigator presents its pages; Panel hides the bar, the others show it.</summary>
    public enum NavigatorMode
    {
        BarTabGroup,
        BarTabOnly,
        BarCheckButtonGroupInside,
        BarCheckButtonOnly,
        Panel,
    }

    /// <summary>How the buttons of the bar are sized.</summary>
    public enum BarItemSizing
    {
        Individual,
        SameHeight,
        SameWidth,
        SameWidthAndHeight,
    }

    /// <summary>Which navigation buttons the navigator shows; held only.</summary>
    public enum ButtonDisplayLogic
    {
        None,
        Context,
        NextPrevious,
        ContextNextPrevious,
    }

    /// <summary>What the close button does; held only.</summary>
    public enum CloseButtonAction
    {
        None,
        RemovePage,
        RemovePageAndDispose,
        HidePage,
    }

    /// <summary>Whether a navigator button shows; held only.</summary>
    public enum ButtonDisplay
    {
        Logic,
        Hide,
        ShowDisabled,
        ShowEnabled,
    }

    #endregion

    #region Settings

    /// <summary>Settings of the bar that holds the page buttons.</summary>
    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class NavigatorBar
    {
        private readonly Action _owner;
        private VisualOrientation _orientation = VisualOrientation.Top;
        private BarItemSizing _itemSizing = BarItemSizing.Individual;

        internal NavigatorBar(Action owner) { _owner = owner; }

        public VisualOrientation BarOrientation { get => _orientation; set { _orientation = value; _owner(); } }
        public BarItemSizing ItemSizing { get => _itemSizing; set { _itemSizing = value; _owner(); } }

        public override string ToString() => string.Empty;
    }

    /// <summary>Settings of the navigator's own buttons; held only.</summary>
    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class NavigatorButton
    {
        public ButtonDisplayLogic ButtonDisplayLogic { get; set; } = ButtonDisplayLogic.Context;
        public CloseButtonAction CloseButtonAction { get; set; } = CloseButtonAction.RemovePageAndDispose;
        public ButtonDisplay CloseButtonDisplay { get; set; } = ButtonDisplay.Logic;

        public override string ToString() => string.Empty;
    }

    /// <summary>Settings of the group frame around the pages; held only.</summary>
    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class NavigatorGroup
    {
        public PaletteBorderStyle GroupBorderStyle { get; set; } = PaletteBorderStyle.ControlClient;

        public override string ToString() => string.Empty;
    }

    #endregion

    /// <summary>One page of a KryptonNavigator; its Text is the caption of its bar button.</summary>
    [ToolboxItem(false)]
    public class KryptonPage : Panel
    {
        public KryptonPage()
        {
            BackColor = KryptonManager.CurrentGlobalPalette.GetBackColor1(PaletteBackStyle.PanelClient, PaletteState.Normal);
        }

        [Browsable(true), EditorBrowsable(EditorBrowsableState.Always)]
        public override string Text
        {
            get => base.Text;
            set => base.Text = value;
        }
    }

    /// <summary>The pages of a KryptonNavigator, in bar order.</summary>
    public class KryptonPageCollection : Collection<KryptonPage>
    {
        internal Action<KryptonPage> Inserted;
        internal Action<KryptonPage> Removed;

        public void AddRange(KryptonPage[] pages)
        {
            if (pages == null) return;
            foreach (KryptonPage page in pages) Add(page);
        }

        protected override void InsertItem(int index, KryptonPage item)
        {
            if (item == null) throw new ArgumentNullException(nameof(item));
            base.InsertItem(index, item);
            Inserted?.Invoke(item);
        }

        protected override void RemoveItem(int index)
        {
            KryptonPage page = this[index];
            base.RemoveItem(index);
            Removed?.Invoke(page);
        }

        protected override void SetItem(int index, KryptonPage item)
        {
            RemoveItem(index);
            InsertItem(index, item);
        }

        protected override void ClearItems()
        {
            var pages = new List<KryptonPage>(this);
            base.ClearItems();
            foreach (KryptonPage page in pages) Removed?.Invoke(page);
        }
    }

    /// <summary>
    /// Shows the selected page of Pages and a bar of check buttons, one for each page, to select
    /// another. The pages lie in an inner client panel, so a page's Parent.Parent is the navigator.
    /// </summary>
    public class KryptonNavigator : Control, ISupportInitialize
    {
        private readonly Panel _bar = new Panel();
        private readonly Panel _client = new Panel();
        private readonly Dictionary<KryptonPage, CheckBox> _buttons = new Dictionary<KryptonPage, CheckBox>();
        private NavigatorMode _mode = NavigatorMode.BarTabGroup;
        private bool _allowTabFocus = true;
        private KryptonPage _selected;

        public KryptonNavigator()
        {
            Bar = new NavigatorBar(LayoutBar);
            Button = new NavigatorButton();
            Group = new NavigatorGroup();
            Pages = new KryptonPageCollection { Inserted = PageInserted, Removed = PageRemoved };

            _client.Dock = DockStyle.Fill;
            _bar.BackColor = KryptonManager.CurrentGlobalPalette.GetBackColor1(PaletteBackStyle.PanelAlternate, PaletteState.Normal);
            _bar.Resize += (s, e) => LayoutBar();
            Controls.Add(_client);
            Controls.Add(_bar);
            LayoutBar();
        }

        protected override Size DefaultSize => new Size(250, 150);

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public KryptonPageCollection Pages { get; }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public NavigatorBar Bar { get; }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public NavigatorButton Button { get; }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public NavigatorGroup Group { get; }

        public NavigatorMode NavigatorMode
        {
            get => _mode;
            set { _mode = value; LayoutBar(); }
        }

        /// <summary>Whether the bar buttons take part in tab order.</summary>
        public bool AllowTabFocus
        {
            get => _allowTabFocus;
            set
            {
                _allowTabFocus = value;
                foreach (CheckBox b in _buttons.Values) b.TabStop = value;
            }
        }

        public KryptonPage SelectedPage
        {
            get => _selected;
            set
            {
                if (value != null && !Pages.Contains(value)) return;
                if (_selected == value) return;
                _selected = value;
                foreach (KryptonPage page in Pages)
                {
                    page.Visible = page == value;
                    _buttons[page].Checked = page == value;
                }
                value?.BringToFront();
                OnSelectedPageChanged(EventArgs.Empty);
            }
        }

        public int SelectedIndex
        {
            get => _selected == null ? -1 : Pages.IndexOf(_selected);
            set => SelectedPage = value >= 0 && value < Pages.Count ? Pages[value] : null;
        }

        public event EventHandler SelectedPageChanged;

        protected virtual void OnSelectedPageChanged(EventArgs e) => SelectedPageChanged?.Invoke(this, e);

        private void PageInserted(KryptonPage page)
        {
            page.Dock = DockStyle.Fill;
            page.Visible = false;
            _client.Controls.Add(page);
            var button = new CheckBox
            {
                Appearance = Appearance.Button,
                AutoCheck = false,
                TextAlign = ContentAlignment.MiddleCenter,
                TabStop = _allowTabFocus,
                Text = page.Text,
            };
            button.Click += (s, e) => SelectedPage = page;
            page.TextChanged += PageTextChanged;
            _buttons[page] = button;
            _bar.Controls.Add(button);
            LayoutBar();
            if (_selected == null) SelectedPage = page;
        }

        private void PageRemoved(KryptonPage page)
        {
            page.TextChanged -= PageTextChanged;
            _client.Controls.Remove(page);
            if (_buttons.TryGetValue(page, out CheckBox button))
            {
                _bar.Controls.Remove(button);
                button.Dispose();
                _buttons.Remove(page);
            }
            if (_selected == page)
            {
                _selected = null;
                SelectedPage = Pages.Count > 0 ? Pages[0] : null;
                if (_selected == null) OnSelectedPageChanged(EventArgs.Empty);
            }
            LayoutBar();
        }

        private void PageTextChanged(object sender, EventArgs e)
        {
            var page = (KryptonPage)sender;
            if (_buttons.TryGetValue(page, out CheckBox button)) button.Text = page.Text;
            LayoutBar();
        }

        /// <summary>Docks the bar on its side and lays its buttons out in page order.</summary>
        private void LayoutBar()
        {
            if (Pages == null) return;
            _bar.Visible = _mode != NavigatorMode.Panel;
            bool horizontal = Bar.BarOrientation == VisualOrientation.Top || Bar.BarOrientation == VisualOrientation.Bottom;
            switch (Bar.BarOrientation)
            {
                case VisualOrientation.Top: _bar.Dock = DockStyle.Top; break;
                case VisualOrientation.Bottom: _bar.Dock = DockStyle.Bottom; break;
                case VisualOrientation.Left: _bar.Dock = DockStyle.Left; break;
                default: _bar.Dock = DockStyle.Right; break;
            }

            var sizes = new List<Size>();
            int maxW = 0, maxH = 0;
            foreach (KryptonPage page in Pages)
            {
                Size s = TextRenderer.MeasureText(page.Text ?? string.Empty, Font);
                s = new Size(Math.Max(s.Width + 16, 40), s.Height + 10);
                sizes.Add(s);
                maxW = Math.Max(maxW, s.Width);
                maxH = Math.Max(maxH, s.Height);
            }
            if (maxH == 0) maxH = Font.Height + 10;
            bool sameWidth = Bar.ItemSizing == BarItemSizing.SameWidth || Bar.ItemSizing == BarItemSizing.SameWidthAndHeight;
            bool sameHeight = Bar.ItemSizing == BarItemSizing.SameHeight || Bar.ItemSizing == BarItemSizing.SameWidthAndHeight;

            if (horizontal) { if (_bar.Height != maxH + 4) _bar.Height = maxH + 4; }
            else if (_bar.Width != maxW + 4) _bar.Width = maxW + 4;

            int pos = 2;
            for (int i = 0; i < Pages.Count; i++)
            {
                int w = sameWidth || !horizontal ? maxW : sizes[i].Width;
                int h = sameHeight || horizontal ? maxH : sizes[i].Height;
                CheckBox b = _buttons[Pages[i]];
                if (horizontal) { b.SetBounds(pos, 2, w, h); pos += w + 2; }
                else { b.SetBounds(2, pos, w, h); pos += h + 2; }
            }
        }

        protected override void OnFontChanged(EventArgs e) { base.OnFontChanged(e); LayoutBar(); }

        public void BeginInit() { }
        public void EndInit() { LayoutBar(); }
    }
}
