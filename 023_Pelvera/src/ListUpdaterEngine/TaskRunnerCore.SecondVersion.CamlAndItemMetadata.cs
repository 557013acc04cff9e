/*
 * Builds CAML where clauses from list-field comparisons and applies metadata to items during list
 * updating. BuildWhereClause passes a lone condition and a growing combined condition between
 * calls through its ref parameters. It uses CreateCondition for the first field and one of the
 * CombineCondition overloads for later fields. For items, ResetItemState clears the per-item
 * fields and LoadFileProperties fills the file properties. ApplyItemMetadata then uses the row
 * from GetMetadataRows to apply metadata and approval status, and CheckRequiredFields uses
 * IsFieldValueEmpty to report required fields left empty. Every method except ApplyItemMetadata
 * catches its own exceptions, logs them and returns a default instead of throwing.
 */
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Pelvera.DocKIT;
using Pelvera.DocKIT.AllList.Updating.DocKITListManagement12;
using Pelvera.DocKIT.AllList.Utility;
using Pelvera.DocKIT.AllListCore;
using Pelvera.DocKIT.Controls;
using Pelvera.DocKIT.Core;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.FileIO;
using Pelvera.Windows.Application.Logging;
using System.Resources;


namespace ListUpdaterEngine
{
    public partial class TaskRunnerCore : f, __nd696e69bc17857f94b8e2375.C0mct
    {

		/// <summary>
		/// Returns the where clause for one more field and updates the two refs for the next call.
		/// With both refs null, it creates a lone condition. With only condition set, it combines
		/// condition with the new field into combined. With combined set, it extends combined
		/// again. Each result's CAML is wrapped in a.y.anw() and a.y.anx().
		/// </summary>
		private string BuildWhereClause(RemoteSiteModel.RemoteListField field, string value, ref a.qrUBcZ condition, ref a.c combined)
		{
			string fieldName = field.GetInternalName();
			string fieldValue = value;
			string fieldType = field.GetFieldTypeName();
			// Both operators come from fixed a.y calls, not from the field or the value. They are
			// the same calls CombineCondition and CreateCondition test against first.
			string joinOperator = a.y.ant();
			string compareOperator = a.y.aga();
			string whereClause = string.Empty;
			try
			{
				if (combined != null)
				{
					// Because combined is assigned before ToCaml runs, a null result leaves
					// combined null when the exception is caught. The next call then takes the
					// branch that starts again from condition.
					combined = CombineCondition(combined, joinOperator, compareOperator, fieldName, fieldType, fieldValue);
					whereClause = string.Concat(a.y.anw(), combined.ToCaml(), a.y.anx());
					// An empty join operator clears both refs after the clause is built, so the
					// next call starts over with a lone condition.
					if (string.IsNullOrEmpty(joinOperator))
					{
						combined = null;
						condition = null;
					}
				}
				else if (combined == null && condition != null)
				{
					// condition has the static type a.qrUBcZ, so this call binds to the first
					// overload. That overload compares the join operator case-insensitively, while
					// the a.c overload used above compares it ordinally.
					combined = CombineCondition(condition, joinOperator, compareOperator, fieldName, fieldType, fieldValue);
					whereClause = string.Concat(a.y.anw(), combined.ToCaml(), a.y.anx());
				}
				else
				{
					// This is the first field, so a lone condition is created. CreateCondition
					// returns null for an unknown operator, which would make ToCaml throw and end
					// in the catch block.
					condition = CreateCondition(compareOperator, fieldName, fieldType, fieldValue);
					whereClause = string.Concat(a.y.anw(), condition.ToCaml(), a.y.anx());
				}
			}
			catch (Exception ex)
			{
				// On failure the result is an empty string. The ref parameters keep whatever was
				// assigned before the throw.
				whereClause = string.Empty;
				global::Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.xz(), a.y.any(), ex.Message);
			}
			return whereClause;
		}

