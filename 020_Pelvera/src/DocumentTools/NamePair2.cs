namespace DocumentTools
{
    /// <summary>
    /// Value type, so assignment copies it. Both fields are public and mutable.
    /// </summary>
    public struct NamePair2 {

        public NamePair2(string name, string value)
        {
            this.Name = name;
            this.Value = value;
        }

        public string Name;
        public string Value;
    }
}
