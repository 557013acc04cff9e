namespace ActivityViews
{
    /// <summary>
    /// A run of text given by its start position and length, as the formula editor inserts and selects text.
    /// </summary>
    public struct TextSpan
    {
        public TextSpan(int start, int length)
        {
            Start = start;
            Length = length;
        }

        public int Start { get; }

        public int Length { get; }
    }
}
