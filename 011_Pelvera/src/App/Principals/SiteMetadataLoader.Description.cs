namespace App.Principals
{
    /// <summary>
    /// 	The <see cref="SiteMetadataLoader"/> provides the basic properties of the Web, read either through REST or through the client context.
    /// </summary>
    public partial class SiteMetadataLoader
    {
    }
}
