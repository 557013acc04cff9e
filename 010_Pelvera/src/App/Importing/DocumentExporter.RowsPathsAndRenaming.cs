/*
 * Looks up metadata rows for imported items, resolves mapped-drive and network path forms, checks
 * system attributes and builds new names from rename patterns and token expressions.
 * ReadRowByIndex pulls one row at a time from FormatSource, while FindMatchingRow tries a chain of
 * candidate paths through SelectRowsForPath. SelectRowsForPath widens each lookup with the drive
 * mappings that LoadDriveMappings stores in dx, using ResolveMappedPath and
 * GetAlternateDrivePaths. LoadDriveMappings must run first for that widening to happen, since both
 * helpers do nothing while dx is null. Most methods catch their own exceptions, log them and
 * return a default instead of throwing.
 */
using System;
using System.Data;
using System.Collections.Generic;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using System.Linq;
using Pelvera.Windows.Application.Text;
using System.IO;
using Pelvera.Windows.Application.Usage;
using System.Text.RegularExpressions;
using Export.Data;
namespace App.Importing
{
	public partial class DocumentExporter : EncryptedRequestBase, IDocumentSource, Contracts.IImportStatus, IFolderImporter
	{
	/// <summary>
	/// Returns the row at a 1-based position, or null when the page is empty or a read fails.
	/// </summary>
	private DataRow ReadRowByIndex(int index)
	{
DataRow row=null;
try {
				// For every method except boa, the index goes straight to ReadAsPage with a page
				// size of one, and the first row of cxa is the result.
				if (Method != ImportMessages.boa()) {
FormatSource.ReadAsPage(index,1);
					if(FormatSource.cxa != null)
						{
						row=FormatSource.cxa.Rows.Count>0?FormatSource.cxa.Rows[0]:null;
						}
					}
					else
					{
int current=cy;
// ElementAt(index-1) makes index 1-based, so index 1 picks the first entry of Aq6Ff and its Key is
// the page to reach.
KeyValuePair<int,string[]> entry = FormatSource.Aq6Ff.ElementAt(index-1);
int key=entry.Key;
//iterate only the necessary number of keys and not all the keys.
do
			{
		// Pages are read forward one at a time from the one after cy until the entry's key is
		// reached. With cy = 3 and key = 6, pages 4, 5 and 6 are read and cy ends at 6.
		current++;
FormatSource.ReadAsPage(current,1);
			}
			while(key!=current);
			cy=key;
					if(FormatSource.cxa != null)
						{
						row=FormatSource.cxa.Rows.Count>0?FormatSource.cxa.Rows[0]:null;
						}
					}
}
             catch(System.Exception ex)
				{
// A failed read is logged and the method returns whatever row it already holds, which is usually
// null.
Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(),ImportMessages.boe(),ex.Message);
				//continue with the next operation even if this fails.
				}
			return row;
	}
	/// <summary>
	/// Searches for the metadata row of an item by trying its own path first, then paths built from
	/// its parent folder, and returns the first row found or null.
	/// </summary>
	private DataRow FindMatchingRow(string itemPath,string parentPath,int rowIndex,bool checkAlternate)
	{
DataRow match=null;
string path=itemPath;
string folder=parentPath;
DataRow[] rows=null;
bool alternate=checkAlternate;
try {
string method=Method;
if (method != null)
				{
				// For these two methods the order is: the item path, folder + bob, then, when
				// alternate is set, folder + bng. The folder + boc path is tried last, but only
				// when the item path equals the folder.
				if (method == ImportMessages.м() || method == ImportMessages.ң())
					{
					if (ImportedMetadataTable != null)
					{
				rows=SelectRowsForPath(path);
						if (rows != null && rows.Length == 0)
						{
				string firstPath = folder + ImportMessages.bob();
				rows=SelectRowsForPath(firstPath);
							if (rows != null && rows.Length == 0)
							{
								if(alternate==true)
								{
								string secondPath=folder+ ImportMessages.bng();
									rows=SelectRowsForPath(secondPath);
									if(rows!=null&&rows.Length==0)
									{
										if(string.Equals(path,folder,StringComparison.InvariantCultureIgnoreCase))
									{
								string thirdPath = folder + ImportMessages.boc();
									rows=SelectRowsForPath(thirdPath);
									}
								}
					}
					else if(string.Equals(folder,path,StringComparison.InvariantCultureIgnoreCase)||alternate==false)
					{
						string fallbackPath = folder + ImportMessages.boc();
						rows=SelectRowsForPath(fallbackPath);
						}
							}
						}
					}
					}
				else if (method == ImportMessages.ю() || method == ImportMessages.boa())
					{
					// When cr is false, the lookup runs as above, but the boc form is never tried
					// after an alternate miss.
					if (cr == false)
					{
				if (ImportedMetadataTable != null)
					{
					rows=SelectRowsForPath(path);
						if ( rows != null && rows.Length == 0)
						{
					string firstPath = folder + ImportMessages.bob();
					rows=SelectRowsForPath(firstPath);
							if (rows != null && rows.Length == 0)
							{
								if(alternate==true)
								{
								string secondPath = folder + ImportMessages.bng();
									rows=SelectRowsForPath(secondPath);
							}
							else if(string.Equals(folder,path,StringComparison.InvariantCultureIgnoreCase)||alternate==false)
							{
								string fallbackPath = folder + ImportMessages.boc();
									rows=SelectRowsForPath(fallbackPath);
							}
							}
						}
					}
					}
					else
					{
				// When cr is true, the table is not searched at all. The first row already held in
				// cxa is accepted only if its п column matches one of the candidate paths.
				if (string.Equals(folder,path,StringComparison.InvariantCultureIgnoreCase))
					{
						//Return existing data row
						rows = new DataRow[]
						{
							FormatSource.cxa.Rows[0]
						};
					}
					else
					{
						DataRow current = FormatSource.cxa.Rows[0];
						string rowPath = current[ImportMessages.п()].ToString();
						if (string.Equals(rowPath, folder + ImportMessages.bob(), StringComparison.InvariantCultureIgnoreCase))
						{
							rows = new DataRow[]
							{
								FormatSource.cxa.Rows[0]
							};
						}
						else if (alternate)
						{
							// With alternate set, only the bng form is compared, so a boc match is
							// never accepted in this branch.
							if (string.Equals(rowPath, folder + ImportMessages.bng(), StringComparison.InvariantCultureIgnoreCase))
							{
								rows = new DataRow[]
								{
									FormatSource.cxa.Rows[0]
								};
							}
						}
						else if (string.Equals(rowPath, folder + ImportMessages.boc(), StringComparison.InvariantCultureIgnoreCase))
						{
							rows = new DataRow[]
							{
								FormatSource.cxa.Rows[0]
							};
						}
					}
					}
					}
				else if (method == ImportMessages.һ())
					{
					// For һ the first row of cxa is taken as-is, without any path check.
					rows = new DataRow[]
					{
						FormatSource.cxa.Rows[0]
					};
					}
				}if (!(rows == null) && rows.Length > 0)
				{
				match = rows[0];
			}
}
catch (System.Exception ex)
			{
Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(),ImportMessages.bod(),ex.Message);
			}
	return match;
	}
	#pragma warning disable 1591
	public DataTable ResultTable {
			get{return OutputTable;} 
			set{OutputTable=value;} 
			}
		private bool CanImportFiles {
			// Files may be imported only while the evaluation restriction allows it, processing
			// can continue and no soft cancel has been signalled.
			get{return EvalRestrictor.CanAllowFileImport && CanContinue && !IsTaskSoftCancelSignaled;}
			}
		/// <summary>
		/// Converts a byte count to kilobytes, so 2048 gives 2.0. Zero or negative counts give 0.
		/// </summary>
		private double BytesToKilobytes(long bytes)
	{
	double size=bytes;
	if(size<=0)
	{
		return 0;
	}
	return size/1024;
	}
	
