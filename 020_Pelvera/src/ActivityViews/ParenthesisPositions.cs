/*
 * Records the zero-based index of every '(' and ')' character in a string into two ascending
 * lists, with no pairing and no escape handling.
 */
using System.Collections.Generic;

using Pelvera.Windows.Application.Logging;

namespace ActivityViews
{
    #region RegExParseState

    public class ParenthesisPositions
    {
        #region Public Methods

        /// <summary>
        /// Each call replaces both lists, so results from an earlier pattern are dropped; for
        /// "(a)(b)" OpenPositions becomes [0, 3] and ClosePositions becomes [2, 5].
        /// </summary>
        public void FindPositions(string pattern)
        {
            openPositions = new List<int>();
            closePositions = new List<int>();

            int iLoop = 0;
            foreach (char c in pattern)
            {
                if (c == '(')
                {
                    openPositions.Add(iLoop);
                }

                if (c == ')')
                {
                    closePositions.Add(iLoop);
                }

                iLoop++;
            }
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// Null until FindPositions has run or a list is assigned.
        /// </summary>
        public List<int> OpenPositions
        {
            get { return openPositions; }
            set { openPositions = value; }
        }

        public List<int> ClosePositions
        {
            get { return closePositions; }
            set { closePositions = value; }
        }
        #endregion

        #region Private Members

        private List<int> openPositions;
        private List<int> closePositions;

        #endregion
    }

    #endregion
}
