namespace Pelvera.SPListX.Exporting
{
	using LogAccess;
	using System;
	using System.Collections.Generic;
	using System.Data;
	using System.IO;
	using Pelvera.SharePoint.Remoting.RequestManagement;
	
	public partial class ListExporter
	{
		internal class z : w
		{
			/// <summary>
			///	Prepares the appropriate metadata exporter.
			/// </summary>
			private void PrepareMetadataExporter()
			{
				if (st.hw.Metadata.CreateMetadataFile)
				{
					try
					{
						switch (st.hw.Metadata.MetadataFileFormat)
						{
							case Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.CSV:
								st.MetadataFileWriter = new aj((IMetadataTracker)st);
								break;
							case Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.MDB:
								st.MetadataFileWriter = new AccessExporter((IMetadataTracker)st);
								break;
							case Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.XLSX:
								// The buffered writer is used unless this run matches the value
								// from bg.aex() and search buffering is off; a new metadata format
								// needs its own case here, otherwise MetadataFileWriter keeps whatever it held
								// before.
								if ((st.taskMode == bg.aex()) && (!(st.hw.SearchRuleSettings.EnableSearchBuffering)))
								{
									st.MetadataFileWriter = new XlsxMetadataWriter((IMetadataTracker)st);
								}
								else
								{
									st.MetadataFileWriter = new Mou8UZ(st);
								}
								break;
							case Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.XML:
								st.MetadataFileWriter = new jeeGe((IMetadataTracker)st);
								break;
							case Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.XMLDTD:
								st.MetadataFileWriter = new NaK7n((IMetadataTracker)st);
								break;
						}
						string metadataFileName = bg.aey();
						string pathFromSourceToMetadata = string.Format(bg.aez(), st.hw.Metadata.MetadataFileExportPath, metadataFileName, st.hw.Metadata.MetadataFileFormat);
						// An existing file with append requested is opened with FileMode.Open and
						// QjnIy, so the next branch's append case is never reached.
						if (File.Exists(pathFromSourceToMetadata) && (st.hw.Metadata.AppendMetadataFile))
						{
							st.MetadataFileWriter.Open(st.hw.Metadata.MetadataFileExportPath, metadataFileName, "", FileMode.Open, true, st.QjnIy);
						}
						else if (File.Exists(pathFromSourceToMetadata))
						{
							if (st.hw.Metadata.AppendMetadataFile)
							{
								st.MetadataFileWriter.Open(st.hw.Metadata.MetadataFileExportPath, metadataFileName, "", FileMode.Append, true, st.taskMode);
							}
							else if (st.hw.Metadata.OverwriteMetadataFile)
							{
								st.MetadataFileWriter.Open(st.hw.Metadata.MetadataFileExportPath, metadataFileName, "", FileMode.CreateNew, true, st.taskMode);
							}
						}
						else
						{
							st.MetadataFileWriter.Open(st.hw.Metadata.MetadataFileExportPath, metadataFileName, "", FileMode.CreateNew, true, st.taskMode);
						}

						// The two header columns from afa and, when physical files are exported,
						// afe must be registered before AddColumnHeaders runs; afe is inserted at index 1 so
						// it sits second in the header list.
						if (st.MetadataFileWriter != null)
						{
							List<string> lstMetadataHeaders = new List<string>() { bg.afa(), bg.afb(), bg.afc() };
							st.SourcePathColumn = st.MetadataFileWriter.AddColumn(bg.afa(), bg.afd(), true);
							if (st.hw.FileOptions.ExportPhysicalFile)
							{
								lstMetadataHeaders.Insert(1, bg.afe());
								st.TargetPathColumn = st.MetadataFileWriter.AddColumn(bg.afe(), bg.afd(), true);
							}
							st.MetadataFileWriter.ColumnList = lstMetadataHeaders;
							st.MetadataFileWriter.AddColumnHeaders(null);
						}
					}
					catch (Exception caught)
					{
						// Any failure while choosing or opening the exporter is logged and
						// swallowed, so the export continues without metadata.
						ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.aff(), caught.Message);
					}
				}
			}

			/// <summary>
			///	Updates the numerical data to the metdata exporter.
			/// </summary>
			/// <param name="numParam1">The first numerical value.</param>
			/// <param name="numParam2">The second numerical value.</param>
			/// <param name="strParam1">The first string value.</param>
			/// <param name="strParam2">The second string value.</param>
			private void WriteMetadataRow(string numParam1, string numParam2, string strParam1, string strParam2)
			{
				try
				{
					// Values go to the columns registered in PrepareMetadataExporter, so TargetPathColumn is
					// only set when physical files are exported.
					st.MetadataFileWriter.SetValue(st.SourcePathColumn, numParam1);
					st.MetadataFileWriter.SetValue(st.TargetPathColumn, numParam2);
					st.MetadataFileWriter.UpdateStartTag();
					st.MetadataFileWriter.ButXn(strParam1);
					st.MetadataFileWriter.ButXn(strParam2);
					st.MetadataFileWriter.SaveMetadata();
					// Only the status from aeu is replaced by aev; any other status set earlier is
					// kept.
					if (st.kx.Equals(bg.aeu()))
					{
						st.kx = bg.aev();
					}
					// A value of 1 marks the row as written; the download code uses 1 for success
					// and negative values for failures.
					st.ResultNumber = 1;
				}
				catch (Exception caught)
				{
					ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.aew(), caught.Message);
				}
			}

			/// <summary>
			///	Check whether the search option terms matches with the search rule, if yes, include in the result. Else, exclude.
			/// </summary>
			/// <param name="rows">The file which is to be checked.</param>
			/// <returns>true, if the criteria matches. Else, false.</returns>
			private bool MatchesSearchTerm(DataRow rows)
			{
				// The comparison is case-insensitive because both sides are lowered; a null field
				// throws here.
				return rows.Field<string>(bg.aet()).ToLower().Contains(U9QmoZ.ToLower());
			}
		}
	}
}
