// TaxHTFields: the taxonomy hidden-note fields the main list cache (.4) collects (_taxonomyHiddenNoteFields), under the
// name the runner reads them by (TaskRunnerCore.33 and .Export skip these columns when they copy metadata; the other
// version's cache, ListDetailsCache.7, exposes its own list under this name). Missing from the first commit.
using System.Collections.Generic;
using IContentTypeField = __n9571a7e38acef1757c493517.__nd840af5e531319a76129f339;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    partial class ListDetailsCache
    {
        /// <summary>The taxonomy hidden-note fields of the source and destination lists.</summary>
        public List<IContentTypeField> TaxHTFields
        {
            get { return _taxonomyHiddenNoteFields; }
        }
    }
}
