// Stand-in for GrapeCity InputMan (GrapeCity.Win.Editors): the enumerations that the project's
// designers and code set. Written from those callers only; the values are this stand-in's own.
namespace GrapeCity.Win.Editors
{
    /// <summary>What a single-line editor does with CR/LF in pasted or assigned text.</summary>
    public enum CrLfMode { NoControl, Cut, Replace, Enter, Disable }

    /// <summary>What a text editor does with tab characters in pasted text.</summary>
    public enum TabCharMode { NoControl, Cut, Replace, Disable }

    /// <summary>Whether a text editor takes spaces (half- and full-width).</summary>
    public enum AllowSpace { None, Both }

    /// <summary>How text that does not fit is cut off when the editor is not focused.</summary>
    public enum EllipsisMode { None, EllipsisEnd }

    /// <summary>Look of the editor's border and side buttons.</summary>
    public enum FlatStyleEx { Flat, Popup, Office }

    /// <summary>Unit of MaxLength: characters, or Shift-JIS bytes (full-width characters count 2).</summary>
    public enum LengthUnit { Char, Byte }

    /// <summary>What is selected when a date editor gets the focus.</summary>
    public enum HighlightText { None, All }

    /// <summary>Action for a value that is invalid or out of range (kept for the framework's editors).</summary>
    public enum ValueProcessOption { Allow, Clear, Error, SetMin, SelectResetText, ResetValue, Display, RevertValue, ResetDefault, ClearValue, Restore }

    /// <summary>Sign that a number editor gives its value.</summary>
    public enum ValueSignControl { Standard, Positive, Negative }

    /// <summary>Kana in which GcIme writes the reading of what is typed.</summary>
    public enum ReadingStringOutputMode { Katakana, Hiragana, ConvertHiragana }

    /// <summary>Page that a date editor's drop-down calendar shows: days of a month, or months of a year.</summary>
    public enum CalendarType { MonthView, YearView }
}
