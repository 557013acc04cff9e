/*
 * Pairs a property name with its value as two strings; a default instance holds null in both.
 */
namespace Pelvera.XPlica
{
    public struct PropertyInfo
    {
        public string PropertyName;
        public string PropertyValue;

        public PropertyInfo(string propertyName, string propertyValue)
        {
            PropertyName = propertyName;
            PropertyValue = propertyValue;
        }
    }
}
