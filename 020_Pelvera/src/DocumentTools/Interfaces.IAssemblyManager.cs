/*
 * Writes the page with the given view name to the named file.
 */
namespace DocumentTools
{
    public interface IPageSerializer
    {
         void Serialize(string pageViewName,string fileName);
    }
}
