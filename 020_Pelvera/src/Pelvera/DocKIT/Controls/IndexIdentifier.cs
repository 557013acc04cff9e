using System;
using System.Collections.Generic;

namespace Pelvera.DocKIT.Controls
{
   /// <summary>
   /// Records the zero-based character positions of '(' and ')' in a string, kept as two separate
   /// ascending lists.
   /// </summary>
   public class IndexIdentifier
   {


       #region PrivateMembers_IndexIdentifier

       private List<int> _OpenbraceIndexList;
       private List<int> _ClosebraceIndexList; 

       #endregion



       #region FunctionMembers_IndexIdentifier

       /// <summary>
       /// This function fetches the Index of occurance of ( and ) in the given text. the indexes are returned via public family members.
       /// </summary>
       /// <param name="text">string to find index </param>
       public void Braceindex(String text)
       {
           // Fresh lists on every call, so indexes from an earlier text never carry over; an empty
           // text leaves both lists empty.
           _OpenbraceIndexList = new List<int>();
           _ClosebraceIndexList = new List<int>();

           int i = 0;
               foreach (char chars in text)             
               {
                   if (chars.Equals('('))
                   {
                      
                       _OpenbraceIndexList.Add(i);
                   }

                   if (chars.Equals(')'))
                   {
                       _ClosebraceIndexList.Add(i);
                   }


                   // Position counter; "a(b)" gives open [1] and close [3].
                   i++;

               }
       } 
       #endregion

        #region Properties


       public List<int> OpenbraceindexList
       {
           get { return _OpenbraceIndexList; }
           set { _OpenbraceIndexList = value; }
       }
        
      public List<int> ClosebraceindexList
       {
           get { return _ClosebraceIndexList; }
           set { _ClosebraceIndexList = value; }
       }

        #endregion
    }
}
