/*
 * Builds file names, folder names and file paths for exported items by filling templates with
 * values from the export item, its list and its parent item. The templates come from the task
 * settings or from the VersionFolderOptions given to the constructor, and most results pass
 * through SanitizeFileName. Each template-filling method wraps its work in a try block that logs
 * exceptions under the task id read at construction, then returns the text built up to that point.
 * Numbered names come from three schemes. GetUniqueFilePath claims a path on disk and in the
 * static reservedPaths map, which ReleaseReservedPath later frees. BuildUniqueAlternateName counts
 * up against a caller-supplied list of names, and BuildMetadataFilePath counts up against files
 * already on disk.
 */
using App.Resources;
using App.Sharepoint.Export;
using FileSystem;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text;
using System.Threading.Tasks;
using Pelvera.SPListX;

namespace ExportTasks
{
	internal partial class FileNameBuilder
	{
		/// <summary>
		/// Blocks the calling thread on GetTaskIdAsync so that taskId is ready for every later log
		/// entry; the id is read once and never refreshed.
		/// </summary>
		internal FileNameBuilder(ExportApi.IExportItem exportItem, ExportApi.IListItem listItem, VersionFolderOptions folderOptions)
		{
			this.item = exportItem;
			this.parentItem = listItem;
			this.versionFolderOptions = folderOptions;
			this.taskId = exportItem.GetTaskIdAsync().Result;
		}

		/// <summary>
		/// Fills the AlternateFileName template from the task settings; if that setting is blank
		/// after trimming, the result is an empty string. Unlike the other builders here, the
		/// returned text is neither trimmed of trailing dots nor passed through SanitizeFileName.
		/// Replacements run in the order below, so a value inserted early that contains a later
		/// token is itself rewritten.
		/// </summary>
		internal string BuildAlternateFileName(string fileName, string fileUrl, string createdBy, string modifiedBy, string versionLabel)
		{
			string result = string.Empty;
			try
			{
				bool flag = !string.IsNullOrEmpty(SharePointListExporter.TaskSettings.FileOptions.AlternateFileName.Trim());
				if (flag)
				{
					string[] array = fileUrl.Split(new char[]
					{
						'/'
					});
					// The second-to-last URL segment is taken, e.g. 'sites/Docs/Folder/a.txt'
					// gives 'Folder'. A URL with no '/' throws here, before result is assigned, so
					// the catch leaves the returned name empty.
					int num = array.Count<string>();
					string fullFileTitle = array[num - 2];
					result = SharePointListExporter.TaskSettings.FileOptions.AlternateFileName.Trim();
					result = result.Replace(StringTable.ReadDateToken(), DateTime.Now.ToString(StringTable.ReadDateFormat()));
					result = result.Replace(StringTable.ReadTextAt16792Length20(), SharePointListExporter.TaskSettings.GetTaskName());
					result = result.Replace(StringTable.ReadTextAt20728Length12(), Guid.NewGuid().ToString(StringTable.DecodeAt132Len2()));
					// Convert.ToDateTime parses the item's created value with the invariant
					// culture; a value it cannot parse throws, and the partly filled template is
					// returned.
					result = result.Replace(StringTable.ReadTextAt20414Length26(), Convert.ToDateTime(this.item.GetCreated(), CultureInfo.InvariantCulture).ToString(StringTable.ReadDateFormat()));
					result = result.Replace(StringTable.ReadTextAt20260Length28(), Convert.ToDateTime(this.item.GetModified(), CultureInfo.InvariantCulture).ToString(StringTable.ReadDateFormat()));
					result = result.Replace(StringTable.ReadTextAt15174Length22(), createdBy);
					result = result.Replace(StringTable.ReadTextAt19418Length24(), modifiedBy);
					result = result.Replace(StringTable.ReadTextAt18992Length24(), fullFileTitle);
					// The file-name token gets Path.GetFileNameWithoutExtension here, whereas
					// BuildUniqueAlternateName uses StripExtension for the same token.
					result = result.Replace(StringTable.ReadTextAt18640Length20(), Path.GetFileNameWithoutExtension(fileName));
					result = result.Replace(StringTable.ReadTextAt18152Length14(), this.item.GetName());
					result = result.Replace(StringTable.ReadTextAt17956Length30(), versionLabel);
					result = result.Replace(StringTable.ReadTextAt7204Length20(), this.item.GetList().GetTitle());
				}
			}
			catch (Exception ex)
			{
				Diagnostics2.DiagnosticLogger.GetInstance().WriteError(this.taskId, StringTable.ReadText220(), StringTable.ReadTextAt10836Length20(), new string[]
				{
					ex.Message
				});
			}
			return result;
		}

