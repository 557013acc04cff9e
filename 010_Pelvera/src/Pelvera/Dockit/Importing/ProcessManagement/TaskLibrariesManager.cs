/*
 * Builds two XML documents for an import task and writes each to a file path set on its manager.
 * TaskLibrariesManager collects one TargetLibrary element per target list, with its field and
 * content type field definitions, under a TargetLibrarySetting root. TaskEntriesManager keeps one
 * TaskEntry element per source, with file, folder and size counters that ModifyEntryDetails
 * advances as items are processed. Each manager holds its root element in a field that only Create
 * assigns, so Create has to run before adding, modifying or saving. Failures in Add,
 * AddEntryDetails, ModifyEntryDetails and TaskLibrariesManager.Save are written to ErrorLog and
 * swallowed, while TaskEntriesManager.Save has no catch.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
using Pelvera.XPlica.Exporting.Metadata;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.Windows.Application.Logging;
namespace Pelvera.Dockit.Importing.ProcessManagement
{
    /// <summary>
    /// This class manages the target library settings of a task
    /// </summary>
    class TaskLibrariesManager: IDisposable 
    {
        /// <summary>
        /// Starts empty, so Save called before the path is set fails inside XElement.Save and ends
        /// in the catch that logs it.
        /// </summary>
        private string _taskLibrarySettingPath = string.Empty;
      
        /// <summary>
        /// Root element, null until Create runs; Add and Save dereference it inside their try
        /// blocks, so calling either first only produces a log entry.
        /// </summary>
        private XElement _librariesSetting;

        internal void Create()
        {
            // Calling Create again replaces the root and drops every library added before.
            _librariesSetting = new XElement(@"TargetLibrarySetting");
        }
        internal void Add(ListDetailsCache listDetails)
        {
            // The library element is built completely and attached only at the end, so any
            // exception, such as XAttribute throwing ArgumentNullException for a null list
            // property, leaves nothing of this list in the settings.
            try
            {
                TargetList list = listDetails.List;
                XElement taskElement = new XElement("TargetLibrary",
                        new XAttribute("Name", list.ListTitle),
                        new XAttribute("Url", list.ListUrl),
                        new XAttribute("ListGuid",list.ListGuid),
                        new XAttribute("RootUrl", list.RootUrl),
                        new XAttribute("ContentTypeName", list.ContentTypeName),
                        new XAttribute("VerifySystemDateUpdate", listDetails.VerifySystemDateUpdate),
                        new XAttribute("VerifySystemUserUpdate", listDetails.VerifySystemUserUpdate));

                foreach (TargetField _targetField in listDetails.ValidFields)
                {
                    // The field definition arrives as XML text through OuterXml and is parsed into
                    // an XElement so it is nested as markup rather than as escaped text.
                    string _definition=_targetField.FieldElement().OuterXml.ToString();
                    // IsSelected is written as true for every field. The FieldDefiniton child
                    // stays empty; the parsed definition is added afterwards directly under Field,
                    // following it.
                    XElement taskField = new XElement("Field",
                            new XAttribute("Name", _targetField.Name),
                            new XAttribute("Id", _targetField.Id),
                            new XAttribute("IsSelected", true),
                            new XAttribute("IsMapped", _targetField.IsMapped),
                            new XElement("FieldDefiniton")
                            );
                    // A definition that fails to parse is only logged; the Field element is still
                    // added without it, and the loop goes on with the next field.
                    try
                    {
                        XElement el = XElement.Parse(_definition);
                        taskField.Add(el);
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskLibrariesManager.Add", "Unable to parse Field Defintion to XML Element:{0} {1} {2} {1} FieldXmldefintion {1} ErrorMessage:{3}","","\t", _definition, ex.Message);
                    }
                    taskElement.Add(taskField);
                }

                // Content type fields go through the same steps but become ContentTypeField
                // elements, which all follow the Field elements inside TargetLibrary.
                foreach (TargetField _targetField in list.ContentTypeFields)
                {
                    string _definition = _targetField.FieldElement().OuterXml.ToString();
                    XElement taskField = new XElement("ContentTypeField",
                            new XAttribute("Name", _targetField.Name),
                            new XAttribute("Id", _targetField.Id),
                            new XAttribute("IsSelected", true),
                            new XAttribute("IsMapped", _targetField.IsMapped),
                            new XElement("FieldDefiniton")
                            );
                    try
                    {
                        XElement el = XElement.Parse(_definition);
                        taskField.Add(el);
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskLibrariesManager.Add", "Unable to parse Field Defintion to XML Element:{0} {1} {2} {1} FieldXmldefintion {1} ErrorMessage:{3}", "", "\t", _definition, ex.Message);
                    }
                    taskElement.Add(taskField);
                }

                _librariesSetting.Add(taskElement);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskLibrariesManager.Add", ex.Message);
            }
           
        }
        internal void Save()
        {
            try
            {
                // XElement.Save writes the whole document to the file, replacing any file already
                // at that path.
                _librariesSetting.Save(TaskLibrarySettingPath);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskLibrariesManager", "Save", ex.Message);
                // The XML is logged as text on failure so its content is kept; when Create never
                // ran the root is null and only the error is logged.
                if(_librariesSetting != null)
                {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskLibrariesManager", "Save", _librariesSetting.ToString());
                }
            }
        }

        public string TaskLibrarySettingPath
        {
            get { return _taskLibrarySettingPath; }
            set { _taskLibrarySettingPath = value; }
        }
        public void Dispose()
        {
            
        }
    }
    /// <summary>
    /// This class manages the folder and file while upload 
    /// </summary>
    class TaskEntriesManager : IDisposable 
    {
        private string _taskEntriesSettingPath = string.Empty;
        private XElement _taskEntries;

        /// <summary>
        /// Calling Create again starts an empty TaskEntries root and drops entries added before.
        /// </summary>
        internal void Create()
        {
            _taskEntries = new XElement("TaskEntries");
        }
        internal void AddEntryDetails(int index, string source, string destintion, double totalFile, double totalFolder, string isCreateTopLevel, string folderOption, double totalSize,string newName,string newFolder,string linkName)
        {
            try
            {
                // Each Remaining value starts at its total and every Read and StatusUpdated
                // counter at zero; TotalFileSize is also a running counter starting at zero,
                // separate from TotalSize, which holds the size passed in. Index is the key
                // ModifyEntryDetails looks entries up by; nothing here stops two entries sharing
                // an index, and lookups then take the first.
                XElement taskEntry = new XElement("TaskEntry",
                        new XAttribute("Index", index),
                        new XAttribute("Source", source),
                        new XAttribute("Destination", destintion),
                        new XAttribute("TotalFile", totalFile),
                        new XAttribute("TotalFileStatusUpdated", 0),
                        new XAttribute("TotalFileRead", 0),
                        new XAttribute("RemainingFile", totalFile),
                        new XAttribute("TotalFolder", totalFolder),
                        new XAttribute("TotalFolderRead", 0),
                        new XAttribute("TotalFolderStatusUpdated", 0),
                        new XAttribute("RemainingFolder", totalFolder),
                        new XAttribute("TotalSize", totalSize),
                        new XAttribute("RemainingSize", totalSize),
                        new XAttribute("TotalFileSizeStatusUpdated", 0),
                        new XAttribute("TotalFileSize", 0),
                        new XAttribute("IsCreateTopLevel", isCreateTopLevel),
                        new XAttribute("IsFolderOption", folderOption),
                        new XAttribute("NewName", newName),
                        new XAttribute("NewFolderName", newFolder),
                        new XAttribute("LinkName", linkName)
                        );
                _taskEntries.Add(taskEntry);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskEntriesManager", "AddEntryDetails", ex.Message);
            }

        }
        internal void ModifyEntryDetails(int index, string elementAttribute, double count, bool isFile, double size)
        {
            double attributeValue = 0;
            double remainingCount = 0;
            double remainingSize = 0;
            double sizeStatusUpdated = 0;
            try
            {
                // Every entry's Index is parsed with int.Parse, so a non-numeric Index anywhere
                // throws and the call ends in the catch with no change. An index with no entry
                // changes nothing and logs nothing.
                IEnumerable<XElement> result = _taskEntries.Elements().Cast<XElement>().Where(item => int.Parse(item.Attribute("Index").Value) == index);
                if (result.Count() > 0)
                {
                    XElement element = result.First();
                    // elementAttribute names the counter to advance; if no such attribute exists,
                    // Attribute returns null and the Value access throws before anything is
                    // written.
                    attributeValue = double.Parse(element.Attribute(elementAttribute).Value);
                    if (isFile)
                    {
                        remainingSize = double.Parse(element.Attribute("RemainingSize").Value);
                        remainingCount = double.Parse(element.Attribute("RemainingFile").Value);
                    }
                    else
                    {
                        remainingCount = double.Parse(element.Attribute("RemainingFolder").Value);
                    }
                    // Remaining counts drop on every call, whichever counter elementAttribute
                    // names. Example: an entry with TotalFile 10 and TotalSize 500, called with
                    // TotalFileRead, count 2, isFile true and size 120, ends with TotalFileRead 2,
                    // RemainingFile 8, RemainingSize 380 and TotalFileSizeStatusUpdated 120.
                    remainingCount -= count;
                    attributeValue += count;
                    remainingSize -= size;
                    if (isFile)
                    {
                        element.SetAttributeValue("RemainingFile", remainingCount);
                        element.SetAttributeValue("RemainingSize", remainingSize);

                        // Size accumulates in TotalFileSizeStatusUpdated only when the counter is
                        // TotalFileRead, compared ignoring case; any other file counter adds the
                        // size to TotalFileSize instead.
                        if (string.Equals(elementAttribute, "TotalFileRead", StringComparison.InvariantCultureIgnoreCase))
                        {
                            sizeStatusUpdated = double.Parse(element.Attribute("TotalFileSizeStatusUpdated").Value);
                            sizeStatusUpdated += size;
                            element.SetAttributeValue("TotalFileSizeStatusUpdated", sizeStatusUpdated);
                        }
                        else
                        {
                            sizeStatusUpdated = double.Parse(element.Attribute("TotalFileSize").Value);
                            sizeStatusUpdated += size;
                            element.SetAttributeValue("TotalFileSize", sizeStatusUpdated);
                        }
                    }
                    else
                    {
                        // For folders only RemainingFolder and the named counter change; size and
                        // RemainingSize are left as they were.
                        element.SetAttributeValue("RemainingFolder", remainingCount);
                    }
                    element.SetAttributeValue(elementAttribute, attributeValue);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskEntriesManager", "ModifyEntryDetails", ex.Message);
            }
        }
        /// <summary>
        /// Applies a file update and a folder update to one entry in a single lookup: the file half
        /// matches the isFile branch of the overload above, then folderCount advances
        /// folderElementAttribute and reduces RemainingFolder. Example: fileCount 3, folderCount 1
        /// and size 90 on an entry with RemainingFile 8, RemainingFolder 2 and RemainingSize 380
        /// leave 5, 1 and 290.
        /// </summary>
        internal void ModifyEntryDetails(int index, string fileElementAttribute, double fileCount, string folderElementAttribute, double folderCount, double size)
        {
            double attributeValue = 0;
            double remainingCount = 0;
            double remainingSize = 0;
            double sizeStatusUpdated = 0;
            try
            {
                IEnumerable<XElement> result = _taskEntries.Elements().Cast<XElement>().Where(item => int.Parse(item.Attribute("Index").Value) == index);
                if (result.Count() > 0)
                {
                    XElement element = result.First();
                    attributeValue = double.Parse(element.Attribute(fileElementAttribute).Value);

                    remainingCount = double.Parse(element.Attribute("RemainingFile").Value);
                    remainingSize = double.Parse(element.Attribute("RemainingSize").Value);
                    remainingCount -= fileCount;
                    attributeValue += fileCount;
                    remainingSize -= size;
                    // The file figures are written before the folder attribute is parsed, so a
                    // missing folderElementAttribute throws after the file update and that partial
                    // change stays.
                    element.SetAttributeValue(fileElementAttribute, attributeValue);

                    if (string.Equals(fileElementAttribute, "TotalFileRead", StringComparison.InvariantCultureIgnoreCase))
                    {
                        sizeStatusUpdated = double.Parse(element.Attribute("TotalFileSizeStatusUpdated").Value);
                        sizeStatusUpdated += size;
                        element.SetAttributeValue("TotalFileSizeStatusUpdated", sizeStatusUpdated);
                    }
                    else
                    {
                        sizeStatusUpdated = double.Parse(element.Attribute("TotalFileSize").Value);
                        sizeStatusUpdated += size;
                        element.SetAttributeValue("TotalFileSize", sizeStatusUpdated);
                    }

                    element.SetAttributeValue("RemainingFile", remainingCount);
                    element.SetAttributeValue("RemainingSize", remainingSize);

                    attributeValue = double.Parse(element.Attribute(folderElementAttribute).Value);
                    remainingCount = double.Parse(element.Attribute("RemainingFolder").Value);
                    remainingCount -= folderCount;
                    attributeValue += folderCount;
                    element.SetAttributeValue(folderElementAttribute, attributeValue);
                    element.SetAttributeValue("RemainingFolder", remainingCount);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskEntriesManager", "ModifyEntryDetails", ex.Message);
            }
        }
        internal void Save()
        {
            // Unlike TaskLibrariesManager.Save there is no catch: a null root because Create was
            // not called, or an unusable path, throws to the caller.
            _taskEntries.Save(_taskEntriesSettingPath);
        }
        /// <summary>
        /// FolderErrorLogPath and FolderErrorsTrackPath read and write the same field, so whichever
        /// was set last is the file Save writes.
        /// </summary>
        public string FolderErrorLogPath
        {
            get { return _taskEntriesSettingPath; }
            set { _taskEntriesSettingPath = value; }
        }

        public string FolderErrorsTrackPath
        {
            get { return _taskEntriesSettingPath; }
            set { _taskEntriesSettingPath = value; }
        }
        public void Dispose()
        {
            
        }
    }
}
