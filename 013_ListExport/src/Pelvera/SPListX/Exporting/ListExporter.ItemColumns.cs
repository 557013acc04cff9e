/*
 * Writes one metadata row per exported list item and formats each field value for it.
 * InitializeColumns registers the fixed columns and then the field headers from ColumnSet.bqy.
 * WriteItem fills the fixed cells through SetValue, lets FillColumnValues load and normalize each
 * field value into hy, then walks ColumnSet.bqy again and writes each cell through
 * WriteColumnValue before SaveMetadata. Both field loops use the same ColumnSet.bqy order as the
 * headers, so cells line up with them. Errors are logged and gathered in kw and errorNotes, and at
 * the end they reach ResultRemarks.
 */
using LogAccess;
using __na963f81adc3205f5338c655e;
using RemoteSiteModel;
using RemoteConnection;
using Microsoft.SharePoint.Client;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.IO.Compression;
using System.Text;
using System.Web;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SPListX.CommonObjects;

namespace Pelvera.SPListX.Exporting
{
	public class ListExporter : u, C0mct, IMetadataTracker
	{
		/// <summary>
		/// Runs only when the writer exists and reports IsSuccessful. The order of the AddColumn
		/// calls fixes the order of the fixed columns. Both catch blocks keep the message in bqt
		/// and log it, so a failure here does not stop the export.
		/// </summary>
		private void InitializeColumns(SiteList context)
		{
			if (MetadataFileWriter != null && MetadataFileWriter.IsSuccessful)
			{
				try
				{
					MetadataFileWriter.AlternateHeaders = hw.AlternateHeaders;
					// Column handles must be created before AddColumnHeaders registers the field columns, so
					// they come first in the output. The third argument differs per column and is
					// left as each call passes it.
					ic = MetadataFileWriter.AddColumn(bg.afa(), bg.з(), true);
					// ie and ih are added under opposite values of __n44743630dc4ac83e8f128480()
					// (equal to 1, or not), so at most one of them exists for a given list.
					if (hw.FileOptions.ExportPhysicalFile && context.__n44743630dc4ac83e8f128480() == 1)
					{
						ie = MetadataFileWriter.AddColumn(bg.afe(), bg.з(), true);
					}
					itemUrlColumn = MetadataFileWriter.AddColumn(bg.brg(), bg.з(), false);
					ii = MetadataFileWriter.AddColumn(bg.awl(), bg.з(), false);
					if (hw.FileOptions.ExportPhysicalFile && context.__n44743630dc4ac83e8f128480() != 1)
					{
						// The third AddColumn argument is true only when packaging and attachment
						// packaging are both enabled.
						if (hw.CompressionSettings.EnablePackaging && hw.CompressionSettings.EnableAttachmentPackaging)
						{
							ih = MetadataFileWriter.AddColumn(bg.awm(), bg.з(), true);
						}
						else
						{
							ih = MetadataFileWriter.AddColumn(bg.awm(), bg.з(), false);
						}
					}
					ig = MetadataFileWriter.AddColumn(bg.awn(), bg.з(), false);
					// This condition matches the one in WriteItem that fills ij, ik, il and im. ij
					// and ik use bg.aax() and bg.Й() as headers, which are the same keys GetDates
					// reads.
					if (hw.Metadata.MetadataType == MetadataOptions.MetadataTypeOptions.Item && hw.Metadata.ExportMetadataColumns == MetadataOptions.ExportMetadataColumnsOptions.ExportAllUserDefined)
					{
						ij = MetadataFileWriter.AddColumn(bg.aax(), bg.alj(), false);
						ik = MetadataFileWriter.AddColumn(bg.Й(), bg.alj(), false);
						il = MetadataFileWriter.AddColumn(bg.avc(), bg.aoe(), false);
						im = MetadataFileWriter.AddColumn(bg.avb(), bg.aoe(), false);
					}
					// WriteItem fills these permission columns only when ExportItemPermissions is
					// also set.
					if (hw.PermissionOptions.ExportPermission && currentWeb.__n3bb7b983834f2523ff7a01f9())
					{
						id = MetadataFileWriter.AddColumn(bg.auv(), bg.з(), false);
						if (hw.PermissionOptions.CreateInheritedColumn)
						{
							inheritedPermissionColumn = MetadataFileWriter.AddColumn(bg.auw(), bg.з(), false);
						}
					}
					MetadataFileWriter.AddColumnHeaders(ColumnSet.bqy.GetEnumerator());
				}
				catch (ApplicationException e)
				{
					bqt = e.Message;
					ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.avf(), bg.awo(), e.Message);
				}
				catch (Exception ex)
				{
					bqt = ex.Message;
					ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.avf(), bg.awo(), ex.Message);
				}
			}
		}
		/// <summary>
		/// Prefers the bg.а() key and falls back to bg.б(), removing every bg.aki() occurrence from
		/// the fallback value. A null value gives "", and a missing key or null table gives
		/// string.Empty. If anything throws, it logs and returns what was read so far.
		/// </summary>
		private string GetTitle(Hashtable values)
		{
			string result = string.Empty;
			try
			{
				if (values != null)
				{
					if (values.ContainsKey(bg.а()))
					{
						result = ((values[bg.а()] != null) ? values[bg.а()].ToString() : "");
					}
					else if (values.Contains(bg.б()))
					{
						result = ((values[bg.б()] != null) ? values[bg.б()].ToString() : "");
						if (!string.IsNullOrEmpty(result))
						{
							result = result.Replace(bg.aki(), "");
						}
					}
					else
					{
						result = string.Empty;
					}
				}
				return result;
			}
			catch (Exception ex)
			{
				ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.act(), bg.awk(), ex.Message);
				return result;
			}
			finally
			{
				values = null;
			}
		}
		/// <summary>
		/// Fills secondDate from bg.Й(), or from bg.Л() when that key is missing, and fills
		/// firstDate only from bg.aax(). Keys that are absent leave the caller's strings untouched.
		/// </summary>
		private void GetDates(Hashtable values, SiteList context, ref string firstDate, ref string secondDate)
		{
			try
			{
				// Builds the list's culture from its locale id. Parsing uses this culture, but the
				// result is formatted with the current culture through ToString().
				CultureInfo provider = new CultureInfo(context.GetLocaleId(), false);
				if (values != null)
				{
					if (values.ContainsKey(bg.Й()))
					{
						secondDate = ((values[bg.Й()] != null) ? values[bg.Й()].ToString() : "");
					}
					else if (values.Contains(bg.Л()))
					{
						secondDate = ((values[bg.Л()] != null) ? values[bg.Л()].ToString() : "");
					}
					if (values.ContainsKey(bg.aax()))
					{
						firstDate = ((values[bg.aax()] != null) ? values[bg.aax()].ToString() : "");
					}
					if (secondDate != string.Empty)
					{
						DateTime dateTime = DateTime.Now;
						// AssumeUniversal reads a string with no offset as UTC and returns it
						// converted to local time. Text that does not parse stays as it was.
						if (DateTime.TryParse(secondDate, provider, DateTimeStyles.AssumeUniversal, out dateTime))
						{
							secondDate = dateTime.ToString();
						}
					}
					if (firstDate != string.Empty)
					{
						DateTime dateTime2 = DateTime.Now;
						if (DateTime.TryParse(firstDate, provider, DateTimeStyles.AssumeUniversal, out dateTime2))
						{
							firstDate = dateTime2.ToString();
						}
					}
				}
			}
			catch (Exception ex)
			{
				ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.act(), bg.awj(), ex.Message);
			}
			finally
			{
				values = null;
			}
		}
		/// <summary>
		/// secondUser comes from bg.П(), or else bg.С(), and firstUser from bg.М(), or else bg.О().
		/// Only the fallback keys resolve a value that contains bg.awd() to a full name. Any
		/// exception, including one from name resolution, ends the method, so firstUser may be left
		/// unread when secondUser fails.
		/// </summary>
		private void GetUsers(Hashtable values, ref string firstUser, ref string secondUser)
		{
			try
			{
				if (values != null)
				{
					if (values.ContainsKey(bg.П()))
					{
						secondUser = ((values[bg.П()] != null) ? values[bg.П()].ToString() : "");
					}
					else if (values.Contains(bg.С()))
					{
						secondUser = ((values[bg.С()] != null) ? values[bg.С()].ToString() : "");
						if (secondUser.Contains(bg.awd()))
						{
							string loginName = DocumentRecord.C5vhlZ(secondUser);
							secondUser = currentList.GetWeb().ResolveUserName(loginName, UserNameQueryType.FullName);
						}
					}
					if (values.ContainsKey(bg.М()))
					{
						firstUser = ((values[bg.М()] != null) ? values[bg.М()].ToString() : "");
					}
					else if (values.Contains(bg.О()))
					{
						firstUser = ((values[bg.О()] != null) ? values[bg.О()].ToString() : "");
						if (firstUser.Contains(bg.awd()))
						{
							string loginName2 = DocumentRecord.C5vhlZ(firstUser);
							firstUser = currentList.GetWeb().ResolveUserName(loginName2, UserNameQueryType.FullName);
						}
					}
				}
			}
			catch (Exception ex)
			{
				ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.act(), bg.awi(), ex.Message);
			}
			finally
			{
				values = null;
			}
		}
		/// <summary>
		/// Key preference is the reverse of the Hashtable overload: bg.б() first, then bg.а(), and
		/// nothing is removed. If the value is not a string, the cast throws and the catch returns
		/// the still-empty result.
		/// </summary>
		private string GetTitle(ExportItem listItem)
		{
			string result = string.Empty;
			try
			{
				if (listItem != null && listItem.GetItemProperties() != null)
				{
					if (listItem.GetItemProperties().Contains(bg.б()))
					{
						result = (string)listItem.GetItemProperties()[bg.б()];
					}
					else if (listItem.GetItemProperties().ContainsKey(bg.а()))
					{
						result = (string)listItem.GetItemProperties()[bg.а()];
					}
					else
					{
						result = string.Empty;
					}
				}
				return result;
			}
			catch (Exception ex)
			{
				ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.act(), bg.awh(), ex.Message);
				return result;
			}
			finally
			{
				listItem = null;
			}
		}
		/// <summary>
		/// Looks for bg.auz() and then bg.Г() in the list item properties, and then bg.awf() in the
		/// item properties. The first match wins; if none match, the result is empty.
		/// </summary>
		private string GetItemPath(ExportItem listItem)
		{
			string result = string.Empty;
			try
			{
				if (listItem.GetListItemProperties().Contains(bg.auz()))
				{
					result = listItem.GetListItemProperties()[bg.auz()].ToString();
				}
				else if (listItem.GetListItemProperties().Contains(bg.Г()))
				{
					result = listItem.GetListItemProperties()[bg.Г()].ToString();
				}
				else if (listItem.GetItemProperties().Contains(bg.awf()))
				{
					result = listItem.GetItemProperties()[bg.awf()].ToString();
				}
				return result;
			}
			catch (Exception ex)
			{
				ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.act(), bg.awg(), ex.Message);
				return result;
			}
			finally
			{
				listItem = null;
			}
		}
		/// <summary>
		/// For each field in ColumnSet.bqy, it reads the hy entry under the field's internal name,
		/// sets its wu value, and stores it back under the same name. Per-field failures are
		/// collected in stringBuilder and logged, and the loop moves on to the next field.
		/// </summary>
		private void FillColumnValues(SiteList context, bool useFieldValues, Hashtable fieldValues, Hashtable properties)
		{
			object obj = null;
			string text = string.Empty;
			ak column = default(ak);
			StringBuilder stringBuilder = new StringBuilder();
			CultureInfo cultureInfo = CultureInfo.InvariantCulture;
			try
			{
				cultureInfo = new CultureInfo(context.GetLocaleId(), false);
				foreach (RemoteListField item in ColumnSet.bqy)
				{
					column = default(ak);
					text = item.GetInternalName();
					column = (ak)hy[text];
					// obj is reset for each field, so a field with no value gets a null wu rather
					// than the value left from the previous item.
					obj = null;
					// With useFieldValues, the value comes from fieldValues by internal name.
					// Otherwise it comes from properties by encoded name.
					if (useFieldValues)
					{
						try
						{
							if (fieldValues != null)
							{
								obj = fieldValues[text];
							}
						}
						catch (Exception ex)
						{
							stringBuilder.AppendFormat(bg.avy(), item.BYp5WZ(), ex.Message);
							ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.avz(), item.BYp5WZ(), text, column.eHtMe, ex.Message);
						}
						column.wu = obj;
						// Only the date types bg.alj() and bg.aaj() are reparsed. Text that fails
						// to parse is kept as it was.
						if (obj != null && (column.fPbqP == bg.alj() || column.fPbqP == bg.aaj()))
						{
							DateTime dateTime = DateTime.Now;
							if (column.wt)
							{
								// This day shift happens only on a SharePoint2007 server when
								// __n44743630dc4ac83e8f128480() is 1. A negative b3xyB() adds a
								// day, a positive one subtracts a day, and zero leaves the date
								// alone. The result is then written in the list culture's short
								// date pattern.
								if (context.GetWeb().GetObjectVersion().GetServerFamily() == SPVersionFamily.SharePoint2007 && context.__n44743630dc4ac83e8f128480() == 1 && DateTime.TryParse(column.wu.ToString(), cultureInfo, DateTimeStyles.None, out dateTime))
								{
									try
									{
										if (context.b3xyB() < 0)
										{
											dateTime = dateTime.AddDays(1.0);
										}
										else if (context.b3xyB() > 0)
										{
											dateTime = dateTime.AddDays(-1.0);
										}
									}
									catch (Exception ex2)
									{
										dateTime = DateTime.Now;
										stringBuilder.AppendFormat(bg.avy(), item.BYp5WZ(), ex2.Message);
										ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.awa(), item.BYp5WZ(), text, ex2.Message);
									}
									column.wu = dateTime.ToString(cultureInfo.DateTimeFormat.ShortDatePattern);
								}
							}
							else if (DateTime.TryParse(column.wu.ToString(), cultureInfo, DateTimeStyles.AssumeUniversal, out dateTime))
							{
								column.wu = dateTime.ToString();
							}
						}
						hy[text] = column;
						continue;
					}
					// Property keys are the column's e3qLTZ name after encoding through
					// EncodeFieldName, so the lookup and the read below must use the
					// same encoded key.
					if (properties != null && properties.ContainsKey(TextUtilities.FieldNameEncoder.EncodeFieldName(column.e3qLTZ)))
					{
						obj = properties[TextUtilities.FieldNameEncoder.EncodeFieldName(column.e3qLTZ)];
						column.wu = obj;
						try
						{
							if (obj != null && (column.fPbqP == bg.alj() || column.fPbqP == bg.aaj()))
							{
								// When eHtMe is set, it tries exact format bg.awb() first; with
								// AdjustToUniversal that result stays in UTC. Next it tries
								// bg.awc(), which converts to local time, and last a general
								// parse. Columns with wt set keep their raw text.
								if (column.eHtMe)
								{
									if (!column.wt)
									{
										DateTime dateTime2 = DateTime.Now;
										if (DateTime.TryParseExact(column.wu.ToString(), bg.awb(), cultureInfo, DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out dateTime2))
										{
											column.wu = dateTime2.ToString();
										}
										else if (DateTime.TryParseExact(column.wu.ToString(), bg.awc(), cultureInfo, DateTimeStyles.AssumeUniversal, out dateTime2))
										{
											column.wu = dateTime2.ToString();
										}
										else if (DateTime.TryParse(column.wu.ToString(), cultureInfo, DateTimeStyles.AssumeUniversal, out dateTime2))
										{
											column.wu = dateTime2.ToString();
										}
									}
								}
								else
								{
									DateTime dateTime3 = DateTime.Now;
									if (!column.wt && DateTime.TryParse(column.wu.ToString(), cultureInfo, DateTimeStyles.AssumeUniversal, out dateTime3))
									{
										column.wu = dateTime3.ToString();
									}
								}
							}
							else if (obj != null && column.fPbqP == bg.aoe())
							{
								try
								{
									if (obj.ToString().Contains(bg.awd()))
									{
										string loginName = DocumentRecord.C5vhlZ(obj.ToString());
										column.wu = currentList.GetWeb().ResolveUserName(loginName, UserNameQueryType.FullName);
									}
								}
								catch (Exception ex3)
								{
									ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.awe(), item.BYp5WZ(), text, ex3.Message);
								}
							}
						}
						catch (Exception ex4)
						{
							stringBuilder.AppendFormat(bg.avy(), item.BYp5WZ(), ex4.Message);
							ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.avz(), item.BYp5WZ(), text, column.eHtMe, ex4.Message);
						}
						finally
						{
							hy[text] = column;
						}
					}
					else
					{
						// A missing property clears wu to null, and WriteItem then writes an empty
						// cell for it.
						column.wu = obj;
					}
					hy[text] = column;
				}
			}
			catch (Exception ex5)
			{
				ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.aen(), bg.avz(), ex5.Message);
			}
			finally
			{
				// Drops the last two characters of the collected text and then merges it into kw
				// through JoinPath. The non-empty kw later marks the item in WriteItem's finally
				// block.
				if (stringBuilder.Length > 0)
				{
					stringBuilder.Remove(stringBuilder.Length - 2, 2);
					kw = JoinPath(stringBuilder.ToString(), kw);
				}
			}
		}
		/// <summary>
		/// Picks exactly one way to write a single cell. When a custom format or default format
		/// with customFormat exists, nd writes the cell. Otherwise the V5SPPZ size check comes
		/// first, then the column type.
		/// </summary>
		private void WriteColumnValue(ak column, RemoteListField field, __n9d3725be7786878e408922eb listItem)
		{
			try
			{
				// A column whose type is bg.е() takes the field's own type from GetTypeAsString(), so the
				// formatting below dispatches on the actual type.
				if (string.Equals(column.fPbqP, bg.е()) && !string.IsNullOrEmpty(field.GetTypeAsString()))
				{
					column.fPbqP = field.GetTypeAsString();
				}
				MetadataFormats metadataFormats = null;
				List<MetadataFormats> metadataCustomFormats = hw.Metadata.MetadataCustomFormats;
				// With custom formats configured, it looks them up by field type name and BYp5WZ.
				// If that finds nothing usable, it falls back to the default format for the column
				// type.
				if (metadataCustomFormats.Count > 0)
				{
					metadataFormats = ni(field.GetFieldTypeName(), field.BYp5WZ());
				}
				else
				{
					metadataFormats = GetDefaultFormat(column.fPbqP.ToString());
				}
				if (metadataFormats == null || metadataFormats.customFormat == null)
				{
					metadataFormats = GetDefaultFormat(column.fPbqP.ToString());
				}
				if (metadataFormats != null && metadataFormats.customFormat != null)
				{
					metadataFormats.columnName = column.ws.ToString();
					nd(column.fPbqP, column.wu.ToString(), field, metadataFormats, listItem);
				}
				else if (string.Equals(column.V5SPPZ, bg.Ц()) || string.Equals(column.V5SPPZ, bg.Ч()))
				{
					double num = 0.0;
					// If parsing fails, TryParse sets num to 0, so "0" is written. A parsed value
					// is passed through ToKilobyteCount.
					if (double.TryParse(column.wu.ToString(), out num))
					{
						num = ToKilobyteCount(num);
					}
					MetadataFileWriter.ButXn(num.ToString());
				}
				else if (string.Equals(column.fPbqP, bg.avm()))
				{
					MetadataFileWriter.ButXn(qm(field, column.wu.ToString()));
				}
				else if (string.Equals(column.fPbqP, bg.avn()))
				{
					string currencySymbol = string.Empty;
					if (field.Vkdgi().Attributes[bg.avo()] != null)
					{
						string value = field.Vkdgi().Attributes[bg.avo()].Value;
						// The attribute holds a numeric culture LCID. An unknown or non-numeric
						// value leaves the symbol empty, and the cell is still written.
						try
						{
							CultureInfo cultureInfo = new CultureInfo(Convert.ToInt32(value));
							currencySymbol = cultureInfo.NumberFormat.CurrencySymbol;
						}
						catch (Exception)
						{
							currencySymbol = string.Empty;
						}
					}
					MetadataFileWriter.ButXn(currencySymbol + bg.Ұ() + column.wu.ToString());
				}
				else if (string.Equals(column.fPbqP, bg.avp()))
				{
					string error = string.Empty;
					string text = hv.MFcEb().rcq6mZ(currentWeb.__n1953fde343b39b9acb0f4be5(), hv, column.wu.ToString(), currentList, ref error);
					if (string.IsNullOrEmpty(error))
					{
						MetadataFileWriter.ButXn(text);
					}
					else
					{
						MetadataFileWriter.ButXn(column.wu.ToString());
					}
				}
				else if (string.Equals(column.fPbqP, bg.alk()))
				{
					// In this branch, a parse failure leaves num2 at 0. For example, "0.25"
					// becomes 25 before bg.avq() formats it.
					if (field.__n99268b25ffc647b973f618d3())
					{
						double num2 = 0.0;
						double.TryParse(column.wu.ToString(), out num2);
						num2 *= 100.0;
						MetadataFileWriter.ButXn(string.Format(bg.avq(), num2.ToString()));
					}
					else
					{
						// The attribute gives the number of decimal places. With "2", the value
						// 3.14159 is written as 3.14. A non-integer attribute, or -1, truncates
						// through the int cast, so 3.9 is written as 3. Text that does not parse
						// is written as it is.
						string text2 = bg.avr();
						string value2 = column.wu.ToString();
						if (field.Vkdgi().Attributes[bg.avs()] != null)
						{
							text2 = field.Vkdgi().Attributes[bg.avs()].Value;
						}
						int result = -1;
						double num3 = -1.0;
						if (double.TryParse(column.wu.ToString(), out num3))
						{
							if (int.TryParse(text2.Trim(), out result) && result != -1)
							{
								value2 = Math.Round(num3, result).ToString();
							}
							else
							{
								try
								{
									value2 = ((int)num3).ToString();
								}
								catch (Exception ex)
								{
									ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.act(), bg.avt(), ex.Message);
								}
							}
						}
						MetadataFileWriter.ButXn(value2);
					}
				}
				else if (string.Equals(column.fPbqP, bg.aal()))
				{
					// When field.OHLkV() holds and an item is present, rQfWqZ builds the cell from
					// the item. If it throws, the raw value is written instead. In every path,
					// IsList decides whether the text is HTML-decoded.
					if (field.OHLkV() && listItem != null)
					{
						try
						{
							string text3 = string.Empty;
							ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.avu(), bg.avv(), field.GetDisplayName());
							text3 = field.rQfWqZ(listItem as ExportItem);
							if (MetadataFileWriter.IsList)
							{
								text3 = HttpUtility.HtmlDecode(text3);
							}
							MetadataFileWriter.ButXn(text3);
						}
						catch (Exception ex3)
						{
							ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.avu(), bg.avw(), ex3.Message);
							if (MetadataFileWriter.IsList)
							{
								MetadataFileWriter.ButXn(HttpUtility.HtmlDecode(column.wu.ToString()));
							}
							else
							{
								MetadataFileWriter.ButXn(column.wu.ToString());
							}
						}
					}
					else if (MetadataFileWriter.IsList)
					{
						MetadataFileWriter.ButXn(HttpUtility.HtmlDecode(column.wu.ToString()));
					}
					else
					{
						MetadataFileWriter.ButXn(column.wu.ToString());
					}
				}
				else
				{
					MetadataFileWriter.ButXn(column.wu.ToString());
				}
			}
			catch (Exception ex4)
			{
				ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.act(), bg.avx(), ex4.Message);
			}
		}
		/// <summary>
		/// Returns the total length of all non-null field values written, for example 5 for "abc"
		/// and "12". It returns 0 when the row fails. Creates the metadata file first if no writer
		/// exists yet.
		/// </summary>
		private double WriteItem(SiteList context, Hashtable fieldValues, Hashtable properties, string fileUrl, string filePath, Guid guid, bool useFieldValues, __n9d3725be7786878e408922eb item)
		{
			double result = 0.0;
			StringBuilder stringBuilder = new StringBuilder();
			if (MetadataFileWriter == null)
			{
				WriteListMetadataFile(context, guid, "");
			}
			try
			{
				// errorNotes is reset for each item, so remarks from one item do not carry over to
				// the next.
				errorNotes = new StringBuilder();
				if (hw.PermissionOptions.ExportPermission && hw.PermissionOptions.ExportItemPermissions && currentWeb.__n3bb7b983834f2523ff7a01f9())
				{
					MetadataFileWriter.SetValue(id, jh);
					if (hw.PermissionOptions.CreateInheritedColumn)
					{
						if (itemUniqueRoleAssignment)
						{
							MetadataFileWriter.SetValue(inheritedPermissionColumn, bg.aux());
						}
						else
						{
							MetadataFileWriter.SetValue(inheritedPermissionColumn, bg.auy());
						}
					}
				}
				try
				{
					if (MetadataFileWriter != null && hy != null)
					{
						// IsList is true unless __n44743630dc4ac83e8f128480() is 1.
						// WriteColumnValue uses it to decide whether to HTML-decode values.
						if (context.__n44743630dc4ac83e8f128480() == 1)
						{
							MetadataFileWriter.IsList = false;
						}
						else
						{
							MetadataFileWriter.IsList = true;
						}
						MetadataFileWriter.SetValue(ic, fileUrl);
						if (hw.FileOptions.ExportPhysicalFile && context.__n44743630dc4ac83e8f128480() == 1)
						{
							MetadataFileWriter.SetValue(ie, filePath);
						}
						// Cuts fileUrl at its last bg.җ() separator, so the parent part goes to
						// the itemUrlColumn column while the full URL already went to ic. If the
						// separator is absent, LastIndexOf returns -1 and Remove throws, which the
						// surrounding catch turns into a failed row.
						fileUrl = fileUrl.Remove(fileUrl.LastIndexOf(bg.җ()));
						MetadataFileWriter.SetValue(itemUrlColumn, fileUrl);
						// Prefers bg.auz() and falls back to bg.Г(), the same order GetItemPath
						// uses.
						if (fieldValues.Contains(bg.auz()))
						{
							MetadataFileWriter.SetValue(ii, (fieldValues[bg.auz()] != null) ? fieldValues[bg.auz()].ToString() : "");
						}
						else
						{
							MetadataFileWriter.SetValue(ii, (fieldValues[bg.Г()] != null) ? fieldValues[bg.Г()].ToString() : "");
						}
						MetadataFileWriter.SetValue(ih, filePath);
						string value = GetTitle(properties);
						MetadataFileWriter.SetValue(ig, value);
						// Uses the same condition as InitializeColumns, so these four cells are
						// set only when their columns were added.
						if (hw.Metadata.MetadataType == MetadataOptions.MetadataTypeOptions.Item && hw.Metadata.ExportMetadataColumns == MetadataOptions.ExportMetadataColumnsOptions.ExportAllUserDefined)
						{
							string text = string.Empty;
							string secondDate = string.Empty;
							GetDates(properties, context, ref text, ref secondDate);
							MetadataFileWriter.SetValue(ij, text);
							MetadataFileWriter.SetValue(ik, secondDate);
							string text2 = string.Empty;
							string secondUser = string.Empty;
							GetUsers(properties, ref text2, ref secondUser);
							MetadataFileWriter.SetValue(il, text2);
							MetadataFileWriter.SetValue(im, secondUser);
						}
						if (MetadataFileWriter.IsSuccessful)
						{
							MetadataFileWriter.UpdateStartTag();
							// When ZPW2Q is set, the row count is reported once and the flag is
							// cleared so it is not reported again.
							if (MetadataFileWriter.ZPW2Q)
							{
								UpdateResultRowCount(currentList.GetFullUrl(), MetadataFileWriter.bqx);
								MetadataFileWriter.ZPW2Q = false;
							}
							FillColumnValues(context, useFieldValues, fieldValues, properties);
							ak column;
							// Writes one cell per field, in the same order as the headers. A
							// missing entry or a null value still writes "", so later cells stay
							// aligned with their headers.
							foreach (RemoteListField field in ColumnSet.bqy)
							{
								try
								{
									km = field.BYp5WZ();
									if (hy.ContainsKey(field.GetInternalName()))
									{
										column = (ak)hy[field.GetInternalName()];
										if (column.wu != null)
										{
											WriteColumnValue(column, field, item);
											stringBuilder.Append(column.wu.ToString());
										}
										else
										{
											MetadataFileWriter.ButXn("");
										}
									}
									else
									{
										MetadataFileWriter.ButXn("");
									}
								}
								catch (Exception ex)
								{
									ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.avf(), bg.avg(), ex.Message);
								}
							}
							km = "";
							MetadataFileWriter.SaveMetadata();
							// Marks the row as written and counts it in lw. Remarks gathered in
							// errorNotes lose their leading dots before going to ResultRemarks.
							ResultNumber = 1;
							lw++;
							if (!string.IsNullOrEmpty(errorNotes.ToString()))
							{
								ResultRemarks = errorNotes.ToString().TrimStart('.');
							}
							// kx becomes bg.aev() when there are remarks, when physical files are
							// not exported, or when the list's __n44743630dc4ac83e8f128480() is
							// not 1.
							if (!string.IsNullOrEmpty(ResultRemarks) || !hw.FileOptions.ExportPhysicalFile || currentList.__n44743630dc4ac83e8f128480() != 1)
							{
								kx = bg.aev();
							}
							// Converts the StringBuilder length into the double result, which is
							// the value this method returns.
							double.TryParse(stringBuilder.Length.ToString(), out result);
						}
						else
						{
							// If the writer is not successful, or hy is missing, the row gets
							// ResultNumber -1, kw is set to bg.avh() and kx to bg.avi().
							ResultNumber = -1;
							kw = bg.avh();
							kx = bg.avi();
						}
					}
					else
					{
						ResultNumber = -1;
						kw = bg.avh();
						kx = bg.avi();
					}
				}
				catch (Exception ex2)
				{
					ResultNumber = -1;
					kx = bg.avi();
					ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.avf(), bg.avj(), ex2);
				}
			}
			catch (Exception ex3)
			{
				ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.avk(), bg.avj(), ex3);
			}
			finally
			{
				// Runs even after an exception. Any message collected in kw marks the item with
				// the avi status and is appended to ResultRemarks, so a row written with per-column errors
				// still reports them.
				if (kw != string.Empty)
				{
					kx = bg.avi();
					ResultRemarks = JoinPath(ResultRemarks, bg.avl() + kw);
				}
			}
			return result;
		}
	}
}
