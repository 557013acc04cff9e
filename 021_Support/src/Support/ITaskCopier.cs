/*
 * Declares the task-copy and page-serialization contracts, plus two handlers that report a marquee
 * flag and whether cancelling is allowed.
 */
using System.Windows.Forms;

namespace Support
{
    using Pelvera.Windows.Application.Text;
    using Pelvera.Windows.Application.UI;

    public delegate void MarqueeChangedHandler(object sender, bool marquee);

    public delegate void CancelStateChangedHandler(object sender, bool canAllowCancel);

    public interface ITaskCopier
    {
        bool CopyTask(string sourceTaskName, string destinationTaskName, string userName, string password);
    }

    public interface IPageSerializer
    {
        void Serialize(string pageViewName, string fileName);
    }
}
