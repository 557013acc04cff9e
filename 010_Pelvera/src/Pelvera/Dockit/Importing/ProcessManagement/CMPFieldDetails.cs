/*
 * Plain data holder pairing a field's name and id with a value; no logic.
 */
using Pelvera.DMS;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public class CMPFieldDetails
    {
        public string FieldName { get; set; }
        public string FieldId { get; set; }
        public string FieldValue { get; set; }
    }
}
