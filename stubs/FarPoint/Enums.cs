// Stand-in for FarPoint Spread for Windows Forms (see FpSpread.cs): the enumerations that the
// project's designers and code name, with the values the grid itself needs.
using System;

namespace FarPoint.Win
{
    /// <summary>Visual style switch that designers set on the grid, sheets and styles; drawing is plain either way.</summary>
    public enum VisualStyles { Auto, On, Off, True, False }
}

namespace FarPoint.Win.Spread
{
    public enum CellHorizontalAlignment { General, Left, Center, Right }

    public enum CellVerticalAlignment { General, Top, Center, Bottom }

    public enum GridLines { None, Horizontal, Vertical, Both }

    public enum GridLineType { None, Flat, Raised, Lowered }

    public enum ScrollBarPolicy { AsNeeded, Never, Always }

    public enum TabStripPolicy { AsNeeded, Never, Always }

    public enum TabStripPlacement { Top, Bottom }

    public enum TextTipPolicy { Off, Fixed, Floating }

    /// <summary>What a drag selects: cells, whole rows (row header) or whole columns.</summary>
    [Flags]
    public enum SelectionBlockOptions { None = 0, Cells = 1, Rows = 2, Columns = 4, Sheet = 8 }

    /// <summary>How the sheet reacts to the user: Normal edits cells; RowMode and the select modes pick whole rows.</summary>
    public enum OperationMode { Normal, ReadOnly, RowMode, SingleSelect, MultiSelect, ExtendedSelect }

    public enum VerticalPosition { Top, Center, Bottom, Nearest }

    public enum HorizontalPosition { Left, Center, Right, Nearest }

    /// <summary>Text a header shows where no label is set.</summary>
    public enum HeaderAutoText { Blank, Numbers, Letters, BlankWithIndex }
}

namespace FarPoint.Win.Spread.Model
{
    public enum ReferenceStyle { A1, R1C1 }

    public enum SelectionPolicy { Single, Range, MultiRange }

    public enum SelectionUnit { Cell, Row, Column }
}

namespace FarPoint.Win.Spread.CellType
{
    public enum LeadingZero { UseRegional, Yes, No }

    public enum DateTimeFormat { ShortDate, LongDate, UserDefined }
}
