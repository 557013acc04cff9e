namespace App.Importing
{
    /// <summary>
    /// Holds a caption and three dimensions that default to zero; nothing here checks for negative
    /// values.
    /// </summary>
    public class Metrics
    {
        string caption = string.Empty;
        double width;
        double height;
        double depth;
        public string Caption
        {
            get { return caption; }
            set { caption = value; }
        }
        public double Width
        {
            get { return width; }
            set { width = value; }
        }
        public double Height
        {
            get { return height; }
            set { height = value; }
        }
        public double Depth
        {
            get { return depth; }
            set { depth = value; }
        }
    }
}
