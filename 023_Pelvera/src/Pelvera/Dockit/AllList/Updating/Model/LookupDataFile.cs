/*
 * Describes a metadata import source and the XML-serialized settings that go with it.
 * LookupDataFile keeps its options in public fields and reads an Excel-style sheet into DataTables
 * through DataFileReader, using itself as the file, sheet, connection and table holder. Each
 * validation method records the file and sheet, sets which table ContentTable exposes, loads data,
 * checks the required columns and HTML-decodes the column names. On failure it clears the table
 * and throws. The remaining classes are plain settings holders for metadata, column mappings,
 * rules, file and folder handling, batch files and the target site.
 */
using System;
using Pelvera.Windows.Application.IO;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using System.Collections.Generic;
using System.Data.OleDb;
using System.Data;
using System.Xml.Serialization;
using System.IO;
using System.Web;
using System.Collections.ObjectModel;
using System.ComponentModel;
using Pelvera.DMS;
using Pelvera.DMS.Controls;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting;
using ExceptionsList = Pelvera.SharePoint.Remoting.ExceptionsList;
using Pelvera.Dockit.AllList.Updating.ListManagement;
 namespace Pelvera.Dockit.AllList.Updating.Model
{
	/// <summary>
	/// Options for one metadata lookup file. Public fields marked XmlAttribute or XmlArray are
	/// saved and restored by XmlSerializer. The private and XmlIgnore members hold per-run state:
	/// the loaded tables, the open connection and the current file and sheet.
	/// </summary>
	[XmlType("LookupFileOptions", Namespace = "http://schemas.example/Dockit2010/lookupfile/")] // should be public for serialization

	public  class LookupDataFile: IDataFilePageable, IDataFileReadable
	{
		#region Member variables

		/// <summary>
		/// Defaults to ByAll when the attribute is absent from the saved XML.
		/// </summary>
		[XmlAttribute]
		public UserIDQueryType MetadataUserIDQueryType = UserIDQueryType.ByAll;

		[XmlAttribute]
		public  string DateFormat=string.Empty;
		
		[XmlAttribute]
		public  string TimeFormat = string.Empty;

		[XmlAttribute]
		public  string TemplateName=string.Empty;
		
		[XmlAttribute]
		public  string UserTemplateName = string.Empty;

		[XmlAttribute]
		public  string DomainTemplateName = string.Empty;

		[XmlAttribute]
		public string MetadataFile = string.Empty;
		
		[XmlAttribute]
		public string MetadataSheet = string.Empty;
		
		[XmlAttribute]
		public  MetadataOptions MetadataOption = MetadataOptions.ImportAll;


		/// <summary>
		/// Saved as a MetadataColumns element with one MetadataColumn child per entry, so the
		/// element names, not the field name, must match existing files.
		/// </summary>
		[XmlArray("MetadataColumns"), XmlArrayItem("MetadataColumn")]
		public List<string> Columns = new List<string>();

		/// <summary>
		/// Has no initializer, so an instance created without XML holds the enum's zero value.
		/// </summary>
		[XmlAttribute]
		public  MappingOptions MappingOption;

		/// <summary>
		/// The metadata table. It is replaced on each metadata validation and set to null when
		/// validation fails, so SelectedColumns needs a successful validation first.
		/// </summary>
		[XmlIgnore]
		DataTable _lookupTable;
		
		[XmlIgnore]
		DataTable _mappinglookupTable;
		
		/// <summary>
		/// Chooses which table ContentTable reads and writes. Each validation method sets it before
		/// loading, so the most recent validation decides where later reads through ContentTable
		/// land.
		/// </summary>
		[XmlIgnore]
		bool _ismappingTable;
		
		/// <summary>
		/// Only the Connection and Adapter property setters give these fields a value, and
		/// CloseConnection is the only place that releases them.
		/// </summary>
		OleDbConnection _connectionPageRead;
		
		OleDbDataAdapter _adapterPageRead;
		
		string _fileName;
		
		string _sheetName;

		/// <summary>
		/// Records whether the last validated table had the column named by i.ђ(). It is exposed
		/// read-only through DoesMetadataContainForDocumentVersions.
		/// </summary>
		bool _doesMetadataContainForDocumentVersions;
		
		/// <summary>
		/// Starts empty. It is only read and written through the FilterString property.
		/// </summary>
		string _filterString = "";
		
