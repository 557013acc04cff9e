/*
 * Builds output file and folder names from configured templates, writes one exported document or
 * version to disk, and prepares and fills the metadata columns for each exported item. The name
 * builders start from a template in hc.FileOptions and swap tokens returned by be for values from
 * the list, item, task and clock. On an exception they log and return the string as built so far.
 * WriteFileContent sends a DocumentRecord or ExportFileVersion through a BinaryWriter and reports
 * through the shared fields ResultNumber, ResultRemarks, dt and ef. On success it applies retained
 * dates and updates the running totals. CreateExportColumns registers columns on
 * MetadataFileWriter, FillMetadataColumns stores each field's value in he, and WriteMetadataValue
 * formats one value for MetadataFileWriter.ButXn.
 */
namespace Pelvera.SPListX.Exporting
{
	#region Reference
	using System;
	using System.Text;
	using System.IO;
	using System.Collections;
	using System.Collections.Generic;
	using System.Globalization;
	#endregion

	public partial class ListExporter : j, IMetadataTracker, __na963f81adc3205f5338c655e.C0mct
	{
		#region Export

		/// <summary>
		/// Fills the VersionFileName template, giving an empty string when the template is empty.
		/// The be.ahn() token gets a file name without extension. That name comes from the
		/// version's parent (zer9I) when a version is given and its aan property is non-null,
		/// otherwise from the item. In either case the aki property is used when aan equals
		/// be.akh(), otherwise RpBinZ().
		/// </summary>
		private string GetVersionFileName(RemoteSiteModel.DocumentRecord item, RemoteSiteModel.ExportFileVersion version)
		{
			string configOutFname = string.Empty;
			try
			{
				if (!string.IsNullOrEmpty(hc.FileOptions.VersionFileName))
				{
					configOutFname = hc.FileOptions.VersionFileName;
					configOutFname = configOutFname.Replace(be.akb(), item.GetList().BYp5WZ());
					// The timestamp is taken at call time, so two calls for the same item can give
					// different names.
					configOutFname = configOutFname.Replace(be.ahi(), DateTime.Now.ToString(be.ahd()));

					if (version != null &&
						version.zer9I().GetListItemProperties()[be.aan()] != null)
					{
						if (version.zer9I().GetListItemProperties()[be.aan()].ToString().Equals(be.akh()))
						{
							configOutFname = configOutFname.Replace(be.ahn(), Path.GetFileNameWithoutExtension(version.zer9I().GetListItemProperties()[be.aki()].ToString()));
						}
						else
						{
							configOutFname = configOutFname.Replace(be.ahn(), Path.GetFileNameWithoutExtension(version.zer9I().RpBinZ()));
						}
					}
					else if (item.GetListItemProperties()[be.aan()] != null && item.GetListItemProperties()[be.aan()].ToString().Equals(be.akh()))
					{
						configOutFname = configOutFname.Replace(be.ahn(), Path.GetFileNameWithoutExtension(item.GetListItemProperties()[be.aki()].ToString()));
					}
					else
					{
						configOutFname = configOutFname.Replace(be.ahn(), Path.GetFileNameWithoutExtension(item.RpBinZ()));
					}

					if (version == null)
					{
						configOutFname = configOutFname.Replace(be.aho(), item.GetObjectVersion().ToString());
					}
					else
					{
						configOutFname = configOutFname.Replace(be.aho(), version.GetObjectId().ToString());
					}
				}
			}
			catch (Exception ex)
			{
				LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
						be.akj(), be.akx(), ex.Message);
			}

			return configOutFname;
		}

