/*
 * Keeps two kinds of XML file on disk. The first is an inventory file whose Task root gains one
 * element per call by overwriting its closing tag and then restoring it. The second is a progress
 * file of Item elements under an Items root, keyed by their Index attribute. CreateXML adds an
 * Item with its totals and type and leaves the counters empty; UpdateXML later fills the counters
 * of the first Item with a matching Index, or appends a full Item if none matches.
 * AppendInventoryXml and UpdateXML log exceptions and still return true, while CreateXML lets
 * exceptions reach the caller.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Linq;
using System.Xml.XPath;

namespace Pelvera.XPlica
{
    public static class XMLWriter
    {
        /// <summary>
        /// Appends one element named tagName to an inventory file. On first use it creates the file
        /// with an XML declaration and a Task root carrying taskName; on later calls taskName is
        /// not written. Always returns true, even when the write failed and was only logged.
        /// </summary>
        public static Boolean AppendInventoryXml(String filePath, String taskName, String entryIndex, String sourcePath, String parentPath, String totalFilesCount, String totalFoldersCount, String totalSize, String versionNumber, bool isLatestVersion, String tagName)
        {
            String filepath = filePath;
            DateTime Start = DateTime.Now;
            XmlTextWriter xmlWriter;
            Boolean exit = false;
            try
            {
                // The closing root tag as UTF-8 bytes, seven in all; it is used both to find where
                // to start overwriting and to restore the tag afterwards.
                byte[] bytes = Encoding.UTF8.GetBytes("</Task>");

                if (System.IO.File.Exists(filepath))
                {
                    exit = true;
                    FileStream stream = System.IO.File.OpenWrite(filepath);
                    // Steps back seven bytes from the end so the new element overwrites the
                    // existing </Task>. This relies on the file ending exactly with that tag, with
                    // no trailing newline or whitespace; otherwise the output is malformed.
                    stream.Seek(-bytes.Length, SeekOrigin.End);
                    xmlWriter = new XmlTextWriter(stream, Encoding.UTF8);
                }
                else
                {
                    xmlWriter = new XmlTextWriter(filepath, Encoding.UTF8);
                    xmlWriter.WriteStartDocument(true);
                    xmlWriter.WriteStartElement("Task");
                    xmlWriter.WriteAttributeString("Name", taskName);
                }
                xmlWriter.Indentation = 4;
                xmlWriter.IndentChar = Convert.ToChar(" ");
                xmlWriter.Formatting = Formatting.Indented;
                xmlWriter.WriteStartElement(tagName);
                xmlWriter.WriteAttributeString("EntryIndex", entryIndex);
                xmlWriter.WriteAttributeString("SourcePath", sourcePath);
                xmlWriter.WriteAttributeString("ParentPath", parentPath);
                xmlWriter.WriteAttributeString("Size", totalSize);
                xmlWriter.WriteAttributeString("TotalFilesCount", totalFilesCount);
                xmlWriter.WriteAttributeString("TotalFoldersCount", totalFoldersCount);
                xmlWriter.WriteAttributeString("SourceVersion", versionNumber);
                // TargetVersion is always written as 0.0; nothing in this class changes it later.
                xmlWriter.WriteAttributeString("TargetVersion", "0.0");
                xmlWriter.WriteAttributeString("IsLatestVersion", isLatestVersion.ToString());

                xmlWriter.WriteEndElement();
                // In the new-file case the writer opened Task itself and so closes it here. In the
                // append case the writer never opened Task, so the saved tag bytes are written raw
                // instead.
                if (!exit)
                {
                    xmlWriter.WriteEndElement();
                    xmlWriter.WriteEndDocument();
                }
                else
                {
                    // Flushing first pushes the buffered element into the stream so the raw
                    // closing tag lands after it; without the flush, the tag could precede the
                    // element text.
                    xmlWriter.Flush();
                    xmlWriter.BaseStream.Write(bytes, 0, bytes.Length);
                }
                if (xmlWriter != null)
                    xmlWriter.Flush();

                // Closing the writer also closes the FileStream it was given or created.
                if (xmlWriter.WriteState != WriteState.Closed)
                    xmlWriter.Close();
            }
            catch (Exception p_exception)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("XMLWriter", "AppendInventoryXml", p_exception.Message);
            }

            return  true;
        }

        /// <summary>
        /// Records progress counters for the Item whose Index attribute equals Index, creating the
        /// file or the Item when either is absent. Numbers are written with Double.ToString, which
        /// uses the current culture, so 1.5 may be stored as "1,5". Always returns true; exceptions
        /// are only logged.
        /// </summary>
        public static Boolean UpdateXML(String filePath, int Index, String SourcePath, String DestinationPath, Double TotalSize, Double WebError, Double WebIgnored, Double WebCompleted, Double TotalWebs, Double ListError, Double ListIgnored, Double ListCompleted, Double TotalLists, Double ItemError, Double ItemIgnored, Double ItemCompleted, Double TotalItems,Double ProcessedSize)
        {
            try
            {
                if (System.IO.File.Exists(filePath))
                {

                    XElement doc = XElement.Load(filePath);

                    // Compares the attribute text with Index.ToString(), so Index 3 matches
                    // Index="3". A direct child without an Index attribute makes Value throw; that
                    // exception is caught and logged, and the file is left unchanged.
                    IEnumerable<XElement> updateXml = from items in doc.Elements().Cast<XElement>()
                                                      where items.Attribute("Index").Value == Index.ToString()
                                                      select items;
                    if (updateXml.Count() > 0)
                    {
                        // Only the first match is updated. SourcePath, DestinationPath, TotalSize
                        // and the Total* counts keep their stored values. Each counter attribute
                        // must already exist, as it does on Items made by CreateXML or by this
                        // method.
                        XElement elmt = updateXml.First();
                        elmt.Attribute("WebCompleted").Value = WebCompleted.ToString();
                        elmt.Attribute("WebErrors").Value = WebError.ToString();
                        elmt.Attribute("WebIgnored").Value = WebIgnored.ToString();
                        elmt.Attribute("ListCompleted").Value = ListCompleted.ToString();
                        elmt.Attribute("ListErrors").Value = ListError.ToString();
                        elmt.Attribute("ListIgnored").Value = ListIgnored.ToString();
                        elmt.Attribute("ItemCompleted").Value = ItemCompleted.ToString();
                        elmt.Attribute("ItemErrors").Value = ItemError.ToString();
                        elmt.Attribute("ItemIgnored").Value = ItemIgnored.ToString();
                        elmt.Attribute("ProcessedSize").Value = ProcessedSize.ToString();

                        doc.Save(filePath);
                    }
                    else
                    {
                        // Creating every attribute empty first fixes their order in the saved
                        // file; the values are then filled in, so a new Item carries the full
                        // record including totals.
                        XElement newXml = new XElement("Item", new XAttribute("Index", ""), new XAttribute("SourcePath", ""), new XAttribute("DestinationPath", ""), new XAttribute("TotalSize", ""), new XAttribute("WebErrors", ""), new XAttribute("WebIgnored", ""), new XAttribute("WebCompleted", ""), new XAttribute("TotalWebs", ""), new XAttribute("ListErrors", ""), new XAttribute("ListIgnored", ""), new XAttribute("ListCompleted", ""), new XAttribute("TotalLists", ""), new XAttribute("ItemErrors", ""), new XAttribute("ItemIgnored", ""), new XAttribute("ItemCompleted", ""), new XAttribute("TotalItems", ""), new XAttribute("ProcessedSize", ""));
                        newXml.Attribute("Index").Value = Index.ToString();
                        newXml.Attribute("SourcePath").Value = SourcePath.ToString();
                        newXml.Attribute("DestinationPath").Value = DestinationPath.ToString();
                        newXml.Attribute("TotalSize").Value = TotalSize.ToString();
                        newXml.Attribute("WebErrors").Value = WebError.ToString();
                        newXml.Attribute("WebIgnored").Value = WebIgnored.ToString();
                        newXml.Attribute("WebCompleted").Value = WebCompleted.ToString();
                        newXml.Attribute("ListErrors").Value = ListError.ToString();
                        newXml.Attribute("ListIgnored").Value = ListIgnored.ToString();
                        newXml.Attribute("ListCompleted").Value = ListCompleted.ToString();
                        newXml.Attribute("ItemErrors").Value = ItemError.ToString();
                        newXml.Attribute("ItemIgnored").Value = ItemIgnored.ToString();
                        newXml.Attribute("ItemCompleted").Value = ItemCompleted.ToString();
                        newXml.Attribute("TotalWebs").Value = TotalWebs.ToString();
                        newXml.Attribute("TotalLists").Value = TotalLists.ToString();
                        newXml.Attribute("TotalItems").Value = TotalItems.ToString();
                        newXml.Attribute("ProcessedSize").Value = ProcessedSize.ToString();

                        doc.Add(newXml);
                        doc.Save(filePath);
                    }
                }
                else
                {
                    // With no file yet, a fresh Items root is built holding just this one Item.
                    XElement doc = new XElement("Items");
                    XElement newXml = new XElement("Item", new XAttribute("Index", ""), new XAttribute("SourcePath", ""), new XAttribute("DestinationPath", ""), new XAttribute("TotalSize", ""), new XAttribute("WebErrors", ""), new XAttribute("WebIgnored", ""), new XAttribute("WebCompleted", ""), new XAttribute("TotalWebs", ""), new XAttribute("ListErrors", ""), new XAttribute("ListIgnored", ""), new XAttribute("ListCompleted", ""), new XAttribute("TotalLists", ""), new XAttribute("ItemErrors", ""), new XAttribute("ItemIgnored", ""), new XAttribute("ItemCompleted", ""), new XAttribute("TotalItems", ""), new XAttribute("ProcessedSize", ""));
                    newXml.Attribute("Index").Value = Index.ToString();
                    newXml.Attribute("SourcePath").Value = SourcePath.ToString();
                    newXml.Attribute("DestinationPath").Value = DestinationPath.ToString();
                    newXml.Attribute("TotalSize").Value = TotalSize.ToString();
                    newXml.Attribute("WebErrors").Value = WebError.ToString();
                    newXml.Attribute("WebIgnored").Value = WebIgnored.ToString();
                    newXml.Attribute("WebCompleted").Value = WebCompleted.ToString();
                    newXml.Attribute("ListErrors").Value = ListError.ToString();
                    newXml.Attribute("ListIgnored").Value = ListIgnored.ToString();
                    newXml.Attribute("ListCompleted").Value = ListCompleted.ToString();
                    newXml.Attribute("ItemErrors").Value = ItemError.ToString();
                    newXml.Attribute("ItemIgnored").Value = ItemIgnored.ToString();
                    newXml.Attribute("ItemCompleted").Value = ItemCompleted.ToString();
                    newXml.Attribute("TotalWebs").Value = TotalWebs.ToString();
                    newXml.Attribute("TotalLists").Value = TotalLists.ToString();
                    newXml.Attribute("TotalItems").Value = TotalItems.ToString();
                    newXml.Attribute("ProcessedSize").Value = ProcessedSize.ToString();

                    doc.Add(newXml);
                    doc.Save(filePath);
                }
            }

            catch (Exception p_exception)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("XMLWriter", "UpdateXML", p_exception.Message);
            }

            return true;
        }

        /// <summary>
        /// Adds an Item holding the source, target, totals, ItemType and TraversalOption, leaving
        /// the error, ignored, completed and ProcessedSize counters as empty strings for UpdateXML
        /// to fill. It does not check for an existing Item with the same index, so repeated calls
        /// add duplicates. There is no try/catch, so a null string argument or an unreadable file
        /// throws to the caller. Returns true when it completes.
        /// </summary>
        public static Boolean CreateXML(String filePath, int index, String sourcePath, String targetPath, Double totalSize, Double totalWebs, Double totalLists, Double totalItems, String itemType, String traversalOption)
        {

            XElement doc;
            XElement newXml = new XElement("Item", new XAttribute("Index", ""), new XAttribute("SourcePath", ""), new XAttribute("DestinationPath", ""), new XAttribute("TotalSize", ""), new XAttribute("WebErrors", ""), new XAttribute("WebIgnored", ""), new XAttribute("WebCompleted", ""), new XAttribute("TotalWebs", ""), new XAttribute("ListErrors", ""), new XAttribute("ListIgnored", ""), new XAttribute("ListCompleted", ""), new XAttribute("TotalLists", ""), new XAttribute("ItemErrors", ""), new XAttribute("ItemIgnored", ""), new XAttribute("ItemCompleted", ""), new XAttribute("TotalItems", ""), new XAttribute("ProcessedSize", ""), new XAttribute("ItemType", ""), new XAttribute("TraversalOption", ""));
            newXml.Attribute("Index").Value = index.ToString();
            newXml.Attribute("SourcePath").Value = sourcePath.ToString();
            newXml.Attribute("DestinationPath").Value = targetPath.ToString();
            newXml.Attribute("TotalSize").Value = totalSize.ToString();
            newXml.Attribute("TotalWebs").Value = totalWebs.ToString();
            newXml.Attribute("TotalLists").Value = totalLists.ToString();
            newXml.Attribute("TotalItems").Value = totalItems.ToString();
            newXml.Attribute("ItemType").Value = itemType.ToString();
            newXml.Attribute("TraversalOption").Value = traversalOption.ToString();

            if (!System.IO.File.Exists(filePath))
            {
                doc = new XElement("Items");
                doc.Add(newXml);
                doc.Save(filePath);
            }
            else
            {
                // The whole file is loaded and rewritten on every call, so the cost grows with the
                // number of Items already stored.
                doc = XElement.Load(filePath);
                doc.Add(newXml);
                doc.Save(filePath);
            }

            return true;
        }
    }
}