		/// <summary>
		/// Starts as the value from i.ч() and can be replaced through the Fields property.
		/// </summary>
		string _fields = i.ч();
		#endregion

		#region Methods
		/// <summary>
		/// Builds one string per row, not per column, from each row's value in the i.ª() column.
		/// For example, a table of three rows gives three strings in row order. Requires
		/// _lookupTable to be non-null.
		/// </summary>
		public ReadOnlyCollection<string> SelectedColumns()
		{
			List<string> readOnlyCollection = new List<string>();
			foreach (DataRow item in _lookupTable.Rows)
			{
				readOnlyCollection.Add(item[i.ª()].ToString());
			}
			return readOnlyCollection.AsReadOnly();
		}


	

		/// <summary>
		/// Validates a metadata sheet by reading only its first row (start 0, count 1) to inspect
		/// the column layout, then counting the rows. It either returns true with recordCount set,
		/// or throws an Exception carrying the failure message after clearing _lookupTable.
		/// </summary>
		public bool IsValidMetadataTable(string metadataFile, string sheetName, out long recordCount)
		{
			// In all three validation methods, setting this flag to true marks a failure, which
			// ends in the throw below.
			bool isValid = false;
			string message = string.Empty;
			recordCount = 0;

			// Set before loading so the read fills _lookupTable rather than the mapping table.
			_ismappingTable = false;
			try
			{
				// The FileName and SheetName properties return these fields, so they are stored
				// before any read.
				_fileName = metadataFile;
				_sheetName = sheetName;

				// The previous table is disposed before it is replaced, so a repeated validation
				// does not hold two tables.
				if (_lookupTable != null)
				{
					_lookupTable.Dispose();
					_lookupTable = null;
				}

				_lookupTable = new DataTable();

				// The last argument is false; ReadPage forwards this same parameter as
				// closeConnection. If FillPage returns false, no check runs, no exception is
				// raised, and the method returns true with recordCount still 0.
				if (DataFileReader.FillPage(this, 0, 1,false))
				{
					// A sheet is rejected when the i.е() column is missing, or when that column is
					// the only one. For example, a sheet with only that header fails with the
					// i.ѕ() message.
					if (_lookupTable.Columns.IndexOf(i.е()) == -1)
					{
						message = i.є();
						isValid = true;
					}
					else if (_lookupTable.Columns.Count == 1)
					{
						message = i.ѕ();
						isValid = true;
					}

					// Evaluated even when a check has just failed, although the table is discarded
					// in that case.
					_doesMetadataContainForDocumentVersions = _lookupTable.Columns.IndexOf(i.ђ()) != -1;

					if (isValid == false)
					{
						// Decoding runs only after the checks pass. For example, a header stored
						// as "A&amp;B" becomes "A&B", so later lookups by name use the decoded
						// form.
						foreach (DataColumn column in _lookupTable.Columns)
							column.ColumnName = HttpUtility.HtmlDecode(column.ColumnName);

						// Counts rows by the i.е() column, which the check above has confirmed
						// exists.
						recordCount = DataFileReader.GetRowCount((IDataFilePageable)this, i.е());
					}
				}
			}
			catch (Exception ex)
			{
				// Any exception from reading is turned into the same failure path. Its message is
				// kept for the rethrown Exception and also written to the error log.
				isValid = true;
				message = ex.Message;
				ErrorLog.ActiveErrorLogWriter.WriteToLog(i.щ(), i.и(), ex.Message);
			}
			finally 
			{
				// Runs on success, failure and exception alike. It releases the connection and
				// adapter left open by the page read above.
				CloseConnection();
			}

			// Both overloads only ever return true, so callers must catch the Exception to learn
			// that validation failed.
			if (isValid)
			{
				_lookupTable = null;
				throw new Exception(message);
			}
			else
				return true;
		}

