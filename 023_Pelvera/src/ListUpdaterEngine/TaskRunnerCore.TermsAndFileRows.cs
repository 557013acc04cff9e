/*
 * Creates missing parts of a term path, builds query text from filter conditions, and applies
 * imported metadata to one stored file. CreateMissingTermPath and lz split a value into parts,
 * reject forbidden characters, then look up longer and longer prefixes until one is missing, and
 * hand the missing tail to a creation call. ma, mb, mc and md turn a value into a condition and
 * wrap its ToCaml text. For each file, me resets the per-file fields, ZOFov fills the file fields
 * from the item, and mg reads both sets of fields, so those two run for the same file before mg.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using Pelvera.Windows.Application.Logging;

namespace ListUpdaterEngine
{
	public partial class TaskRunnerCore : n, __nd696e69bc17857f94b8e2375.C0mct
	{
		#region Member Functions

		#region Functions

		/// <summary>
		/// Returns null, without creating anything, when spWeb is null, when fill-in is not
		/// allowed, when every part already exists, or after a logged error in the character check.
		/// It throws QqkTi for forbidden characters and ApplicationException for any other recorded
		/// error. Example with separator S: for "A S B S C", if A exists but A S B does not, then
		/// termGuid is A's GUID and "B S C" goes to rjzlR.
		/// </summary>
		internal Pelvera.DocKIT.AllList.Updating.DocKITListManagement14.TermDetails
			CreateMissingTermPath(RemoteSiteModel.RemoteListField spWeb, string lookuColumnValue)
		{
			// This stays null unless the creation call runs and returns a value.
			Pelvera.DocKIT.AllList.Updating.DocKITListManagement14.TermDetails termDetails = null;
			// Any non-blank text left here at the end becomes an ApplicationException, so an error
			// in the lookup or creation steps is never returned as null.
			string errorMessage = string.Empty;

			if (spWeb != null)
			{
				if (spWeb.AllowsFillIn())
				{
					// RemoveEmptyEntries drops the empty segments from doubled, leading or
					// trailing separators. An empty value gives zero parts, so both loops are
					// skipped and the method returns null. A null value throws here, outside any
					// try.
					string[] pathParts = lookuColumnValue.Split(new string[] { b.y.ajn() }, StringSplitOptions.RemoveEmptyEntries);
					string remainingPath = string.Empty;
					string currentPath = string.Empty;
					// Starts at the root term, so if the first part is already missing, the whole
					// path is created under the root.
					string termGuid = spWeb.GetRootTermId();
					bool canContinue = true;//Condition to break the loop
					bool hasInvalidChars = false;
					// The same lcid is passed to every FindTerm lookup in the loop below.
					int lcid = spWeb.GetList().__nc42249396cb3145d78cca72c();
					try
					{
						for (int li = 0; li < pathParts.Length; li++)
						{
							string val = pathParts[li];
							// Checks each part separately, and stops at the first part that holds
							// a double quote, semicolon, angle bracket or pipe.
							if (val.IndexOfAny(new char[] { '"', ';', '<', '>', '|' }) != -1)
							{
								hasInvalidChars = true;
								canContinue = false;
								break;
							}
						}
					}
					catch (Exception ex)
					{
						canContinue = false;
						// An exception here stops the lookups but leaves errorMessage empty, so
						// the method returns null without throwing.
						ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.ajo(), b.y.ajt(), b.y.ajq(), ex.Message);
					}
					// Throws before any lookup, so nothing is created for a value that has a
					// forbidden character.
					if (hasInvalidChars == true)
					{
						throw new RemoteSiteModel.QqkTi(lookuColumnValue);

					}
					// Prefix i joins parts 0..i. The loop ends at the first missing prefix, or
					// after the last part if all exist.
					for (int i = 0; i < pathParts.LongLength; i++)
					{
						try
						{
							if (canContinue == false) //If there is any error, no need to search for the term
							{
								break;
							}
							// The prefix is searched under the root from GetRootTermId(). lz builds the
							// same prefix without a root.
							currentPath = spWeb.GetRootTermId() + b.y.ajn() + string.Join(b.y.ajn(), pathParts, 0, i + 1);
							Pelvera.DocKIT.AllList.Updating.DocKITListManagement14.TermDetails existingTerm = FindTerm(spWeb, currentPath, lcid);
							if (existingTerm == null)
							{
								// The tail runs from the first missing part to the end. In the A,
								// B, C example with i = 1, that is "B S C".
								remainingPath = string.Join(b.y.ajn(), pathParts, i, pathParts.Length - i);
								break;
							}
							else
							{
								// Each found prefix moves termGuid one level deeper, so after the
								// loop it holds the GUID of the deepest existing term.
								termGuid = existingTerm.TermGUID;
							}
						}
						catch (Exception ex)
						{

							canContinue = false;
							// Setting errorMessage and canContinue together makes the method skip
							// creation and throw after the loop.
							errorMessage = b.y.ajr();
							ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.ajo(), b.y.ajt(), b.y.ajs(), ex.Message);
						}
					}
					try
					{
						if (canContinue == true)//if there is not any error in the previous execution
						{
							// An empty tail means every part was found, so nothing is created and
							// the result stays null.
							if (String.IsNullOrEmpty(remainingPath) == false)
							{
								// new Guid throws FormatException if termGuid is not a GUID. The
								// catch below turns that into an ApplicationException.
								termDetails = _x64updater.rjzlR(spWeb.GetOwnerList().GetObjectId(), spWeb.GetInternalName(), new Guid(termGuid), remainingPath);
							}
						}
					}
					catch (Exception ex)
					{
						// The exception text becomes the thrown message. A message that is only
						// whitespace would not pass the check at the end.
						errorMessage = ex.Message;
						ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.ajo(), b.y.ajt(), ex.Message);
					}
				}
			}
			// IsNullOrWhiteSpace, not IsNullOrEmpty, decides whether to throw.
			if (!String.IsNullOrWhiteSpace(errorMessage))
			{
				throw new ApplicationException(errorMessage);
			}
			return termDetails;
		}

		/// <summary>
		/// Same prefix walk as CreateMissingTermPath, but it works through spWeb. It also carries the parent of
		/// the last existing term, because the creation call needs both ids.
		/// </summary>
		internal static RemoteSiteModel.RemoteListField.RfL7g.TermRecord lz(RemoteSiteModel.RemoteListField spWeb, string lookuColumnValue)
		{
			// Same return rules as CreateMissingTermPath: null when nothing is created, QqkTi for
			// forbidden characters, ApplicationException for other recorded errors.
			RemoteSiteModel.RemoteListField.RfL7g.TermRecord termDetails = null;
			string errorMessage = string.Empty;
			if (spWeb != null)
			{
				if (spWeb.AllowsFillIn())
				{
					string[] pathParts = lookuColumnValue.Split(new string[] { b.y.ajn() }, StringSplitOptions.RemoveEmptyEntries);
					string remainingPath = string.Empty;
					string currentPath = string.Empty;
					// Starts as the empty GUID and not as a root id. If the first part is missing,
					// CreateMissingTerms receives the empty GUID and an empty parent.
					string termGuid = Guid.Empty.ToString();
					// Stays empty until some prefix is found.
					string parentTermGuid = string.Empty;
					bool canContinue = true; //Condition to break the loop 
					bool hasInvalidChars = false;
					try
					{
						for (int li = 0; li < pathParts.Length; li++)
						{
							string val = pathParts[li];
							if (val.IndexOfAny(new char[] { '"', ';', '<', '>', '|' }) != -1)
							{
								hasInvalidChars = true;
								canContinue = false;
								break;
							}
						}
					}
					catch (Exception ex)
					{
						canContinue = false;
						ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.ajo(), b.y.ajp(), b.y.ajq(), ex.Message);
					}
					if (hasInvalidChars == true)
					{
						// Thrown before any lookup, with the whole value as its argument.
						throw new RemoteSiteModel.QqkTi(lookuColumnValue);

					}
					for (int i = 0; i < pathParts.LongLength; i++)
					{
						try
						{
							if (canContinue == false) //If there is any error, no need to search for the term
							{
								break;
							}
							// This prefix starts with the separator and has no root, unlike
							// CreateMissingTermPath.
							currentPath = b.y.ajn() + string.Join(b.y.ajn(), pathParts, 0, i + 1);
							// GetTermAtPath returns null for a missing prefix, which ends the
							// walk.
							RemoteSiteModel.RemoteListField.RfL7g.TermRecord existingTerm = spWeb.GetTermAtPath(currentPath);
							if (existingTerm == null)
							{
								remainingPath = string.Join(b.y.ajn(), pathParts, i, pathParts.Length - i);
								break;
							}
							else
							{
								// Both ids come from the same record, so after the loop they
								// describe the deepest existing term.
								termGuid = existingTerm.RecordId;
								parentTermGuid = existingTerm.RecordLabel;
							}
						}
						catch (Exception ex)
						{
							canContinue = false;
							// Makes the method skip creation and throw after the loop.
							errorMessage = b.y.ajr();
							ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.ajo(), b.y.ajp(), b.y.ajs(), ex.Message);
						}
					}
					try
					{
						if (canContinue == true) //if there is not any error in the previous execution
						{
							if (String.IsNullOrEmpty(remainingPath) == false)
							{
								// Runs only when some tail is missing and no step failed.
								termDetails = spWeb.CreateMissingTerms(termGuid, parentTermGuid, remainingPath);
							}
						}
					}
					catch (Exception ex)
					{
						errorMessage = ex.Message;
						ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.ajo(), b.y.ajp(), ex.Message);
					}
				}
			}
			if (!String.IsNullOrWhiteSpace(errorMessage))
			{
				throw new ApplicationException(errorMessage);
			}
			return termDetails;
		}

		/// <summary>
		/// Calls mb with both conditions null, so mb always takes its last branch and builds a
		/// single condition through md. The conditions are local, so they are not kept after the
		/// call. Returns an empty string on any exception.
		/// </summary>
		private string
			ma(RemoteSiteModel.RemoteListField spWeb, string termValue)
		{
			a.qrUBcZ condition = null;
			a.d combinedCondition = null;
			string query = string.Empty;
			try
			{


				// condition and combinedCondition are null when this call starts.
				query = mb(spWeb, termValue, ref condition, ref combinedCondition);

			}
			catch (Exception ex)
			{
				query = string.Empty;
				ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.bbz(), ex.Message);
			}
			finally
			{
				combinedCondition = null;
				condition = null;
			}
			return query;
		}

		/// <summary>
		/// Chooses a branch by which references are set. An existing combined condition is
		/// extended, a lone condition is joined with a new one, and with neither a new single
		/// condition is made. The query is the condition's ToCaml text between ajk and ajl.
		/// </summary>
		private string
			mb(RemoteSiteModel.RemoteListField spWeb, string termValue, ref a.qrUBcZ condition, ref a.d combinedCondition)
		{
			string webUrl = spWeb.GetInternalName();
			string value = termValue;
			string managedMetadataId = spWeb.GetFieldTypeName();
			// direction and sourceType are fixed values here and not taken from the caller, so
			// every condition this method builds uses the same comparison branch in md or mc.
			string direction = b.y.ajh();
			string sourceType = b.y.aal();
			string query = string.Empty;

			try
			{
				if (combinedCondition != null)
				{
					combinedCondition = mc(combinedCondition, direction, sourceType, webUrl, managedMetadataId, value);

					// The condition is replaced by the extended one before its text is taken.
					query = b.y.ajk() + combinedCondition.ToCaml() + b.y.ajl();

					if (string.IsNullOrEmpty(direction))
					{
						combinedCondition = null;
						condition = null;
					}
				}

				else if (combinedCondition == null && condition != null)
				{
					// Since condition has the static type a.qrUBcZ, the first mc overload is the
					// one chosen here.
					combinedCondition = mc(condition, direction, sourceType, webUrl, managedMetadataId, value);

					query = b.y.ajk() + combinedCondition.ToCaml() + b.y.ajl();
				}
				else
				{
					// md returns null for an unmatched source type, so the ToCaml call throws, and
					// the catch below returns an empty string.
					condition = md(sourceType, webUrl, managedMetadataId, value);

					query = b.y.ajk() + condition.ToCaml() + b.y.ajl();
				}
			}
			catch (Exception ex)
			{
				// Any failure, including a null condition from mc or md, gives an empty query and
				// not an exception.
				query = string.Empty;
				ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.ajm(), ex.Message);
			}
			return query;
		}

		/// <summary>
		/// Picks a comparison from fileValueSourceType and joins it to condition. Direction ajh
		/// joins with a.j.bz and aji joins with a.j.xTt9XZ. Direction is compared without case, but
		/// the source type is compared ordinally. An unmatched direction or type returns null. The
		/// ajd, aje and ajf types all map to bb, and ajb and ajc use only webUrl.
		/// </summary>
		private a.d
			mc(a.qrUBcZ condition, string direction, string fileValueSourceType, string webUrl, string managedMetadataId, string value)
		{
			a.d result = null;
			try
			{
				if (string.Equals(direction, b.y.ajh(), StringComparison.InvariantCultureIgnoreCase))
				{
					if (string.Equals(fileValueSourceType, b.y.aal()))
					{
						result = a.j.bz(condition, a.qrUBcZ.Eq(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aan()))
					{
						result = a.j.bz(condition, a.qrUBcZ.Lt(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aiw()))
					{
						result = a.j.bz(condition, a.qrUBcZ.GreaterThan(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aiy()))
					{
						result = a.j.bz(condition, a.qrUBcZ.az(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aiz()))
					{
						result = a.j.bz(condition, a.qrUBcZ.ay(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aix()))
					{
						result = a.j.bz(condition, a.qrUBcZ.ax(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aja()))
					{
						result = a.j.bz(condition, a.qrUBcZ.Contains(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.ajb()))
					{
						result = a.j.bz(condition, a.qrUBcZ.ba(webUrl));
					}
					else if (string.Equals(fileValueSourceType, b.y.ajc()))
					{
						result = a.j.bz(condition, a.qrUBcZ.IsNotNull(webUrl));
					}
					else if (string.Equals(fileValueSourceType, b.y.ajd()))
					{
						result = a.j.bz(condition, a.qrUBcZ.bb(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aje()))
					{
						result = a.j.bz(condition, a.qrUBcZ.bb(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.ajf()))
					{
						result = a.j.bz(condition, a.qrUBcZ.bb(webUrl, managedMetadataId, value));
					}
				}
				else if (string.Equals(direction, b.y.aji(), StringComparison.InvariantCultureIgnoreCase))
				{
					if (string.Equals(fileValueSourceType, b.y.aal()))
					{
						result = a.j.xTt9XZ(condition, a.qrUBcZ.Eq(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aan()))
					{
						result = a.j.xTt9XZ(condition, a.qrUBcZ.Lt(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aiw()))
					{
						result = a.j.xTt9XZ(condition, a.qrUBcZ.GreaterThan(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aiy()))
					{
						result = a.j.xTt9XZ(condition, a.qrUBcZ.az(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aiz()))
					{
						result = a.j.xTt9XZ(condition, a.qrUBcZ.ay(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aix()))
					{
						result = a.j.xTt9XZ(condition, a.qrUBcZ.ax(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aja()))
					{
						result = a.j.xTt9XZ(condition, a.qrUBcZ.Contains(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.ajb()))
					{
						result = a.j.xTt9XZ(condition, a.qrUBcZ.ba(webUrl));
					}
					else if (string.Equals(fileValueSourceType, b.y.ajc()))
					{
						result = a.j.xTt9XZ(condition, a.qrUBcZ.IsNotNull(webUrl));
					}
					else if (string.Equals(fileValueSourceType, b.y.ajd()))
					{
						result = a.j.xTt9XZ(condition, a.qrUBcZ.bb(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aje()))
					{
						result = a.j.xTt9XZ(condition, a.qrUBcZ.bb(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.ajf()))
					{
						result = a.j.xTt9XZ(condition, a.qrUBcZ.bb(webUrl, managedMetadataId, value));
					}
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.ajj(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Same mapping as the other overload, but it extends a combined condition, and here
		/// direction is compared ordinally and is case-sensitive. Unmatched input returns null.
		/// </summary>
		private a.d
			mc(a.d combinedCondition, string direction, string fileValueSourceType, string webUrl, string managedMetadataId, string value)
		{
			a.d result = null;
			try
			{
				if (string.Equals(direction, b.y.ajh()))
				{
					if (string.Equals(fileValueSourceType, b.y.aal()))
					{
						result = a.j.bz(combinedCondition, a.qrUBcZ.Eq(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aan()))
					{
						result = a.j.bz(combinedCondition, a.qrUBcZ.Lt(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aiw()))
					{
						result = a.j.bz(combinedCondition, a.qrUBcZ.GreaterThan(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aiy()))
					{
						result = a.j.bz(combinedCondition, a.qrUBcZ.az(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aiz()))
					{
						result = a.j.bz(combinedCondition, a.qrUBcZ.ay(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aix()))
					{
						result = a.j.bz(combinedCondition, a.qrUBcZ.ax(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aja()))
					{
						result = a.j.bz(combinedCondition, a.qrUBcZ.Contains(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.ajb()))
					{
						result = a.j.bz(combinedCondition, a.qrUBcZ.ba(webUrl));
					}
					else if (string.Equals(fileValueSourceType, b.y.ajc()))
					{
						result = a.j.bz(combinedCondition, a.qrUBcZ.IsNotNull(webUrl));
					}
					else if (string.Equals(fileValueSourceType, b.y.ajd()))
					{
						result = a.j.bz(combinedCondition, a.qrUBcZ.bb(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aje()))
					{
						result = a.j.bz(combinedCondition, a.qrUBcZ.bb(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.ajf()))
					{
						result = a.j.bz(combinedCondition, a.qrUBcZ.bb(webUrl, managedMetadataId, value));
					}
				}
				else if (string.Equals(direction, b.y.aji()))
				{
					if (string.Equals(fileValueSourceType, b.y.aal()))
					{
						result = a.j.xTt9XZ(combinedCondition, a.qrUBcZ.Eq(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aan()))
					{
						result = a.j.xTt9XZ(combinedCondition, a.qrUBcZ.Lt(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aiw()))
					{
						result = a.j.xTt9XZ(combinedCondition, a.qrUBcZ.GreaterThan(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aiy()))
					{
						result = a.j.xTt9XZ(combinedCondition, a.qrUBcZ.az(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aiz()))
					{
						result = a.j.xTt9XZ(combinedCondition, a.qrUBcZ.ay(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aix()))
					{
						result = a.j.xTt9XZ(combinedCondition, a.qrUBcZ.ax(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aja()))
					{
						result = a.j.xTt9XZ(combinedCondition, a.qrUBcZ.Contains(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.ajb()))
					{
						result = a.j.xTt9XZ(combinedCondition, a.qrUBcZ.ba(webUrl));
					}
					else if (string.Equals(fileValueSourceType, b.y.ajc()))
					{
						result = a.j.xTt9XZ(combinedCondition, a.qrUBcZ.IsNotNull(webUrl));
					}
					else if (string.Equals(fileValueSourceType, b.y.ajd()))
					{
						result = a.j.xTt9XZ(combinedCondition, a.qrUBcZ.bb(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.aje()))
					{
						result = a.j.xTt9XZ(combinedCondition, a.qrUBcZ.bb(webUrl, managedMetadataId, value));
					}
					else if (string.Equals(fileValueSourceType, b.y.ajf()))
					{
						result = a.j.xTt9XZ(combinedCondition, a.qrUBcZ.bb(webUrl, managedMetadataId, value));
					}
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.ajj(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Builds one comparison with no joining, using the same type-to-factory mapping as mc. An
		/// unmatched type, or an exception, returns null.
		/// </summary>
		private a.qrUBcZ
			md(string fileValueSourceType, string webUrl, string managedMetadataId, string value)
		{
			a.qrUBcZ result = null;
			try
			{
				if (string.Equals(fileValueSourceType, b.y.aal()))
				{
					result = a.qrUBcZ.Eq(webUrl, managedMetadataId, value);
				}
				else if (string.Equals(fileValueSourceType, b.y.aiw()))
				{
					result = a.qrUBcZ.GreaterThan(webUrl, managedMetadataId, value);
				}
				else if (string.Equals(fileValueSourceType, b.y.aan()))
				{
					result = a.qrUBcZ.Lt(webUrl, managedMetadataId, value);
				}
				else if (string.Equals(fileValueSourceType, b.y.aix()))
				{
					result = a.qrUBcZ.ax(webUrl, managedMetadataId, value);
				}
				else if (string.Equals(fileValueSourceType, b.y.aiy()))
				{
					result = a.qrUBcZ.az(webUrl, managedMetadataId, value);
				}
				else if (string.Equals(fileValueSourceType, b.y.aiz()))
				{
					result = a.qrUBcZ.ay(webUrl, managedMetadataId, value);
				}
				else if (string.Equals(fileValueSourceType, b.y.aja()))
				{
					result = a.qrUBcZ.Contains(webUrl, managedMetadataId, value);
				}
				else if (string.Equals(fileValueSourceType, b.y.ajb()))
				{
					result = a.qrUBcZ.ba(webUrl);
				}
				else if (string.Equals(fileValueSourceType, b.y.ajc()))
				{
					result = a.qrUBcZ.IsNotNull(webUrl);
				}
				else if (string.Equals(fileValueSourceType, b.y.ajd()))
				{
					result = a.qrUBcZ.bb(webUrl, managedMetadataId, value);
				}
				else if (string.Equals(fileValueSourceType, b.y.aje()))
				{
					result = a.qrUBcZ.bb(webUrl, managedMetadataId, value);
				}
				else if (string.Equals(fileValueSourceType, b.y.ajf()))
				{
					result = a.qrUBcZ.bb(webUrl, managedMetadataId, value);
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.ajg(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Resets the per-file flags, texts, the lookup row it and the field list gq, so values
		/// from the previous file are not carried over. mg later relies on hi being false and it
		/// being null when no row is found.
		/// </summary>
		private void me()
		{
			hf = false;
			hh = false;
			hg = false;
			hi = false;

			ubryP = false;
			hj = false;

			hy = b.y.acc();
			hz = b.y.acc();
			MetadataValidationMessage = "";

			iq = "";
			it = null;
			// A new list is made on each call, not cleared, so any earlier reference to gq keeps
			// the old items.
			gq = new List<RemoteSiteModel.RemoteListField>();
			// Approval defaults to Pending and becomes Draft only when _destinationList's check is true.
			iu = Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.SPContentApprovalStatusType.Pending;

			if (_destinationList.__n1c5b1d8e326d96069b1abf1a())
			{
				iu = Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.SPContentApprovalStatusType.Draft;
			}
			iv = "";
			approvalStatusError = "";
			// Reset along with the approval values.
			_actionDestinationFileVersion = b.y.aiv();
		}

		/// <summary>
		/// Sets every file field to a default first, so a missing item or an exception still leaves
		/// defined values for kp in mg. createdDate and hp default to the current local time.
		/// </summary>
		private void ZOFov(RemoteSiteModel.ExportItem spFile)
		{
			y0wycZ = string.Empty;
			ho = 0;
			createdDate = DateTime.Now;
			hp = DateTime.Now;
			BP2AZ = string.Empty;
			PjDBl = string.Empty;
			ig = string.Empty; ih = string.Empty; id = string.Empty;

			try
			{
				// The fields are read only for an existing item. Otherwise the defaults set above
				// remain.
				if (spFile.ObjectExists())
				{
					ho = 0;
					createdDate = spFile.GetTimeCreated();
					hp = spFile.GetTimeModified();
					ig = spFile.BYp5WZ();
					// Takes the text after the last dot. For "report.final.docx" that gives
					// "docx". With no dot, LastIndexOf returns -1, so the whole name is used, and
					// a name ending in a dot gives an empty string. A null name throws, which the
					// catch logs, leaving the later fields at their defaults.
					y0wycZ = ig.Substring(ig.LastIndexOf('.') + 1, (ig.Length - (ig.LastIndexOf('.') + 1)));
					ih = spFile.__na9ab47c819acd40444456dc7();
					id = spFile.__n4c7869d08b6753c8fb8f4e0c();
					BP2AZ = __ne731725b715cfff53ae3cbb0.__n50b53c3f47d9ba6326c782b6.umsqI(spFile.nQbPw());
					PjDBl = __ne731725b715cfff53ae3cbb0.__n50b53c3f47d9ba6326c782b6.umsqI(spFile.GetLastModifiedBy());
				}
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.ado(), b.y.aiu(), ex.Message);
			}
		}

		/// <summary>
		/// Returns at most one row, or null. With ImportedMetadataTable set, the first row of
		/// Lookup.bam is returned only in batch-file lookup mode. Otherwise the first row of
		/// _fileMetadataTable is returned for task type Ћ. filePath is used only in the log entry.
		/// </summary>
		private System.Data.DataRow[] mf(string filePath)
		{
			DataRow[] rows = null;

			try
			{
				if (ImportedMetadataTable != null)
				{
					if (_taskSettings.IsBatchFileUsedAsLookupFile)
					{
						// An empty bam throws on Rows[0]. The catch logs it and the method returns
						// null.
						rows = new DataRow[] { _taskSettings.Lookup.bam.Rows[0] };
					}
				}
				else if (_taskType == b.y.Ћ())
				{
					if ((_fileMetadataTable != null) && (_fileMetadataTable.Rows.Count > 0))
					{
						rows = new DataRow[] { _fileMetadataTable.Rows[0] };
					}
				}

			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.za(), ex.Message, filePath);
			}
			return rows;
		}

		/// <summary>
		/// Applies all metadata to one stored file in a fixed order: content type, lookups, dates,
		/// authors, approval, managed metadata, then dependent lists. Each result is merged into
		/// MetadataValidationMessage, and ubryP records whether any step reported something.
		/// </summary>
		private void mg(RemoteSiteModel.ExportItem spFile, string filePath)
		{
			DataRow[] rows = null;
			string dependentListResult = string.Empty;
			string managedMetadataResult = string.Empty;
			string lookupResult = string.Empty;
			// rows is read again by the approval column cases below, not only through it.
			rows = mf(filePath);

			if (spFile.ObjectExists())
			{
				// Default properties are added only to an existing item.
				spFile.AddDefaultProperties();
			}

			if (_taskType == b.y.aec())
			{
				if (rows != null && rows.Length != 0)
				{
					hi = true;
					it = rows[0];
					// Only this mode passes the row to CopySourceRow before kp runs.
					CopySourceRow(it);
				}
				// The file fields passed here are the ones ZOFov filled for the current file.
				kp(createdDate, hp, ho, ig, ih, id, y0wycZ, BP2AZ, PjDBl, listTemplateId, listBaseType, false);
				FillRuleRow(spFile);
			}

			else if (_taskType == b.y.Ћ() || _taskType == b.y.aiq())
			{
				// With no row, hi and it keep the false and null that me set, so the lookup and
				// dependent-list steps below are skipped.
				if (rows != null && rows.Length != 0)
				{
					hi = true;
					it = rows[0];
				}
				kp(createdDate, hp, ho, ig, ih, id, y0wycZ, BP2AZ, PjDBl, listTemplateId, listBaseType, false);
				FillRuleRow(spFile);
			}

			// Delete actions skip every step below, including approval and staging.
			if (_action != ItemActionOptions.Delete && _action != ItemActionOptions.DeleteAll)
			{
				// This check reads the task type from _taskSettings, while the other checks read
				// _taskType.
				if (_taskSettings.GetTaskType() == b.y.Ћ())
				{
					Hd6Am(spFile, false);
				}
				else
				{
					// In the non-Ћ modes, every step below first copies its settings from hd into
					// _taskSettings.Metadata and is skipped entirely when hd is null.
					if (hd != null)
					{
						_taskSettings.Metadata.FileContentTypeOption = hd.MetadataSettings.FileContentTypeOption;
						_taskSettings.Metadata.FileContentType = hd.MetadataSettings.FileContentType;
						Hd6Am(spFile, false);
					}
				}

				if ((hi) && it != null)
				{
					// ApplyLookupRow also sets hh through its out parameter, and later steps
					// overwrite hh.
					lookupResult = ApplyLookupRow(spFile, it, out hh, false);
					MetadataValidationMessage = lf(MetadataValidationMessage, lookupResult);
					// ubryP can only go from false to true. It tests the merged message, so one
					// non-empty result keeps it true for the later steps.
					ubryP = ubryP || MetadataValidationMessage != string.Empty;
				}

				if (_taskType == b.y.Ћ())
				{
					mp(spFile);
				}
				else
				{
					if (hd != null)
					{
						_taskSettings.Metadata.ImportFileCreatedDate = hd.MetadataSettings.ImportFileCreatedDate;
						_taskSettings.Metadata.FileCreatedDateOptions = hd.MetadataSettings.FileCreatedDateOptions;
						_taskSettings.Metadata.FileCreatedDate = hd.MetadataSettings.FileCreatedDate;

						_taskSettings.Metadata.ImportFileModifiedDate = hd.MetadataSettings.ImportFileModifiedDate;
						_taskSettings.Metadata.FileModifiedDateOptions = hd.MetadataSettings.FileModifiedDateOptions;
						_taskSettings.Metadata.FileModifiedDate = hd.MetadataSettings.FileModifiedDate;
						mp(spFile);
					}
				}
				if (_taskType == b.y.Ћ())
				{
					mq(spFile);
				}
				else
				{
					if (hd != null)
					{
						_taskSettings.Metadata.ImportFileCreatedBy = hd.MetadataSettings.ImportFileCreatedBy;
						_taskSettings.Metadata.FileCreatedByOptions = hd.MetadataSettings.FileCreatedByOptions;
						_taskSettings.Metadata.FileCreatedBy = hd.MetadataSettings.FileCreatedBy;
						_taskSettings.Metadata.ImportFileModifiedBy = hd.MetadataSettings.ImportFileModifiedBy;
						_taskSettings.Metadata.FileModifiedByOptions = hd.MetadataSettings.FileModifiedByOptions;
						_taskSettings.Metadata.FileModifiedBy = hd.MetadataSettings.FileModifiedBy;
						mq(spFile);
					}
				}
				// Cleared before each file, so the flags and text below describe only this file's
				// approval.
				approvalStatusError = "";
				hn = false;
				qsvqbZ = false;
				if (_taskType == b.y.Ћ())
				{
					approvalStatusError = na(true, _destinationList);
				}
				else
				{
					if (hd != null)
					{
						_taskSettings.Metadata.FileContentApprovalStatus = hd.MetadataSettings.FileContentApprovalStatus;
						_taskSettings.Metadata.FileContentApprovalStatusColumnName = hd.MetadataSettings.FileContentApprovalStatusColumnName;
						_taskSettings.Metadata.FileApproverCommentsOption = hd.MetadataSettings.FileApproverCommentsOption;
						_taskSettings.Metadata.FileContentApprovalStatusComment = hd.MetadataSettings.FileContentApprovalStatusComment;
						approvalStatusError = na(true, _destinationList);
					}
				}

				// The approval options are applied when na gave no error text. On SPOnline with hd
				// set, they are applied even when it did.
				if (approvalStatusError == "" || (spFile.GetWeb().GetObjectVersion().GetServerFamily() == Pelvera.SharePoint.Remoting.SPVersionFamily.SPOnline && hd != null))
				{
					switch (_taskSettings.Metadata.FileContentApprovalStatus)
					{
						// The Draft option stores Pending in iu and clears the comment. The
						// comment switch below is skipped for Draft.
						case Pelvera.DocKIT.Controls.MetadataContentApprovalStatusOptions.Draft:
							approvalStatusError = "";
							iu = Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.SPContentApprovalStatusType.Pending;
							iv = "";
							break;

						case Pelvera.DocKIT.Controls.MetadataContentApprovalStatusOptions.ColumnName:
							if (rows != null && rows.Length != 0)
							{
								// Looks for the column in ImportedMetadataTable when it is set,
								// and otherwise in the row's own table. A missing column gives an
								// error text built from ajk, the column name and ael.
								if ((ImportedMetadataTable ?? rows[0].Table).Columns.Contains(_taskSettings.Metadata.FileContentApprovalStatusColumnName))
								{
									approvalStatusError = mv(rows[0][_taskSettings.Metadata.FileContentApprovalStatusColumnName].ToString(), false);
								}
								else
								{
									approvalStatusError = b.y.aek() + _taskSettings.Metadata.FileContentApprovalStatusColumnName + b.y.ael();
								}
								iv = "";
							}
							// With no row, approvalStatusError keeps whatever na returned.
							break;

						case Pelvera.DocKIT.Controls.MetadataContentApprovalStatusOptions.AlternateOnly:
						default:
							approvalStatusError = "";
							// Any other option value is stored in iu as it is.
							iu = _taskSettings.Metadata.FileContentApprovalStatus;
							iv = "";
							break;
					}

					if (_taskSettings.Metadata.FileContentApprovalStatus != Pelvera.DocKIT.Controls.MetadataContentApprovalStatusOptions.Draft)
					{
						switch (_taskSettings.Metadata.FileApproverCommentsOption)
						{
							case Pelvera.DocKIT.Controls.MetadataApproverCommentOptions.Empty:
								iv = "";
								break;

							case Pelvera.DocKIT.Controls.MetadataApproverCommentOptions.ColumnName:
								if (rows != null && rows.Length != 0)
								{
									if ((ImportedMetadataTable ?? rows[0].Table).Columns.Contains(_taskSettings.Metadata.FileContentApprovalStatusComment))
									{
										// A missing comment column leaves iv as the case above set
										// it, which is empty for every option except Draft, and
										// Draft skips this switch.
										iv = rows[0][_taskSettings.Metadata.FileContentApprovalStatusComment].ToString();
									}
								}
								break;

							case Pelvera.DocKIT.Controls.MetadataApproverCommentOptions.CustomText:
							default:
								// Used for CustomText and for any unlisted option value.
								iv = nb(_taskSettings.Metadata.FileContentApprovalStatusComment, true);
								break;
						}
					}

					// Non-empty text here means no usable status yet. The alternate status is
					// tried next when hd is set, unless it equals adz.
					if (string.IsNullOrEmpty(approvalStatusError) == false && hd != null)
					{
						if (!string.Equals(hd.MetadataSettings.AlternateFileContentApprovalStatus, b.y.adz(), StringComparison.InvariantCultureIgnoreCase))
						{
							// An empty result means the alternate status was accepted. hn is then
							// set and a notice text replaces the error.
							approvalStatusError = mv(hd.MetadataSettings.AlternateFileContentApprovalStatus, false);
							if (string.IsNullOrEmpty(approvalStatusError))
							{
								hn = true;
								approvalStatusError = b.y.aeo() + hd.MetadataSettings.AlternateFileContentApprovalStatus + b.y.air();
							}
						}
						else
						{
							// With the adz value, no alternate is tried. hn is set and one of two
							// texts is chosen by the same _destinationList check that me uses.
							hn = true;
							if (_destinationList.__n1c5b1d8e326d96069b1abf1a())
							{
								approvalStatusError = b.y.ais();
							}
							else
							{
								approvalStatusError = b.y.ait();
							}
						}
					}

					// Only text that was not handled by the alternate path (hn false) is prefixed
					// with agw and flags qsvqbZ.
					if (string.IsNullOrEmpty(approvalStatusError) == false && hn == false)
					{
						approvalStatusError = lf(b.y.agw(), approvalStatusError);
						qsvqbZ = true;
					}

					// Staging happens only when the web check passes and the option is not Draft.
					// iu is written as its name through ToString.
					if (spFile.GetWeb().__n3bb7b983834f2523ff7a01f9() && _taskSettings.Metadata.FileContentApprovalStatus != Pelvera.DocKIT.Controls.MetadataContentApprovalStatusOptions.Draft)
					{
						spFile.StageMetadataValue(b.y.к(), iu.ToString());
						spFile.StageMetadataValue(b.y.в(), iv);
					}

				}
				else
				{
					// Reached when na reported an error and the SPOnline exception did not apply,
					// so none of the approval options were applied.
					qsvqbZ = true;
					approvalStatusError = lf(b.y.agw(), approvalStatusError);
				}

				// Looks for any column mapping of type agz. The first match ends the scan, and
				// without hd the step is skipped.
				bool bolManagedMetadataValueMappings = false;
				if (hd != null)
				{
					foreach (Pelvera.DocKIT.Controls.MappingColumns j in hd.ColumnMapping.Columns)
					{
						if (string.Equals(j.type, b.y.agz(), StringComparison.InvariantCultureIgnoreCase))
						{
							bolManagedMetadataValueMappings = true;
							break;
						}
					}
				}
				if (bolManagedMetadataValueMappings == true)
				{
					// Runs even when hi is false, so it may be null here, unlike the lookup and
					// dependent-list steps.
					managedMetadataResult = BuildMappedValues(spFile, it, out hh, false);
					MetadataValidationMessage = lf(MetadataValidationMessage, managedMetadataResult);
					ubryP = ubryP || MetadataValidationMessage != string.Empty;
				}
				{
					// The bare block only limits the scope of this flag.
					bool bolManagedDependentListValueMappings = false;
					if (hd != null)
					{
						foreach (Pelvera.DocKIT.Controls.MappingColumns j in hd.ColumnMapping.Columns)
						{
							if (string.Equals(j.type, b.y.aha(), StringComparison.InvariantCultureIgnoreCase))
							{
								bolManagedDependentListValueMappings = true;
								break;
							}
						}
					}
					// Needs both a dependent-list mapping and a row. With no row, mo is not
					// called.
					if (bolManagedDependentListValueMappings && hi && it != null)
					{
						dependentListResult = mo(spFile, it, out hh, false);
						MetadataValidationMessage = lf(MetadataValidationMessage, dependentListResult);
						ubryP = ubryP || MetadataValidationMessage != string.Empty;
					}
				}
			}
			// Only the local reference is cleared. it still refers to the first row.
			rows = null;
		}
		#endregion

		#endregion
	}
}
