/*
 * Plain data holder for one managed search property's schema attributes.
 */
namespace App.Principals
{
    public class ManagedProperty
    {
        public string Name;
        public string Description;
        public bool IsRefinable;
        public bool IsQueryable;
        public string Type;
    }
}