		/// <summary>
		/// Fills the AlternateFileName template from the folder item, task, timestamps, a new GUID
		/// and item properties, giving an empty string when the template is empty. The result is a
		/// bare name, without fileName's directory or extension. The ze and adj properties are read
		/// with ToString() directly, so a null value throws; the exception is logged and the partly
		/// filled string is returned.
		/// </summary>
		private string GetAlternateFileName(RemoteSiteModel.LibraryFolder item, string fileName)
		{
			string strValue = string.Empty;
			try
			{
				if (!string.IsNullOrEmpty(hc.FileOptions.AlternateFileName))
				{
					strValue = hc.FileOptions.AlternateFileName;
					strValue = strValue.Replace(be.akb(), item.GetList().BYp5WZ());
					strValue = strValue.Replace(be.ahi(), DateTime.Now.ToString(be.ahd()));
					strValue = strValue.Replace(be.ahj(), hc.GetTaskName());
					strValue = strValue.Replace(be.ahl(), item.GetTimeCreated().ToString(be.ahd()));
					strValue = strValue.Replace(be.ahm(), item.GetTimeModified().ToString(be.ahd()));
					// A fresh GUID on every call, so names using this token differ from call to
					// call.
					strValue = strValue.Replace(be.ahk(), Guid.NewGuid().ToString(be.ќ()));
					strValue = strValue.Replace(be.akc(), DBT0IZ(item.nQbPw()));
					strValue = strValue.Replace(be.akd(), DBT0IZ(item.GetLastModifiedBy()));
					strValue = strValue.Replace(be.ake(), item.GetListItemProperties()[be.ze()].ToString());
					strValue = strValue.Replace(be.akf(), item.__n4c7869d08b6753c8fb8f4e0c().ToString());
					strValue = strValue.Replace(be.ahn(), Path.GetFileNameWithoutExtension(fileName));
					strValue = strValue.Replace(be.aho(), item.GetListItemProperties()[be.adj()].ToString());

					if (strValue.Contains(be.akg()))
					{
						// Keeps the last segment of the Url's directory, the text after the final
						// be.ζ(). If that separator is absent, LastIndexOf gives -1, the start
						// index becomes 0 and the whole directory string is kept.
						string currentDirectory = Path.GetDirectoryName(item.Url);
						currentDirectory = currentDirectory.Substring(currentDirectory.LastIndexOf(be.ζ()) + 1);
						strValue = strValue.Replace(be.akg(), currentDirectory);
					}

					// The be.ahq() token is first turned into be.ahr(), then numbers are tried
					// from 1 upward. Each candidate is formatted with be.ahs() from fileName's
					// directory, the candidate and fileName's extension. The first candidate for
					// which a.ai.vv returns false wins. Example: if 1 and 2 return true and 3
					// returns false, the number 3 is used. Only the name part is returned, not the
					// formatted path.
					if (strValue.Contains(be.ahq()))
					{
						int fileNameBaseSeed = 1;
						strValue = strValue.Replace(be.ahq(), be.ahr());
						string tempValue = strValue.Replace(be.ahr(), fileNameBaseSeed.ToString());
						string tempFileName = string.Format(be.ahs(),
							Path.GetDirectoryName(fileName), tempValue, Path.GetExtension(fileName));
						while (a.ai.vv(tempFileName))
						{
							fileNameBaseSeed++;
							tempValue = strValue.Replace(be.ahr(), fileNameBaseSeed.ToString());
							tempFileName = string.Format(be.ahs(),
								Path.GetDirectoryName(fileName), tempValue, Path.GetExtension(fileName));
						}

						strValue = tempValue;
					}
				}
			}
			catch (Exception ex)
			{
				LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
						be.akj(), be.bbe(), ex.Message);
			}

