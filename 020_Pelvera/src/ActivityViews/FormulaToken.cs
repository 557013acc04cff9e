/*
 * A plain data holder for one token produced by FormulaTokenizer: its text, the index in the
 * formula where it starts, and its RTBCharacterType kind.
 */
namespace ActivityViews
{
    public class FormulaToken
    {

        /// <summary>
        /// Leaves Text null, Position 0 and Kind at the enum's default; FormulaTokenizer keeps that
        /// default Kind for a name before '(' that isn't in its function list.
        /// </summary>
        public FormulaToken()
        {

        }

        public FormulaToken(string text, int position, RTBCharacterType kind)
        {
            this.text = text;
            this.position = position;
            this.kind = kind;
        }

        private string text;
        public string Text
        {
            get
            {
                return text;
            }

            set
            {
                text = value;
            }
        }

        private int position;
        public int Position
        {
            get
            {
                return position;
            }

            set
            {
                position = value;
            }
        }


        private RTBCharacterType kind;
        public RTBCharacterType Kind
        {
            get
            {
                return kind;
            }

            set
            {
                kind = value;
            }
        }
    }
}
