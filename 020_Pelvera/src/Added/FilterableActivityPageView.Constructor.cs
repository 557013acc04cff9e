// The list updater's results viewer (022's UpdateTaskActivityViewer) creates its filterable pages by their names
// only: the two-argument constructor with no selector (the "Group by:" label stays visible).
namespace ActivityViews
{
    public partial class FilterableActivityPageView
    {
        public FilterableActivityPageView(string nameOfTheClass)
            : this(nameOfTheClass, string.Empty)
        {
        }
    }
}
