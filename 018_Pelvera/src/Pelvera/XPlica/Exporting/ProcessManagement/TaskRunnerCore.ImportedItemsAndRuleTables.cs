/*
 * Keeps an in-memory table of imported items, keyed by destination path, and round-trips it
 * through a delimited text track file; it also builds the metadata rule table and the rule query
 * strings used for migration conditions. CreateMigratedItemsTable must run before AddImportedItems
 * or LoadImportedItemsIntoDatatable, because both work on the shared _tableImportedItems field.
 * Loading reads raw lines with GetFileLinesWithColumnEntry, splits each one with GetEntityValues,
 * and skips the header row, which matches the header that WriteImportedItems writes using the same
 * delimiter setting. PrepareMetadataRuleTableStructure builds _metadataRuleTable and then passes
 * each non-empty rule list to a per-level query builder; the web and list builders shown here set
 * _webMigrationConditionQuery, _migrationConditionQuery and _applyMigrationConditionForFolders.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Client;
using System.IO;
using VA = Pelvera.XPlica.Exporting.XPlicaListAdministration15;
using VL = Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Pelvera.XPlica.Exporting.ModuleContract;
using VD = Pelvera.XPlica.Exporting.ModuleDomain;
using System.Security;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.Windows.Application.Logging;
using System.Web;
using Pelvera.XPlica.Exporting.ProcessManagement;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, Pelvera.DMS.ITaskRunner
    {
        /// <summary>
        /// Load the Web Program Templates (Special web templates)
        /// </summary>
        private Dictionary<string, string> LoadListTemplates()
        {
            // A new dictionary is built on every call with twelve entries; two keys share the same
            // value. The collection initializer calls Add, so a duplicate key would throw
            // ArgumentException to the caller, since nothing here catches it.
            Dictionary<string, string> webPrograms = new Dictionary<string, string>
            {
                { VL.br.avk(), VL.br.avl() },
                { VL.br.avm(), VL.br.avn() },
                { VL.br.avo(), VL.br.avp() },
                { VL.br.avq(), VL.br.avr() },
                { VL.br.avs(), VL.br.cnm() },
                { VL.br.avt(), VL.br.avu() },
                { VL.br.avv(), VL.br.avw() },
                { VL.br.avx(), VL.br.avw() },
                { VL.br.avy(), VL.br.avz() },
                { VL.br.awa(), VL.br.awb() },
                { VL.br.awc(), VL.br.awd() },
                { VL.br.awe(), VL.br.awf() }
            };
            return webPrograms;
        }

        /// <summary>
        /// To create ImportedItems Table.
        /// </summary>
        private void CreateMigratedItemsTable()
        {
            try
            {
                // Each call replaces the table, so any rows already recorded or loaded are
                // discarded.
                _tableImportedItems = new DataTable();
                _tableImportedItems.Columns.Add(new DataColumn(VL.br.auv(), typeof(string)));
                _tableImportedItems.Columns.Add(new DataColumn(VL.br.auw(), typeof(string)));
                _tableImportedItems.Columns.Add(new DataColumn(VL.br.aux(), typeof(string)));
                _tableImportedItems.Columns.Add(new DataColumn(VL.br.xv(), typeof(string)));
                // The key on the first column is what lets AddImportedItems use Rows.Find. It also
                // makes Rows.Add throw ConstraintException when a destination path is added twice.
                _tableImportedItems.PrimaryKey = new DataColumn[] { _tableImportedItems.Columns[VL.br.auv()] };
            }
            catch (Exception ex)
            {
                // Failures are only logged, so the field may be left null or only partly built;
                // later callers go on with whatever state resulted.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(VL.br.alf(), VL.br.avj(), ex.Message);
            }
        }

        /// <summary>
        /// To add imported items to imported items datatable.
        /// </summary>
        /// <param name="importDestinationPath">ImportDestinationPath.</param>
        /// <param name="importDate">ImportDate.</param>
        /// <param name="taskHistoryPath">taskHistoryPath.</param>
        public void AddImportedItems(string importDestinationPath, DateTime importDate, string taskHistoryPath, string version)
        {
            DataRow taskHistoryRow = null;

            try
            {
                // When the table was never created, the call records nothing and reports nothing.
                if (_tableImportedItems != null)
                {
                    // Rows.Find needs the primary key set by CreateMigratedItemsTable; without it
                    // Find throws, and the catch below logs the error.
                    taskHistoryRow = _tableImportedItems.Rows.Find(new object[] { importDestinationPath });

                    if (taskHistoryRow == null)
                    {
                        // _rowImportedItems is left pointing at the row that was last inserted or
                        // updated.
                        _rowImportedItems = _tableImportedItems.NewRow();
                        _rowImportedItems[VL.br.auv()] = importDestinationPath;
                        // The date is stored as a formatted UTC string, not a DateTime.
                        // ToUniversalTime treats a DateTime of kind Unspecified as local time and
                        // leaves a Utc value unchanged.
                        _rowImportedItems[VL.br.auw()] = importDate.ToUniversalTime().ToString(VL.br.abf());
                        _rowImportedItems[VL.br.aux()] = taskHistoryPath;
                        _rowImportedItems[VL.br.xv()] = version;

                        _tableImportedItems.Rows.Add(_rowImportedItems);
                        // AcceptChanges commits the row, so the table never holds pending changes
                        // between calls.
                        _tableImportedItems.AcceptChanges();
                    }
                    else
                    {
                        // This is an upsert: the key column is kept and the other three columns
                        // are overwritten. The table therefore holds one row per destination path,
                        // and the latest call wins.
                        _rowImportedItems = taskHistoryRow;
                        _rowImportedItems[VL.br.auw()] = importDate.ToUniversalTime().ToString(VL.br.abf());
                        _rowImportedItems[VL.br.aux()] = taskHistoryPath;
                        _rowImportedItems[VL.br.xv()] = version;
                        _tableImportedItems.AcceptChanges();
                    }

                }
            }

            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(VL.br.alf(), VL.br.avi(), ex.Message);
            }
        }

        /// <summary>
        /// This Method Load the Log Text File into DataTable.
        /// </summary>
        /// <param name="filePath">file path</param>
        /// <returns>isSuccess</returns>
        private bool LoadImportedItemsIntoDatatable(string filePath)
        {
            // A missing file returns false with nothing logged. This is the only path that returns
            // false.
            if (!System.IO.File.Exists(filePath))
            {
                string tempMessageString = string.Format(VL.br.zk(), filePath);
                return false;
            }

            string newLine = VL.br.avc();
            string message = VL.br.avd() + _importedItemsFolderPath + VL.br.ave() + newLine;
            string val = filePath.Substring(filePath.LastIndexOf(VL.br.abl()) + 1);

            try
            {
                // Every line is read, header included; the count check below skips the header so
                // it never becomes a data row.
                IEnumerable<string> enumerableLines = GetFileLinesWithColumnEntry(filePath);
                string[] totalLines = enumerableLines.ToArray();
                int count = 0;
                foreach (var eachLine in totalLines)
                {
                    try
                    {
                        // GetEntityValues returns null when it fails internally, so values can be
                        // null here; any exception that follows lands in the per-line catch.
                        var values = GetEntityValues(eachLine);
                        if (count != 0)
                        {
                            DataRow row = _tableImportedItems.NewRow();
                            // The split fields are placed by position, so they must follow the
                            // column order that WriteImportedItems writes.
                            row.ItemArray = values;
                            // A destination path that is already in the table makes Rows.Add throw
                            // ConstraintException. The per-line catch logs it and goes on with the
                            // next line, so the first occurrence is kept.
                            _tableImportedItems.Rows.Add(row);
                        }
                        ++count;
                    }
                    catch (Exception ex)
                    {
                        // A bad line is logged with its text and skipped, so one malformed record
                        // does not stop the rest of the file from loading.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(
                        VL.br.mh(),
                        VL.br.avf(),
                        new object[] { VL.br.avg(), eachLine, ex.Message });
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                VL.br.mh(),
                VL.br.avh(),
                ex.Message);
            }
            // True only means the file existed; read or parse errors are logged but still return
            // true.
            return true;
        }

        /// <summary>
        /// The method gets array of field values from the given line.
        /// </summary>
        /// <returns>String[].</returns>
        public string[] GetEntityValues(string line)
        {
            // Remains null if splitting throws, and null is what gets returned in that case.
            string[] entities = null;
            try
            {
                // Trimming drops leading and trailing whitespace, including a trailing carriage
                // return left by the line readers below. If the delimiter is itself whitespace,
                // such as a tab, an empty first or last field is lost.
                string lineToSplit = line.Trim();
                bool inColumn = false;
                bool inMultilineColumn = false;
                char currentChar = '\0';
                List<string> columnsInLine = new List<string>();

                StringBuilder currentColumn = new StringBuilder();

                int totalChars = lineToSplit.Length;
                int numChars = 0;

                // The delimiter comes from product settings, with a fallback default, and is read
                // on every call. Only its first character is compared below.
                string csvSeparator = new ProductSettings().JetTextDelimiter;
                if (csvSeparator == string.Empty)
                    csvSeparator = VL.br.xj();


                for (int i = 0; i < totalChars; i++)
                {
                    numChars++;
                    char nextChar = lineToSplit[i];
                    // Quote handling follows the usual CSV doubling. A quote followed by another
                    // quote is skipped, and the second quote is appended as a literal when inside
                    // a quoted field. For example, "a""b" gives the field a"b.
                    if (nextChar == '\"')
                    {
                        if (!(i < totalChars - 1 && lineToSplit[i + 1] == nextChar))
                        {
                            if (currentChar != nextChar)
                            {
                                // A lone quote toggles quoted mode, so a separator between quotes
                                // is kept as text. With a comma as separator, the line a,"b,c",d
                                // gives the fields a, b,c and d.
                                inColumn = !inColumn;
                            }
                            else if (inColumn)
                            {
                                currentColumn.Append(nextChar);
                            }
                        }
                    }
                    else if (nextChar == csvSeparator[0])
                    {
                        if (!inColumn)
                        {
                            // Despite its name, this flag only marks the end of an unquoted field,
                            // so the current field is flushed in the block below.
                            inMultilineColumn = true;
                        }
                        else
                        {
                            currentColumn.Append(nextChar);
                        }
                    }
                    else
                    {
                        currentColumn.Append(nextChar);
                    }
                    // The last character also flushes the field. When the line ends on a
                    // separator, both conditions hit the same flush, so no trailing empty field is
                    // added: a, gives one field. An empty line gives an empty array.
                    if (inMultilineColumn || numChars == totalChars)
                    {
                        columnsInLine.Add(currentColumn.ToString());
                        currentColumn.Clear();
                        inMultilineColumn = false;
                    }
                    // The previous character is remembered so a quote that follows a skipped
                    // doubled quote is treated as a literal, not as a toggle.
                    currentChar = nextChar;
                }
                entities = columnsInLine.ToArray();
            }
            catch (Exception ex)
            {
                // On failure the error is logged and null is returned instead of a partial field
                // list.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    VL.br.sx(),
                    VL.br.avb(),
                    ex.Message);
            }
            return entities;
        }

        /// <summary>
        /// Splits the file into lines on Environment.NewLine and drops the first line; this is the
        /// header-skipping counterpart of GetFileLinesWithColumnEntry. It splits at every newline,
        /// even inside a quoted field, so no record ever spans lines.
        /// </summary>
        internal IEnumerable<string> GetFileLines(string path)
        {
            int count = 0;
            int sepLength = 0;
            string column = String.Empty;
            string scanString = String.Empty;
            FileStream fin = null;
            List<string> lines = null;

            try
            {
                scanString = Environment.NewLine;
                sepLength = scanString.Length;
                lines = new List<string>();

                // FileShare.ReadWrite lets the file be read while another handle still has it open
                // for writing. The StreamReader's default BOM detection picks up the UTF-16
                // encoding that WriteImportedItems writes.
                fin = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);

                using (StreamReader sr = new StreamReader(fin))
                {
                    StringBuilder line = new StringBuilder();
                    StringBuilder isController = new StringBuilder();
                    // isController is a sliding window over the last characters read. It is
                    // compared with NewLine to find line breaks one character at a time.
                    while (sr.Peek() >= 0)
                    {
                        char currentChar = (char)sr.Read();
                        isController.Append(currentChar);
                        // With a two-character NewLine ("\r\n"), the "\r" is appended to line
                        // before the "\n" completes the match, so lines keep a trailing "\r". The
                        // second test handles a one-character NewLine, where the window comparison
                        // never matches.
                        if (isController.ToString() == scanString || (currentChar.ToString() == scanString))
                        {
                            // The first line found is never added, so the header is dropped.
                            if (count != 0)
                            {
                                lines.Add(line.ToString());
                            }
                            count++;
                            line.Clear();
                        }
                        else
                        {
                            line.Append(currentChar);
                        }
                        if (isController.Length == sepLength)
                        {
                            // Removing sepLength - 1 characters keeps only the last character. For
                            // "\r\n", the window "\r\n" shrinks to "\n", ready to be compared
                            // again after the next read.
                            isController = isController.Remove(0, sepLength - 1);
                        }
                    }

                    // Text after the final newline is still returned as a last line. A file that
                    // ends with a newline adds no empty trailing entry, because line is empty at
                    // that point.
                    if (line.Length > 0 && sr.Peek() == -1)
                    {
                        // In a file with a single unterminated line, count is still zero, so that
                        // line, being the header, is dropped and the result is empty.
                        if (count != 0)
                        {
                            lines.Add(line.ToString());
                        }
                        line.Clear();
                    }
                }
                return lines.AsEnumerable();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    VL.br.sx(),
                    VL.br.auz(),
                    new object[] { VL.br.ava(), ex.Message });
            }
            finally
            {
                if (fin != null)
                {
                    fin.Close();
                    fin.Dispose();
                }
            }
            // Reached only after a logged exception. lines is created before the file is opened,
            // so a non-null list is returned, possibly partial.
            return lines.AsEnumerable();
        }

        /// <summary>
        /// Same scanning as GetFileLines, except that every line is kept, including the header and
        /// an empty string for each blank line. LoadImportedItemsIntoDatatable relies on this and
        /// skips the header itself.
        /// </summary>
        public IEnumerable<string> GetFileLinesWithColumnEntry(string path)
        {
            int sepLength = 0;
            string column = String.Empty;
            string scanString = String.Empty;
            FileStream fin = null;
            List<string> lines = null;

            try
            {
                scanString = Environment.NewLine;

                sepLength = scanString.Length;

                lines = new List<string>();

                fin = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);

                using (StreamReader sr = new StreamReader(fin))
                {
                    StringBuilder line = new StringBuilder();
                    StringBuilder isController = new StringBuilder();
                    while (sr.Peek() >= 0)
                    {
                        char currentChar = (char)sr.Read();
                        isController.Append(currentChar);
                        if (isController.ToString() == scanString || (currentChar.ToString() == scanString))
                        {
                            // Without a count check the first line is kept, so callers must skip
                            // the header themselves.
                            lines.Add(line.ToString());
                            line.Clear();
                        }
                        else
                        {
                            line.Append(currentChar);
                        }
                        if (isController.Length == sepLength)
                        {
                            isController = isController.Remove(0, sepLength - 1);
                        }
                    }

                    if (line.Length > 0 && sr.Peek() == -1)
                    {
                        lines.Add(line.ToString());
                        line.Clear();
                    }
                }
                // The list is fully built before returning; it is not read lazily, so the file is
                // closed by the time callers enumerate it.
                return lines.AsEnumerable();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    VL.br.sx(),
                    VL.br.auz(),
                    new object[] { VL.br.ava(), ex.Message });
            }
            finally
            {
                if (fin != null)
                {
                    fin.Close();
                    fin.Dispose();
                }
            }
            // As in GetFileLines, this is reached only after an exception is logged, and returns
            // whatever lines were collected before the failure.
            return lines.AsEnumerable();
        }

        public void WriteImportedItems(string trackFolderPath, string filePath)
        {
            try
            {
                // Only four task types write a track file; any other task type returns before a
                // directory or file is created.
                if (_taskType != VL.br.tc() &&
                   _taskType != VL.br.td() &&
                   _taskType != VL.br.aus() &&
                   _taskType != VL.br.aut())
                {
                    return;
                }
                // Only trackFolderPath is created. If filePath lies in a directory that does not
                // exist, FileStream throws and the catch below logs it.
                if (!Directory.Exists(trackFolderPath))
                {
                    Directory.CreateDirectory(trackFolderPath);
                }
                // Create a tabular process track file to write the migrated items
                string csvSeparator = new ProductSettings().JetTextDelimiter;
                // Uses the same settings lookup and fallback as GetEntityValues, so a file written
                // here splits back into the same four fields when it is loaded.
                if (csvSeparator == string.Empty)
                    csvSeparator = VL.br.xj();
                // FileMode.Create truncates an existing track file, so the file always holds the
                // whole current table rather than appended entries.
                using (FileStream fs = new FileStream(filePath, FileMode.Create))
                {
                    // Encoding.Unicode writes UTF-16 little-endian with a byte order mark, which
                    // the readers above detect.
                    using (StreamWriter sw = new StreamWriter(fs, Encoding.Unicode))
                    {
                        // The header row holds the four column names in table order.
                        // LoadImportedItemsIntoDatatable skips it and maps the data rows by
                        // position.
                        sw.WriteLine(string.Format(VL.br.auu(), VL.br.auv(), csvSeparator, VL.br.auw(), csvSeparator, VL.br.aux(), csvSeparator, VL.br.xv()));
                        foreach (DataRow rowImportedItems in _tableImportedItems.Rows)
                        {
                            // Values are written exactly as stored, with no quoting added. The
                            // date is already a formatted string, so it is not re-parsed when
                            // loaded.
                            sw.WriteLine(string.Format(VL.br.auu(),
                                                        rowImportedItems[VL.br.auv()].ToString(),
                                                        csvSeparator,
                                                        rowImportedItems[VL.br.auw()].ToString(),
                                                        csvSeparator,
                                                        rowImportedItems[VL.br.aux()].ToString(),
                                                        csvSeparator,
                                                        rowImportedItems[VL.br.xv()].ToString()));
                        }
                        sw.Flush();
                        sw.Close();
                    }
                    fs.Close();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    VL.br.alf(),
                    VL.br.auy(),
                    ex.Message);
            }
        }


        /// <summary>
        /// prepares rule table structure from web and content type structure
        /// </summary>
        private void PrepareMetadataRuleTableStructure()
        {
            try
            {
                // Rule table setup happens only if migration conditions are enabled for at least
                // one of the item, folder, list or web levels.
                _applyMigrationCondition = _taskSettings.ItemRuleSettings.ApplyMigrationCondition ||
                                                            _taskSettings.FolderRuleSettings.ApplyMigrationCondition ||
                                                            _taskSettings.ListRuleSettings.ApplyMigrationCondition ||
                                                            _taskSettings.WebRuleSettings.ApplyMigrationCondition;

                if (_applyMigrationCondition)
                {
                    // Starts as an empty table and is replaced by a clone of _metadataTable when
                    // one exists.
                    _metadataRuleTable = new DataTable();

                    if (_metadataTable != null)
                    {
                        // Clone copies only the schema, never rows, so the rule table starts
                        // empty.
                        _metadataRuleTable = _metadataTable.Clone();
                        foreach (DataColumn column in _metadataRuleTable.Columns)
                        {
                            // Every cloned column gets a suffix added to its name. Adding a column
                            // whose name already exists throws DuplicateNameException, which the
                            // outer catch would log, leaving the table partly built.
                            column.ColumnName = column.ColumnName + VL.br.auo();
                        }
                    }

                    // These columns are appended after the cloned metadata columns in a fixed
                    // order with fixed types (DateTime, double or string), so rule rows must
                    // supply values of these types.
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.apx(), typeof(DateTime)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.apy(), typeof(DateTime)));

                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.apz(), typeof(DateTime)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqa(), typeof(DateTime)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqb(), typeof(double)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqc(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqd(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aup(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqj(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqh(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqi(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqn(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqm(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqo(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aql(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqk(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqe(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqf(), typeof(double)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqs(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqt(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqr(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqp(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqq(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.abz(), typeof(DateTime)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.acb(), typeof(DateTime)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.abn(), typeof(double)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.abw(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.abx(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aby(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aca(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.acf(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.acg(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.ale(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.yq(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqu(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.acp(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.abv(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.acd(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqg(), typeof(double)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqy(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.acc(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqx(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqv(), typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn(VL.br.aqw(), typeof(string)));

                    // An inner try keeps query-building failures apart from schema failures, so
                    // the table built above survives even if a rule string cannot be parsed.
                    try
                    {
                        MigrationRuleSettings webSettings = _taskSettings.WebRuleSettings;
                        List<MigrationRules> rules = _taskSettings.WebMetadataRules;
                        if (rules != null && rules.Count > 0)
                        {
                            // Each level's builder runs only when its rule list is non-null and
                            // non-empty. With no rules, the existing query field for that level is
                            // left as it was.
                            PrepareWebMigrationQueryString(rules);
                        }

                        MigrationRuleSettings listSettings = _taskSettings.ListRuleSettings;
                        rules = _taskSettings.ListMetadataRules;
                        if (rules != null && rules.Count > 0)
                        {
                            // Both the web and list builders reset
                            // _applyMigrationConditionForFolders to true before computing it.
                            // Whenever list rules exist, they therefore overwrite the value left
                            // by the web rules.
                            PrepareListMigrationQueryString(rules);
                        }

                        MigrationRuleSettings folderSettings = _taskSettings.FolderRuleSettings;
                        rules = _taskSettings.FolderMetadataRules;
                        if (rules != null && rules.Count > 0)
                        {
                            PrepareFolderMigrationQueryString(rules);
                        }

                        MigrationRuleSettings itemSettings = _taskSettings.ItemRuleSettings;
                        rules = _taskSettings.ItemMetadataRules;
                        if (rules != null && rules.Count > 0)
                        {
                            PrepareItemMigrationQueryString(rules);
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(VL.br.alf(), VL.br.auq(), ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(VL.br.alf(), VL.br.aur(), ex.Message);
            }
        }

        /// <summary>
        /// prepares web migration query string
        /// </summary>
        private void PrepareWebMigrationQueryString(List<MigrationRules> rules)
        {
            try
            {
                StringBuilder migrationQueryBuilder = new StringBuilder();

                // The flag starts true and can only be turned off during this call, because each
                // step below ANDs into it.
                _applyMigrationConditionForFolders = true;

                foreach (MigrationRules rule in rules)
                {
                    // Every rule is followed by the separator from acz. A null InternalRule still
                    // adds the separator, since concatenation treats null as empty. The final Trim
                    // removes any surrounding whitespace.
                    migrationQueryBuilder.Append(rule.InternalRule + VL.br.acz());

                    if (!string.IsNullOrEmpty(rule.InternalRule))
                    {
                        // Takes the text between the first start marker and the first end marker.
                        // For example, a start at index 4 and an end at 10 gives Substring(5, 5),
                        // which is characters 5 to 9. A missing start marker gives -1, so
                        // extraction starts at index 0.
                        int startIndex = rule.InternalRule.IndexOf(VL.br.abr());
                        int endIndex = rule.InternalRule.IndexOf(VL.br.abs());
                        int length = rule.InternalRule.Length;

                        // If the end marker is missing or comes before the start, the length is
                        // negative and Substring throws. The catch logs it, skips the remaining
                        // rules and leaves the query as it was after the previous rule.
                        string stringInRoundBrackets = rule.InternalRule.Substring(startIndex + 1, endIndex - (startIndex + 1)).Trim();

                        // The flag goes false when the bracketed text ends with the abt value,
                        // compared without case, and is none of the four excluded values.
                        if (stringInRoundBrackets.EndsWith(VL.br.abt(), StringComparison.InvariantCultureIgnoreCase) &&
                            stringInRoundBrackets != VL.br.auj() &&
                            stringInRoundBrackets != VL.br.auk() &&
                            stringInRoundBrackets != VL.br.aul() &&
                            stringInRoundBrackets != VL.br.aum())
                        {
                            _applyMigrationConditionForFolders = false;
                        }
                    }
                    // When folder content types come from the source, the flag is forced false
                    // whatever the rules say.
                    _applyMigrationConditionForFolders = _applyMigrationConditionForFolders && _columnMappingSettings.MetadataSettings.FolderContentTypeOption != Pelvera.XPlica.ContentTypeOptions.FromSource;

                    // The query is reassigned on each pass, so after the loop it holds every rule
                    // up to the last one processed.
                    _webMigrationConditionQuery = migrationQueryBuilder.ToString().Trim();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(VL.br.alf(), VL.br.aun(), ex.Message);
            }
        }

        /// <summary>
        /// prepares list migration query string
        /// </summary>
        private void PrepareListMigrationQueryString(List<MigrationRules> rules)
        {
            try
            {
                StringBuilder migrationQueryBuilder = new StringBuilder();

                // Same parsing as PrepareWebMigrationQueryString, but the result goes to
                // _migrationConditionQuery; the shared folder flag is recomputed from the list
                // rules alone.
                _applyMigrationConditionForFolders = true;

                foreach (MigrationRules rule in rules)
                {
                    migrationQueryBuilder.Append(rule.InternalRule + VL.br.acz());

                    if (!string.IsNullOrEmpty(rule.InternalRule))
                    {
                        int startIndex = rule.InternalRule.IndexOf(VL.br.abr());
                        int endIndex = rule.InternalRule.IndexOf(VL.br.abs());
                        int length = rule.InternalRule.Length;

                        // A missing or misplaced end marker throws here as it does in the web
                        // version; the error is logged and _migrationConditionQuery keeps its
                        // value from the rules processed so far.
                        string stringInRoundBrackets = rule.InternalRule.Substring(startIndex + 1, endIndex - (startIndex + 1)).Trim();

                        if (stringInRoundBrackets.EndsWith(VL.br.abt(), StringComparison.InvariantCultureIgnoreCase) &&
                            stringInRoundBrackets != VL.br.auj() &&
                            stringInRoundBrackets != VL.br.auk() &&
                            stringInRoundBrackets != VL.br.aul() &&
                            stringInRoundBrackets != VL.br.aum())
                        {
                            _applyMigrationConditionForFolders = false;
                        }
                    }

                    // As in the web version, the FromSource folder content type option overrides
                    // the rules and leaves the flag false.
                    _applyMigrationConditionForFolders = _applyMigrationConditionForFolders && _columnMappingSettings.MetadataSettings.FolderContentTypeOption != Pelvera.XPlica.ContentTypeOptions.FromSource;

                    // Assigned on every pass, so an exception midway leaves the query containing
                    // only the rules before the failing one.
                    _migrationConditionQuery = migrationQueryBuilder.ToString().Trim();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    VL.br.alf(),
                    VL.br.aui(),
                    ex.Message);
            }
        }
    }
}
