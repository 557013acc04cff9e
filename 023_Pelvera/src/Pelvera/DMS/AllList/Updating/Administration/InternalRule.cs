/*
 * Plain data holder for one rule: eight public auto-properties, six strings and two ints, with no
 * logic, validation or defaults of its own. Until they are set, the strings are null and the ints
 * are zero, and any value, empty strings included, is accepted as given.
 */
using Pelvera.DMS.AllList.Updating.Administration;
using Pelvera.UserInterface.TypeEditors;
using Pelvera.DMS.AllList.Updating.Validation;
using Pelvera.SharePoint.Remoting.ModelManagement;

namespace Pelvera.DMS.AllList.Updating.Administration
{
    public class InternalRule
    {
        public string rulename
        {
            get;
            set;
        }

        public int ruleid
        {
            get;
            set;
        }

        public string containertype
        {
            get;
            set;
        }

        public string containerid
        {
            get;
            set;
        }

        public string modifiedby
        {
            get;
            set;
        }

        public string factortype
        {
            get;
            set;
        }

        public int factorid
        {
            get;
            set;
        }

        public string rulemode
        {
            get;
            set;
        }
    }
}
