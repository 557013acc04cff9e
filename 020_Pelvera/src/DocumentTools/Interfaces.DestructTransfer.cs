/*
 * Describes one field mapping: a destination, a source with its type, an alternate value and a
 * file flag.
 */
namespace DocumentTools
{
    public interface IFieldMapping
    {
        string Destination { get; set; }
        string SourceType { get; set; }
        string Source { get; set; }
        string AlternateValue { get; set; }
        bool ISFile { get; set; }
    }
}
