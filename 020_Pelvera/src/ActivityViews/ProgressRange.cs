/*
 * Holds a start and end index plus optional Label, Description and Note text for one range; the
 * two-argument constructor leaves those three strings null.
 */
namespace ActivityViews
{
    public class ProgressRange
    {
        public int StartIndex;
        public int EndIndex;
        public string Label;
        public string Description;
        public string Note;

        /// <summary>
        /// Arguments map by position: the first goes to StartIndex and the second to EndIndex.
        /// </summary>
        public ProgressRange(int IsProcessed, int ProgressValue)
        {
            StartIndex = IsProcessed;
            EndIndex = ProgressValue ;
        }

        public ProgressRange(int IsProcessed, int ProgressValue, string TaskStatus, string SrcCheckInDetail, string DestCheckInDetail)
        {
            StartIndex = IsProcessed;
            EndIndex = ProgressValue;
            Label = TaskStatus;
            Description = SrcCheckInDetail;
            Note = DestCheckInDetail;
        }
    }
}
