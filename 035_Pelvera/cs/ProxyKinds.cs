namespace Pelvera.XPlica
{
    /// <summary>
    /// How <see cref="HttpProxySettings"/> reaches the network: no proxy, the browser's proxy, or the given address.
    /// </summary>
    public enum ProxyKind
    {
        UseBrowserSettings,
        NoProxy,
        UseCustom,
        NotUsed,
        IE,
        Manual,
        DoNotUseProxy
    }

    /// <summary>
    /// Which credentials <see cref="HttpProxySettings"/> gives the proxy.
    /// </summary>
    public enum ProxyCredentialKind
    {
        UseDefaultCredential,
        UseProfile,
        UseDefaultCredentials,
        UseDefaultNetworkCredentialCache,
        UseSpecificCredentials
    }
}
