/*
 * Plain data holder for one category row of the search metadata.
 */
namespace App.Principals
{
    public class SearchCategory
    {
        public string Description;
        public string Name;
        public string Category;
    }
}
