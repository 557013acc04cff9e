// TaskRunnerCore.UpdateChoicesFields (missing from the first commit): .ExportProcess and .RunTask call it before they let go of a
// destination list, .ListsAndMetadataFiles right after it built the list pair's cache (ListDetailsCache .DestinationFields). The cache keeps, per
// destination choice field, its choices plus the values the copied items brought that the field did not offer (.ColumnValues, .SpecificValues,
// .ContentTypeAndComments add them); this writes them back into the field's schema (CHOICES) and updates the list field through 032's
// SPField.Update (CSOM or the Lists web service, with the destination web's own connection and credentials), so the
// copied values are valid choices. With applyDefaultChoices the cache's default choices (DefaultChoiceFields) are set as
// the fields' defaults too. Failures are logged per field and do not stop the run.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Net;
using System.Xml;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        private const string ChoicesElement = "CHOICES";
        private const string ChoiceElement = "CHOICE";
        private const string DefaultElement = "Default";
        private const string MultiChoiceSeparator = ";#";

        /// <param name="credentials">The destination credentials; the fields update through their own web's connection,
        /// which holds them.</param>
        private void UpdateChoicesFields(ListDetailsCache listCache, ICredentials credentials, bool applyDefaultChoices)
        {
            if (listCache == null)
            {
                return;
            }
            if (listCache.ChoiceFields != null)
            {
                foreach (var choiceField in listCache.ChoiceFields)
                {
                    SPField field = choiceField.Key;
                    try
                    {
                        if (AddMissingChoices(field, choiceField.Value) && !field.Update())
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(nameof(TaskRunnerCore), nameof(UpdateChoicesFields), field.InternalName);
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(nameof(TaskRunnerCore), nameof(UpdateChoicesFields), field.InternalName, ex.Message);
                    }
                }
            }
            if (applyDefaultChoices && listCache.DefaultChoiceFields != null)
            {
                foreach (var defaultChoice in listCache.DefaultChoiceFields)
                {
                    SPField field = defaultChoice.Key;
                    try
                    {
                        if (SetDefaultChoice(field, defaultChoice.Value) && !field.Update())
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(nameof(TaskRunnerCore), nameof(UpdateChoicesFields), field.InternalName);
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(nameof(TaskRunnerCore), nameof(UpdateChoicesFields), field.InternalName, ex.Message);
                    }
                }
            }
        }

        /// <summary>Adds to the field's schema the choices it doesn't hold yet (compared without case); true when it added any.</summary>
        private static bool AddMissingChoices(SPField field, StringCollection choices)
        {
            XmlElement schema = field.FieldNode;
            if (schema == null || choices == null)
            {
                return false;
            }
            XmlElement choicesNode = schema[ChoicesElement];
            HashSet<string> present = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            if (choicesNode != null)
            {
                foreach (XmlNode choice in choicesNode.ChildNodes)
                {
                    present.Add(choice.InnerText);
                }
            }
            bool added = false;
            foreach (string choice in choices)
            {
                if (string.IsNullOrWhiteSpace(choice) || present.Contains(choice))
                {
                    continue;
                }
                if (choicesNode == null)
                {
                    choicesNode = (XmlElement)schema.AppendChild(schema.OwnerDocument.CreateElement(ChoicesElement));
                }
                XmlElement choiceNode = schema.OwnerDocument.CreateElement(ChoiceElement);
                choiceNode.InnerText = choice;
                choicesNode.AppendChild(choiceNode);
                present.Add(choice);
                added = true;
            }
            return added;
        }

        /// <summary>Sets the field's default choice (several values of a multi-choice field in its ;#a;#b;# form).</summary>
        private static bool SetDefaultChoice(SPField field, StringCollection values)
        {
            XmlElement schema = field.FieldNode;
            if (schema == null || values == null || values.Count == 0)
            {
                return false;
            }
            string value;
            if (values.Count == 1)
            {
                value = values[0];
            }
            else
            {
                string[] all = new string[values.Count];
                values.CopyTo(all, 0);
                value = MultiChoiceSeparator + string.Join(MultiChoiceSeparator, all) + MultiChoiceSeparator;
            }
            XmlElement defaultNode = schema[DefaultElement] ?? (XmlElement)schema.AppendChild(schema.OwnerDocument.CreateElement(DefaultElement));
            if (defaultNode.InnerText == value)
            {
                return false;
            }
            defaultNode.InnerText = value;
            return true;
        }
    }
}
