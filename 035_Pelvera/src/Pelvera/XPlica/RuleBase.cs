using System;
using System.Windows.Forms;
using System.Data;

namespace Pelvera.XPlica
{
    /// <summary>
    /// Class contains common operations which are used by Validation Rule and ProcessingRule
    /// </summary>
    public class RuleBase
    {

      
        /// <summary>
        /// Counts non-overlapping and overlapping matches alike, because the search restarts one
        /// character after each hit. For example, "aaa" with "aa" gives 2. The loop makes one pass
        /// per match plus a final pass that finds nothing, and the subtraction removes that final
        /// pass. A null source or keyword throws.
        /// </summary>
        public static int Occurrence(string source, string keyword)
        {
            int iCount = 0;
            // The search starts at -1 so that the first IndexOf begins at position 0.
            int index = -1;
            do
            {
                index = source.IndexOf(keyword, index + 1);
                iCount++;
            }
            while (index != -1);
            // The last iteration always finds nothing yet still increments, so one is taken back.
            // With no match the result is 0.
            iCount -= 1;
            return iCount;
        }
    }
}