		/// <summary>
		/// Turns a title into a full path. Without the numbering token, the path is composed
		/// directly from folderPath, the sanitized title and filePath's extension, with no check on
		/// disk. With the token, numbers are tried in turn, and the first candidate that neither
		/// exists on disk nor is already in reservedPaths is reserved and returned.
		/// </summary>
		internal string GetUniqueFilePath(string filePath, string folderPath, string fileTitle)
		{
			string text = filePath;
			bool flag = fileTitle.Contains(StringTable.ReadTextAt16276Length14());
			if (flag)
			{
				bool flag2 = true;
				int num = 1;
				string extension = Path.GetExtension(filePath);
				try
				{
					// num is raised before use, so the first candidate carries 2 and the last one
					// tried carries 101. If all 100 candidates are taken, the result is the last
					// candidate found on disk, or the unchanged filePath when every candidate was
					// only reserved.
					while (flag2 && num <= 100)
					{
						num++;
						string newFileTitle = fileTitle.Replace(StringTable.ReadTextAt16276Length14(), num.ToString());
						string floatingFileName = string.Format(StringTable.ReadTextAt10290Length20(), folderPath, FileNameBuilder.SanitizeFileName(newFileTitle.TrimEnd(new char[]
						{
							'.'
						})), extension);
						// A file already on disk is remembered as the fallback but not chosen; the
						// loop moves on to the next number.
						bool flag3 = LongPathFile.FileExists(floatingFileName);
						if (flag3)
						{
							text = floatingFileName;
						}
						else
						{
							// TryAdd is atomic on the static map, so among callers on different
							// threads or instances only one gets a given path; a caller that loses
							// moves on to the next number.
							bool flag4 = FileNameBuilder.reservedPaths.TryAdd(floatingFileName, newFileTitle);
							if (flag4)
							{
								// Creating and at once disposing an empty file puts the claim on
								// disk as well, so later FileExists checks see the name as taken.
								// The break leaves the loop after the using block has closed the
								// stream.
								using (LongPathFile.CreateFileStream(floatingFileName))
								{
									text = floatingFileName;
									// The log entry is queued through Post rather than written
									// inline; the lambda captures this iteration's
									// floatingFileName.
									Diagnostics2.DiagnosticLogger.Post(new Action(() => Diagnostics2.DiagnosticLogger.GetInstance().WriteLine(this.taskId, StringTable.ReadText220(), StringTable.ReadText222(), new string[]
									{
										StringTable.ReadText223(),
										floatingFileName
									})));
									break;
								}
							}
						}
					}
				}
				catch (Exception ex)
				{
					// A failure is logged with both inputs and leaves text at whatever it held,
					// which may be the unchanged filePath.
					Diagnostics2.DiagnosticLogger.GetInstance().WriteError(this.taskId, StringTable.ReadText220(), StringTable.ReadText222(), new string[]
					{
						StringTable.ReadTextAt9048Length36(),
						filePath,
						fileTitle,
						ex.Message
					});
				}
			}
			else
			{
				string extension2 = Path.GetExtension(filePath);
				// Trailing dots are dropped from the title before it is sanitized.
				text = string.Format(StringTable.ReadTextAt10290Length20(), folderPath, FileNameBuilder.SanitizeFileName(fileTitle.TrimEnd(new char[]
				{
					'.'
				})), extension2);
			}
			return text;
		}

