// Names the engine's files import and that hold nothing their bodies use: the aliases Lookup (TaskRunnerCore.CamlCriteriaAndItemInfo),
// ClientErrorLog (.FolderMetadataValues) and FileUtility (.UpdateProcess) are never read, `using Dmxml;` (.Start) and 018's XPlica…12 service namespaces (.Start,
// TaskRunner.Sharepoint.Core) give no name the bodies call, nor does the alias XPathExpression (.CamlCriteriaAndItemInfo).
namespace Pelvera.DMS.AllList.Lookup { }
namespace Pelvera.DMS.ClientErrorLog { }
namespace Pelvera.Common.FileUtility { }
namespace Dmxml { }
namespace Pelvera.XPlica.Exporting.XPlicaWeb12 { }
namespace Pelvera.XPlica.Exporting.XPlicaUser12 { }
namespace Pelvera.XPlica.Exporting.XPlicaAlert12 { }
namespace Pelvera.XPlica.Exporting.XPlica { }
namespace Pelvera.Dockit.AllList.Updating.Model.XPathExpression { }
