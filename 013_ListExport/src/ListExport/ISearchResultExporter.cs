/*
 * Contract for exporting one search result identified by its file URL.
 */
namespace ListExport
{
	internal interface ISearchResultExporter
	{
		void ExportSearchResult(string fileUrl);
	}
}