		/// <summary>
		/// Full-read variant with the same checks and the same decoding. It does not report a
		/// record count.
		/// </summary>
		public bool IsValidMetadataTable(string metadataFile, string sheetName)
		{
			bool isValid = false;
			string message = string.Empty;

			_ismappingTable = false;
			try
			{
				_fileName = metadataFile;
				_sheetName = sheetName;

				// Unlike the paged overload, no connection is closed afterwards.
				_lookupTable = new DataTable();
				if (DataFileReader.Fill(this))
				{
					if (_lookupTable.Columns.IndexOf(i.е()) == -1)
					{
						message =i.є();
						isValid = true;
					}
					else if (_lookupTable.Columns.Count == 1)
					{
						message = i.ѕ();
						isValid = true;
					}
					_doesMetadataContainForDocumentVersions = _lookupTable.Columns.IndexOf(i.ђ())!=-1;
					
					if (isValid == false)
					{
						foreach (DataColumn column in _lookupTable.Columns)
							column.ColumnName = HttpUtility.HtmlDecode(column.ColumnName);
					}
				}
			}
			catch (Exception ex)
			{
				isValid = true;
				message = ex.Message;
				ErrorLog.ActiveErrorLogWriter.WriteToLog(i.щ(), i.и(), ex.Message);
			}

			if (isValid)
			{
				_lookupTable = null;
				throw new Exception(message);
			}
			else
				return true;

		}

		/// <summary>
		/// Validates a mapping sheet by loading it through ContentTable into _mappinglookupTable.
		/// No new DataTable is created here, so the checks read whatever that field holds after
		/// Fill.
		/// </summary>
		public bool IsValidMappingTable(string metadataFile, string sheetName)
		{
			bool isValid = false;
			string message = string.Empty;

			_ismappingTable = true;

			try
			{
				_fileName = metadataFile;
				_sheetName = sheetName;

				if (DataFileReader.Fill(this))
				{
					// The four required columns i.ъ(), i.Р(), i.э() and i.я() are checked in that
					// order. Only the first missing one is reported, each with its own message.
					if (_mappinglookupTable.Columns.IndexOf(i.ъ()) == -1)
					{
						message = i.ы();
						isValid = true;
					}
					else if (_mappinglookupTable.Columns.IndexOf(i.Р()) == -1)
					{
						message = i.ь();
						isValid = true;
					}

					else if (_mappinglookupTable.Columns.IndexOf(i.э()) == -1)
					{
						message = i.ю();
						isValid = true;
					}

					else if (_mappinglookupTable.Columns.IndexOf(i.я()) == -1)
					{
						message = i.ё();
						isValid = true;
					}

					_doesMetadataContainForDocumentVersions = _mappinglookupTable.Columns.IndexOf(i.ђ()) != -1;
					
					if (isValid == false)
					{
						foreach (DataColumn column in _mappinglookupTable.Columns)
							column.ColumnName = HttpUtility.HtmlDecode(column.ColumnName);
					}
				}
			}
			catch (Exception ex)
			{
				isValid = true;
				message = ex.Message;
				// Uses i.ѓ() as the second log argument, where the metadata validations use i.и().
				ErrorLog.ActiveErrorLogWriter.WriteToLog(i.щ(), i.ѓ(), ex.Message);
			}

			if (isValid)
			{
				// Clears the mapping table on failure, leaving _ismappingTable true.
				_mappinglookupTable = null;
				throw new Exception(message);
			}
			else
				return true;

		}
		#endregion

		#region IDataFile Members

		[XmlIgnore]
		public string FileName
		{
			get
			{
				return _fileName;
			}
			set
			{
				_fileName = value;
			}
		}

		[XmlIgnore]
		public string SheetName
		{
			get
			{
				return _sheetName;
			}
			set
			{
				_sheetName = value;
			}
		}

		[XmlIgnore]
		public string FilterString
		{
			get
			{
				return _filterString;
			}
			set
			{
				_filterString = value;
			}
		}

		/// <summary>
		/// Starts as i.ч() from the field initializer. It can be read and changed by callers
		/// through the interface.
		/// </summary>
		[XmlIgnore]
		public string Fields
		{
			get
			{
				return _fields;
			}
			set
			{
				_fields = value;
			}
		}


		/// <summary>
		/// Read-only. It reflects whichever validation method ran last.
		/// </summary>
		[XmlIgnore]
		public bool DoesMetadataContainForDocumentVersions
		{
			get
			{
				return _doesMetadataContainForDocumentVersions;
			}
		}

		#endregion

		#region IDataFileReadable Members

		/// <summary>
		///  Read the data from excel file and file the data table
		/// </summary>
		/// <returns>returns true if the table is filled with data</returns>
		public bool Read()
		{
			DataFileReader.Fill(this);

			return true;
		}

		#endregion

		#region IDataFilePageable Members

