// SetCAMLQueryString: the step .FileImportSetup's PrepareCAMLQuery takes for each reference column (the destination column and the
// source value an existing destination item is matched by, .MigrateWeb and TaskRunner.Core). Missing from the first commit.
// Each column adds an equals condition, joined by And, through .FileImportSetup's simple and complex CAML builders; the query text is
// left in _exportQuery, which the callers hand the destination folder's ItemExists/GetItemFromReference.
#if MAIN_TASKRUNNERCORE
using Pelvera.SharePoint.Remoting;
using Pelvera.XPlica.Exporting.Model;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        private void SetCAMLQueryString(SPField field, string value, ref Criteria exportCriteria, ref Expression exportExpression, bool doesIncludeUTC)
        {
            string equalsOperator = LocalizedResources.Operator_EqualsOperator_Value();
            if (exportCriteria == null && exportExpression == null)
            {
                exportCriteria = CreateSimpleCAMLQueryString(equalsOperator, field.InternalName, field.Type, value, doesIncludeUTC);
            }
            else if (exportExpression == null)
            {
                exportExpression = CreateComplexCAMLQueryString(exportCriteria, "and", equalsOperator, field.InternalName, field.Type, value, doesIncludeUTC);
            }
            else
            {
                exportExpression = CreateComplexCAMLQueryString(exportExpression, "and", equalsOperator, field.InternalName, field.Type, value, doesIncludeUTC);
            }

            Expression query = exportExpression ?? exportCriteria;
            _exportQuery = query == null ? string.Empty : "<Where>" + query.GetCAML() + "</Where>";
        }
    }
}
#endif
