' Wraps one Janus GridEX grid and republishes a chosen set of its theme, format-style, appearance,
' behaviour, card and table settings as properties of a separate object, so a property grid can
' show and edit them apart from the grid itself. The constructor stores the grid, and every
' property after that reads or writes that same instance directly. The proxy keeps no values of
' its own, so a value read here is the grid's value at that moment, and a value set here takes
' effect on the grid at once. The Category attribute groups the entries, Description supplies the
' help text, and Browsable(True) keeps each one listed. HeadersLine is the one property that does
' more than forward a value: it caps the root table's header line count at three.
Imports System.ComponentModel
Imports Janus.Windows.GridEX

''' <summary>
''' GridProxy has no Inherits clause, so it derives from Object and is not a control. Its only state
''' is the grid reference, so two proxies built on the same grid see each other's changes through
''' that grid.
''' </summary>
Public Class GridProxy
    ''' <summary>
    ''' This field is assigned only in the constructor and never reassigned afterwards. If Nothing
    ''' is passed in, every property below throws a NullReferenceException the first time it
    ''' dereferences this field.
    ''' </summary>
    Private _gridEx1 As GridEX
    ''' <summary>
    ''' ByRef only matters while the call runs. The assignment copies the reference the caller's
    ''' variable holds at that moment, so pointing that variable at another grid later does not
    ''' redirect the proxy. The constructor changes nothing on the grid, so the grid keeps whatever
    ''' settings it had when it was wrapped.
    ''' </summary>
    Sub New(ByRef gridex1 As GridEX)
        _gridEx1 = gridex1
    End Sub
    ''' <summary>
    ''' The Themes entries forward enum values in both directions. The getter returns the grid's
    ''' current ThemedAreas, and the setter assigns to the grid immediately, with no check of the
    ''' value here.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Themes"), DescriptionAttribute("Filter Behaviour"), DefaultValue(0), ReadOnlyAttribute(False), Browsable(True)> Public Property ThemedAreas() As ThemedArea
        Get
            Return _gridEx1.ThemedAreas
        End Get
        Set(ByVal value As ThemedArea)
            _gridEx1.ThemedAreas = value
        End Set
    End Property
    ''' <summary>
    ''' This is forwarded the same way as ThemedAreas. Any validation of the enum value is left to
    ''' the grid's own setter.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Themes"), DescriptionAttribute("Group Row Visual Styles"), DefaultValue(0), ReadOnlyAttribute(False), Browsable(True)> Public Property GroupRowVisualStyle() As GroupRowVisualStyle
        Get
            Return _gridEx1.GroupRowVisualStyle
        End Get
        Set(ByVal value As GroupRowVisualStyle)
            _gridEx1.GroupRowVisualStyle = value
        End Set
    End Property
    ''' <summary>
    ''' This reads and writes the grid-level VisualStyle. It passes the value through unchanged,
    ''' like the two Themes entries above it.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Themes"), DescriptionAttribute(" Visual Styles"), DefaultValue(0), ReadOnlyAttribute(False), Browsable(True)> Public Property VisualStyle() As VisualStyle
        Get
            Return _gridEx1.VisualStyle
        End Get
        Set(ByVal value As VisualStyle)
            _gridEx1.VisualStyle = value
        End Set
    End Property
    ''' <summary>
    ''' The Format Styles entries have only a getter, so the proxy can never replace one of the
    ''' grid's style objects. Each read returns whatever style the grid holds at that moment.
    ''' ReadOnlyAttribute(False) does not add a setter to these properties.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Format Styles"), DescriptionAttribute("Row Format Style"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public ReadOnly Property RowFormatStyle() As GridEXFormatStyle
        Get
            Return _gridEx1.RowFormatStyle
        End Get
    End Property
    <DesignOnly(False), Bindable(False), CategoryAttribute("Format Styles"), DescriptionAttribute("AlternatingRowFormatStyle Format Style"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public ReadOnly Property AlternatingRowFormatStyle() As GridEXFormatStyle
        Get
            Return _gridEx1.AlternatingRowFormatStyle
        End Get
    End Property
    ''' <summary>
    ''' This returns the style the grid holds for rows with errors. Like the other format styles, it
    ''' is fetched from the grid on every access and not stored here.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Format Styles"), DescriptionAttribute("RowWithErrorsFormatStyle Format Style"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public ReadOnly Property RowWithErrorsFormatStyle() As GridEXFormatStyle
        Get
            Return _gridEx1.RowWithErrorsFormatStyle
        End Get
    End Property
    <DesignOnly(False), Bindable(False), CategoryAttribute("Format Styles"), DescriptionAttribute("GroupRowFormatStyle Format Style"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public ReadOnly Property GroupRowFormatStyle() As GridEXFormatStyle
        Get
            Return _gridEx1.GroupRowFormatStyle
        End Get
    End Property
    ''' <summary>
    ''' TableHeaderFormatStyle and HeaderFormatStyle are separate grid properties. Each one is read
    ''' straight from the grid on every access.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Format Styles"), DescriptionAttribute("GroupRowFormatStyle Format Style"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public ReadOnly Property TableHeaderFormatStyle() As GridEXFormatStyle
        Get
            Return _gridEx1.TableHeaderFormatStyle
        End Get
    End Property
    <DesignOnly(False), Bindable(False), CategoryAttribute("Format Styles"), DescriptionAttribute("TotalRowFormatStyle"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public ReadOnly Property TotalRowFormatStyle() As GridEXFormatStyle
        Get
            Return _gridEx1.TotalRowFormatStyle
        End Get
    End Property
    ''' <summary>
    ''' This returns the grid's SelectedFormatStyle each time it is read. Nothing here ties it to
    ''' the HideSelection setting further down.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Format Styles"), DescriptionAttribute("SelectedFormatStyle"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public ReadOnly Property SelectedFormatStyle() As GridEXFormatStyle
        Get
            Return _gridEx1.SelectedFormatStyle
        End Get
    End Property
    <DesignOnly(False), Bindable(False), CategoryAttribute("Format Styles"), DescriptionAttribute("HeaderFormatStyle"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public ReadOnly Property HeaderFormatStyle() As GridEXFormatStyle
        Get
            Return _gridEx1.HeaderFormatStyle
        End Get
    End Property

    ''' <summary>
    ''' The Appearance entries are plain two-way forwards under the Appearance category. They change
    ''' the wrapped grid, not any control or form that happens to host this proxy.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Appearance"), DescriptionAttribute("AlternatingColors"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property AlternatingColors() As Boolean
        Get
            Return _gridEx1.AlternatingColors

        End Get
        Set(ByVal value As Boolean)
            _gridEx1.AlternatingColors = value
        End Set
    End Property
    ''' <summary>
    ''' This forwards the Color straight to the grid. It does not look at GridLines or
    ''' GridLineStyle, which are set independently below.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Appearance"), DescriptionAttribute("GridLineColor"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property GridLineColor() As Color
        Get
            Return _gridEx1.GridLineColor

        End Get
        Set(ByVal value As Color)
            _gridEx1.GridLineColor = value
        End Set
    End Property

    ''' <summary>
    ''' This reads and writes the grid's own BackColor. Since GridProxy is not a control, there is
    ''' no colour of its own behind this property.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Appearance"), DescriptionAttribute("Back-Ground Color"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Overloads Property BackColor() As Color
        Get
            Return _gridEx1.BackColor
        End Get
        Set(ByVal value As Color)
            _gridEx1.BackColor = value
        End Set
    End Property
   
    ''' <summary>
    ''' The enum goes straight to the grid. Whether a new-row line actually appears also depends on
    ''' grid settings this proxy does not expose.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Appearance"), DescriptionAttribute("New Row Position"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property NewRowPosition() As NewRowPosition
        Get
            Return _gridEx1.NewRowPosition

        End Get
        Set(ByVal value As NewRowPosition)
            _gridEx1.NewRowPosition = value
        End Set
    End Property
    <DesignOnly(False), Bindable(False), CategoryAttribute("Appearance"), DescriptionAttribute("Show Empty Rows"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property EmptyRows() As Boolean
        Get
            Return _gridEx1.EmptyRows
        End Get
        Set(ByVal value As Boolean)
            _gridEx1.EmptyRows = value
        End Set
    End Property
    ''' <summary>
    ''' This is typed as the Janus HideSelection enum rather than Boolean, so the designer offers
    ''' that enum's values and the grid receives exactly the value chosen.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Appearance"), DescriptionAttribute("Selected item will be display when Grid has no focus ?"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property HideSelection() As HideSelection
        Get
            Return _gridEx1.HideSelection
        End Get
        Set(ByVal value As HideSelection)
            _gridEx1.HideSelection = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the grid's current Font and the setter hands the given Font to the grid.
    ''' No font is kept in the proxy.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Appearance"), DescriptionAttribute("Grid Font"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Overloads Property Font() As Font
        Get
            Return _gridEx1.Font
        End Get
        Set(ByVal value As Font)
            _gridEx1.Font = value
        End Set
    End Property
    <DesignOnly(False), Bindable(False), CategoryAttribute("Appearance"), DescriptionAttribute("Show GridLines"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property GridLines() As GridLines
        Get
            Return _gridEx1.GridLines
        End Get
        Set(ByVal value As GridLines)
            _gridEx1.GridLines = value
        End Set
    End Property
    ''' <summary>
    ''' This forwards the grid's BorderStyle as a value of the BorderStyle type. It applies only to
    ''' the wrapped grid's own border.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Appearance"), DescriptionAttribute("Border Style"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property BorderStyle() As BorderStyle
        Get
            Return _gridEx1.BorderStyle
        End Get
        Set(ByVal value As BorderStyle)
            _gridEx1.BorderStyle = value
        End Set
    End Property
    <DesignOnly(False), Bindable(False), CategoryAttribute("Appearance"), DescriptionAttribute("Focus Style"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property FocusStyle() As FocusStyle
        Get
            Return _gridEx1.FocusStyle
        End Get
        Set(ByVal value As FocusStyle)
            _gridEx1.FocusStyle = value
        End Set
    End Property
    <DesignOnly(False), Bindable(False), CategoryAttribute("Appearance"), DescriptionAttribute("GridLines Style"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property GridLineStyle() As GridLineStyle
        Get
            Return _gridEx1.GridLineStyle
        End Get
        Set(ByVal value As GridLineStyle)
            _gridEx1.GridLineStyle = value
        End Set
    End Property
    ''' <summary>
    ''' Changing View only changes the grid's layout mode. The Card View and Table View values below
    ''' stay set on the grid either way, because each setter forwards its value without checking the
    ''' current View.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Appearance"), DescriptionAttribute("Table/Card/Single Card ?"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property View() As View
        Get
            Return _gridEx1.View
        End Get
        Set(ByVal value As View)
            _gridEx1.View = value

        End Set
    End Property
    ''' <summary>
    ''' The Behaviour entries forward interaction settings. Each setter applies immediately, even
    ''' while the grid is being displayed.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Behaviour"), DescriptionAttribute("Filter Behaviour"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property FilterMode() As FilterMode
        Get
            Return _gridEx1.FilterMode
        End Get
        Set(ByVal value As FilterMode)
            _gridEx1.FilterMode = value
        End Set
    End Property
    ''' <summary>
    ''' This is forwarded unchanged. Any effect on the current selection after a change is left to
    ''' the grid.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Behaviour"), DescriptionAttribute("Select a cell or a row ?"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property SelectionMode() As SelectionMode
        Get
            Return _gridEx1.SelectionMode
        End Get
        Set(ByVal value As SelectionMode)
            _gridEx1.SelectionMode = value
        End Set
    End Property
    ''' <summary>
    ''' EnterKeyBehavior and TabKeyBehavior are separate grid properties. Setting one leaves the
    ''' other as it was.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Behaviour"), DescriptionAttribute("Enter Behaviour"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property EnterKeyBehavior() As EnterKeyBehavior
        Get
            Return _gridEx1.EnterKeyBehavior
        End Get
        Set(ByVal value As EnterKeyBehavior)
            _gridEx1.EnterKeyBehavior = value

        End Set
    End Property
    <DesignOnly(False), Bindable(False), CategoryAttribute("Behaviour"), DescriptionAttribute("Tab Key Behaviour"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property TabKeyBehavior() As TabKeyBehavior
        Get
            Return _gridEx1.TabKeyBehavior
        End Get
        Set(ByVal value As TabKeyBehavior)
            _gridEx1.TabKeyBehavior = value
        End Set
    End Property
    ''' <summary>
    ''' This uses Janus's InheritableBoolean rather than Boolean to match the grid property, so the
    ''' designer lists that enum's values instead of a plain True/False choice.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Behaviour"), DescriptionAttribute("Group Column will be hidden ?"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property HideColumnsWhenGrouped() As Janus.Windows.GridEX.InheritableBoolean
        Get
            Return _gridEx1.HideColumnsWhenGrouped
        End Get
        Set(ByVal value As Janus.Windows.GridEX.InheritableBoolean)
            _gridEx1.HideColumnsWhenGrouped = value
        End Set
    End Property
    ''' <summary>
    ''' The attributes continue onto the next line with a line continuation, but they apply to this
    ''' property exactly as the single-line attributes apply elsewhere.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Behaviour"), DescriptionAttribute("Show record navigator ?"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> _
    Public Overloads Property RecordNavigator() As Boolean
        Get
            Return _gridEx1.RecordNavigator
        End Get
        Set(ByVal value As Boolean)
            _gridEx1.RecordNavigator = value
        End Set
    End Property
    ''' <summary>
    ''' The Card View entries are forwarded whatever the current View is. A value set while in table
    ''' view is kept on the grid and used if the grid later shows cards.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Card View"), DescriptionAttribute("Expandable Cards"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property ExpandableCards() As Boolean
        Get
            Return _gridEx1.ExpandableCards
        End Get
        Set(ByVal value As Boolean)
            _gridEx1.ExpandableCards = value
        End Set
    End Property
    <DesignOnly(False), Bindable(False), CategoryAttribute("Card View"), DescriptionAttribute("Border"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property CardBorders() As Boolean
        Get
            Return _gridEx1.CardBorders
        End Get
        Set(ByVal value As Boolean)
            _gridEx1.CardBorders = value
        End Set
    End Property
    ''' <summary>
    ''' Like CardBorders, this forwards a Boolean to the grid with nothing added here.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Card View"), DescriptionAttribute("Header"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property CardHeaders() As Boolean
        Get
            Return _gridEx1.CardHeaders
        End Get
        Set(ByVal value As Boolean)
            _gridEx1.CardHeaders = value
        End Set
    End Property
    <DesignOnly(False), Bindable(False), CategoryAttribute("Card View"), DescriptionAttribute("Emty Fields ?"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property ShowEmptyFields() As Boolean
        Get
            Return _gridEx1.ShowEmptyFields
        End Get
        Set(ByVal value As Boolean)
            _gridEx1.ShowEmptyFields = value
        End Set
    End Property
    ''' <summary>
    ''' The integer goes to the grid with no range check here, unlike HeadersLine. Any limit on
    ''' widths, including zero or negative values, comes from the grid's own setter.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Card View"), DescriptionAttribute("Header"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property CardWidth() As Integer
        Get
            Return _gridEx1.CardWidth
        End Get
        Set(ByVal value As Integer)
            _gridEx1.CardWidth = value
        End Set
    End Property
    ''' <summary>
    ''' As with CardWidth, no bounds are applied here. Whatever integer is set is handed to the grid
    ''' as is.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Card View"), DescriptionAttribute("Card Spacing"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property CardSpacing() As Integer
        Get
            Return _gridEx1.CardSpacing
        End Get
        Set(ByVal value As Integer)
            _gridEx1.CardSpacing = value
        End Set
    End Property

    ''' <summary>
    ''' The Table View entries forward layout settings for the grid's table display. None of them
    ''' checks View, so setting one has no effect on the current view mode.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Table View"), DescriptionAttribute("ColumnAutoResize"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property ColumnAutoResize() As Boolean
        Get
            Return _gridEx1.ColumnAutoResize
        End Get
        Set(ByVal value As Boolean)
            _gridEx1.ColumnAutoResize = value
        End Set
    End Property
    <DesignOnly(False), Bindable(False), CategoryAttribute("Table View"), DescriptionAttribute("GroupByBoxVisible"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property GroupByBoxVisible() As Boolean
        Get
            Return _gridEx1.GroupByBoxVisible
        End Get
        Set(ByVal value As Boolean)
            _gridEx1.GroupByBoxVisible = value
        End Set
    End Property
    ''' <summary>
    ''' This is typed as InheritableBoolean like RowHeaders and TotalRow below, and the value passes
    ''' through unchanged.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Table View"), DescriptionAttribute("ExpandableGroups"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property ExpandableGroups() As InheritableBoolean
        Get
            Return _gridEx1.ExpandableGroups
        End Get
        Set(ByVal value As InheritableBoolean)
            _gridEx1.ExpandableGroups = value
        End Set
    End Property
    <DesignOnly(False), Bindable(False), CategoryAttribute("Table View"), DescriptionAttribute("GroupMode"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property GroupMode() As GroupMode
        Get
            Return _gridEx1.GroupMode
        End Get
        Set(ByVal value As GroupMode)
            _gridEx1.GroupMode = value
        End Set
    End Property
    <DesignOnly(False), Bindable(False), CategoryAttribute("Table View"), DescriptionAttribute("GroupTotals"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property GroupTotals() As GroupTotals
        Get
            Return _gridEx1.GroupTotals
        End Get
        Set(ByVal value As GroupTotals)
            _gridEx1.GroupTotals = value
        End Set
    End Property
    ''' <summary>
    ''' The integer is forwarded without validation, so zero or negative indents reach the grid
    ''' exactly as entered.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Table View"), DescriptionAttribute("GroupIndent"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property GroupIndent() As Integer
        Get
            Return _gridEx1.GroupIndent
        End Get
        Set(ByVal value As Integer)
            _gridEx1.GroupIndent = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike every other entry, this one goes through RootTable rather than the grid itself. If
    ''' RootTable is Nothing at that moment, both the getter and the setter throw.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Table View"), DescriptionAttribute("HeadersLine"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property HeadersLine() As Integer
        Get
            Return _gridEx1.RootTable.HeaderLines
        End Get
        Set(ByVal value As Integer)
            ' Only the upper bound is enforced. Setting 5 stores 3, so reading it back gives 3,
            ' not 5. Any value of 3 or less, including 0 or a negative number, reaches HeaderLines
            ' unchanged, and the grid decides whether to accept it.
            If value > 3 Then
                _gridEx1.RootTable.HeaderLines = 3
            Else
                _gridEx1.RootTable.HeaderLines = value

            End If
        End Set
    End Property
    ''' <summary>
    ''' This is forwarded as an InheritableBoolean, the same way as ExpandableGroups.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Table View"), DescriptionAttribute("RowHeaders"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property RowHeaders() As InheritableBoolean
        Get
            Return _gridEx1.RowHeaders
        End Get
        Set(ByVal value As InheritableBoolean)
            _gridEx1.RowHeaders = value
        End Set
    End Property
    ''' <summary>
    ''' This is the last Table View entry and uses InheritableBoolean like RowHeaders. The getter
    ''' returns the grid's current value with no default supplied here.
    ''' </summary>
    <DesignOnly(False), Bindable(False), CategoryAttribute("Table View"), DescriptionAttribute("TotalRow"), DefaultValue(""), ReadOnlyAttribute(False), Browsable(True)> Public Property TotalRow() As InheritableBoolean
        Get
            Return _gridEx1.TotalRow
        End Get
        Set(ByVal value As InheritableBoolean)
            _gridEx1.TotalRow = value
        End Set
    End Property
End Class
