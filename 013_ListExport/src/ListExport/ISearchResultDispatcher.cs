/*
 * Contract for passing on one search result's title, path and dates.
 */
using System.Data.OleDb;

namespace ListExport
{
	internal interface ISearchResultDispatcher
	{
		void DispatchSearchResult(string title, string path, string createdDate, string modifiedDate);
	}
}
