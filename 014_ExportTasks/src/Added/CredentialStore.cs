// The engine's stored-credential look-up (ExportTasks.CredentialStore, missing from the first commit): the program's
// profile store (Pelvera.DMS.ProfileManagerBase) under the name the engine calls it by. A scheduled run with saved
// credentials signs in with the profile of the task's user.
using System.Net;

namespace ExportTasks
{
    internal static class CredentialStore
    {
        internal static ICredentials GetCredentials(string profileName) => Pelvera.DMS.ProfileManagerBase.GetNetworkCredential(profileName);
    }
}