		/// <summary>
		/// Reads count rows starting at startIndex. Exceptions are logged and not rethrown, so
		/// callers must inspect ContentTable to see what was loaded.
		/// </summary>
		public void ReadPage(int startIndex, int count,bool closeConnection)
		{
			try
			{
				DataFileReader.FillPage(this, startIndex, count,closeConnection);
			}
			catch (Exception ex)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog(i.щ(), i.й(), ex.Message);
			}
		}

		/// <summary>
		/// Each field is set to null after release, so a second call does nothing. The method can
		/// be called freely, as the finally block above does.
		/// </summary>
		public void CloseConnection()
		{
			if (_connectionPageRead != null)
			{
				_connectionPageRead.Close();
				_connectionPageRead.Dispose();
				_connectionPageRead = null;
			}
			if (_adapterPageRead != null)
			{
				_adapterPageRead.Dispose();
				_adapterPageRead = null;
			}
		}

		/// <summary>
		/// Routes to _mappinglookupTable when _ismappingTable is true and to _lookupTable
		/// otherwise. The getter and the setter follow the same switch.
		/// </summary>
		[XmlIgnore]
		public DataTable ContentTable
		{
			get
			{
				if (_ismappingTable == true)
				{
					return _mappinglookupTable;
				}
				else
				{
					return _lookupTable;
				}
			}
			set
			{
				if (_ismappingTable == true)
				{
					_mappinglookupTable = value;
				}
				else
				{
					_lookupTable = value;
				}
			}
		}

		/// <summary>
		/// The cast to IDataFileReadable picks the GetRowCount overload without a column argument.
		/// On any exception it returns -1 and puts the exception message in errorMessage.
		/// </summary>
		public long GetTotalRowCount(out string errorMessage)
		{
			errorMessage = string.Empty;
			try
			{
				return DataFileReader.GetRowCount((IDataFileReadable)this);
			}
			catch (Exception ex)
			{
				errorMessage = ex.Message;
				ErrorLog.ActiveErrorLogWriter.WriteToLog(i.щ(), i.д(), ex.Message);
				return -1;
			}
		}

		[XmlIgnore]
		public System.Data.OleDb.OleDbConnection Connection
		{
			get
			{
				return _connectionPageRead;
			}
			set
			{
				_connectionPageRead = value;
			}
		}

		[XmlIgnore]
		public OleDbDataAdapter Adapter
		{
			get
			{
				return _adapterPageRead;
			}
			set
			{
				_adapterPageRead = value;
			}
		}