/// <summary>
/// Joins a name onto a base path and adds the bnz separator only when it is missing. An empty or
/// null base returns the name unchanged.
/// </summary>
private string CombinePath(string basePath, string name)
	{
		string combined= basePath;
		if(!string.IsNullOrEmpty(combined) && !combined.EndsWith(ImportMessages.bnz()))
			{
			combined+= ImportMessages.bnz();
			}
		combined+=name;
		return combined;
	}
	
	/// <summary>
	/// A path that cannot be inspected counts as a system file, so it is treated as excluded. Null
	/// or blank paths give false, and any true result is logged with the path.
	/// </summary>
	private bool IsSystemFile(string path)
	{
		bool isSystem=false;
		if(path!=null && path.Trim()!=string.Empty)
		{
			FileInfo file=null;
			try
			{
				file=new FileInfo(path);
				isSystem=(file.Attributes&FileAttributes.System)==FileAttributes.System;
			}
			catch (Exception)
			{
				isSystem=true;
			}
			finally
			{
				file=null;
			}
		}
		if(isSystem)
			{
				Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(),ImportMessages.bny(),path);
			}
		return isSystem;
	}
	
	/// <summary>
	/// Same rule as IsSystemFile, applied to directories: inspection failures count as system, and
	/// every true result is logged.
	/// </summary>
	private bool IsSystemDirectory(string path)
	{
		bool isSystem=false;
		if(path!=null && path.Trim()!=string.Empty)
		{
			DirectoryInfo directory=null;
			try
			{
				directory=new DirectoryInfo(path);
				isSystem=(directory.Attributes&FileAttributes.System)==FileAttributes.System;
			}
			catch (Exception)
			{
				isSystem=true;
			}
			finally
			{
				directory=null;
			}
		}
		if(isSystem)
			{
				Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(),ImportMessages.bnx(),path);
			}
		return isSystem;
	}
	
	/// <summary>
	/// Rebuilds dx from scratch on each call. Only drives for which Ut3lJZ reports a network path
	/// are added, keyed by the drive's Name.
	/// </summary>
	private void LoadDriveMappings()
	{
		dx = new Dictionary<string, string>();
		try
		{
			string networkPath;
			foreach (DriveInfo drive in DriveInfo.GetDrives())
			{
				networkPath=string.Empty;
				if(global::Contracts.AppPaths.Ut3lJZ(drive,out networkPath)==true)
				{
					// Dictionary.Add throws on a duplicate name. The catch below then logs the
					// error and leaves out any drives not yet visited.
					dx.Add(drive.Name,networkPath);
				}
			}
		}
		catch(Exception ex)
		{
Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(),ImportMessages.bnw(),ex.Message);
		}
	}

	/// <summary>
	/// Rewrites a path on a mapped drive into its network form. It returns an empty string when the
	/// root is not mapped or the path cannot be parsed.
	/// </summary>
	public string ResolveMappedPath(string path)
	{
	DirectoryInfo directory=null;
		string root=string.Empty;
		string mapped=string.Empty;
		try
		{
			directory = new DirectoryInfo(path);
			root=directory.Root.FullName;
			// Only a three-character root that ends with bnv and is a key in dx is mapped. Three
			// characters is the length of a drive-letter root such as C:\.
			if(root.Length==3&&root.EndsWith(ImportMessages.bnv())&&dx!=null&&dx.ContainsKey(root))
			{
				mapped=dx[root];
				if(!mapped.EndsWith(ImportMessages.bdq()))
				{
					mapped+=ImportMessages.bdq();
				}
				// The root is swapped for the mapped prefix, which is given a trailing bdq first
				// so that the rest of the path joins onto it.
				mapped=path.Replace(root,mapped);
			}
		}
		catch
		{
		}
	return mapped;
	}
	
	/// <summary>
	/// Does the reverse of ResolveMappedPath. For a root that starts with bnu, every drive whose
	/// stored network path equals that root produces one drive-letter form of the path.
	/// </summary>
	public string[] GetAlternateDrivePaths(string path)
	{
	List<string> paths= new List<string>();
	DirectoryInfo directory=null;
		string root=string.Empty;
		try
		{
			directory = new DirectoryInfo(path);
			root=directory.Root.FullName;
			if(root.StartsWith(ImportMessages.bnu())&&dx!=null)
			{
				foreach(string driveName in dx.Keys)
				{
					string networkRoot=dx[driveName];
					if(string.Equals(root,networkRoot,StringComparison.InvariantCultureIgnoreCase))
					{
						// Only the first two characters of the drive name replace the root, so a
						// key of Z:\ contributes Z:.
						networkRoot=path.Replace(root,driveName.Substring(0,2));
						paths.Add(networkRoot);
					}
				}
			}
		}
		catch
		{
		}
	return paths.ToArray();
	}
		/// <summary>
		/// Selects rows whose path matches, using the bdl filter. On a miss it retries with the
		/// mapped network form, then with each alternate drive form, and stops at the first form
		/// that matches.
		/// </summary>
		private DataRow[] SelectRowsForPath(string path)
	{
		DataRow[] rows=null;
		try
		{
			if(ImportedMetadataTable!=null)
			{
				rows=ImportedMetadataTable.Select(string.Format(ImportMessages.bdl(),StringFormat.Quotes(path)));
				if(rows!=null && rows.Length==0)
				{
					// A non-empty mapped path replaces the earlier empty result. When that search
					// finds rows, the alternate drive forms are skipped.
					string mappedPath= ResolveMappedPath(path);
					if(!string.IsNullOrEmpty(mappedPath))
					{
						rows=ImportedMetadataTable.Select(string.Format(ImportMessages.bdl(),StringFormat.Quotes(mappedPath)));
					}
					if(rows!=null && rows.Length==0)
					{
				string[] alternatePaths= GetAlternateDrivePaths(path);
				foreach(string alternatePath in alternatePaths)
						{
					rows=ImportedMetadataTable.Select(string.Format(ImportMessages.bdl(),StringFormat.Quotes(alternatePath)));
						if(rows!=null && rows.Length>0)
						{
							break;
						}
					}
					}
				}
			}
		}
		catch(Exception ex)
		{
// A failed select is logged and the method returns the rows it had so far, which may be null, so
// callers check for null as well as for an empty array.
Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(),ImportMessages.bnt(),ex.Message);
		}
	return rows;
	}
	/// <summary>
	/// Turns a rename pattern into a case-insensitive regular expression and rewrites the name with
	/// it. The result tells whether the rule matched, did not match or failed, and newName falls
	/// back to the original name unless a replacement succeeded.
	/// </summary>
	private RenamingRuleValidationResult ApplyRenamingRule(string name, string pattern, string replacement,out string newName,out string error)
	{
		int count,length;
		string expression="";
		string remaining="";
		count = 0;
		RenamingRuleValidationResult result;
	Regex emptyRegex=new Regex("",RegexOptions.IgnoreCase);
	Regex regex=emptyRegex;
	error="";
	try
	{
			result=RenamingRuleValidationResult.NotSatisfied;
				// The bnf and bng patterns are used as regular expressions without any change.
				if(pattern.Equals(ImportMessages.bnf()))
				{
		expression=pattern;
				}
					else if (pattern.Equals(ImportMessages.bng()))
					{
						expression = pattern;
				}
				else
				{
					if (pattern.Contains(ImportMessages.bnh()))
					{
						remaining=pattern;
						while (remaining.Contains(ImportMessages.bnh()))
					{
								count++;
							remaining=pattern.Substring(0, pattern.IndexOf('?'));
						}
						// Each bnh marker is replaced with bni, then the counter, then bnj, before
						// the bnk checks below run on the rewritten pattern.
						pattern = pattern.Replace(ImportMessages.bnh(), ImportMessages.bni() + count + ImportMessages.bnj());
						expression=pattern;
						}
						// A bnk at both ends is stripped from both ends. A bnk at only one end is
						// dropped and bnl or bnm is added on the other side. A bnk in the middle
						// is removed and bnl is appended.
						if (pattern.StartsWith(ImportMessages.bnk()) && pattern.EndsWith(ImportMessages.bnk()) && !pattern.EndsWith(ImportMessages.bnh()))
						{
							expression = pattern.Substring(1, pattern.Length - 2);
						}
						else if (pattern.StartsWith(ImportMessages.bnk()) && !pattern.EndsWith(ImportMessages.bnk()))
						{
						length=pattern.Length;
						pattern = pattern.Insert(length, ImportMessages.bnl());
						expression=pattern.Substring(1,pattern.Length-1);
					}
				else if(!pattern.StartsWith(ImportMessages.bnk())&& pattern.EndsWith(ImportMessages.bnk()))
					{
						length=pattern.Length;
						pattern=pattern.Insert(0,ImportMessages.bnm());
						expression=pattern.Substring(0,pattern.Length-1);
				}
						else if (pattern.Contains(ImportMessages.bnk()))
						{
							length=pattern.Length;
						pattern = pattern.Insert(length, ImportMessages.bnl());
						expression=pattern.Remove(pattern.IndexOf(ImportMessages.bnk()),1);
					}
					else
						{
						expression=pattern;
						}
					}
				regex=new Regex(expression,RegexOptions.IgnoreCase);
				if(regex.IsMatch(name))
				{
					newName=Regex.Replace(name,expression,replacement,RegexOptions.IgnoreCase);
					result=RenamingRuleValidationResult.Satisfied;
				}
					else
				{
					newName=name;
					result=RenamingRuleValidationResult.NotSatisfied;
				}
				// A replacement that leaves the name empty is rejected, so a rule can never
				// produce a blank name.
				if(string.IsNullOrEmpty(newName))
				{
					newName=name;
					result=RenamingRuleValidationResult.ErrorOccurred;
					error=ImportMessages.bnn();
				}
				}
		catch(Exception ex)
			{
				// Any failure, including an invalid expression, keeps the original name and logs
				// the name, pattern and replacement with the error.
				newName=name;
				result= RenamingRuleValidationResult.ErrorOccurred;
				error=ImportMessages.bno()+ ex.Message;
Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bgn(),ImportMessages.bnp(),ImportMessages.bnq()+name+ImportMessages.bnr()+pattern+ImportMessages.bns()+replacement+ImportMessages.beb()+ex.Message);
			}
	return result;
	}
			/// <summary>
			/// Expands a rename expression into the text it returns, which is also stored in df. It
			/// returns an empty string when ParseFailed is set or an error occurs.
			/// </summary>
			public string ProcessRenameExpression(string expression, Dictionary<string,object> values, string fileName, out string error)
	{
			string currentName=string.Empty;
			string source=string.Empty;
			string text=string.Empty;
			Regex tokenRegex=null;
			try
			{	
			tokenRegex = new Regex(ImportMessages.bnc(),RegexOptions.IgnoreCase);
			source = expression;
			currentName=fileName;
			// The date and time formats are copied from cwk before any token is evaluated.
			if(FormatSource.cwk != null)
				{
		DateFormat=FormatSource.cwk.csq;
	TimeFormat=FormatSource.cwk.TimeFormat;
				}
			foreach(SharedControls.TextSegment segment in SharedControls.TextSplitter.S3kjO(source))
				{
		text+=segment.sLAwDZ();
				}
			System.Text.RegularExpressions.Match match=tokenRegex.Match(text);
			// The three result columns are added only when OutputTable has none, so repeated calls
			// do not add duplicates.
			if(OutputTable.Columns.Count==0)
			{
		ResultTable.Columns.Add(ImportMessages.bnd());
		ResultTable.Columns.Add(ImportMessages.bne());
								ResultTable.Columns.Add(ImportMessages.bcm());
							}
			while(match.Success)
			{
	// Each token match is evaluated by lc, using its two captured groups, the values and the file
	// name.
	string value=lc(match.Groups[1].Value,match.Groups[2].Value,values,currentName);
	 if ((value.Contains('(')))
                {
                    // Parentheses in a token's value are swapped for the bly and bma forms. The
                    // token pattern is searched again from the start after each substitution, and
                    // this swap keeps those characters in the value from affecting that search.
                    value = value.Replace(ImportMessages.blz(), ImportMessages.bly());
                }
                if ((value.Contains(')')))
                {
                    value = value.Replace(ImportMessages.bmb(), ImportMessages.bma());
                }
	// All occurrences of the matched token are replaced at once.
	text=text.Replace (match.Value,value);
				value=string.Empty;
			match=tokenRegex.Match(text);
			}
			error=string.Empty;

			if(object.Equals(ParseFailed,true))
							{
								df=string.Empty;
							}
							else
							{
								df=text;
							}
							// The parenthesis swaps are reversed once every token has been
							// expanded, so the returned name contains the real characters.
							if(df.Contains(ImportMessages.bly()))
							{
								df=df.Replace(ImportMessages.bly(),ImportMessages.blz());
							}
							if(df.Contains(ImportMessages.bma()))
							{
								df=df.Replace(ImportMessages.bma(),ImportMessages.bmb());
							}
			}
catch(Exception ex)
			{
								// On failure the caller receives an empty name together with the
								// exception message in error.
								df="";
				error=ex.Message;
			}
			return df;
	}

	#pragma warning restore 1591
	}
}
