// The Windows credential store under the name that the profile and credential managers of 015 and 027 call
// (Pelvera.Windows.Management.StoredCredential), and 039's profile manager too, written from its callers: the stored logon profiles are kept by
// Pelvera.DMS.ProfileManagerBase, to which it hands on. One copy for both parts (each had written its own).
namespace Pelvera.Windows.Management
{
    /// <summary>The kind of a stored credential, under the names its callers use.</summary>
    public enum StoredCredentialType
    {
        Generic,
        DomainPassword,
        Enterprise,
        /// <summary>015's name for <see cref="Generic"/>.</summary>
        GenericCredential = Generic,
        /// <summary>039's name for a user name and password.</summary>
        UsernamePassword,
        /// <summary>022's run-as dialog's name for the run-as account (027's twin, RunAsDialog, asks for Enterprise).</summary>
        Credential = Enterprise
    }

    /// <summary>Stored logon credentials, kept by their name in the profiles' store.</summary>
    public static class StoredCredential
    {
        /// <summary>Whether a profile of the name is stored.</summary>
        public static bool Exists(string name, StoredCredentialType type)
        {
            return Pelvera.DMS.ProfileManagerBase.IsProfileExists(name);
        }

        /// <summary>Removes the stored profile of the name.</summary>
        public static bool Delete(string name, StoredCredentialType type)
        {
            return Pelvera.DMS.ProfileManagerBase.RemoveProfile(name);
        }
    }
}