		/// <summary>
		/// Frees a path claimed by GetUniqueFilePath so the same name can be handed out again. The
		/// key must match the returned path exactly, since the map uses the default ordinal string
		/// comparison. The file created on disk is not deleted, and the result is false when the
		/// path was never reserved or was already released.
		/// </summary>
		internal bool ReleaseReservedPath(string filePath)
		{
			string text = string.Empty;
			return FileNameBuilder.reservedPaths.TryRemove(filePath, out text);
		}

		/// <summary>
		/// Cuts at the last '.', e.g. 'a.b.txt' gives 'a.b' and '.txt' gives an empty string; a
		/// name with no dot is returned whole. Unlike Path.GetFileNameWithoutExtension, it does not
		/// stop at directory separators.
		/// </summary>
		private string StripExtension(string fileName)
		{
			int num = fileName.LastIndexOf('.');
			bool flag = num > -1;
			string result;
			if (flag)
			{
				result = fileName.Substring(0, num);
			}
			else
			{
				result = fileName;
			}
			return result;
		}

		/// <summary>
		/// Performs the same template fill as BuildAlternateFileName, but the file-name token gets
		/// StripExtension(fileName). When the template has the numbering token, a counter makes the
		/// name unique against existingNames. The returned name excludes the extension and is
		/// sanitized with trailing dots removed.
		/// </summary>
		internal string BuildUniqueAlternateName(List<string> existingNames, string fileUrl, string createdBy, string modifiedBy, string versionLabel, string fileName)
		{
			string candidateName = "";
			string result = string.Empty;
			try
			{
				bool flag = !string.IsNullOrEmpty(SharePointListExporter.TaskSettings.FileOptions.AlternateFileName.Trim());
				if (flag)
				{
					string[] array = fileUrl.Split(new char[]
					{
						'/'
					});
					int num = array.Count<string>();
					string fullFileTitle = array[num - 2];
					result = SharePointListExporter.TaskSettings.FileOptions.AlternateFileName.Trim();
					result = result.Replace(StringTable.ReadDateToken(), DateTime.Now.ToString(StringTable.ReadDateFormat()));
					result = result.Replace(StringTable.ReadTextAt16792Length20(), SharePointListExporter.TaskSettings.GetTaskName());
					result = result.Replace(StringTable.ReadTextAt20728Length12(), Guid.NewGuid().ToString(StringTable.DecodeAt132Len2()));
					result = result.Replace(StringTable.ReadTextAt20414Length26(), Convert.ToDateTime(this.item.GetCreated(), CultureInfo.InvariantCulture).ToString(StringTable.ReadDateFormat()));
					result = result.Replace(StringTable.ReadTextAt20260Length28(), Convert.ToDateTime(this.item.GetModified(), CultureInfo.InvariantCulture).ToString(StringTable.ReadDateFormat()));
					result = result.Replace(StringTable.ReadTextAt15174Length22(), createdBy);
					result = result.Replace(StringTable.ReadTextAt19418Length24(), modifiedBy);
					result = result.Replace(StringTable.ReadTextAt18992Length24(), fullFileTitle);
					result = result.Replace(StringTable.ReadTextAt18640Length20(), this.StripExtension(fileName));
					result = result.Replace(StringTable.ReadTextAt18152Length14(), this.item.GetName());
					result = result.Replace(StringTable.ReadTextAt17956Length30(), versionLabel);
					result = result.Replace(StringTable.ReadTextAt7204Length20(), this.item.GetList().GetTitle());
					bool flag2 = result.Contains(StringTable.ReadTextAt16276Length14());
					if (flag2)
					{
						int num2 = 1;
						// The numbering token is swapped for a placeholder kept in result, so each
						// attempt derives its candidate from the same base string by replacing
						// only the placeholder.
						result = result.Replace(StringTable.ReadTextAt16276Length14(), StringTable.ReadTextAt13850Length6());
						candidateName = result.Replace(StringTable.ReadTextAt13850Length6(), num2.ToString());
						candidateName += Path.GetExtension(fileName);
						// The lambda reads the captured candidateName, so each test sees the
						// latest candidate. The comparison includes the extension and ignores
						// case. With a base of 'Report_' plus the placeholder, extension '.docx'
						// and existingNames holding 'report_1.DOCX', the loop settles on
						// 'Report_2.docx'. There is no upper bound; the loop ends because
						// existingNames is finite.
						while (existingNames.FirstOrDefault((string name) => name.Equals(candidateName, StringComparison.InvariantCultureIgnoreCase)) != null)
						{
							num2++;
							candidateName = result.Replace(StringTable.ReadTextAt13850Length6(), num2.ToString()) + Path.GetExtension(fileName);
						}
						// Removes the extension's length from the end, turning 'Report_2.docx'
						// into 'Report_2'.
						result = candidateName.Substring(0, candidateName.Length - Path.GetExtension(fileName).Length);
					}
				}
			}
			catch (Exception ex)
			{
				Diagnostics2.DiagnosticLogger.GetInstance().WriteError(this.taskId, StringTable.ReadText220(), StringTable.ReadTextAt13704Length60(), new string[]
				{
					ex.Message
				});
			}
			// TrimEnd runs before SanitizeFileName's whitespace trim, so 'a. ' keeps its dot and
			// becomes 'a.'.
			return FileNameBuilder.SanitizeFileName(result.TrimEnd(new char[]
			{
				'.'
			}));
		}

