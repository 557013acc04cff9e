// A managed metadata term as the engine writes it to a taxonomy column (TaskRunnerCore.TaxonomyAndReferenceQuery: label and ID of a term that a
// field resolves or that is created for a value).
namespace Pelvera.Dockit.AllList.Updating.Model
{
    public class TermDetails
    {
        public TermDetails(string label, string guid, string path)
        {
            Label = label;
            Guid = guid;
            Path = path;
        }

        public string Label { get; private set; }

        public string Guid { get; private set; }

        /// <summary>The term's label path in its term set.</summary>
        public string Path { get; private set; }
    }
}
