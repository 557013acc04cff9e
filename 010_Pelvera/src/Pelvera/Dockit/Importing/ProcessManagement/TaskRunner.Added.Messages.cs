// Members of TaskRunner that its callers use and that no file of the first commit holds (missing from the first
// commit), written from those callers: the messages PrepareProcess (TaskRunner.Main) builds from an item's default and
// custom field values (errors, missing mandatory fields, warnings), and the choices that EndMigrationProcess
// (TaskRunner.ConstructorsAndPhases) adds to the target libraries' choice fields at the end of a run.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using System.Net;
using Pelvera.SharePoint.Lists;
using Pelvera.Windows.Application.Logging;
using AppResources = Pelvera.Dockit.Importing.Properties.Resources;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public partial class TaskRunner
    {
        /// <summary>The errors of an item's field values: those its default fields ended with (Error), and the messages of its
        /// custom fields whose mandatory value is not what failed (TaskRunner.FieldValueAssignment leaves them in MetadataValue). Empty when
        /// there are none.</summary>
        private string SetErrorMessage(List<FieldValues> defaultFields, List<FieldValues> customFields)
        {
            string message = string.Empty;
            foreach (FieldValues field in defaultFields.Where(f => f != null && !string.IsNullOrEmpty(f.Error)))
                message = AppendActionString(message, field.Error);
            foreach (FieldValues field in customFields.Where(f => f != null && !f.IsMandatoryFailed && !string.IsNullOrEmpty(Convert.ToString(f.MetadataValue))))
                message = AppendActionString(message, Convert.ToString(field.MetadataValue));
            return message;
        }

        /// <summary>The mandatory values an item lacks: its custom fields whose mandatory value failed, and the library's
        /// required fields that no column maps and that neither the library nor the item's folder gives a default
        /// (TaskRunner.FieldValueAssignment's rule: with a content type only its required columns count; a folder without one is not checked;
        /// the hidden note fields of managed-metadata fields are left out). Empty when nothing is missing.</summary>
        private string SetMandatoryFieldErrorMessage(ListDetails list, RemoteItem item, RemoteFolder parentFolder,
            List<ListField> unmappedRequiredFields, DocumentSetRemoteDAO contentType, List<FieldValues> customFields, List<string> taxonomyNoteFields)
        {
            string message = string.Empty;
            foreach (FieldValues field in customFields.Where(f => f != null && f.IsMandatoryFailed))
                message = AppendActionString(message, Convert.ToString(field.MetadataValue));
            if (unmappedRequiredFields == null || (item is RemoteFolder && contentType == null))
                return message;
            Dictionary<string, string> folderDefaults = list.GetAllDefaultFoldersMetadataValue(parentFolder);
            foreach (ListField field in unmappedRequiredFields)
            {
                if (taxonomyNoteFields != null && taxonomyNoteFields.Contains(field.Type))
                    continue;
                if (contentType != null && !contentType.FieldNames.Contains(field.GetInternalName()))
                    continue;
                if (field.GetSPDefaultValue() != string.Empty || folderDefaults.ContainsKey(field.GetInternalName()))
                    continue;
                message = AppendActionString(message, Constants.LeftParanthesis + field.GetDisplayName() + Constants.RightParanthesisWithHyphen + AppResources.MandatoryColumnException);
            }
            return message;
        }

        /// <summary>The warnings of an item's default fields (a value set only in part, or given up for its alternate). Empty
        /// when there are none.</summary>
        private string SetWarningMessage(List<FieldValues> defaultFields)
        {
            string message = string.Empty;
            foreach (FieldValues field in defaultFields.Where(f => f != null && !string.IsNullOrEmpty(f.PartialError)))
                message = AppendActionString(message, field.PartialError);
            return message;
        }

        /// <summary>Adds to the library's choice fields the values the run's items gave them that are not among their
        /// choices yet (PrepareProcess collects them in the library's ChoiceFields). The library's connection carries the
        /// credentials.</summary>
        private void UpdateChoicesFields(ListDetailsCache list, ICredentials credential)
        {
            if (list == null || list.ChoiceFields == null)
                return;
            foreach (KeyValuePair<ListField, StringCollection> choiceField in list.ChoiceFields)
            {
                try
                {
                    choiceField.Key.AddChoices(choiceField.Value.Cast<string>());
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner", "UpdateChoicesFields", choiceField.Key.GetInternalName(), ex.Message);
                }
            }
        }
    }
}
