// The engine releases a metadata workbook under another name than the one its writer holds (missing from the first
// commit): Release is Save2, which saves and closes the package.
namespace ExcelExport
{
    public partial class SpreadsheetWriter2
    {
        internal void Release() => Save2();
    }
}
