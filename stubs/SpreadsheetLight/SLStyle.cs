// Stand-in for SpreadsheetLight's SLStyle, which no registry serves: the one member FarmNet sets, the
// number format code that SLDocument.SetColumnStyle gives a column's cells.

namespace SpreadsheetLight
{
    public class SLStyle
    {
        public string FormatCode { get; set; }
    }
}
