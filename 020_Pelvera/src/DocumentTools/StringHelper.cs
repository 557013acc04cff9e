using System;

namespace DocumentTools
{
    public class StringHelper
    {
        /// <summary>
        /// Counts overlapping matches, because the search resumes one character after the last hit:
        /// "aaa" with "aa" gives 2.
        /// </summary>
        public static int CountOccurrences(string strLine, string substring)
        {
            int count = 0, pos = -1;
            do
            {
                pos = strLine.IndexOf(substring, pos + 1);
                count++;
            } while (pos != -1);
            // The loop also counts the final miss (-1), so one is taken off.
            count--;
            return count;
        }
    }
}
