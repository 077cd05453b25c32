// Stand-in for SpreadsheetLight's SLWorksheetStatistics, which no registry serves: the size of the used
// range of a sheet, as SLDocument.GetWorksheetStatistics counts it (header rows included).

namespace SpreadsheetLight
{
    public class SLWorksheetStatistics
    {
        public int NumberOfRows { get; internal set; }
        public int NumberOfColumns { get; internal set; }
    }
}