			return strValue;
		}

		/// <summary>
		/// Returns a folder name only when AttachmentFolderName is non-null and the item has
		/// attachments; an empty template passes the null check and yields an empty string. The
		/// be.bbc() token uses list item property ayz when present, otherwise Ћ. On failure
		/// ResultNumber is set to -700 and ResultRemarks to the message, which the other name
		/// builders do not do.
		/// </summary>
		private string GetAttachmentFolderName(RemoteSiteModel.ExportItem item)
		{
			string strValue = string.Empty;
			try
			{
				if (hc.FileOptions.AttachmentFolderName != null &&
					item.HasAttachments())
				{
					strValue = hc.FileOptions.AttachmentFolderName;
					strValue = strValue.Replace(be.akb(), item.GetList().BYp5WZ());
					strValue = strValue.Replace(be.arm(), item.GetList().GetWeb().BYp5WZ());
					strValue = strValue.Replace(be.ahj(), hc.GetTaskName());
					strValue = strValue.Replace(be.ahi(), DateTime.Now.ToString(be.ahd()));
					strValue = strValue.Replace(be.bbb(), item.GetObjectId().ToString());

					if (item.GetListItemProperties().Contains(be.ayz()))
					{
						strValue = strValue.Replace(be.bbc(), item.GetListItemProperties()[be.ayz()].ToString());
					}
					else
					{
						strValue = strValue.Replace(be.bbc(), item.GetListItemProperties()[be.Ћ()].ToString());
					}

					// Sanitizing runs last, so characters that came from list, web or task names
					// and from properties are replaced as well as those in the template itself.
					strValue = ReplaceInvalidCharacters(strValue);
				}
			}
			catch (Exception ex)
			{
				ResultNumber = -700;
				ResultRemarks = ex.Message;
				LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
						be.akj(), be.bbd(), ex.Message);
			}

			return strValue;
		}

		/// <summary>
		/// Replaces each of the nine characters \ / : * ? " &lt; &gt; | with an underscore; all
		/// other characters pass through unchanged. Example: "Q1: a/b" becomes "Q1_ a_b". A null
		/// input gives an empty string, since StringBuilder treats null as empty.
		/// </summary>
		private string ReplaceInvalidCharacters(string dataToBeCleaned)
		{
			StringBuilder workString = new StringBuilder(dataToBeCleaned);
			try
			{
				char[] invalidCharList = new char[] { '\\', '/', ':', '*', '?', '"', '<', '>', '|' };

				foreach (char invalidChar in invalidCharList)
				{
					workString.Replace(invalidChar, '_');
				}
			}
			catch (Exception ex)
			{
				LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
						be.akj(), be.bba(), ex.Message);
			}

			return workString.ToString();
		}

		/// <summary>
		/// Uses LatestVersionFolderName when VersionType is LatestVersion and VersionFolderName
		/// otherwise, then fills the list, timestamp and version tokens, inserting
		/// versionIdentifier as given. There is no empty check here; on an exception the string is
		/// returned as it stood.
		/// </summary>
		private string GetVersionFolderName(RemoteSiteModel.DocumentRecord item, string versionIdentifier)
		{
			string strValue = string.Empty;
			try
			{
				if (hc.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.LatestVersion)
				{
					strValue = hc.FileOptions.LatestVersionFolderName;
				}
				else
				{
					strValue = hc.FileOptions.VersionFolderName;
				}

				strValue = strValue.Replace(be.akb(), item.GetList().BYp5WZ());
				strValue = strValue.Replace(be.ahi(), DateTime.Now.ToString(be.ahd()));
				strValue = strValue.Replace(be.aho(), versionIdentifier);
			}
			catch (Exception ex)
			{
				LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
						be.akj(), be.baz(), ex.Message);
			}

			return strValue;
		}

		/// <summary>
		/// Writes a DocumentRecord or ExportFileVersion, passed as version, into fileName, or into
		/// fileSource when one is given, and returns true only when Export completed. The type test
		/// compares exact runtime types, so a null version, a subclass or any other type writes
		/// nothing and returns false. ResultNumber reports the outcome: 1 new file, 3 truncated
		/// existing file, -1 general failure, -2 access denied while creating, -3 I/O error.
		/// itemCreatedDate and itemModifiedDate are used only for lists whose
		/// __n44743630dc4ac83e8f128480() is not 1.
		/// </summary>
		private bool WriteFileContent(string fileName, object version, DateTime itemCreatedDate, DateTime itemModifiedDate,
			Stream fileSource)
		{
			bool writeSuccessful = false;
			Stream fileStream = null;
			BinaryWriter binaryWriter = null;
			FileMode fileMode = FileMode.CreateNew;
			Stream streamSource = null;
			bool isVersionItem = false;
			DateTime createdDate = DateTime.Now;
			DateTime modifiedDate = DateTime.Now;
			string fileURL = string.Empty;
			RemoteSiteModel.DocumentRecord streamExport = null;
			RemoteSiteModel.ExportFileVersion streamVersionExport = null;
			// Reset on each call so an earlier file's failure does not carry over; it becomes true
			// only when Export throws.
			exportFailed = false;

			try
			{
				#region Get FileContent
				if (version != null)
				{
					if (typeof(RemoteSiteModel.DocumentRecord).Equals(version.GetType()))
					{
						streamExport = (RemoteSiteModel.DocumentRecord)version;

						fileURL = streamExport.GetFullUrl();
						// These shared fields take the current file's name, the adk property and
						// mq of the adb property; dy holds ge as text.
						dq = fileName;
						dz = (string)streamExport.GetItemProperties()[be.adk()];
						ge = mq(Convert.ToInt64(streamExport.GetItemProperties()[be.adb()]));
						dy = ge.ToString();

						// Record dates are captured only for this list kind; otherwise createdDate
						// and modifiedDate stay at DateTime.Now and the caller's dates are applied
						// later.
						if (currentList.__n44743630dc4ac83e8f128480() == 1)
						{
							createdDate = streamExport.GetTimeCreated();
							modifiedDate = streamExport.GetTimeModified();
						}
						try
						{
							Lrplb();
							streamSource = new MemoryStream();
						}
						catch (Exception sourceEx)
						{
							//	Log the error message and continue the iteration
							ResultNumber = -1;
							ResultRemarks = be.bad();
							ef = be.aiz();
							writeSuccessful = false;
							LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
									be.ajd(), be.bae(), new object[] { sourceEx.Message, fileURL });
						}
					}
					else if (typeof(RemoteSiteModel.ExportFileVersion).Equals(version.GetType()))
					{
						streamVersionExport = (RemoteSiteModel.ExportFileVersion)version;
						isVersionItem = true;
						fileURL = streamVersionExport.GetObjectUrl();
						dq = fileName;
						dz = streamVersionExport.GetObjectId().ToString();
						ge = mq(streamVersionExport.GetObjectSize());
						dy = ge.ToString();

						// For a version, the created date comes from the parent record and the
						// modified date from the version's own GetCreated().
						createdDate = streamVersionExport.zer9I().GetTimeCreated();
						modifiedDate = streamVersionExport.GetCreated();
						try
						{
							Lrplb();
							streamSource = new MemoryStream();
						}
						catch (Exception sourceEx)
						{
							//	Log the error message and continue the iteration
							ResultNumber = -1;
							ResultRemarks = be.bad();
							ef = be.aiz();
							writeSuccessful = false;
							LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
									be.ajd(), be.bae(), new object[] { be.baf(), sourceEx.Message, fileURL });
						}
					}
					else
					{
						streamSource = null;
					}
				}

				#endregion Get FileContent

				// Nothing is opened or written unless the branch above produced streamSource. An
				// unrecognized type or a failure in Lrplb goes straight to the outer finally,
				// which leaves writeSuccessful false.
				if (streamSource != null)
				{
					// If a.ai.vv returns false, the file is opened with CreateNew and ResultNumber
					// 1. Otherwise it is opened with Truncate and ResultNumber 3, which the
					// finally blocks use to choose the message and the overwrite counter.
					if (!a.ai.vv(fileName))
					{
						fileMode = FileMode.CreateNew;
						ResultNumber = 1;
						if (currentList.__n44743630dc4ac83e8f128480() == 1)
						{
							dt = be.akm();
						}
						else
						{
							dt = be.bag();
						}
					}
					else
					{
						fileMode = FileMode.Truncate;
						ResultNumber = 3;
					}

					try
					{
						// A caller-supplied stream is used instead of opening fileName. It is
						// closed through the writer and disposed in the finally below like an
						// opened file, so the caller cannot use it afterwards.
						if (fileSource != null)
						{
							fileStream = fileSource;
							binaryWriter = new BinaryWriter(fileStream);
						}
						else
						{
							fileStream = a.ai.vm(fileName, fileMode);
							binaryWriter = new BinaryWriter(fileStream);
						}

						try
						{
							if (streamExport != null)
							{
								streamExport.Export(binaryWriter, default(Pelvera.SharePoint.Remoting.RequestManagement.ApplicationProtocolLayerType));
							}
							else if (streamVersionExport != null)
							{
								streamVersionExport.Export(binaryWriter, default(Pelvera.SharePoint.Remoting.RequestManagement.ApplicationProtocolLayerType));
							}
							exportFailed = false;
							writeSuccessful = true;
						}
						catch (Exception contentExp)
						{
							writeSuccessful = false;
							exportFailed = true;
							LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
									be.ajd(), be.bae(), new object[] { be.bah(), contentExp.Message, fileURL });

							#region Incomplete File Content Handling

							// If Export failed before anything reached the stream (Position 0),
							// one retry is made on the same writer. If bytes were already written,
							// the partial file is left in place and marked as failed with
							// ResultNumber -1.
							try
							{
								if (fileStream.Position == 0)
								{
									if (streamExport != null)
									{
										streamExport.Export(binaryWriter, default(Pelvera.SharePoint.Remoting.RequestManagement.ApplicationProtocolLayerType));
									}
									else if (streamVersionExport != null)
									{
										streamVersionExport.Export(binaryWriter, default(Pelvera.SharePoint.Remoting.RequestManagement.ApplicationProtocolLayerType));
									}
									exportFailed = false;
									writeSuccessful = true;
								}
								else
								{
									ResultNumber = -1;
									dt = be.bai();
									ResultRemarks = be.bad();
									ef = be.aiz();
								}
							}
							catch (Exception ex)
							{
								ResultNumber = -1;
								dt = be.bai();
								ResultRemarks = be.bad();
								ef = be.aiz();
								writeSuccessful = false;
								exportFailed = true;

								LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
									be.ajd(), be.bae(), new object[] { be.baj(), ex.Message, fileURL });
							}
							#endregion
						}
					}
					catch (System.ArgumentException argEx)
					{
						// This and the following handlers cover failures while opening the target
						// or creating the writer. Each one marks the item failed and logs fileName
						// together with the exception message.
						ResultNumber = -1;
						dt = be.bai();
						ResultRemarks = be.bak();
						ef = be.aiz();
						writeSuccessful = false;
						string strLogPath = string.Format(be.bal(), fileName, argEx.Message);
						LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(be.ags(), be.bam(), strLogPath);
					}
					catch (System.IO.PathTooLongException ptooLongEx)
					{
						ResultNumber = -1;
						dt = be.bai();
						ResultRemarks = be.ban();
						writeSuccessful = false;
						ef = be.aiz();
						string strLogPath = string.Format(be.bao(), fileName, ptooLongEx.Message);
						LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
								be.ajd(), be.bae(), strLogPath);
					}
					catch (System.UnauthorizedAccessException accessEx)
					{
						// -2 is used only when denial happened while creating a new file
						// (ResultNumber still 1); denial on a truncated existing file gives -1.
						if (ResultNumber == 1)
						{
							ResultNumber = -2;
						}
						else
						{
							ResultNumber = -1;
						}

						dt = be.bai();
						ResultRemarks = be.bap();
						int hResult = System.Runtime.InteropServices.Marshal.GetHRForException(accessEx);
						writeSuccessful = false;
						ef = be.aiz();
						string strLogPath = string.Format(be.baq(), fileName, hResult, accessEx.Message);
						LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
								be.ajd(), be.bae(), strLogPath);
					}
					catch (System.IO.IOException ioEx)
					{
						// -3 covers the remaining IOException cases; PathTooLongException derives
						// from IOException and is caught separately above.
						ResultNumber = -3;
						dt = be.bai();
						ResultRemarks = be.bar();
						int hResult = System.Runtime.InteropServices.Marshal.GetHRForException(ioEx);
						writeSuccessful = false;
						ef = be.aiz();
						string strLogPath = string.Format(be.bas(), fileName, hResult, ioEx.Message);
						LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
								be.ajd(), be.bae(), strLogPath);
					}
					catch (System.OutOfMemoryException memEx)
					{
						ResultNumber = -1;
						ResultRemarks = be.bat();
						writeSuccessful = false;
						string strLogPath = string.Format(be.bau(), fileName, memEx.Message);
						LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
								be.ajd(), be.bae(), strLogPath);
						ef = be.aiz();
					}
					catch (Exception ex)
					{
						ResultNumber = -1;
						ResultRemarks = be.bav();
						string strLogPath = string.Format(be.baw(), fileName, ex.Message);
						ef = be.aiz();
						writeSuccessful = false;
						LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
								be.ajd(), be.bae(), strLogPath);
					}
					finally
					{
						// Change the action and information when the file is truncated.
						if (ResultNumber == 3)
						{
							// For an overwrite, an empty ResultRemarks selects one of the two
							// overwrite texts by list kind; otherwise dt is set to be.bay().
							if (string.IsNullOrEmpty(ResultRemarks))
							{
								if (currentList.__n44743630dc4ac83e8f128480() == 1)
								{
									dt = be.akl();
								}
								else
								{
									dt = be.bax();
								}
							}
							else
							{
								dt = be.bay();
							}
						}

						// Free buffers occupied by stream writer and stream object.
						if (binaryWriter != null)
						{
							// Closing the BinaryWriter also closes the underlying stream. Nulling
							// both fields here makes the matching null checks in the outer finally
							// skip them.
							binaryWriter.Flush();
							binaryWriter.Close();
							binaryWriter = null;
						}

						if (fileStream != null)
						{
							fileStream.Dispose();
							fileStream = null;
						}

						if (a.ai.GVnxmZ != null)
						{
							a.ai.GVnxmZ.Close();
							a.ai.GVnxmZ = null;
						}
					}
				}
			}
			catch (Exception contentReadEx)
			{
				//	Log the error message and continue the iteration
				ResultNumber = -1;
				// Any exception not handled above, including one thrown while reading item
				// properties, marks the item failed; the finally below still releases
				// streamSource.
				ResultRemarks = be.bav();
				ef = be.aiz();
				writeSuccessful = false;
				LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
						be.ajd(), be.bae(), new object[] { contentReadEx.Message, fileURL });
			}
			finally
			{
				// Free buffer occupied by memory stream object.
				if (streamSource != null)
				{
					// Runs on every path, so streamSource is always released.
					streamSource.Close();
					streamSource.Dispose();
					streamSource = null;
				}

				// Dates and totals are applied only after a successful write with packaging
				// disabled. With packaging on, the file dates and the counters el, eo, NNjy9, er,
				// et and overwrittenCount stay unchanged here.
				if (writeSuccessful == true && hc.CompressionSettings.EnablePackaging == false)
				{
					// For lists where the value is 1, the dates captured from the record or
					// version are used; otherwise the caller's dates are used. a.ai.vt receives
					// the created date and a.ai.vu the modified date, each only when its Retain
					// option is set.
					if (currentList.__n44743630dc4ac83e8f128480() == 1)
					{
						if (hc.FileOptions.RetainCreatedDate)
						{
							a.ai.vt(fileName, createdDate);
						}
						if (hc.FileOptions.RetainModifiedDate)
						{
							a.ai.vu(fileName, modifiedDate);
						}
					}
					else
					{
						if (hc.FileOptions.RetainCreatedDate)
						{
							a.ai.vt(fileName, itemCreatedDate);
						}
						if (hc.FileOptions.RetainModifiedDate)
						{
							a.ai.vu(fileName, itemModifiedDate);
						}
					}

					// Free buffers occupied by stream writer and stream object.
					if (binaryWriter != null)
					{
						binaryWriter.Flush();
						binaryWriter.Close();
					}
					if (fileStream != null)
					{
						fileStream.Dispose();
						fileStream = null;
					}

					if (a.ai.GVnxmZ != null)
					{
						a.ai.GVnxmZ.Dispose();
						a.ai.GVnxmZ.Close();
						a.ai.GVnxmZ = null;
					}

					// Update the export summary.
					if (ResultNumber == 1)
					{
						// A new file adds ge to el and eo, then counts under NNjy9 for versions or
						// under er or et by list kind; the et branch also clears dz. An overwrite
						// adds ge the same way but increments only overwrittenCount.
						el += ge;
						eo += ge;
						if (isVersionItem == true)
						{
							NNjy9++;
						}
						else
						{
							if (currentList.__n44743630dc4ac83e8f128480() == 1)
							{
								er++;
							}
							else
							{
								dz = string.Empty;
								et++;
							}
						}
					}
					else if (ResultNumber == 3)
					{
						el += ge;
						eo += ge;
						overwrittenCount++;
					}
				}
			}

			return writeSuccessful;
		}

		/// <summary>
		/// Calls a.ai.JDuol only when a.ai.vv returns true for the name. Any exception is logged
		/// with the name and swallowed, so the caller cannot tell whether the delete happened.
		/// </summary>
		private void DeleteFile(string fileName)
		{
			try
			{
				if (a.ai.vv(fileName))
				{
					a.ai.JDuol(fileName);
				}
			}
			catch (Exception ex)
			{
				LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
						be.ags(), be.bac(), new object[] { fileName, ex.Message });
			}
		}

		/// <summary>
		/// Registers output columns only when MetadataFileWriter exists and IsSuccessful is true.
		/// Columns are added in this sequence: hh, then hj or itemUrlColumn, hm and hl depending on
		/// the list kind and ExportPhysicalFile, then hk, the permission columns, and one header
		/// per field in ColumnSet.bns. An exception stops further columns and leaves its message in
		/// bnj.
		/// </summary>
		private void CreateExportColumns(RemoteSiteModel.SiteList item)
		{
			if (MetadataFileWriter != null && MetadataFileWriter.IsSuccessful)
			{
				try
				{
					MetadataFileWriter.AlternateHeaders = hc.AlternateHeaders;

					// Create the base data columns.
					hh = MetadataFileWriter.AddColumn(be.ahf(), be.adm(), true);
					if (hc.FileOptions.ExportPhysicalFile && item.__n44743630dc4ac83e8f128480() == 1)
					{
						hj = MetadataFileWriter.AddColumn(be.Ђ(), be.adm(), true);
					}
					if (item.__n44743630dc4ac83e8f128480() != 1)
					{
						itemUrlColumn = MetadataFileWriter.AddColumn(be.azy(), be.adm(), false);
						hm = MetadataFileWriter.AddColumn(be.aab(), be.adm(), false);
					}
					if (hc.FileOptions.ExportPhysicalFile && item.__n44743630dc4ac83e8f128480() != 1)
					{
						hl = MetadataFileWriter.AddColumn(be.azz(), be.adm(), false);
					}
					hk = MetadataFileWriter.AddColumn(be.baa(), be.adm(), false);

					// Create the permission columns.
					if (hc.PermissionOptions.ExportPermission && currentWeb.__n3bb7b983834f2523ff7a01f9())
					{
						// Permission columns need both ExportPermission and a true result from
						// currentWeb.__n3bb7b983834f2523ff7a01f9(); the inherited column
						// additionally needs CreateInheritedColumn.
						hi = MetadataFileWriter.AddColumn(be.ayx(), be.adm(), false);

						if (hc.PermissionOptions.CreateInheritedColumn)
						{
							inheritedPermissionColumn = MetadataFileWriter.AddColumn(be.ayy(), be.adm(), false);
						}
					}

					// Create the metadata columns.
					MetadataFileWriter.AddColumnHeaders(ColumnSet.bns.GetEnumerator());
				}
				catch (ApplicationException appEx)
				{
					bnj = appEx.Message;
					LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
							be.azd(), be.bab(), appEx.Message);
				}
				catch (Exception ex)
				{
					bnj = ex.Message;
					LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
							be.azd(), be.bab(), ex.Message);
				}
			}
		}

		/// <summary>
		/// Prefers the adj property, then the adk property with every occurrence of be.azw()
		/// removed. A null table, a missing key or a null value gives an empty string. Setting
		/// itemProps to null in finally clears only the local parameter, not the caller's table.
		/// </summary>
		private string GetVersionNumber(Hashtable itemProps)
		{
			string versionNumber = string.Empty;

			try
			{
				if (itemProps != null)
				{
					if (itemProps.ContainsKey(be.adj()))
					{
						versionNumber = itemProps[be.adj()] != null ? itemProps[be.adj()].ToString() : "";
					}
					else if (itemProps.Contains(be.adk()))
					{
						versionNumber = itemProps[be.adk()] != null ? itemProps[be.adk()].ToString() : "";
						if (!string.IsNullOrEmpty(versionNumber))
						{
							versionNumber = versionNumber.Replace(be.azw(), "");
						}
					}
					else
					{
						versionNumber = string.Empty;
					}
				}
			}
			catch (Exception ex)
			{
				LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
						be.akj(), be.azx(), ex.Message);
			}
			finally
			{
				itemProps = null;
			}
			return versionNumber;
		}

		/// <summary>
		/// Reads adk first and falls back to adj, the reverse of the Hashtable overload, and strips
		/// nothing. A present key with a null value returns null rather than an empty string. A
		/// non-string value fails the cast with InvalidCastException, which is logged and leaves
		/// the empty string as the result.
		/// </summary>
		private string GetVersionNumber(RemoteSiteModel.ExportItem item)
		{
			string versionNumber = string.Empty;

			try
			{
				if (item != null && item.GetItemProperties() != null)
				{
					if (item.GetItemProperties().Contains(be.adk()))
					{
						versionNumber = (string)item.GetItemProperties()[be.adk()];
					}
					else if (item.GetItemProperties().ContainsKey(be.adj()))
					{
						versionNumber = (string)item.GetItemProperties()[be.adj()];
					}
					else
					{
						versionNumber = string.Empty;
					}
				}
			}
			catch (Exception ex)
			{
				LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
						be.akj(), be.azv(), ex.Message);
			}
			finally
			{
				item = null;
			}
			return versionNumber;
		}

		/// <summary>
		/// Searches three places in order: list item property ayz, list item property Ћ, then item
		/// property azt. The first key found wins even if its value is empty, and finding none
		/// gives an empty string. A found key with a null value throws on ToString; this is logged
		/// and the empty result is kept.
		/// </summary>
		private string GetUserFolderRelativePath(RemoteSiteModel.ExportItem item)
		{
			string userFileFolderRelativePath = string.Empty;

			try
			{
				if (item.GetListItemProperties().Contains(be.ayz()))
				{
					userFileFolderRelativePath = item.GetListItemProperties()[be.ayz()].ToString();
				}
				else if (item.GetListItemProperties().Contains(be.Ћ()))
				{
					userFileFolderRelativePath = item.GetListItemProperties()[be.Ћ()].ToString();
				}
				else if (item.GetItemProperties().Contains(be.azt()))
				{
					userFileFolderRelativePath = item.GetItemProperties()[be.azt()].ToString();
				}
			}
			catch (Exception ex)
			{
				LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
						be.akj(), be.azu(), ex.Message);
			}
			finally
			{
				item = null;
			}

			return userFileFolderRelativePath;
		}

		/// <summary>
		/// For every field in ColumnSet.bns, takes the entry in he for the field's internal name,
		/// sets its tc and stores it back in he. With appendToExportFile the value comes from
		/// itemProp; otherwise it comes from fileProperties under the encoded e3qLTZ name. Values
		/// whose fPbqP is be.Ғ() or be.ame() are reparsed as dates and rewritten with
		/// DateTime.ToString(), and text that does not parse is left as it is.
		/// </summary>
		private void FillMetadataColumns(RemoteSiteModel.SiteList item, bool appendToExportFile, Hashtable itemProp,
			Hashtable fileProperties)
		{
			object value = null;
			string dispName = string.Empty;
			aa dataColumn = default(aa);
			StringBuilder error = new StringBuilder();
			CultureInfo listCulture = CultureInfo.InvariantCulture;
			try
			{
				// If the list's locale id is not a valid culture, the constructor throws, the
				// outer catch logs it and no field is filled.
				listCulture = new CultureInfo(item.GetLocaleId(), false);
				foreach (RemoteSiteModel.RemoteListField enmDCol in ColumnSet.bns)
				{
					dataColumn = default(aa);
					dispName = enmDCol.GetInternalName();
					dataColumn = (aa)he[dispName];
					value = null;

					if (appendToExportFile)
					{
						try
						{
							if (itemProp != null)
							{
								value = itemProp[dispName];
							}
						}
						catch (Exception dataEx)
						{
							error.AppendFormat(be.azp(), enmDCol.BYp5WZ(), dataEx.Message);
							LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
									be.ags(), be.azq(), new object[] { enmDCol.BYp5WZ(), dispName, dataColumn.eHtMe, dataEx.Message });
						}
						finally
						{
							// Runs in finally, so tc is set and stored even when reading itemProp
							// failed; in that case value is null.
							dataColumn.tc = value;

							if (value != null && (dataColumn.fPbqP == be.Ғ() || dataColumn.fPbqP == be.ame()))
							{
								DateTime dateValue;
								// AssumeUniversal reads text with no zone as UTC, and the parse
								// then returns local time. Example: "10:00" becomes 11:00 on a
								// UTC+1 machine.
								if (DateTime.TryParse(dataColumn.tc.ToString(), listCulture, DateTimeStyles.AssumeUniversal, out dateValue))
								{
									dataColumn.tc = dateValue.ToString();
								}
							}

							he[dispName] = dataColumn;
						}
					}
					else if (fileProperties != null && fileProperties.ContainsKey(TextUtilities.FieldNameEncoder.EncodeFieldName(dataColumn.e3qLTZ)))
					{
						// Loop through the file/folder properties and get the value.
						value = fileProperties[TextUtilities.FieldNameEncoder.EncodeFieldName(dataColumn.e3qLTZ)];
						dataColumn.tc = value;

						try
						{
							if (value != null)
							{
								if (dataColumn.fPbqP == be.Ғ() ||
									dataColumn.fPbqP == be.ame())
								{
									// With eHtMe set, the exact formats be.azr() and be.azs() are
									// tried before the general parse. The first also uses
									// AdjustToUniversal, so its result stays in UTC, while the
									// other two convert to local time.
									if (dataColumn.eHtMe)
									{
										DateTime dtTemp = DateTime.Now;
										if (DateTime.TryParseExact(dataColumn.tc.ToString(), be.azr(),
												listCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out dtTemp))
										{
											dataColumn.tc = dtTemp.ToString();
										}
										else if (DateTime.TryParseExact(dataColumn.tc.ToString(), be.azs(), listCulture,
											DateTimeStyles.AssumeUniversal, out dtTemp))
										{
											dataColumn.tc = dtTemp.ToString();
										}
										else if (DateTime.TryParse(dataColumn.tc.ToString(), listCulture,
											DateTimeStyles.AssumeUniversal, out dtTemp))
										{
											dataColumn.tc = dtTemp.ToString();
										}
									}
									else
									{
										DateTime dtTemp = DateTime.Now;

										if (DateTime.TryParse(dataColumn.tc.ToString(), listCulture,
										DateTimeStyles.AssumeUniversal, out dtTemp))
										{
											dataColumn.tc = dtTemp.ToString();
										}
									}
								}
							}
						}
						catch (Exception eventEx)
						{
							error.AppendFormat(be.azp(), enmDCol.BYp5WZ(), eventEx.Message);
							LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
									be.ags(), be.azq(), new object[] { enmDCol.BYp5WZ(), dispName, dataColumn.eHtMe, eventEx.Message });
						}
						finally
						{
							he[dispName] = dataColumn;
						}
					}
					else
					{
						// No source applies and value is still null, so tc is cleared and a value
						// from an earlier item does not remain in he.
						dataColumn.tc = value;
						he[dispName] = dataColumn;
					}
				}
			}
			catch (Exception ex)
			{
				LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
						be.ags(), be.azq(), ex.Message);
			}
			finally
			{
				if (error.Length > 0)
				{
					// Drops the last two characters of the collected text, the tail of the final
					// be.azp() entry, before mr merges it into ds.
					error.Remove(error.Length - 2, 2);
					ds = mr(error.ToString(), ds);
				}
			}
		}

		/// <summary>
		/// Writes one column value through MetadataFileWriter.ButXn, choosing the form by fPbqP or
		/// V5SPPZ. There is at most one ButXn call per invocation, and none when an exception comes
		/// first. columnScope carries the field into the MWA3JZ predicate used to search the custom
		/// formats. When a usable format is found, the value goes to mu and this method writes
		/// nothing itself.
		/// </summary>
		private void WriteMetadataValue(aa columnData, RemoteSiteModel.RemoteListField metadataColumn)
		{   // Customize the displayed values for following metadata.

			Pelvera.SPListX.Exporting.Model.MetadataFormats format;
			List<Pelvera.SPListX.Exporting.Model.MetadataFormats> customFormats;
			Predicate<Pelvera.SPListX.Exporting.Model.MetadataFormats> formatMatch = null;
			ListExporter.aq columnScope = new ListExporter.aq();
			columnScope.yo = metadataColumn;
			try
			{
				#region Check and customize the lookup values
				// The be.З() type is replaced by the field's own type string when that is
				// non-empty, so the branches below test the new type.
				if (string.Equals(columnData.fPbqP, be.З()) && !string.IsNullOrEmpty(
					columnScope.yo.GetTypeAsString()))
				{
					columnData.fPbqP = columnScope.yo.GetTypeAsString();
				}
				#endregion Check and customize the lookup values

				#region Check and customize the numeric and date values

				format = null;
				customFormats = hc.Metadata.MetadataCustomFormats;
				// With custom formats configured, only a predicate match is taken; no match, or a
				// match without customFormat, falls back to GetDefaultFormat just below.
				if (customFormats.Count > 0)
				{
					List<Pelvera.SPListX.Exporting.Model.MetadataFormats> customFormats1 = customFormats;
					if (formatMatch == null)
					{
						formatMatch = new Predicate<Pelvera.SPListX.Exporting.Model.MetadataFormats>(columnScope.MWA3JZ);
					}
					format = customFormats1.Find(formatMatch);
				}
				else
				{
					format = GetDefaultFormat(columnData.fPbqP.ToString());
				}

				// Try using the default formats if no formats are matching the specified custom formats.
				if (format == null || format.customFormat == null)
				{
					format = GetDefaultFormat(columnData.fPbqP.ToString());
				}

				// Customized numeric or datetime value.
				if (format != null && format.customFormat != null)
				{
					// The column name tb is stored in the format object before it is passed to mu.
					format.columnName = columnData.tb.ToString();
					mu(columnData.fPbqP, columnData.tc.ToString(),
												columnScope.yo, format);
				}
				else if (string.Equals(columnData.V5SPPZ, be.abl()) ||
					string.Equals(columnData.V5SPPZ, be.aav()))
				{
					// For these V5SPPZ types the value is parsed as a double and passed through
					// mq; text that does not parse is written as 0.
					double dValue = 0;
					if (double.TryParse(columnData.tc.ToString(), out dValue))
					{
						dValue = mq(dValue);
					}

					MetadataFileWriter.ButXn(dValue.ToString());
				}
				else if (string.Equals(columnData.fPbqP, be.azk()))
				{
					MetadataFileWriter.ButXn(mb(columnScope.yo, columnData.tc.ToString()));
				}
				else if (string.Equals(columnData.fPbqP, be.azl()))
				{
					string currencySymbol = string.Empty;

					// Check and inject the currency format.
					if (columnScope.yo.Vkdgi().Attributes[be.azm()] != null)
					{
						string lcid = columnScope.yo.Vkdgi().Attributes[be.azm()].Value;
						CultureInfo columnCulture = new CultureInfo(Convert.ToInt32(lcid));
						currencySymbol = columnCulture.NumberFormat.CurrencySymbol;
					}

					MetadataFileWriter.ButXn(currencySymbol + be.Ь() + columnData.tc.ToString());
				}
				else if (string.Equals(columnData.fPbqP, be.anf()))
				{
					string error = string.Empty;

					// The resolver reports problems through error; any non-empty error writes the
					// raw value instead of returnValue.
					string returnValue = hb.MFcEb().rcq6mZ(currentWeb.__n1953fde343b39b9acb0f4be5(),
														hb,
														columnData.tc.ToString(),
														currentList,
														ref error);
					if (string.IsNullOrEmpty(error))
					{
						MetadataFileWriter.ButXn(returnValue);
					}
					else
					{
						MetadataFileWriter.ButXn(columnData.tc.ToString());
					}
				}
				else if (string.Equals(columnData.fPbqP, be.қ()))
				{
					// When the field's flag is set, the value is scaled by 100 and formatted with
					// be.azn(). Example: 0.25 becomes 25, and unparsable text becomes 0. Otherwise
					// the raw text is written.
					if (columnScope.yo.__n99268b25ffc647b973f618d3())
					{
						double percentageValue = 0;
						double.TryParse(columnData.tc.ToString(), out percentageValue);

						percentageValue *= 100;

						MetadataFileWriter.ButXn(string.Format(be.azn(), percentageValue.ToString()));
					}
					else
					{
						MetadataFileWriter.ButXn(columnData.tc.ToString());
					}
				}

					#endregion Check and customize the numeric and date values

				else
				{
					MetadataFileWriter.ButXn(columnData.tc.ToString());
				}
			}
			catch (Exception ex)
			{
				// Errors are only logged, so the caller is not told whether a value was written
				// for this column.
				LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(
						be.akj(), be.azo(), ex.Message);
			}
		}
		#endregion Export
	}
}