		/// <summary>
		/// Fills the MetadataFileName template with no blank check, so an empty setting yields an
		/// empty name. A null parentItem contributes an empty string. The extension token receives
		/// Path.GetExtension, which includes the leading dot, e.g. '.docx'. The GUID uses the
		/// default format rather than the format string used for alternate names.
		/// </summary>
		internal string BuildMetadataFileName(string fileName)
		{
			string text = string.Empty;
			try
			{
				text = SharePointListExporter.TaskSettings.Metadata.MetadataFileName.Trim();
				text = text.Replace(StringTable.ReadTextAt31824Length22(), this.item.GetList().GetTitle());
				text = text.Replace(StringTable.ReadTextAt12224Length28(), DateTime.Now.ToString(StringTable.ReadTextAt10436Length16()));
				text = text.Replace(StringTable.ReadTextAt6348Length36(), DateTime.Now.ToString(StringTable.ReadTextAt10436Length28()));
				text = text.Replace(StringTable.ReadTextAt20728Length12(), Guid.NewGuid().ToString());
				text = text.Replace(StringTable.ReadTextAt10016Length22(), this.parentItem?.GetTitle() ?? string.Empty);
				text = text.Replace(StringTable.ReadTextAt4400Length32(), Path.GetExtension(fileName));
				text = text.Replace(StringTable.ReadTextAt33490Length46(), Path.GetFileNameWithoutExtension(fileName));
				text = text.Replace(StringTable.ReadTextAt2336Length18(), this.item.GetName());
				text = text.Replace(StringTable.ReadTextAt1986Length14(), this.item.GetTitle());
			}
			catch (Exception ex)
			{
				Diagnostics2.DiagnosticLogger.GetInstance().WriteError(this.taskId, StringTable.ReadText220(), StringTable.ReadTextAt1042Length52(), new string[]
				{
					ex.Message
				});
			}
			return FileNameBuilder.SanitizeFileName(text.TrimEnd(new char[]
			{
				'.'
			}));
		}

