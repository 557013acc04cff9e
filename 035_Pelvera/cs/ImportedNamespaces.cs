// Namespaces that files of part 035 import and that no file of the first commit declares; nothing of them is
// used by those files. These empty declarations let the imports resolve.
namespace PelveraTaskScheduler
{
}

namespace Pelvera.Windows.Application.DataControls
{
}

namespace Pelvera.Common.TabularSynchronizer.DataAdapter
{
}
