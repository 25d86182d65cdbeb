// Stand-in for Janus GridEX written for this project: the enumerations its callers name.
// Only RowType.Record, AggregateFunction (0 = None, "Sum") and GridEXBuiltInText (iterated and
// cast from Integer) are named by the callers; the other enumerations type the properties that
// GridProxy's properties dialog edits, with the values it offers.
using System;

namespace Janus.Windows.GridEX
{
    /// <summary>Texts the grid shows itself; the callers iterate every member and cast it from Integer.</summary>
    public enum GridEXBuiltInText
    {
        GroupByBoxInfo = 0,
        RecordNavigatorText = 1,
        RecordNavigatorOf = 2,
        EmptyGridInfo = 3,
        NewRowInfo = 4,
        FilterRowInfo = 5,
        CalendarTodayButton = 6,
        CalendarNoneButton = 7,
    }

    public enum AggregateFunction { None = 0, Sum = 1, Count = 2, Average = 3, Min = 4, Max = 5 }

    public enum RowType { Record = 0, NewRecord = 1 }

    public enum InheritableBoolean { False = 0, True = 1, Default = 2 }

    [Flags]
    public enum ThemedArea { None = 0, ScrollBars = 1, Headers = 2, GroupByBox = 4, Borders = 8, All = 15 }

    public enum GroupRowVisualStyle { Default = 0, Standard = 1, UseRowStyle = 2 }

    public enum VisualStyle { Standard = 0, Flat = 1, Office2003 = 2, Office2007 = 3 }

    public enum NewRowPosition { BottomRow = 0, TopRow = 1 }

    public enum HideSelection { Highlight = 0, HighlightInactive = 1, Hide = 2 }

    public enum GridLines { Default = 0, None = 1, Horizontal = 2, Vertical = 3, Both = 4 }

    public enum BorderStyle { Default = 0, None = 1, Flat = 2, Sunken = 3, Raised = 4 }

    public enum FocusStyle { None = 0, Solid = 1, Dotted = 2 }

    public enum GridLineStyle { Solid = 0, Dotted = 1 }

    public enum View { TableView = 0, CardView = 1, SingleCard = 2 }

    public enum FilterMode { None = 0, Automatic = 1, Manual = 2 }

    public enum SelectionMode { SingleSelection = 0, MultipleSelection = 1 }

    public enum EnterKeyBehavior { None = 0, NextCell = 1, NextRow = 2 }

    public enum TabKeyBehavior { ControlNavigation = 0, ColumnNavigation = 1 }

    public enum GroupMode { Default = 0, Collapsed = 1, Expanded = 2 }

    public enum GroupTotals { Default = 0, Never = 1, Always = 2, ExpandedGroup = 3 }
}