		/// <summary>
		/// Adds one comparison to a lone condition. A join of a.y.ant() wraps the existing
		/// condition and the new comparison in a two-element array for a.o.pn, and a.y.anu() does
		/// the same for a.o.xTt9XZ. The comparison operators are matched ordinally, so case matters
		/// for them but not for the join here.
		/// </summary>
		private a.c CombineCondition(a.qrUBcZ existing, string joinOperator, string compareOperator, string fieldName, string fieldType, string fieldValue)
		{
			a.c combined = null;
			try
			{
				// If neither join value matches, or the compare operator matches no branch,
				// combined stays null. BuildWhereClause would then fail on combined.ToCaml() and
				// return an empty clause.
				if (string.Equals(joinOperator, a.y.ant(), StringComparison.InvariantCultureIgnoreCase))
				{
					if (string.Equals(compareOperator, a.y.aga()))
					{
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.Eq(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.agb()))
					{
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.Lt(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.ani()))
					{
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.GreaterThan(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.ank()))
					{
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.bp(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.anl()))
					{
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.bo(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.anj()))
					{
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.bn(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.anm()))
					{
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.Contains(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.ann()))
					{
						// bq and IsNotNull below take only the field name, so fieldType and
						// fieldValue are ignored for these operators.
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.bq(fieldName) });
					}
					else if (string.Equals(compareOperator, a.y.ano()))
					{
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.IsNotNull(fieldName) });
					}
					else if (string.Equals(compareOperator, a.y.anp()))
					{
						// The three operators anp, anq and anr all map to br with the same
						// arguments, so they give identical conditions.
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.br(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.anq()))
					{
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.br(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.anr()))
					{
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.br(fieldName, fieldType, fieldValue) });
					}
				}
				else if (string.Equals(joinOperator, a.y.anu(), StringComparison.InvariantCultureIgnoreCase))
				{
					if (string.Equals(compareOperator, a.y.aga()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.Eq(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.agb()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.Lt(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.ani()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.GreaterThan(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.ank()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.bp(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.anl()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.bo(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.anj()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.bn(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.anm()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.Contains(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.ann()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.bq(fieldName) });
					}
					else if (string.Equals(compareOperator, a.y.ano()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.IsNotNull(fieldName) });
					}
					else if (string.Equals(compareOperator, a.y.anp()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.br(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.anq()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.br(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.anr()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.br(fieldName, fieldType, fieldValue) });
					}
				}
			}
			catch (Exception ex)
			{
				// Errors are logged under anv, and the method returns null unless combined was
				// already assigned.
				global::Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.xz(), a.y.anv(), ex.Message);
			}
			return combined;
		}

		/// <summary>
		/// Has the same operator table as the overload above, but it extends an already combined
		/// condition and matches the join operator ordinally. A change to the mapping has to be
		/// made in both overloads and in CreateCondition to keep the three consistent.
		/// </summary>
		private a.c CombineCondition(a.c existing, string joinOperator, string compareOperator, string fieldName, string fieldType, string fieldValue)
		{
			a.c combined = null;
			try
			{
				if (string.Equals(joinOperator, a.y.ant()))
				{
					if (string.Equals(compareOperator, a.y.aga()))
					{
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.Eq(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.agb()))
					{
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.Lt(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.ani()))
					{
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.GreaterThan(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.ank()))
					{
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.bp(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.anl()))
					{
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.bo(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.anj()))
					{
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.bn(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.anm()))
					{
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.Contains(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.ann()))
					{
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.bq(fieldName) });
					}
					else if (string.Equals(compareOperator, a.y.ano()))
					{
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.IsNotNull(fieldName) });
					}
					else if (string.Equals(compareOperator, a.y.anp()))
					{
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.br(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.anq()))
					{
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.br(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.anr()))
					{
						combined = a.o.pn(new a.c[] { existing, a.qrUBcZ.br(fieldName, fieldType, fieldValue) });
					}
				}
				else if (string.Equals(joinOperator, a.y.anu()))
				{
					if (string.Equals(compareOperator, a.y.aga()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.Eq(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.agb()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.Lt(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.ani()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.GreaterThan(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.ank()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.bp(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.anl()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.bo(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.anj()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.bn(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.anm()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.Contains(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.ann()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.bq(fieldName) });
					}
					else if (string.Equals(compareOperator, a.y.ano()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.IsNotNull(fieldName) });
					}
					else if (string.Equals(compareOperator, a.y.anp()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.br(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.anq()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.br(fieldName, fieldType, fieldValue) });
					}
					else if (string.Equals(compareOperator, a.y.anr()))
					{
						combined = a.o.xTt9XZ(new a.c[] { existing, a.qrUBcZ.br(fieldName, fieldType, fieldValue) });
					}
				}
			}
			catch (Exception ex)
			{
				global::Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.xz(), a.y.anv(), ex.Message);
			}
			return combined;
		}

		/// <summary>
		/// Builds the condition for the first field with no join. The checks are in a different
		/// order from CombineCondition, but each operator maps to the same factory, and br again
		/// serves anp, anq and anr. It returns null for an unmatched operator or when the factory
		/// throws; the error is logged under ans.
		/// </summary>
		private a.qrUBcZ CreateCondition(string compareOperator, string fieldName, string fieldType, string fieldValue)
		{
			a.qrUBcZ condition = null;
			try
			{
				if (string.Equals(compareOperator, a.y.aga()))
				{
					condition = a.qrUBcZ.Eq(fieldName, fieldType, fieldValue);
				}
				else if (string.Equals(compareOperator, a.y.ani()))
				{
					condition = a.qrUBcZ.GreaterThan(fieldName, fieldType, fieldValue);
				}
				else if (string.Equals(compareOperator, a.y.agb()))
				{
					condition = a.qrUBcZ.Lt(fieldName, fieldType, fieldValue);
				}
				else if (string.Equals(compareOperator, a.y.anj()))
				{
					condition = a.qrUBcZ.bn(fieldName, fieldType, fieldValue);
				}
				else if (string.Equals(compareOperator, a.y.ank()))
				{
					condition = a.qrUBcZ.bp(fieldName, fieldType, fieldValue);
				}
				else if (string.Equals(compareOperator, a.y.anl()))
				{
					condition = a.qrUBcZ.bo(fieldName, fieldType, fieldValue);
				}
				else if (string.Equals(compareOperator, a.y.anm()))
				{
					condition = a.qrUBcZ.Contains(fieldName, fieldType, fieldValue);
				}
				else if (string.Equals(compareOperator, a.y.ann()))
				{
					condition = a.qrUBcZ.bq(fieldName);
				}
				else if (string.Equals(compareOperator, a.y.ano()))
				{
					condition = a.qrUBcZ.IsNotNull(fieldName);
				}
				else if (string.Equals(compareOperator, a.y.anp()))
				{
					condition = a.qrUBcZ.br(fieldName, fieldType, fieldValue);
				}
				else if (string.Equals(compareOperator, a.y.anq()))
				{
					condition = a.qrUBcZ.br(fieldName, fieldType, fieldValue);
				}
				else if (string.Equals(compareOperator, a.y.anr()))
				{
					condition = a.qrUBcZ.br(fieldName, fieldType, fieldValue);
				}
			}
			catch (Exception ex)
			{
				global::Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.xz(), a.y.ans(), ex.Message);
			}
			return condition;
		}

		/// <summary>
		/// Clears every per-item field before the next item is processed. ApplyItemMetadata only
		/// ever sets de and en when it finds a row, and it ORs ubryP with itself. Without this
		/// reset, one item's row, flags and messages would carry into the next.
		/// </summary>
		private void ResetItemState()
		{
			this.db = false;
			this.dd = false;
			this.dc = false;
			this.de = false;
			this.ubryP = false;
			this.df = false;
			this.dv = a.y.afd();
			this.dw = a.y.afd();
			this.MetadataValidationMessage = "";
			this.el = "";
			this.en = null;
			// A new list is assigned rather than cleared, so any list reference taken earlier
			// keeps its old contents.
			this.go = new List<RemoteSiteModel.RemoteListField>();
			// The default approval status is Pending, or Draft when the _destinationList check passes.
			// ApplyItemMetadata can later override this.
			this.eo = SPContentApprovalStatusType.Pending;
			if (this._destinationList.__n1c5b1d8e326d96069b1abf1a())
			{
				this.eo = SPContentApprovalStatusType.Draft;
			}
			this.ep = "";
			this.approvalStatusError = "";
			// _actionDestinationFileVersion is set from a.y.adh() on each reset.
			this._actionDestinationFileVersion = a.y.adh();
		}

		/// <summary>
		/// Reads the created and modified times, file name values and user values of an existing
		/// item into fields that ApplyItemMetadata later passes to hq.
		/// </summary>
		private void LoadFileProperties(RemoteSiteModel.ExportItem item)
		{
			// Defaults are set first, so a missing item keeps empty strings, 0.0 and the current
			// time. An exception partway through leaves the fields assigned before it and the
			// defaults after it.
			this.y0wycZ = string.Empty;
			this.dk = 0.0;
			this.createdDate = DateTime.Now;
			this.dl = DateTime.Now;
			this.BP2AZ = string.Empty;
			this.PjDBl = string.Empty;
			this.ec = string.Empty;
			this.ed = string.Empty;
			this.ea = string.Empty;
			try
			{
				if (item.ObjectExists())
				{
					this.dk = 0.0;
					this.createdDate = item.GetTimeCreated();
					this.dl = item.GetTimeModified();
					this.ec = item.BYp5WZ();
					// Takes the text after the last dot of ec. For "report.final.docx" the last
					// dot is at index 12, so the substring starts at 13 with length 17 - 13 = 4,
					// giving "docx". With no dot, LastIndexOf returns -1, so the whole name is
					// kept. A null ec throws and is logged.
					this.y0wycZ = this.ec.Substring(this.ec.LastIndexOf('.') + 1, this.ec.Length - (this.ec.LastIndexOf('.') + 1));
					this.ed = item.__na9ab47c819acd40444456dc7();
					this.ea = item.__n4c7869d08b6753c8fb8f4e0c();
					// Both user values pass through the same umsqI conversion before they are
					// stored.
					this.BP2AZ = __ne731725b715cfff53ae3cbb0.__n50b53c3f47d9ba6326c782b6.umsqI(item.nQbPw());
					this.PjDBl = __ne731725b715cfff53ae3cbb0.__n50b53c3f47d9ba6326c782b6.umsqI(item.GetLastModifiedBy());
				}
			}
			catch (Exception ex)
			{
				global::Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.aiv(), a.y.anh(), ex.Message);
			}
		}

		/// <summary>
		/// Returns the metadata rows of an item: the first row of the lookup when the batch file is
		/// the lookup, else the rows whose path is itemKey (as GetLookupRows finds a folder's). It
		/// returns null when no source applies or when the table is empty.
		/// </summary>
		private DataRow[] GetMetadataRows(string itemKey)
		{
			DataRow[] rows = null;
			try
			{
				if (this.ImportedMetadataTable != null)
				{
					if (this._taskSettings.IsBatchFileUsedAsLookupFile)
					{
						// If the lookup table has no rows, Rows[0] throws. The error is logged
						// with itemKey and null is returned.
						rows = new DataRow[] { this._taskSettings.Lookup.axl.Rows[0] };
					}
					else
					{
						// The filter is a.y.alt() formatted with the quoted itemKey. Select
						// returns an empty array, not null, when nothing matches, which is why
						// callers check both null and Length.
						rows = this.ImportedMetadataTable.Select(string.Format(a.y.alt(), Pelvera.Windows.Application.Text.StringFormat.Quotes(itemKey)));
					}
				}
				else if (this._taskType == a.y.ώ() && this._fileMetadataTable != null && this._fileMetadataTable.Rows.Count > 0)
				{
					rows = new DataRow[] { this._fileMetadataTable.Rows[0] };
				}
			}
			catch (Exception ex)
			{
				global::Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.xz(), a.y.κ(), new object[]{ex.Message, itemKey});
			}
			return rows;
		}

		/// <summary>
		/// Applies all metadata to one item in a fixed order: content type, row metadata, created
		/// and modified dates, created-by and modified-by, approval status, then mapped columns.
		/// Messages from each step are appended to MetadataValidationMessage, and ubryP latches true once any message
		/// exists.
		/// </summary>
		private void ApplyItemMetadata(RemoteSiteModel.ExportItem item, string itemKey)
		{
			DataRow[] rows = null;
			string extraColumnsResult = string.Empty;
			string mappedColumnsResult = string.Empty;
			string metadataResult = string.Empty;
			// Rows are fetched before anything else, so the approval-status step further down
			// reads the same rows as the row-metadata step.
			rows = this.GetMetadataRows(itemKey);
			if (item.ObjectExists())
			{
				item.AddDefaultProperties();
			}
			// In the um mode, the row is also passed to CopySourceRow before hq runs. The other two modes
			// only record the row.
			if (this._taskType == a.y.um())
			{
				if (rows != null && rows.Length != 0)
				{
					this.de = true;
					this.en = rows[0];
					this.CopySourceRow(this.en);
				}
				// hq receives the fields LoadFileProperties fills, so that call belongs before
				// this one for the same item. If the task type is none of um, ώ or Э, neither hq
				// nor FillRuleRow runs, and de and en stay as reset.
				this.hq(this.createdDate, this.dl, this.dk, this.ec, this.ed, this.ea, this.y0wycZ, this.BP2AZ, this.PjDBl, this.listTemplateId, this.listBaseType, false);
				this.FillRuleRow(item);
			}
			else if (this._taskType == a.y.ώ() || this._taskType == a.y.Э())
			{
				if (rows != null && rows.Length != 0)
				{
					this.de = true;
					this.en = rows[0];
				}
				this.hq(this.createdDate, this.dl, this.dk, this.ec, this.ed, this.ea, this.y0wycZ, this.BP2AZ, this.PjDBl, this.listTemplateId, this.listBaseType, false);
				this.FillRuleRow(item);
			}
			// Delete and DeleteAll skip every metadata, approval and mapping step, so only the
			// steps above run for them.
			if (this._action != TaskRunnerCore.ItemActionOptions.Delete && this._action != TaskRunnerCore.ItemActionOptions.DeleteAll)
			{
				// Each step below follows one pattern. For task type ώ it runs with the current
				// _taskSettings.Metadata. Otherwise it runs only when cz is set, after the
				// matching settings are copied from cz.MetadataSettings into
				// _taskSettings.Metadata, where they stay for later items. With neither, the step
				// is skipped.
				if (this._taskSettings.GetTaskType() == a.y.ώ())
				{
					this.Hd6Am(item, false);
				}
				else if (this.cz != null)
				{
					this._taskSettings.Metadata.FileContentTypeOption = this.cz.MetadataSettings.FileContentTypeOption;
					this._taskSettings.Metadata.FileContentType = this.cz.MetadataSettings.FileContentType;
					this.Hd6Am(item, false);
				}
				if (this.de && this.en != null)
				{
					// dd is an out argument here and in BuildMappedValues and ik, so each call
					// overwrites it. After this method, dd holds the value from the last of these
					// steps that ran.
					metadataResult = this.ApplyLookupRow(item, this.en, out this.dd, false);
					this.MetadataValidationMessage = this.jv(this.MetadataValidationMessage, metadataResult);
					this.ubryP = (this.ubryP || this.MetadataValidationMessage != string.Empty);
				}
				if (this._taskType == a.y.ώ())
				{
					this.il(item);
				}
				else if (this.cz != null)
				{
					this._taskSettings.Metadata.ImportFileCreatedDate = this.cz.MetadataSettings.ImportFileCreatedDate;
					this._taskSettings.Metadata.FileCreatedDateOptions = this.cz.MetadataSettings.FileCreatedDateOptions;
					this._taskSettings.Metadata.FileCreatedDate = this.cz.MetadataSettings.FileCreatedDate;
					this._taskSettings.Metadata.ImportFileModifiedDate = this.cz.MetadataSettings.ImportFileModifiedDate;
					this._taskSettings.Metadata.FileModifiedDateOptions = this.cz.MetadataSettings.FileModifiedDateOptions;
					this._taskSettings.Metadata.FileModifiedDate = this.cz.MetadataSettings.FileModifiedDate;
					this.il(item);
				}
				if (this._taskType == a.y.ώ())
				{
					this.im(item);
				}
				else if (this.cz != null)
				{
					this._taskSettings.Metadata.ImportFileCreatedBy = this.cz.MetadataSettings.ImportFileCreatedBy;
					this._taskSettings.Metadata.FileCreatedByOptions = this.cz.MetadataSettings.FileCreatedByOptions;
					this._taskSettings.Metadata.FileCreatedBy = this.cz.MetadataSettings.FileCreatedBy;
					this._taskSettings.Metadata.ImportFileModifiedBy = this.cz.MetadataSettings.ImportFileModifiedBy;
					this._taskSettings.Metadata.FileModifiedByOptions = this.cz.MetadataSettings.FileModifiedByOptions;
					this._taskSettings.Metadata.FileModifiedBy = this.cz.MetadataSettings.FileModifiedBy;
					this.im(item);
				}
				// These three fields are cleared before each approval step, so no outcome from a
				// previous item survives. dj and qsvqbZ are set again only below.
				this.approvalStatusError = "";
				this.dj = false;
				this.qsvqbZ = false;
				if (this._taskType == a.y.ώ())
				{
					this.approvalStatusError = this.iy(true, this._destinationList);
				}
				else if (this.cz != null)
				{
					this._taskSettings.Metadata.FileContentApprovalStatus = this.cz.MetadataSettings.FileContentApprovalStatus;
					this._taskSettings.Metadata.FileContentApprovalStatusColumnName = this.cz.MetadataSettings.FileContentApprovalStatusColumnName;
					this._taskSettings.Metadata.FileApproverCommentsOption = this.cz.MetadataSettings.FileApproverCommentsOption;
					this._taskSettings.Metadata.FileContentApprovalStatusComment = this.cz.MetadataSettings.FileContentApprovalStatusComment;
					this.approvalStatusError = this.iy(true, this._destinationList);
				}
				// Because && binds tighter than ||, this branch is taken when iy returned nothing,
				// or when the list's version family is RealTime and cz is set. When approvalStatusError is
				// empty on entry, cz may be null.
				if (this.approvalStatusError == "" || item.GetWeb().GetObjectVersion().GetServerFamily() == SPVersionFamily.RealTime && this.cz != null)
				{
					// With FromColumnInTheSubsiteFile and no rows, nothing in this case changes
					// approvalStatusError or eo. eo keeps the Pending or Draft default from
					// ResetItemState.
					switch (this._taskSettings.Metadata.FileContentApprovalStatus)
					{
					case ContentApprovalStatusOptions.None:
						this.approvalStatusError = "";
						this.eo = SPContentApprovalStatusType.Pending;
						this.ep = "";
						break;
					case ContentApprovalStatusOptions.FromColumnInTheSubsiteFile:
						if (rows != null && rows.Length != 0)
						{
							if (rows[0].Table.Columns.Contains(this._taskSettings.Metadata.FileContentApprovalStatusColumnName))
							{
								this.approvalStatusError = this.it(rows[0][this._taskSettings.Metadata.FileContentApprovalStatusColumnName].ToString(), false);
							}
							else
							{
								// A missing status column becomes an error naming the column
								// between a.y.yo() and a.y.yp(), and the alternate-status handling
								// below then applies.
								this.approvalStatusError = string.Concat(new string[]
								{
									a.y.yo(),
									this._taskSettings.Metadata.FileContentApprovalStatusColumnName,
									a.y.yp()
								});
							}
							this.ep = "";
						}
						break;
					default:
						this.approvalStatusError = "";
						this.eo = this._taskSettings.Metadata.FileContentApprovalStatus;
						this.ep = "";
						break;
					}
					// Comments are set only when a status option is chosen. The comment column is
					// looked up by the name held in FileContentApprovalStatusComment, and a
					// missing column leaves ep as it is.
					if (this._taskSettings.Metadata.FileContentApprovalStatus != ContentApprovalStatusOptions.None)
					{
						switch (this._taskSettings.Metadata.FileApproverCommentsOption)
						{
						case ApproverCommentOptions.None:
							this.ep = "";
							break;
						case ApproverCommentOptions.FromColumnInTheSubsiteFile:
							if (rows != null && rows.Length != 0)
							{
								if (rows[0].Table.Columns.Contains(this._taskSettings.Metadata.FileContentApprovalStatusComment))
								{
									this.ep = rows[0][this._taskSettings.Metadata.FileContentApprovalStatusComment].ToString();
								}
							}
							break;
						default:
							// For any other comment option, iz is applied to the configured
							// comment text.
							this.ep = this.iz(this._taskSettings.Metadata.FileContentApprovalStatusComment, true);
							break;
						}
					}
					// A non-empty approvalStatusError here means the requested status could not be used. An
					// alternate status other than the aje value is tried next when cz is set; if no
					// alternate is configured, a fixed message is chosen based on _destinationList. In both cases
					// dj marks the result as a final message.
					if (!string.IsNullOrEmpty(this.approvalStatusError) && this.cz != null)
					{
						if (!string.Equals(this.cz.MetadataSettings.AlternateFileContentApprovalStatus, a.y.aje(), StringComparison.InvariantCultureIgnoreCase))
						{
							this.approvalStatusError = this.it(this.cz.MetadataSettings.AlternateFileContentApprovalStatus, false);
							if (string.IsNullOrEmpty(this.approvalStatusError))
							{
								this.dj = true;
								this.approvalStatusError = string.Concat(new string[]
								{
									a.y.ajn(),
									this.cz.MetadataSettings.AlternateFileContentApprovalStatus,
									a.y.ane()
								});
							}
						}
						else
						{
							this.dj = true;
							if (this._destinationList.__n1c5b1d8e326d96069b1abf1a())
							{
								this.approvalStatusError = a.y.anf();
							}
							else
							{
								this.approvalStatusError = a.y.ang();
							}
						}
					}
					// An error that is not final gets the a.y.alq() prefix through jv, and qsvqbZ
					// records that the approval status failed.
					if (!string.IsNullOrEmpty(this.approvalStatusError) && !this.dj)
					{
						this.approvalStatusError = this.jv(a.y.alq(), this.approvalStatusError);
						this.qsvqbZ = true;
					}
					// The status and comment are written to the item only when the item's list
					// passes the GetWeb check and a status option is selected.
					if (item.GetWeb().__n3bb7b983834f2523ff7a01f9() && this._taskSettings.Metadata.FileContentApprovalStatus != ContentApprovalStatusOptions.None)
					{
						// The status is staged as its enum name and the comment as plain text,
						// under the keys a.y.Υ() and a.y.Λ().
						item.StageMetadataValue(a.y.Υ(), this.eo.ToString());
						item.StageMetadataValue(a.y.Λ(), this.ep);
					}
				}
				else
				{
					// Here iy returned an error and the RealTime-with-cz case did not apply. The
					// error is prefixed the same way, and no status or comment is staged.
					this.qsvqbZ = true;
					this.approvalStatusError = this.jv(a.y.alq(), this.approvalStatusError);
				}
				// Scans the mapping for any column whose type equals a.y.ayq() ignoring case. The
				// loop stops at the first match, and with cz null the flag stays false.
				bool hasFirstTypeColumn = false;
				if (this.cz != null)
				{
					foreach (MappingColumns mappingColumns in this.cz.ColumnMapping.Columns)
					{
						if (string.Equals(mappingColumns.type, a.y.ayq(), StringComparison.InvariantCultureIgnoreCase))
						{
							hasFirstTypeColumn = true;
							break;
						}
					}
				}
				// BuildMappedValues is called with en even when no row was found, so en may be null here. The
				// second mapped-column step, by contrast, requires de and en.
				if (hasFirstTypeColumn)
				{
					mappedColumnsResult = this.BuildMappedValues(item, this.en, out this.dd, false);
					this.MetadataValidationMessage = this.jv(this.MetadataValidationMessage, mappedColumnsResult);
					this.ubryP = (this.ubryP || this.MetadataValidationMessage != string.Empty);
				}
                {
					// The second scan looks for type a.y.aaj() the same way. ik runs only when
					// such a column exists and a row was found.
					bool hasSecondTypeColumn = false;
					if (this.cz != null)
					{
						foreach (MappingColumns mappingColumns2 in this.cz.ColumnMapping.Columns)
						{
							if (string.Equals(mappingColumns2.type, a.y.aaj(), StringComparison.InvariantCultureIgnoreCase))
							{
								hasSecondTypeColumn = true;
								break;
							}
						}
					}
					if (hasSecondTypeColumn && this.de && this.en != null)
					{
						extraColumnsResult = this.ik(item, this.en, out this.dd, false);
						this.MetadataValidationMessage = this.jv(this.MetadataValidationMessage, extraColumnsResult);
						this.ubryP = (this.ubryP || this.MetadataValidationMessage != string.Empty);
					}
				}
			}
			rows = null;
		}

		/// <summary>
		/// Reports required fields that are still empty on the item, appending one message per
		/// field to MetadataValidationMessage and setting dd. Fields are skipped when they fail q4CKF, when their name
		/// is not in gs's set, when GetDefaultValue is non-empty, or when they are already mapped in _listCache.ayi.
		/// </summary>
		private void CheckRequiredFields(RemoteSiteModel.ExportItem item)
		{
			// Before the loop, a.y.aag() is appended once when a non-empty message does not
			// already end with a.y.ε(). This can happen even when gs is null and no field is
			// checked.
			if (this.MetadataValidationMessage != string.Empty && !this.MetadataValidationMessage.EndsWith(a.y.ε()))
			{
				this.MetadataValidationMessage += a.y.aag();
			}
			if (this.gs != null)
			{
				try
				{
					foreach (RemoteSiteModel.RemoteListField field in this._destinationList.GetListFields())
					{
						// The tests short-circuit from left to right, so IsFieldValueEmpty reads
						// the item's properties only for required-field candidates that passed
						// every other test. dd is only ever set true here, never cleared.
						if (field != null && field.q4CKF() && this.gs.FieldNames.Contains(field.GetInternalName()) && field.GetDefaultValue() == string.Empty && !this._listCache.ayi.ContainsValue(field) && item != null && this.IsFieldValueEmpty(item, field.GetInternalName()))
						{
							this.dd = true;
							if (this.MetadataValidationMessage != string.Empty && !this.MetadataValidationMessage.EndsWith(a.y.ε()))
							{
								this.MetadataValidationMessage += a.y.ε();
							}
							this.MetadataValidationMessage = string.Concat(new string[]
							{
								this.MetadataValidationMessage,
								a.y.ys(),
								field.GetDisplayName(),
								a.y.alk()
							});
							this.ubryP = (this.ubryP || this.MetadataValidationMessage != string.Empty);
						}
					}
				}
				catch (Exception ex)
				{
					// An exception stops the loop, so later fields are not checked. Messages
					// already appended are kept.
					global::Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.xr(), a.y.anc(), new object[]{a.y.alm(), ex.Message});
				}
			}
		}

		/// <summary>
		/// Treats a value as empty when the property is null or its string form is empty. Any
		/// exception while reading the property also counts as empty, so CheckRequiredFields
		/// reports that field as missing.
		/// </summary>
		private bool IsFieldValueEmpty(RemoteSiteModel.ExportItem item, string fieldName)
		{
			bool isEmpty = true;
			try
			{
				isEmpty = (item.GetListItemProperties()[(object)fieldName] == null || string.IsNullOrEmpty(item.GetListItemProperties()[(object)fieldName].ToString()));
			}
			catch (Exception ex)
			{
				isEmpty = true;
				global::Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.ahw(), a.y.alj(), ex.Message);
			}
			return isEmpty;
		}
    }
}
