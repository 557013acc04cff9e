// The fields of the list updater's list cache (ProcessManagement/ListDetailsCache.cs): its constructor fills them, its
// properties hand them out and its Dispose releases them, but no part of the class declares them (the half of the class
// that the first commit does not hold). Typed from those uses.
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    internal partial class ListDetailsCache
    {
        private Pelvera.SharePoint.Remoting.List _sourceList;
        private Pelvera.SharePoint.Remoting.List _destinationList;
        private Dictionary<string, Pelvera.SharePoint.Remoting.Field> _destinationListUpdateFields;
        private Dictionary<Pelvera.SharePoint.Remoting.Field, StringCollection> _destinationListChoiceUpdateFields;
        private Dictionary<DataColumn, Pelvera.SharePoint.Remoting.Field> _externalSourceAssociatedFields;
        private List<Pelvera.SharePoint.Remoting.Field> _localLookupCachingFields;
        private List<Pelvera.SharePoint.Remoting.Field> _localreferenceCachingFields;
        private List<Pelvera.SharePoint.Remoting.Field> _taxonomyHiddenNoteFields;
        // GatherFieldsToBeSkipped clears and refills it; IsFieldToBeSkipped reads it.
        private List<Pelvera.SharePoint.Remoting.Field> _skippedFields = new List<Pelvera.SharePoint.Remoting.Field>();
        private Pelvera.SharePoint.Remoting.Field _contentTypeField;
        private Pelvera.SharePoint.Remoting.Field _contentTypeIDField;
    }
}
