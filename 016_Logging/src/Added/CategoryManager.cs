// The task categories (name and colour) that the task settings pages of parts 022, 027 and 039 offer, which no file
// holds: written from their callers. The categories dialog (039's Dialogs/CategoriesList) keeps them in the categories
// file (TaskManager.CategoryFilePath), one element per category with its name and colour name; the element and
// attribute names are that dialog's constants (string-table texts; placeholders: their own names).
using System.Collections.Generic;
using System.IO;
using System.Xml;

namespace Pelvera.Dockit.AllList
{
    public static class CategoryManager
    {
        private const string STR_Category = nameof(STR_Category);
        private const string STR_Name = nameof(STR_Name);
        private const string STR_ColorName = nameof(STR_ColorName);

        /// <summary>The categories of the categories file by name, each with its colour name; empty while there is no file.</summary>
        public static Dictionary<string, string> DeserializeGroups()
        {
            Dictionary<string, string> groups = new Dictionary<string, string>();
            string categoryFilePath = Pelvera.DMS.TaskManager.CategoryFilePath;
            if (!File.Exists(categoryFilePath))
            {
                return groups;
            }
            XmlDocument document = new XmlDocument { XmlResolver = null };
            document.Load(categoryFilePath);
            foreach (XmlElement element in document.GetElementsByTagName(STR_Category))
            {
                groups[element.GetAttribute(STR_Name)] = element.GetAttribute(STR_ColorName);
            }
            return groups;
        }
    }
}
