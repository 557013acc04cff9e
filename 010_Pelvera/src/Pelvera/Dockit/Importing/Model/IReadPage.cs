using System.Collections.Generic;
using System.Data;

namespace Pelvera.Dockit.Importing.Model
{
	public interface IReadPage
	{
		string ContentFileName { get; set; }

		string ContentSheetName { get; set; }

		string MetadataFileName { get; set; }

		string MetadataSheetName { get; set; }

		string ReimportItemsFileName { get; set; }

		string ReimportActivityFileName { get; set; }

		string ReimportErrorActivityFileName { get; set; }

		bool isBatchFileUsedAsMetadataFile { get; set; }

		DataTable ContentTable { get; }

		DataTable MetadataTable { get; }

		long TotalSourceCount { get; }

		void ReadAsPage(int startIndex, int count);

		void ReadMetadataFileAsPage(int startIndex, int count);

		void ReadMetadataFile(int count);

		int GetFileLinesCount(string path);

		IEnumerable<string> GetFileLines(string fileName, IEnumerable<int> lineIndices);

		string[] GetEntityValues(string line);
	}
}
