using System;
using RemoteSiteModel;


namespace App.Importing
{
    /// <summary>
    /// Item details with settable fields; strings start empty rather than null, and numeric fields
    /// use -1 where no value has been given.
    /// </summary>
    public class ItemInfo
    {
        string name = string.Empty;
        string author = string.Empty;
        string description = string.Empty;
        string location = string.Empty;
        string notes = string.Empty;
        string status = string.Empty;
        /// <summary>
        /// The default kind comes from the resource call, not from an empty string, for instances
        /// built with the parameterless constructor.
        /// </summary>
        string kind = global::Export.Data.ImportMessages.ϋ();
        /// <summary>
        /// Priority and size stay at -1 until set, which marks them as not supplied; zero is a real
        /// value.
        /// </summary>
        int priority = -1;
        int size = -1;
        bool isHidden;
        double weight;
        DateTime modified;
        string category = string.Empty;
        string tag = string.Empty;
        string label = string.Empty;
        ///<summary>
        /// Initializes a new instance of the ItemInfo class.  
        ///</summary>
        public ItemInfo() { }
        ///<summary>
        /// Initializes a new instance of the ItemInfo class.  
        ///</summary>
        public ItemInfo(int size, DateTime modified, string name, string description, string author, double weight, string kind, int priority, string tag, string category, string label)
        {
            this.name = name;
            this.author = author;
            this.size = size;
            this.weight = weight;
            this.modified = modified;
            this.description = description;
            this.priority = priority;
            this.category = category;
            this.tag = tag;
            this.label = label;
            this.kind = kind;
        }
        public string Name
        {
            get { return name; }
            set { name = value; }
        }
        public string Author
        {
            get { return author; }
            set { author = value; }
        }
        public string Description
        {
            get { return description; }
            set { description = value; }
        }
        public string Location
        {
            get { return location; }
            set { location = value; }
        }
        public string Notes
        {
            get { return notes; }
            set { notes = value; }
        }
        public bool IsHidden
        {
            get { return isHidden; }
            set { isHidden = value; }
        }
        public int Size
        {
            get { return size; }
            set { size = value; }
        }
        public DateTime Modified
        {
            get { return modified; }
            set { modified = value; }
        }
        public int Priority
        {
            get { return priority; }
            set { priority = value; }
        }
        public double Weight
        {
            get { return weight; }
            set { weight = value; }
        }
        public string Category
        {
            get { return category; }
            set { category = value; }
        }
        public string Label
        {
            get { return label; }
            set { label = value; }
        }
        public string Tag
        {
            get { return tag; }
            set { tag = value; }
        }
        public string Kind
        {
            get { return kind; }
            set { kind = value; }
        }
        public string Status
        {
            get { return status; }
            set { status = value; }
        }
    }
}