		#endregion

		
	}

	/// <summary>
	/// Represents an XML type.
	/// </summary>
	// should be public for serialization

	[XmlType("MetadataSettings", Namespace = "http://schemas.example/Dockit2010/metadatasettings/")]

	public class MetadataSettings
	{
		/// <summary>
		/// Import settings that are saved as XML attributes and arrays. These first two fields
		/// default to ByAll and UseDefault when the attributes are absent.
		/// </summary>
		[XmlAttribute]
		public UserIDQueryType SystemUserIDQueryType = UserIDQueryType.ByAll;

		[XmlAttribute]
		public FailSafeActionType SystemUserFailSafeOptions = FailSafeActionType.UseDefault;

		/// <summary>
		/// Enum fields without an initializer, here and below, hold the enum's zero value until XML
		/// supplies one.
		/// </summary>
		[XmlAttribute]
		public MetadataContentTypeOptions FolderContentTypeOption;

		[XmlAttribute]
		public  MetadataContentTypeOptions FileContentTypeOption;

		[XmlAttribute]
		public MetadataApproverCommentOptions FolderApproverCommentsOption;

		[XmlAttribute]
		public MetadataApproverCommentOptions FileApproverCommentsOption;

		[XmlAttribute]
		public  string FolderContentType=string.Empty;
		
		[XmlAttribute]
		public  string FileContentType=string.Empty;
		
		/// <summary>
		/// Folder and file approval status both default to DoNotModify. Each has a matching column
		/// name and comment field.
		/// </summary>
		[XmlAttribute]
		public  MetadataContentApprovalStatusOptions FolderContentApprovalStatus
			= MetadataContentApprovalStatusOptions.DoNotModify;
		
		[XmlAttribute]
		public  string FolderContentApprovalStatusColumnName = string.Empty;

		[XmlAttribute]
		public  string FolderContentApprovalStatusComment = string.Empty;
		
		[XmlAttribute]
		public  MetadataContentApprovalStatusOptions FileContentApprovalStatus
			= MetadataContentApprovalStatusOptions.DoNotModify;
		
		[XmlAttribute]
		public   string FileContentApprovalStatusColumnName = string.Empty;

		[XmlAttribute]
		public   string FileContentApprovalStatusComment = string.Empty;

		/// <summary>
		/// Each system field (created date, modified date, created by and modified by, for folders
		/// and for files) has the same three parts: an import flag, a column name and an update
		/// option.
		/// </summary>
		[XmlAttribute]
		public  bool ImportFolderCreatedDate;

		[XmlAttribute]
		public  string FolderCreatedDate = string.Empty;
		
		[XmlAttribute]
		public  MetadataSystemDateUpdateOptions FolderCreatedDateOptions;

		[XmlAttribute]
		public  bool ImportFolderModifiedDate;
		
		[XmlAttribute] 
		public  string FolderModifiedDate = string.Empty;

		[XmlAttribute]
		public  MetadataSystemDateUpdateOptions FolderModifiedDateOptions;

		[XmlAttribute]
		public  bool ImportFileCreatedDate;
		
		[XmlAttribute]
		public  string FileCreatedDate = string.Empty;

		[XmlAttribute]
		public  MetadataSystemDateUpdateOptions FileCreatedDateOptions;

		[XmlAttribute]
		public  bool ImportFileModifiedDate;
		
		[XmlAttribute]
		public  string FileModifiedDate = string.Empty;

		[XmlAttribute]
		public  MetadataSystemDateUpdateOptions FileModifiedDateOptions;

		[XmlAttribute]
		public  bool ImportFolderCreatedBy;
		
		[XmlAttribute]
		public  string FolderCreatedBy = string.Empty;

		[XmlAttribute]
		public  MetadataSystemUserUpdateOptions FolderCreatedByOptions;
	
		[XmlAttribute]
		public  bool ImportFolderModifiedBy;
		
		[XmlAttribute]
		public  string FolderModifiedBy = string.Empty;

		[XmlAttribute]
		public  MetadataSystemUserUpdateOptions FolderModifiedByOptions;
		
		[XmlAttribute]
		public  bool ImportFileCreatedBy;
		
		[XmlAttribute]
		public  string FileCreatedBy = string.Empty;

		[XmlAttribute]
		public  MetadataSystemUserUpdateOptions FileCreatedByOptions;

		[XmlAttribute]
		public  bool ImportFileModifiedBy;
		
		[XmlAttribute]
		public string FileModifiedBy = string.Empty;

		[XmlAttribute]
		public  MetadataSystemUserUpdateOptions FileModifiedByOptions;

		/// <summary>
		/// These flags work with the ReferenceColumn, ActionColumn and AttachmentColumn names
		/// below.
		/// </summary>
		[XmlAttribute]
		public  bool ReferenceOption;

		[XmlAttribute]
		public  bool StandardActionOption;

		[XmlAttribute]
		public  bool MixedActionOption;

		[XmlAttribute]
		public  bool AttachmentOption;
		
		[XmlAttribute]
		public  string ReferenceColumn = string.Empty;
		
		[XmlAttribute]
		public  string ActionColumn = string.Empty;

		/// <summary>
		/// Items and folders both default to CreateNew.
		/// </summary>
		[XmlAttribute]
		public  ItemActionOptions ItemAction = ItemActionOptions.CreateNew;

		[XmlAttribute]
		public  ItemActionOptions FolderAction = ItemActionOptions.CreateNew;

		[XmlAttribute]
		public string AttachmentColumn = string.Empty;

		/// <summary>
		/// These two flags default to true, unlike the other bool options here, which default to
		/// false.
		/// </summary>
		[XmlAttribute]
		public  bool CountAsError = true;

		[XmlAttribute]
		public  bool DoesContinueWithWarnings = true;

		[XmlAttribute]
		public  bool AllowSP2010ListItemLastVersionSuppressUpdate = false;


		/// <summary>
		/// Saved as a SharePointColumns element with SharePointColumn children. It is separate from
		/// selectedColumns below.
		/// </summary>
		[XmlArray("SharePointColumns"), XmlArrayItem("SharePointColumn")]
		public  List<string> Columns = new List<string>();

		[XmlAttribute()]
		public Pelvera.SharePoint.Remoting.FillInFieldAppendType AllowFillInSettings 
			= Pelvera.SharePoint.Remoting.FillInFieldAppendType.Overwite;

		/// <summary>
		/// The XmlArray names set the element names, so the lowercase field names do not appear in
		/// the XML. Renaming a field is harmless, but changing the attribute text would stop
		/// existing files from loading these lists.
		/// </summary>
		[XmlArray("SelectedColumns"), XmlArrayItem("ColumnName")]
		public List<string> selectedColumns = new List<string>();

		/// <summary>
		/// The element name is taken exactly from this attribute string, so saved files must use
		/// the same spelling.
		/// </summary>
		[XmlArray("ColumMappings"), XmlArrayItem("ColumnMapping")]
		public List<ColumnMapping> columnMapping = new List<ColumnMapping>();
	}

	[XmlType("ColumnMapping", Namespace = "http://schemas.example/Dockit2010/ColumnMapping/")]

	public class ColumnMapping
	{
		/// <summary>
		/// One column mapping, held as four string attributes: Type, Source, Target and Default.
		/// </summary>
		[XmlAttribute]
		public string Type = string.Empty;

		[XmlAttribute]
		public string Source = string.Empty;

		[XmlAttribute]
		public string Target = string.Empty;

		[XmlAttribute]
		public string Default = string.Empty;

		/// <summary>
		/// XmlSerializer needs a parameterless constructor. This one resets the fields to the same
		/// empty strings as their initializers.
		/// </summary>
		public ColumnMapping()
		{
			this.Type = string.Empty;
			this.Source = string.Empty;
			this.Target = string.Empty;
			this.Default = string.Empty;
		}

		/// <summary>
		/// The parameter named Default shares the field's name, so this. selects the field.
		/// </summary>
		public ColumnMapping(string type, string source, string target, string Default)
		{
			this.Type = type;
			this.Source = source;
			this.Target = target;
			this.Default = Default;
		}
	}

	[XmlType("MetadataRuleSettings", Namespace = "http://schemas.example/Dockit2010/metadatarulesettings/")]

	public class MetadataRuleSettings
	{
		/// <summary>
		/// Two flags controlling whether an import condition applies and whether an item is
		/// imported when the rule is met.
		/// </summary>
		[XmlAttribute]
		public bool ApplyImportCondition;

		[XmlAttribute]
		public  bool ImportIfRuleSatisfied;
	}

	[XmlType("DeleteRuleSettings", Namespace = "http://schemas.example/Dockit2010/deleterulesettings/")]

	public class DeleteRuleSettings
	{
		/// <summary>
		/// The same shape as MetadataRuleSettings, but serialized under its own type name and
		/// namespace.
		/// </summary>
		[XmlAttribute]
		public bool ApplyImportCondition;

		[XmlAttribute]
		public  bool ImportIfRuleSatisfied;
	}

	[XmlType("MetadataRule", Namespace = "http://schemas.example/Dockit2010/rule/")]

	public class UpdateRules
	{
		/// <summary>
		/// A single sub-rule element, not a list. Neither constructor sets it, so it stays null
		/// until it is assigned or read from XML.
		/// </summary>
		[XmlElement]
		public MetadataSubRules SubRules;

		[XmlAttribute]
		public string DisplayRule=string.Empty;

		[XmlAttribute]
		public string InternalRule= string.Empty;

		public UpdateRules()
		{
			this.DisplayRule = string.Empty;
			this.InternalRule = string.Empty;
		}

		public UpdateRules(string displayRule, string internalRule)
		{
			this.DisplayRule = displayRule;
			this.InternalRule = internalRule;
		}
	}

	[XmlType("DeleteMetadataRule", Namespace = "http://schemas.example/Dockit2010/rule/")]

	public class DeleteRules
	{
		[XmlElement]
		public MetadataSubRules SubRules;

		[XmlAttribute]
		public string DisplayRule=string.Empty;

		[XmlAttribute]
		public string InternalRule=string.Empty;

		public DeleteRules()
		{
			this.DisplayRule = string.Empty;
			this.InternalRule = string.Empty;
		}

		public DeleteRules(string displayRule, string internalRule)
		{
			this.DisplayRule = displayRule;
			this.InternalRule = internalRule;
		}
	}

	[XmlType("MetadataSubRule", Namespace="http://schemas.example/Dockit2010/subrule/")]

	public class MetadataSubRules
	{	

		/// <summary>
		/// One condition: the field's display and internal names, an operator, a value, a field
		/// type, and a relation used to link it to other conditions.
		/// </summary>
		[XmlAttribute]
		public string DisplayName=string.Empty;

		[XmlAttribute]
		public string InternalName=string.Empty;

		[XmlAttribute]
		public string Operator=string.Empty;

		[XmlAttribute]
		public string Value = string.Empty;

		[XmlAttribute]
		public string Type=string.Empty;

		[XmlAttribute]
		public string Relation=string.Empty;

		public MetadataSubRules()
		{
			this.DisplayName = string.Empty;
			this.InternalName = string.Empty;
			this.Operator = string.Empty;
			this.Value = string.Empty;
			this.Type = string.Empty;
			this.Relation = string.Empty;
		}

		/// <summary>
		/// The parameters map in order: ruleOperator to Operator, fieldValue to Value, fieldType to
		/// Type and relationalOperator to Relation.
		/// </summary>
		public MetadataSubRules(string displayName, string internalName,
			string ruleOperator, string fieldValue, string fieldType,
				string relationalOperator)
		{
			this.DisplayName = displayName;
			this.InternalName = internalName;
			this.Operator = ruleOperator;
			this.Value = fieldValue;
			this.Type = fieldType;
			this.Relation = relationalOperator;
		}
	}

	/// 
	/// Serializes sub-properties or nested property values as an embedded XML type.
	/// 
	
	[XmlType("FileMetadata", Namespace = "http://schemas.example/Dockit2010/rule/filemetadata")]

	public class FileMetadata
	{
		/// <summary>
		/// One file column value, kept as both a raw Value and a DisplayValue, with the column's
		/// display and internal names.
		/// </summary>
		[XmlAttribute]
		public string ColumnName=string.Empty;

		[XmlAttribute]
		public string Value=string.Empty;

		[XmlAttribute]
		public string InternalName=string.Empty;

		[XmlAttribute]
		public string DisplayValue=string.Empty;

		public FileMetadata()
		{
			this.ColumnName = string.Empty;
			this.Value = string.Empty;
			this.InternalName = string.Empty;
			this.DisplayValue = string.Empty;
		}

		public FileMetadata(string columnName, string columnValue,
			string internalName, string displayValue)
		{
			this.ColumnName = columnName;
			this.Value = columnValue;
			this.InternalName = internalName;
			this.DisplayValue = displayValue;
		}
	}
	/// <summary>
	/// Serializes sub-properties or nested property values as an embedded XML type.
	/// </summary>
	 
	[XmlType("FolderMetadata", Namespace = "http://schemas.example/Dockit2010/foldermetadata/")]

	public class FolderMetadata
	{
		/// <summary>
		/// The same shape as FileMetadata, but serialized under the FolderMetadata type and
		/// namespace.
		/// </summary>
		[XmlAttribute]
		public string ColumnName=string.Empty;

		[XmlAttribute]
		public string Value=string.Empty;

		[XmlAttribute]
		public string InternalName=string.Empty;

		[XmlAttribute]
		public string DisplayValue = string.Empty;

		public FolderMetadata()
		{
			this.ColumnName = string.Empty;
			this.Value = string.Empty;
			this.InternalName = string.Empty;
			this.DisplayValue = string.Empty;
		}

		public FolderMetadata(string columnName, string columnValue,
			string internalName, string displayValue)
		{
			this.ColumnName = columnName;
			this.Value = columnValue;
			this.InternalName = internalName;
			this.DisplayValue = displayValue;
		}
	}

	[XmlType("FieldNameCollection", Namespace = "http://schemas.example/Dockit2010/fieldnamecollection/")]

	public class FieldNameCollection
	{
		/// <summary>
		/// Holds a single display name and field type pair, not a collection.
		/// </summary>
		[XmlAttribute]
		public string DisplayName=string.Empty;

		[XmlAttribute]
		public string FieldType=string.Empty;

		public FieldNameCollection()
		{
			this.DisplayName = string.Empty;
			this.FieldType = string.Empty;
		}

		/// <summary>
		/// columnName is stored in DisplayName and columnType in FieldType.
		/// </summary>
		public FieldNameCollection(string columnName, string columnType)
		{
			this.DisplayName = columnName;
			this.FieldType = columnType;
		}
	}

	[XmlType("FileOptions", Namespace = "http://schemas.example/Dockit2010/fileoptions/")] // should be public for serialization

	public class FileOptions
	{
		/// <summary>
		/// Defaults to DontOverwrite for existing files and LeaveAsIs for checked-out files.
		/// </summary>
		[XmlAttribute]
		public  ExistingFileSettingsOptions Option=ExistingFileSettingsOptions.DontOverwrite;

		[XmlAttribute]
		public  CheckedOutUserOptions UserCheckedOutAction=CheckedOutUserOptions.LeaveAsIs;

		[XmlAttribute]
		public bool VersionSuppressRequired = false;

		[XmlAttribute]
		public  MetadataCheckInCommentOptions DefaultCheckInCommentOption;

		[XmlAttribute]
		public string CheckInComments = string.Empty;

		[XmlAttribute]
		public bool AddAttachmentRegardlessOfVersions = false;

		[XmlAttribute]
		public  bool ProceedAttachmentEvenIfAnyFailure = true;

		/// <summary>
		/// The nested enums are referenced from outside as FileOptions.CheckedOutUserOptions and
		/// FileOptions.ExistingFileSettingsOptions. Their values are set explicitly, so casts to
		/// and from int stay fixed.
		/// </summary>
		public enum CheckedOutUserOptions
		{
			LeaveAsIs = 0,
			Overwrite = 1,
			CheckIn = 2
		}

		public enum ExistingFileSettingsOptions
		{
			DontOverwrite = 0,
			Overwrite = 1,
			CreateNewVersion = 2
		}
	}
	/// <summary>
	/// Represents an XML type.
	/// </summary>
	
	[XmlType("FolderOptions", Namespace = "http://schemas.example/Dockit2010/folderoptions/")]


	public class FolderOptions
	{
		/// <summary>
		/// Folder processing flags. All of them default to false.
		/// </summary>
		[XmlAttribute]
		public  bool CreateUnavailableFolders;

		[XmlAttribute]
		public  bool ProcessTopLevelOnly;

		[XmlAttribute]
		public  bool ProcessFolderItems;

		[XmlAttribute]
		public  bool ProcessTopLevelFolderOnly;

		[XmlAttribute]
		public  bool ProcessAllFolders;
	}

	/// <summary>
	/// Represents an XML type.
	/// </summary>
	// should be public for serialization

	[XmlType("BatchFileOptions", Namespace = "http://schemas.example/Dockit2010/batchfile/")]

	public class BatchFileOptions
	{
		/// <summary>
		/// Names the batch workbook and the sheet inside it. Both start empty.
		/// </summary>
		[XmlAttribute]
		public  string BatchFileName = string.Empty;

		[XmlAttribute]
		public  string BatchSheetName = string.Empty;
	}

	/// <summary>
	/// Represents an XML type.
	/// </summary>
	/// 
	[XmlType("SiteDetails", Namespace = "http://schemas.example/Dockit2010/sitedetails/")]

	public class SiteDetails
	{
		/// <summary>
		/// Target site, credential and connection settings. UserContextString below is computed
		/// from them and is not saved.
		/// </summary>
		[XmlAttribute]
		public string URL=string.Empty;

		[XmlAttribute]
		public  SiteCredentialType UserContextType;

		[XmlAttribute]
		public string UserContextName = string.Empty;

		[XmlAttribute]
		public  bool SaveCredential;

		[XmlAttribute]
		public string DomainName = string.Empty;

		[XmlAttribute]
		public string DestinationUrl = string.Empty;

		[XmlAttribute]
		public string TargetLibraryUrl = string.Empty;

		/// <summary>
		/// The only field here with a non-default initializer.
		/// </summary>
		[XmlAttribute]
		public bool UseCsomApi = true;

		[XmlAttribute]
		public StsProvider Provider;

		[XmlAttribute]
		public SPAuthenticationMode Authentication;

		[XmlIgnore()]
		public  string UserContextString
		{
			get
			{
				// For the Self credential type, the result is i.ц() whatever UserContextName
				// holds.
				if (UserContextType == SiteCredentialType.Self)
				{
					return i.ц();
				}
				else
				{
					string userContextName = this.UserContextName;
					// Only the exact empty string gives an empty result. A null name passes this
					// test and is handed to StringFormat.Quotes.
					if (userContextName != "")
					{
						// For example, a name "X" gives i.aev(), then "X" as returned by
						// StringFormat.Quotes, then i.ш(), joined without separators.
						return i.aev()
							+ StringFormat.Quotes(userContextName)
							+ i.ш();
					}
					else
						return "";
				}
			}
		}
	}
}
