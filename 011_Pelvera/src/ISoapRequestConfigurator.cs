/// <summary>
/// Applies request settings and cookies to SOAP client protocols or plain web requests.
/// </summary>
public interface ISoapRequestConfigurator
{
    void Configure(System.Web.Services.Protocols.SoapHttpClientProtocol protocol);

    void Configure(System.Net.WebRequest request);

    void SetCookies(System.Web.Services.Protocols.SoapHttpClientProtocol protocol);
}
