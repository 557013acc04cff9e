// The page reader TaskRunnerCore.ExportFolder creates per linked page, and .ExportWeb per web part page under the name FileData (csproj
// alias) with its ReadFile (missing from the first commit): it hands the content of the web's file at that URL, read through the web's own connection (032's SPWeb.GetFile and SPFile.OpenBinary); null when
// the web holds no file there.
using System.IO;
using Pelvera.SharePoint.Remoting;

namespace Pelvera.XPlica.Exporting.UrlCacheManager
{
    public class CachedUrlRequestHandler
    {
        public Stream GetFileContentFromWeb(string url, string fileName, SPWeb web)
        {
            SPFile file = web.GetFile(url);
            return file != null ? file.OpenBinary() : null;
        }

        public Stream ReadFile(string url, string fileName, SPWeb web) => GetFileContentFromWeb(url, fileName, web);
    }
}
