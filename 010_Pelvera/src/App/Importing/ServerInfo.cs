namespace App.Importing
{
    /// <summary>
    /// Server details where port and level are -1 until set, so zero stays a valid value and -1
    /// means not supplied.
    /// </summary>
    public class ServerInfo
    {
        int port = -1;
        int level = -1;
        string label = string.Empty;
        string host = string.Empty;
        string alias = string.Empty;
        string scope = string.Empty;


        public int Port
        {
            get { return port; }
            set { port = value; }
        }
        public string Host
        {
            get { return host; }
            set { host = value; }
        }
        public int Level
        {
            get { return level; }
            set { level = value; }
        }
        public string Scope
        {
            get { return scope; }
            set { scope = value; }
        }
        public string Label
        {
            get { return label; }
            set { label = value; }
        }
        public string Alias
        {
            get { return alias; }
            set { alias = value; }
        }
    }
}
