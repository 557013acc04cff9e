using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using System.Xml;
using Microsoft.SharePoint.Client.StandIn;
using Xunit;

namespace ServerServices.Tests
{
    /// <summary>
    /// Starts the stand-in ASP.NET host (stubs/ServiceHost) over a fresh site store, with the site
    /// http://127.0.0.1/sites/test, and stops it at the end.
    /// </summary>
    public sealed class HostedServices : IDisposable
    {
        private readonly Process _host;
        public readonly string Root;
        public readonly int Port;

        public HostedServices()
        {
            Root = Path.Combine(Path.GetTempPath(), "server-services-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Root);
            Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Root);
            SiteStore.EnsureWeb("http://127.0.0.1/sites/test", "Test", "TEST\\admin");

            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            Port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();

            var dir = typeof(HostedServices).Assembly.GetCustomAttributes<AssemblyMetadataAttribute>().First(a => a.Key == "ServiceHostDir").Value;
            var start = new ProcessStartInfo("mono", "\"" + Path.Combine(dir, "Pelvera.ServiceHost.exe") + "\" --port " + Port + " --parent " + Process.GetCurrentProcess().Id)
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                RedirectStandardError = true,
                WorkingDirectory = dir
            };
            start.EnvironmentVariables["SP_STANDIN_ROOT"] = Root;
            _host = Process.Start(start);
            var ready = _host.StandardOutput.ReadLine();
            if (ready == null || !ready.StartsWith("Listening")) throw new InvalidOperationException("The service host did not start: " + _host.StandardError.ReadToEnd());
            _host.ErrorDataReceived += (s, e) => { };
            _host.BeginErrorReadLine();
        }

        public string SiteUrl { get { return "http://127.0.0.1:" + Port + "/sites/test"; } }

        public T Service<T>(string app) where T : System.Web.Services.Protocols.SoapHttpClientProtocol, new()
        {
            return new T { Url = SiteUrl + "/_vti_bin/" + app + "/SPMetadataUpdaterService.asmx", Timeout = 120000 };
        }

        public void Dispose()
        {
            try { if (!_host.HasExited) _host.Kill(); } catch { }
            try { Directory.Delete(Root, true); } catch { }
        }
    }

    [CollectionDefinition("hosted")]
    public class HostedCollection : ICollectionFixture<HostedServices> { }

    /// <summary>How the engines build the SOAP headers (SharePointListClient, TermSetEnumerator).</summary>
    internal static class ClientHeaders
    {
        /// <summary>
        /// The parity encryption of the clients (PasswordEncryption.Encrypt / AesEncryptor.Encrypt): Base64 of the
        /// text's UTF-16 big-endian bytes, which the services read back with their ConvertEndianToNormal / ReverseEncHash.
        /// </summary>
        internal static string Encrypt(string parity)
        {
            return Convert.ToBase64String(Encoding.BigEndianUnicode.GetBytes(parity));
        }

        /// <summary>The request token of SharePointListClient.GenerateRequestToken: the update type at a random position.</summary>
        internal static string RequestToken(int updateType)
        {
            byte[] tokenBytes = new byte[10];
            int valueIndex;
            using (RandomNumberGenerator random = new RNGCryptoServiceProvider())
            {
                random.GetBytes(tokenBytes);
                byte[] position = new byte[1];
                random.GetBytes(position);
                valueIndex = 3 + position[0] % 7;
            }
            tokenBytes[2] = (byte)valueIndex;
            tokenBytes[valueIndex] = (byte)updateType;
            return XmlConvert.EncodeName(Encoding.ASCII.GetString(tokenBytes));
        }

        /// <summary>Verify with the 2007 service's version and parity, then the updater header for an update type.</summary>
        internal static void Connect(XPlicaService service, int updateType)
        {
            service.SPServiceHeaderValue = new SPServiceHeader { ServiceParity = Encrypt("FetcherParity"), ServiceVersion = "VersionNumber" };
            Assert.True(service.Verify());
            service.SPMetadataUpdaterHeaderValue = new SPMetadataUpdaterHeader
            {
                ServiceTicket = service.SPServiceHeaderValue.ServiceTicket,
                RequestToken = RequestToken(updateType),
                RequestParity = Encrypt("RequestParity")
            };
        }
    }
}
