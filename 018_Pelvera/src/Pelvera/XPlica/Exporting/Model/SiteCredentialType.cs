/*
 * The six ways a site's credentials can be supplied, from the current context to blank.
 */
namespace Pelvera.XPlica.Exporting.Model
{
    public enum SiteCredentialType
    {
        UseCurrentContext,
        UseStoredProfile,
        UseCredential,
        UseInherited,
        UseFederated,
        BlankCredential
    }
}
