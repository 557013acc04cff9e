// ProductSettings imports Pelvera.Windows.Management, a namespace that no file of the first commit declares
// and from which ProductSettings uses nothing; this empty declaration lets the import resolve.
namespace Pelvera.Windows.Management
{
}