		/// <summary>
		/// Resolves a field name to a sanitized value for use in names. Two special names, matched
		/// ignoring case, yield the item id or the item name without loading any fields. Any other
		/// name is looked up by internal name among the list's fields, and the item's field values
		/// are loaded only once a match is found.
		/// </summary>
		internal async Task<string> GetItemValueAsync(string fieldName, long itemId)
		{
			string value = string.Empty;
			try
			{
				bool flag = fieldName.Equals(StringTable.ReadText217(), StringComparison.InvariantCultureIgnoreCase);
				if (flag)
				{
					value = itemId.ToString();
				}
				else
				{
					bool flag2 = fieldName.Equals(StringTable.ReadText218(), StringComparison.InvariantCultureIgnoreCase);
					if (flag2)
					{
						value = this.item.GetName();
					}
					else
					{
						// When no field's internal name matches, value stays empty and the method
						// returns an empty string.
						IList<ExportApi.ExportContext2> list = await this.item.GetList().GetFieldsAsync();
						using (IEnumerator<ExportApi.ExportContext2> enumerator = list.GetEnumerator())
						{
							while (enumerator.MoveNext())
							{
								ExportApi.ExportContext2 field = enumerator.Current;
								bool flag3 = string.Equals(field.GetInternalName(), fieldName, StringComparison.InvariantCultureIgnoreCase);
								if (flag3)
								{
									Dictionary<ExportApi.ExportContext2, ExportApi.FieldCellValue> fieldValues = await this.item.GetFieldValuesAsync();
									bool flag4 = fieldValues.ContainsKey(field);
									if (flag4)
									{
										value = fieldValues[field].ValueText;
									}
									// A matched field with no entry in the values map, or with an
									// empty ValueText, gets the fallback text from ReadText219
									// instead.
									bool flag5 = string.IsNullOrEmpty(value);
									if (flag5)
									{
										value = StringTable.ReadText219();
									}
									break;
								}
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
				// A null fieldName or a failed fetch lands here, and the method returns whatever
				// value held at that point.
				Diagnostics2.DiagnosticLogger.GetInstance().WriteError(this.taskId, StringTable.ReadText220(), StringTable.ReadText221(), new string[]
				{
					ex.Message
				});
			}
			return FileNameBuilder.SanitizeFileName(value.TrimEnd(new char[]
			{
				'.'
			}));
		}

		/// <summary>
		/// Returns an empty name unless CreateFolderForAttachments is set; the template is
		/// AttachmentFolderName from the task settings. Any failure is logged together with the
		/// partly filled text, which is also what gets returned.
		/// </summary>
		internal string GetAttachmentFolderName()
		{
			string text = string.Empty;
			try
			{
				bool createFolderForAttachments = SharePointListExporter.TaskSettings.FolderOptions.CreateFolderForAttachments;
				if (createFolderForAttachments)
				{
					text = SharePointListExporter.TaskSettings.FileOptions.AttachmentFolderName.Trim();
					text = text.Replace(StringTable.ReadTextAt6746Length16(), this.item.GetName());
					text = text.Replace(StringTable.ReadTextAt6480Length20(), this.item.GetTitle());
					text = text.Replace(StringTable.ReadTextAt7204Length20(), this.item.GetList().GetTitle());
					text = text.Replace(StringTable.ReadWebTitleToken(), this.item.GetList().GetWeb().GetTitle());
					text = text.Replace(StringTable.ReadTextAt16792Length20(), SharePointListExporter.TaskSettings.GetTaskName());
					text = text.Replace(StringTable.ReadDateToken(), DateTime.Now.ToString(StringTable.ReadDateFormat()));
				}
			}
			catch (Exception ex)
			{
				Diagnostics2.DiagnosticLogger.GetInstance().WriteError(this.taskId, StringTable.ReadText220(), StringTable.ReadTextAt35610Length62(), new string[]
				{
					text,
					ex.Message
				});
			}
			return FileNameBuilder.SanitizeFileName(text.TrimEnd(new char[]
			{
				'.'
			}));
		}

		/// <summary>
		/// The template comes from the VersionFolderOptions given to the constructor:
		/// LatestVersionFolderName when VersionType is LatestVersion, VersionFolderName otherwise.
		/// An empty template skips the replacements and yields an empty folder name.
		/// </summary>
		internal string GetVersionFolderName(string versionLabel)
		{
			string text = string.Empty;
			try
			{
				bool flag = SharePointListExporter.TaskSettings.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.LatestVersion;
				if (flag)
				{
					text = this.versionFolderOptions.LatestVersionFolderName;
				}
				else
				{
					text = this.versionFolderOptions.VersionFolderName;
				}
				bool flag2 = !string.IsNullOrEmpty(text);
				if (flag2)
				{
					text = text.Replace(StringTable.ReadTextAt17956Length30(), versionLabel);
					text = text.Replace(StringTable.ReadTextAt7204Length20(), this.item.GetList().GetTitle());
					text = text.Replace(StringTable.ReadDateToken(), DateTime.Now.ToString(StringTable.ReadDateFormat()));
				}
			}
			catch (Exception ex)
			{
				Diagnostics2.DiagnosticLogger.GetInstance().WriteError(this.taskId, StringTable.ReadText220(), StringTable.ReadTextAt4432Length40(), new string[]
				{
					ex.Message
				});
			}
			return FileNameBuilder.SanitizeFileName(text.TrimEnd(new char[]
			{
				'.'
			}));
		}

		/// <summary>
		/// Fills CustomFileVersionSeparateName, then appends fileName's extension outside the try
		/// block, so the extension is added even when filling failed. With an empty template the
		/// result is the extension alone, e.g. '.pdf' for 'a.pdf'. TrimEnd('.') only removes
		/// trailing dots, so that leading dot stays.
		/// </summary>
		internal string GetCustomVersionFileName(string fileName, string versionLabel)
		{
			string text = string.Empty;
			string extension = string.Empty;
			try
			{
				text = this.versionFolderOptions.CustomFileVersionSeparateName;
				extension = Path.GetExtension(fileName);
				bool flag = !string.IsNullOrEmpty(text);
				if (flag)
				{
					text = text.Replace(StringTable.ReadTextAt17956Length30(), versionLabel);
					text = text.Replace(StringTable.ReadTextAt7204Length20(), this.item.GetList().GetTitle());
					text = text.Replace(StringTable.ReadDateToken(), DateTime.Now.ToString(StringTable.ReadDateFormat()));
					text = text.Replace(StringTable.ReadTextAt18640Length20(), Path.GetFileNameWithoutExtension(fileName));
				}
			}
			catch (Exception ex)
			{
				Diagnostics2.DiagnosticLogger.GetInstance().WriteError(this.taskId, StringTable.ReadText220(), StringTable.ReadTextAt33254Length64(), new string[]
				{
					ex.Message
				});
			}
			text += extension;
			return FileNameBuilder.SanitizeFileName(text.TrimEnd(new char[]
			{
				'.'
			}));
		}

		/// <summary>
		/// Static counterpart of BuildMetadataFileName that takes the list and list item as
		/// arguments and logs with Guid.Empty, since there is no instance task id. It returns only
		/// the sanitized file name. When the template has its numbering token, candidates are
		/// composed into full paths under folderPath with extension and numbered from 1 until one
		/// does not exist on disk. Only the disk is consulted, not reservedPaths.
		/// </summary>
		internal static string BuildMetadataFilePath(ExportApi.ExportOptions list, ExportApi.IListItem listItem, string folderPath, string extension)
		{
			string text = string.Empty;
			try
			{
				text = SharePointListExporter.TaskSettings.Metadata.MetadataFileName.Trim();
				text = text.Replace(StringTable.ReadTextAt31824Length22(), list.GetTitle());
				text = text.Replace(StringTable.ReadTextAt12224Length28(), DateTime.Now.ToString(StringTable.ReadTextAt10436Length16()));
				text = text.Replace(StringTable.ReadTextAt6348Length36(), DateTime.Now.ToString(StringTable.ReadTextAt10436Length28()));
				text = text.Replace(StringTable.ReadTextAt20728Length12(), Guid.NewGuid().ToString());
				text = text.Replace(StringTable.ReadTextAt10016Length22(), listItem?.GetTitle() ?? string.Empty);
				// The presence check and the replacement use the same token text, which is
				// numbered.
				bool flag = text.Contains(StringTable.ReadTextAt25786Length24());
				if (flag)
				{
					int num = 1;
					text = text.Replace(StringTable.ReadTextAt25786Length24(), StringTable.ReadTextAt13850Length6());
					string text2 = text.Replace(StringTable.ReadTextAt13850Length6(), num.ToString());
					folderPath = string.Format(StringTable.ReadTextAt10290Length20(), folderPath, text2, extension);
					// folderPath now holds the full candidate, so later candidates recover the
					// folder with Path.GetDirectoryName. There is no upper bound on num.
					while (LongPathFile.FileExists(folderPath))
					{
						num++;
						text2 = text.Replace(StringTable.ReadTextAt13850Length6(), num.ToString());
						folderPath = string.Format(StringTable.ReadTextAt10290Length20(), Path.GetDirectoryName(folderPath), text2, extension);
					}
					// Only the numbered name is kept; the composed path is dropped.
					text = text2;
				}
			}
			catch (Exception ex)
			{
				Diagnostics2.DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.ReadText220(), StringTable.ReadTextAt1042Length66(), new string[]
				{
					ex.Message
				});
			}
			return FileNameBuilder.SanitizeFileName(text.TrimEnd(new char[]
			{
				'.'
			}));
		}

		/// <summary>
		/// Replaces each of the nine characters below with '_', cuts the result to 255 characters,
		/// then trims surrounding whitespace, so the final length can be under 255. For example,
		/// 'a:b?.txt' becomes 'a_b_.txt'. All other characters, including control characters, pass
		/// through unchanged.
		/// </summary>
		internal static string SanitizeFileName(string fileName)
		{
			StringBuilder stringBuilder = new StringBuilder(fileName);
			char[] array = new char[]
			{
				'\\',
				'/',
				':',
				'*',
				'?',
				'"',
				'<',
				'>',
				'|'
			};
			try
			{
				foreach (char oldChar in array)
				{
					stringBuilder.Replace(oldChar, '_');
				}
				bool flag = stringBuilder.Length > 255;
				if (flag)
				{
					stringBuilder.Remove(255, stringBuilder.Length - 255);
				}
			}
			catch (Exception ex)
			{
				Diagnostics2.DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.ReadText220(), StringTable.DecodeAt36112Len24(), new string[]
				{
					fileName,
					ex.Message
				});
			}
			return stringBuilder.ToString().Trim();
		}

		/// <summary>
		/// Counts paths reserved by GetUniqueFilePath and not yet released, across all instances.
		/// </summary>
		internal static int GetReservedPathCount()
		{
			return FileNameBuilder.reservedPaths.Count;
		}

		/// <summary>
		/// Supplies the version-folder and custom version file templates; set once in the
		/// constructor.
		/// </summary>
		private readonly VersionFolderOptions versionFolderOptions;

		/// <summary>
		/// Read once in the constructor and attached to every error and log entry from instance
		/// methods.
		/// </summary>
		private readonly Guid taskId;

		/// <summary>
		/// Shared by all instances and threads. Keys are full paths handed out by
		/// GetUniqueFilePath, and values are the numbered titles; entries stay until
		/// ReleaseReservedPath removes them.
		/// </summary>
		private static readonly ConcurrentDictionary<string, string> reservedPaths = new ConcurrentDictionary<string, string>();
	}
}
