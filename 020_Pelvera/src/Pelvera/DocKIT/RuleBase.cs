using System;
using System.Web;
using System.Xml.Serialization;

namespace Pelvera.DocKIT
{
    /// <summary>
    /// Supports the operation of different criteria used while identifying the documents.
    /// </summary>
    public class RuleBase
    {
        #region Functions

        /// <summary>
        /// Counts the matches of keyword in source, and the matches may overlap: "aaa" with "aa"
        /// gives 2.
        /// </summary>
        public static int Occurrence(string source, string keyword)
        {
            int count = 0;

            int start = -1;

            do
            {
                // Uses culture-sensitive comparison; the loop runs once more after the last match,
                // which is why count is decreased below.
                start = source.IndexOf(keyword, start + 1);
                count++;
            }
            while (-1 != start);

            count--;
            return count;
        }

        #endregion
    }
}
