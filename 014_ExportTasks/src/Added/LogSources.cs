// The source name the metadata resolvers give their log entries (missing from the first commit, whose resolvers call it
// ExportOptions.GetMethodInfo; that name is the list handle's, so the calls name this class): the writing method's name.
using System.Runtime.CompilerServices;

namespace App.Resources
{
    internal static class CallerInfo
    {
        internal static string GetMethodInfo([CallerMemberName] string method = "") => method;
    }
}
