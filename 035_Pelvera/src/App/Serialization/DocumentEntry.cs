/*
 * Holds one document's descriptive fields plus its EntryKind. Every string field starts empty
 * rather than null, so callers can read them without null checks.
 */
using Pelvera.Windows.Application;
using Pelvera.XPlica;
namespace  App.Serialization
{

    /// <summary>
    /// Document Entry Class
    /// </summary>
    public class DocumentEntry
    {
        public EntryType EntryKind;
        public string FileName = "";
        public string Title = "";
        public string Author = "";
        public string Subject = "";
        public string Keywords = "";
        public string Comments = "";
        public string Category = "";
        public string Source = "";
        public string Location = "";
    }
}
