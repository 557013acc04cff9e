/*
 * Pairs a lookup field's numeric ID with the display and raw text held by SPFieldValue.
 */
namespace Pelvera.SharePoint.Core
{
    public class SPLookupFieldValue : SPFieldValue
    {
        internal SPLookupFieldValue(int id, string value, string rawValue)
            : base(value, rawValue)
        {
            ID = id;
        }

        public int ID
        {
            get;
            internal set;
        }
    }
}
