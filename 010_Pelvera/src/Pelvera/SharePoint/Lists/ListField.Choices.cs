// A choice field's new choices (missing from the first commit), written from its caller: TaskRunner's
// UpdateChoicesFields (TaskRunner.Added.Messages, called by EndMigrationProcess, TaskRunner.ConstructorsAndPhases) adds the values a run's
// items gave a choice field to its choices. Over SharePoint's client library (in this build the stand-in in
// stubs/Microsoft.SharePoint.Client).
using System;
using System.Collections.Generic;
using System.Linq;
using SP = Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Lists
{
    public partial class ListField
    {
        /// <summary>Adds to a Choice or MultiChoice field those of <paramref name="values"/> that are not among its choices
        /// (case aside); true when the field was changed.</summary>
        public bool AddChoices(IEnumerable<string> values)
        {
            SP.FieldMultiChoice choiceField = _field as SP.FieldMultiChoice;
            if (choiceField == null)
                return false;
            string[] current = choiceField.Choices ?? new string[0];
            var comparer = StringComparer.OrdinalIgnoreCase;
            string[] added = values.Where(value => !string.IsNullOrWhiteSpace(value)).Select(value => value.Trim())
                .Where(value => !current.Contains(value, comparer)).Distinct(comparer).ToArray();
            if (added.Length == 0)
                return false;
            choiceField.Choices = current.Concat(added).ToArray();
            choiceField.Update();
            _field.Context.ExecuteQuery();
            return true;
        }
    }
}
