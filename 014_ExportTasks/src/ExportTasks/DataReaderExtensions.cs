/*
 * Reads a string column from a DbDataReader, giving an empty string instead of throwing when the
 * column holds a database null.
 */
using System.Data.Common;

namespace ExportTasks
{
	internal static class DataReaderExtensions
	{
		internal static string GetStringOrEmpty(this DbDataReader reader, int ordinal)
		{
			bool flag = !reader.IsDBNull(ordinal);
			string result;
			if (flag)
			{
				result = reader.GetString(ordinal);
			}
			else
			{
				result = string.Empty;
			}
			return result;
		}
	}
}
