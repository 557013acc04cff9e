/*
 * Builds CAML filter conditions from rule parts (an operator name, a field name, type and value)
 * and resets the instance state that the import steps share. The simple builder turns one rule
 * into a first Criteria. The two complex overloads join a further condition onto an existing
 * Criteria or Expression with And or Or. All three return null for the does-not-contain operator,
 * for unmatched input, or after logging an exception. PrepareCAMLQuery feeds each field/value pair
 * to SetCAMLQueryString, passing the running criteria and expression by ref, and then empties the
 * dictionary. GetObjectType classifies a task type string by substring, and the initialization
 * methods reset the per-file and per-list fields before work starts.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Pelvera.DMS;
using Pelvera.Net.SharePoint.Portal.Controls;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.IO;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.Client;
using Pelvera.XPlica.Exporting.Controls;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Field = Pelvera.SharePoint.Remoting.SPField;
using List = RemoteSiteModel.SiteList;
using Usage = Pelvera.Windows.Application.Usage;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
	public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
	{
		#region Structures and Methods used to create a Complex CAML Query

		/// <summary>
		/// Wraps the existing criteria in one more condition, joined by And or Or according to
		/// relation. Returns null when relation is neither "and" nor "or", when operatorName
		/// matches no known operator or is the does-not-contain operator, or when building the
		/// condition throws.
		/// </summary>
		private Expression CreateComplexCAMLQueryString
			(
			Criteria exportCriteria,
			string relation,
			string operatorName,
			string fieldName,
			string fieldType,
			string fieldValue,
			bool DoesIncludeUTC
			)
		{
			// Stays null unless a branch below assigns it, so an unmatched relation or operator
			// name falls through and the method returns null.
			Expression extendedExportCriteria = null;

			try
			{
				// Relation is matched case-insensitively under the invariant culture, so "AND",
				// "And" and "and" all take this branch. Operator names below use the default
				// ordinal, case-sensitive comparison, so operatorName must equal the localized
				// resource text exactly.
				if (String.Equals(relation, "and", StringComparison.InvariantCultureIgnoreCase))
				{
					if (String.Equals(operatorName, LocalizedResources.Operator_EqualsOperator_Value()))
					{
						// The new condition becomes the right-hand side of the join and the
						// existing criteria the left, so each call nests the earlier conditions
						// one level deeper.
						extendedExportCriteria = Operator.And(exportCriteria, Criteria.Eq(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_GreaterThanOperator_Value()))
					{
						extendedExportCriteria = Operator.And(exportCriteria, Criteria.Gt(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_LessThanOperator_Value()))
					{
						extendedExportCriteria = Operator.And(exportCriteria, Criteria.Lt(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_LessThanOrEqualOperator_Value()))
					{
						extendedExportCriteria = Operator.And(exportCriteria, Criteria.Leq(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_GreaterThanOrEqualOperator_Value()))
					{
						extendedExportCriteria = Operator.And(exportCriteria, Criteria.Geq(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_NotEqualsOperator_Value()))
					{
						extendedExportCriteria = Operator.And(exportCriteria, Criteria.Neq(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_BeginsWithOperator_Value()))
					{
						extendedExportCriteria = Operator.And(exportCriteria, Criteria.BeginsWith(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_IsNullOperator_Value()))
					{
						// Null tests take only the field name; fieldType, fieldValue and
						// DoesIncludeUTC play no part in this condition.
						extendedExportCriteria = Operator.And(exportCriteria, Criteria.IsNull(fieldName));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_IsNotNullOperator_Value()))
					{
						extendedExportCriteria = Operator.And(exportCriteria, Criteria.IsNotNull(fieldName));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_ContainsOperator_Value()))
					{
						extendedExportCriteria = Operator.And(exportCriteria, Criteria.Contains(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_NotContainOperator_Value()))
					{
						// CAML has no negated Contains: no condition is built, so the caller checks
						// the rule on the rule table.
						extendedExportCriteria = null;
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_IncludesOperator_Value()))
					{
						// This operator produces a Contains condition, as Contains above does.
						extendedExportCriteria = Operator.And(exportCriteria, Criteria.Contains(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
				}
				else if (String.Equals(relation, "or", StringComparison.InvariantCultureIgnoreCase))
				{
					// Same operator table as the And branch, with each condition joined by Or
					// instead, so a matching row needs to satisfy either side.
					if (String.Equals(operatorName, LocalizedResources.Operator_EqualsOperator_Value()))
					{
						extendedExportCriteria = Operator.Or(exportCriteria, Criteria.Eq(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_GreaterThanOperator_Value()))
					{
						extendedExportCriteria = Operator.Or(exportCriteria, Criteria.Gt(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_LessThanOperator_Value()))
					{
						extendedExportCriteria = Operator.Or(exportCriteria, Criteria.Lt(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_LessThanOrEqualOperator_Value()))
					{
						extendedExportCriteria = Operator.Or(exportCriteria, Criteria.Leq(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_GreaterThanOrEqualOperator_Value()))
					{
						extendedExportCriteria = Operator.Or(exportCriteria, Criteria.Geq(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_NotEqualsOperator_Value()))
					{
						extendedExportCriteria = Operator.Or(exportCriteria, Criteria.Neq(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_BeginsWithOperator_Value()))
					{
						extendedExportCriteria = Operator.Or(exportCriteria, Criteria.BeginsWith(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_IsNullOperator_Value()))
					{
						extendedExportCriteria = Operator.Or(exportCriteria, Criteria.IsNull(fieldName));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_IsNotNullOperator_Value()))
					{
						extendedExportCriteria = Operator.Or(exportCriteria, Criteria.IsNotNull(fieldName));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_ContainsOperator_Value()))
					{
						extendedExportCriteria = Operator.Or(exportCriteria, Criteria.Contains(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_NotContainOperator_Value()))
					{
						// No condition, as in the And branch; the next operator produces the same
						// Contains condition as the Contains case.
						extendedExportCriteria = null;
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_IncludesOperator_Value()))
					{
						extendedExportCriteria = Operator.Or(exportCriteria, Criteria.Contains(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
				}
			}
			catch (Exception ex)
			{
				// Only the exception message is logged. The variable keeps its earlier null
				// because assignment happens only after the whole right-hand side succeeds, so a
				// throw from a Criteria factory or from the join returns null.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(LocalizedResources.TaskRunner_Core(), LocalizedResources.TaskRunner_Core_CreateComplexCAMLQuery(), ex.Message);
			}

			// Callers have to treat null as "no condition built", which can mean an unknown
			// operator, does-not-contain, an unmatched relation or a logged failure.
			return extendedExportCriteria;
		}

		/// <summary>
		/// Same operator table as the Criteria overload, but it extends an Expression that has
		/// already been joined, which allows chains of three or more conditions. Unlike that
		/// overload, relation is compared ordinally and case-sensitively, so "AND" or "Or" match
		/// neither branch and the result is null.
		/// </summary>
		private Expression CreateComplexCAMLQueryString
			(
			Expression exportExpression,
			string relation,
			string operatorName,
			string fieldName,
			string fieldType,
			string fieldValue,
			bool DoesIncludeUTC
			)
		{
			Expression extendedExportExpression = null;

			try
			{
				// Only the exact lowercase strings "and" and "or" are accepted here.
				if (String.Equals(relation, "and"))
				{
					if (String.Equals(operatorName, LocalizedResources.Operator_EqualsOperator_Value()))
					{
						extendedExportExpression = Operator.And(exportExpression, Criteria.Eq(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_GreaterThanOperator_Value()))
					{
						extendedExportExpression = Operator.And(exportExpression, Criteria.Gt(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_LessThanOperator_Value()))
					{
						extendedExportExpression = Operator.And(exportExpression, Criteria.Lt(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_LessThanOrEqualOperator_Value()))
					{
						extendedExportExpression = Operator.And(exportExpression, Criteria.Leq(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_GreaterThanOrEqualOperator_Value()))
					{
						extendedExportExpression = Operator.And(exportExpression, Criteria.Geq(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_NotEqualsOperator_Value()))
					{
						extendedExportExpression = Operator.And(exportExpression, Criteria.Neq(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_BeginsWithOperator_Value()))
					{
						extendedExportExpression = Operator.And(exportExpression, Criteria.BeginsWith(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_IsNullOperator_Value()))
					{
						// As in the other builders, the null tests ignore fieldType, fieldValue
						// and DoesIncludeUTC.
						extendedExportExpression = Operator.And(exportExpression, Criteria.IsNull(fieldName));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_IsNotNullOperator_Value()))
					{
						extendedExportExpression = Operator.And(exportExpression, Criteria.IsNotNull(fieldName));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_ContainsOperator_Value()))
					{
						extendedExportExpression = Operator.And(exportExpression, Criteria.Contains(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_NotContainOperator_Value()))
					{
						// CAML has no negated Contains: no condition, so the caller checks the rule
						// on the rule table. Includes below produces a Contains condition.
						extendedExportExpression = null;
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_IncludesOperator_Value()))
					{
						extendedExportExpression = Operator.And(exportExpression, Criteria.Contains(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
				}
				else if (String.Equals(relation, "or"))
				{
					if (String.Equals(operatorName, LocalizedResources.Operator_EqualsOperator_Value()))
					{
						extendedExportExpression = Operator.Or(exportExpression, Criteria.Eq(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_GreaterThanOperator_Value()))
					{
						extendedExportExpression = Operator.Or(exportExpression, Criteria.Gt(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_LessThanOperator_Value()))
					{
						extendedExportExpression = Operator.Or(exportExpression, Criteria.Lt(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_LessThanOrEqualOperator_Value()))
					{
						extendedExportExpression = Operator.Or(exportExpression, Criteria.Leq(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_GreaterThanOrEqualOperator_Value()))
					{
						extendedExportExpression = Operator.Or(exportExpression, Criteria.Geq(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_NotEqualsOperator_Value()))
					{
						extendedExportExpression = Operator.Or(exportExpression, Criteria.Neq(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_BeginsWithOperator_Value()))
					{
						extendedExportExpression = Operator.Or(exportExpression, Criteria.BeginsWith(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_IsNullOperator_Value()))
					{
						extendedExportExpression = Operator.Or(exportExpression, Criteria.IsNull(fieldName));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_IsNotNullOperator_Value()))
					{
						extendedExportExpression = Operator.Or(exportExpression, Criteria.IsNotNull(fieldName));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_ContainsOperator_Value()))
					{
						extendedExportExpression = Operator.Or(exportExpression, Criteria.Contains(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_NotContainOperator_Value()))
					{
						extendedExportExpression = null;
					}
					else if (String.Equals(operatorName, LocalizedResources.Operator_IncludesOperator_Value()))
					{
						extendedExportExpression = Operator.Or(exportExpression, Criteria.Contains(fieldName, fieldType, fieldValue, DoesIncludeUTC));
					}
				}

			}
			catch (Exception ex)
			{
				// Logged under the same resource keys as the Criteria overload, so log entries do
				// not tell the two overloads apart.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(LocalizedResources.TaskRunner_Core(), LocalizedResources.TaskRunner_Core_CreateComplexCAMLQuery(), ex.Message);
			}

			return extendedExportExpression;
		}

		#endregion Structures and Methods used to create a Complex CAML Query


		#region Structures and Methods used to create a simple CAML Query


		/// <summary>
		/// Builds a single condition with no joining operator, typically the first term that the
		/// complex overloads then extend. Returns null for an unknown operatorName, for the
		/// does-not-contain operator, or when construction throws.
		/// </summary>
		private Criteria CreateSimpleCAMLQueryString
			(
			string operatorName,
			string fieldName,
			string fieldType,
			string fieldValue,
			bool DoesIncludeUTC
			)
		{
			// Stays null unless an operator name matches exactly, with ordinal case-sensitive
			// comparison against the localized resource values.
			Criteria simpleCriteria = null;

			try
			{
				// There is no relation argument here because there is nothing to join yet; the
				// result is meant to be the left-hand term that later complex calls wrap.
				if (String.Equals(operatorName, LocalizedResources.Operator_EqualsOperator_Value()))
				{
					simpleCriteria = Criteria.Eq(fieldName, fieldType, fieldValue, DoesIncludeUTC);
				}
				else if (String.Equals(operatorName, LocalizedResources.Operator_LessThanOperator_Value()))
				{
					simpleCriteria = Criteria.Lt(fieldName, fieldType, fieldValue, DoesIncludeUTC);
				}
				else if (String.Equals(operatorName, LocalizedResources.Operator_GreaterThanOperator_Value()))
				{
					simpleCriteria = Criteria.Gt(fieldName, fieldType, fieldValue, DoesIncludeUTC);
				}
				else if (String.Equals(operatorName, LocalizedResources.Operator_NotEqualsOperator_Value()))
				{
					simpleCriteria = Criteria.Neq(fieldName, fieldType, fieldValue, DoesIncludeUTC);
				}
				else if (String.Equals(operatorName, LocalizedResources.Operator_LessThanOrEqualOperator_Value()))
				{
					simpleCriteria = Criteria.Leq(fieldName, fieldType, fieldValue, DoesIncludeUTC);
				}
				else if (String.Equals(operatorName, LocalizedResources.Operator_GreaterThanOrEqualOperator_Value()))
				{
					simpleCriteria = Criteria.Geq(fieldName, fieldType, fieldValue, DoesIncludeUTC);
				}
				else if (String.Equals(operatorName, LocalizedResources.Operator_BeginsWithOperator_Value()))
				{
					simpleCriteria = Criteria.BeginsWith(fieldName, fieldType, fieldValue, DoesIncludeUTC);
				}
				else if (String.Equals(operatorName, LocalizedResources.Operator_IsNullOperator_Value()))
				{
					// Only the field name is used for the null tests, so fieldType, fieldValue and
					// DoesIncludeUTC have no effect for these two operators.
					simpleCriteria = Criteria.IsNull(fieldName);
				}
				else if (String.Equals(operatorName, LocalizedResources.Operator_IsNotNullOperator_Value()))
				{
					simpleCriteria = Criteria.IsNotNull(fieldName);
				}
				else if (String.Equals(operatorName, LocalizedResources.Operator_ContainsOperator_Value()))
				{
					simpleCriteria = Criteria.Contains(fieldName, fieldType, fieldValue, DoesIncludeUTC);
				}
				else if (String.Equals(operatorName, LocalizedResources.Operator_NotContainOperator_Value()))
				{
					// CAML has no negated Contains: no condition is built, so the caller checks
					// the rule on the rule table. Includes below produces a Contains condition.
					simpleCriteria = null;
				}
				else if (String.Equals(operatorName, LocalizedResources.Operator_IncludesOperator_Value()))
				{
					simpleCriteria = Criteria.Contains(fieldName, fieldType, fieldValue, DoesIncludeUTC);
				}

			}
			catch (Exception ex)
			{
				// On failure the method logs the message and returns null, the same value it
				// returns for an unknown operator.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(LocalizedResources.TaskRunner_Core(), LocalizedResources.TaskRunner_Core_CreateSimpleCAMLQuery(), ex.Message);
			}

			return simpleCriteria;
		}

		/// <summary>
		/// Runs every field/value pair through SetCAMLQueryString and then empties the dictionary
		/// it was given, so the caller's dictionary is left with no entries whether the loop
		/// finishes or throws.
		/// </summary>
		private void PrepareCAMLQuery(Dictionary<Field, string> referenceFields)
		{
			// Both start as null and are passed by ref on every iteration, so each
			// SetCAMLQueryString call can read and replace what the earlier pairs produced.
			Expression exportExpression = null;
			Criteria exportCriteria = null;

			try
			{
				// Enumeration order is the dictionary's order. A null dictionary throws here, and
				// that exception is caught and logged below.
				foreach (KeyValuePair<Field, string> keyValuePair in referenceFields)
				{
					// The final true is the same for every pair; SetCAMLQueryString's handling of
					// it is decided in that method.
					SetCAMLQueryString(keyValuePair.Key, keyValuePair.Value, ref exportCriteria, ref exportExpression, true);
				}
			}
			catch (Exception ex)
			{
				// One failing pair ends the loop, so pairs after it are not processed; the message
				// is logged and nothing is rethrown.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(LocalizedResources.TaskRunner_Core(), LocalizedResources.TaskRunner_Core_PrepareCAMLQuery(), ex.Message);
			}
			finally
			{
				// These locals are discarded when the method returns, so any lasting result has to
				// come from side effects inside SetCAMLQueryString.
				exportExpression = null;
				exportCriteria = null;

				if (referenceFields != null)
				{
					// Clear mutates the caller's dictionary object. Setting the parameter to null
					// afterwards only affects this method's copy of the reference.
					referenceFields.Clear();
					referenceFields = null;
				}
			}
		}

		#endregion Structures and Methods used to create a simple CAML Query



        /// <summary>
        /// Maps a task type string to one of three localized object type labels by substring test.
        /// A null taskType throws a NullReferenceException, which is not caught here.
        /// </summary>
        private string GetObjectType(string taskType)
        {
            string objectType = LocalizedResources.TaskRunner_Core_FileType();
            // This test runs first, so a taskType that also contains the document library text is
            // still classed as the file type; string.Contains here is ordinal and case-sensitive.
            if (((taskType.Contains(LocalizedResources.TaskRunner_Core_FileType()) || taskType.Contains(LocalizedResources.TaskRunner_Core_DataExcelType()))))
            {
                if (Usage.Product.EvalType == Usage.EvalTypeEnum.Eval)
                {
                    objectType = LocalizedResources.TaskRunner_Core_FileType();
                }
                else
                {
                    objectType = LocalizedResources.TaskRunner_Core_FileType();
                }
            }
            else if (taskType.Contains(LocalizedResources.TaskRunner_Core_DocumentLibraryType()))
            {
                // Reached only when neither the file text nor the data-excel text occurs in
                // taskType.
                objectType = LocalizedResources.TaskRunner_Core_DocumentLibraryType();
            }
            else
            {
                // Any other task type, including an empty string, falls through to the data type.
                objectType = LocalizedResources.TaskRunner_Core_DataType();
            }

            return objectType;
        }

		#region Initialization Methods


		/// <summary>
		/// Resets every per-file flag, description and id to its starting value, so a failure or
		/// metadata row from the previous file does not carry over into the next import.
		/// _destinationList has to be set first, because it is dereferenced below without a null
		/// check.
		/// </summary>
		private void InitializeFileImport()
		{
			_isFileImportFailed = false;
			_doesRuleAllowToImport = false;
			_isMandatoryMetadataError = false;
			_isSystemUsersError = false;
			_isMetatdataEntryAvailable = false;
			_isMetadataError = false;
			_isContentTypeError = false;
			_isFileAlreadyExist = false;

			// Both user ids start at the localized zero value until later steps replace them.
			_fileCreatedById = LocalizedResources.Zero();
			_fileModifiedById = LocalizedResources.Zero();

			_metadataErrorDescription = string.Empty;
			_contentTypeErrorDescription = string.Empty;
			// Cleared so that no metadata row from an earlier file is reused.
			_metadataRow = null;

			// Refresh the Unresolved Tax Fields.
			_unresolvedTaxonomyFields = new List<Field>();

			_isCreatedByError = false;
			_isModifiedByError = false;
			_isCreatedDateError = false;
			_isModifiedDateError = false;


			_createdByErrorDescription = string.Empty;
			_createdDateErrorDescription = string.Empty;
			_modifiedByErrorDescription = string.Empty;
			_modifiedDateErrorDescription = string.Empty;

			// Default status is Pending. It becomes Draft when the destination list reports
			// content approval support; otherwise it stays Pending.
			_contentApprovalStatus = XPlicaListManagement12.SPContentApprovalStatusType.Pending;

			if (_destinationList.DoesSupportContentApproval())
			{
				_contentApprovalStatus = XPlicaListManagement12.SPContentApprovalStatusType.Draft;
			}

			_contentApprovalStatusComment = string.Empty;
			_contentApprovalStatusErrorDescription = string.Empty;

			// Every file starts with the add-new-version action; later steps can change it per
			// file.
			_actionDestinationFileVersion = LocalizedResources.DestinationFileVersion_AddNewVersion();
		}

		/// <summary>
		/// Adds a source-to-destination user pair, or overwrites the destination of an existing
		/// pair, so a repeated source user keeps only the latest destination.
		/// </summary>
		private void AddUserMappingRow(string sourceUser, string destinationUser)
		{
			try
			{

				// Rows.Find looks up by primary key, so the mapping table needs a primary key,
				// evidently on the source user column. Without one, DataRowCollection.Find throws
				// MissingPrimaryKeyException, which the catch below only logs.
				DataRow checkRow = _userMappingDatatable.Rows.Find(sourceUser);

				if (checkRow == null)
				{
					checkRow = _userMappingDatatable.NewRow();
					checkRow[LocalizedResources.SourceUser()] = sourceUser;
					checkRow[LocalizedResources.DestinationUser()] = destinationUser;

					_userMappingDatatable.Rows.Add(checkRow);
				}
				else
				{
					// The source user value is rewritten with the same key value it was found by;
					// only the destination actually changes.
					checkRow[LocalizedResources.SourceUser()] = sourceUser;
					checkRow[LocalizedResources.DestinationUser()] = destinationUser;
				}

				// AcceptChanges commits the table, so added and modified rows are marked Unchanged
				// and their earlier row state is lost to anything that checks GetChanges
				// afterwards.
				_userMappingDatatable.AcceptChanges();
			}
			catch (Exception ex)
			{
				// A failure leaves the mapping unchanged, or partly changed if the exception came
				// after the row was added, and is only logged.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(LocalizedResources.TaskRunner_Core_ImportUsingRules(), LocalizedResources.TaskRunner_Core_AddUserMappingRow(), ex.Message);
			}
		}

		/// <summary>
		/// Sets the per-file source fields to defaults: an empty type and comment, zero size, and
		/// the current local time for both created and modified timestamps.
		/// </summary>
		private void GatherSourceFileInformation(string absoluteSourceFilePath)
		{
			_fileType = string.Empty;
			_fileSize = 0;
			// Both times take separate DateTime.Now readings, so they can differ by a few ticks.
			_fileTimeCreated = DateTime.Now;
			_fileTimeLastModified = DateTime.Now;
			_fileCheckInComment = string.Empty;
		}

		/// <summary>
		/// Captures list type, base type, URLs and title from the source list. On a null list only
		/// the list type and base type are reset, and the URL and name fields keep whatever an
		/// earlier call stored.
		/// </summary>
		private void GatherSourceListInformation(List sourceListItem)
		{
			// These two are cleared before the try, so a null list or an early failure leaves them
			// empty instead of holding the previous list's values.
			_listType = string.Empty;
			_baseType = string.Empty;

			try
			{
				if (sourceListItem != null)
				{
					// The template and base type enum values are stored as their names through
					// ToString.
					_listType = sourceListItem.TypedObject.BaseTemplate.ToString();
					_baseType = sourceListItem.TypedObject.BaseType.ToString();

					// The server-relative URL and the folder-relative URL below both take the root
					// folder's server-relative URL, so the two start out equal.
					_serverRelativeURL = sourceListItem.RootFolder.ServerRelativeUrl;
					_listName = sourceListItem.Title;

					_folderRelativeURL = sourceListItem.RootFolder.ServerRelativeUrl;

					// Item URLs are left empty here for later steps to fill.
					_itemRelativeBaseURL = string.Empty;
					_itemRelativeURL = string.Empty;
				}
			}
			catch (Exception ex)
			{
				// A failure part way leaves earlier fields in this block assigned and later ones
				// unchanged; the error is only logged.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(LocalizedResources.TaskRunner_Core_ImportUsingRules(), LocalizedResources.TaskRunner_Core_GatherSourceListInformation(), ex.Message);
			}
		}

		#endregion Initialization Methods
	}
}
