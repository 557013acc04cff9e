/*
 * Takes an action's name, result, column and remarks through setters, then records them when
 * TrackMetadata is called.
 */
using System.Data.OleDb;

namespace ListExport
{
	internal interface IMetadataTracker
	{
		string ActionName { set; }
        int ActionResult { set; }
		string ColumnName { set; }
        string MetadataRemarks { set; }
        string InsertQuery { get; set; }
        void TrackMetadata();
	}
}
