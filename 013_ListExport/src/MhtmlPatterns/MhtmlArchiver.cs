/*
 * Turns a web page into one MIME message (MHTML) returned as a byte array. MhtmlArchiver fetches
 * the page through an IContentProvider. It then runs each of three ResourcePatterns regexes over
 * the HTML, downloads every referenced URL once, and rewrites the HTML to point at content ids.
 * The rewritten HTML and the downloaded parts become a MailMessage alternate view, which
 * SaveMessage serializes through non-public System.Net.Mail members. HttpContentProvider does the
 * HTTP fetching, file-name detection and relative-URL resolution, and ContentResult carries what
 * it fetched. Fetch failures are logged rather than thrown, so callers get partial or placeholder
 * results.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;

namespace MhtmlPatterns
{
  /// <summary>
  /// Compiled, case-insensitive regexes built once in the static constructor and shared by both
  /// classes below: the first three drive EmbedResources, and FileNamePattern reads a download's
  /// file name from a response header.
  /// </summary>
  public class ResourcePatterns
  {
    /// <summary>
    /// Each of the first three patterns must capture the URL in the group named by bvk(); a pattern
    /// without that group gives an empty Value for every match.
    /// </summary>
    public static readonly Regex SrcPattern;
    public static readonly Regex BackgroundPattern;
    public static readonly Regex LinkPattern;
    /// <summary>
    /// Must define the group named by bvh(), which GetContent reads.
    /// </summary>
    public static readonly Regex FileNamePattern;
    static ResourcePatterns()
    {
      SrcPattern = new Regex(
        a.ExportStrings.bvt(),
        RegexOptions.IgnoreCase | RegexOptions.Compiled);
      BackgroundPattern = new Regex(
        a.ExportStrings.bvu(),
        RegexOptions.IgnoreCase | RegexOptions.Compiled);
      LinkPattern = new Regex(
        a.ExportStrings.bvv(),
        RegexOptions.IgnoreCase | RegexOptions.Compiled);
      FileNamePattern = new Regex(
        a.ExportStrings.bvw(),
        RegexOptions.IgnoreCase | RegexOptions.Compiled);
    }
  }
}
namespace MhtmlExport
{
  public static class MailMessageExtensions
  {
    /// <summary>
    /// Writes the whole MIME message into stream. It builds a non-public writer type from the
    /// System.Net.Mail assembly over the stream, then invokes a non-public MailMessage method with
    /// that writer and two true flags. Both are looked up by name, so a runtime without them makes
    /// GetType, GetConstructor or GetMethod return null and the call throws; GetMHTML catches that.
    /// </summary>
    public static void SaveMessage(this System.Net.Mail.MailMessage message, MemoryStream stream)
    {
      object writer = typeof(System.Net.Mail.SmtpClient).Assembly
        .GetType(a.ExportStrings.bvr())
        .GetConstructor(
          System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance, null,
          new Type[] { typeof(Stream) }, null)
        .Invoke(new object[] { stream });
      typeof(System.Net.Mail.MailMessage)
        .GetMethod(a.ExportStrings.bvs(), System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
        .Invoke(message, System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance, null,
                  new object[] { writer, true, true }, null);
    }
  }

  public class MhtmlArchiver : MhtmlPatterns.IArchiver
  {
    private readonly WebContent.IContentProvider contentProvider;
    public MhtmlArchiver(WebContent.IContentProvider provider)
    {
      this.contentProvider = provider;
    }
    /// <summary>
    /// The steps run in a fixed order: fetch and decode, three EmbedResources passes that edit html
    /// in place, build the view from the final html, attach the collected resources, then
    /// serialize. Any exception is logged, and a one-byte array is returned instead of null or an
    /// empty array.
    /// </summary>
    public byte[] GetMHTML(string url, ExportRequests.RequestManager manager)
    {
      try
      {
        byte[] content =
          contentProvider.GetContent(url, manager).Content;
        // Page bytes are decoded as UTF-8 whatever charset the response declares.
        StringBuilder html = new StringBuilder(
          System.Text.Encoding.UTF8.GetString(content));
        System.Net.Mail.MailMessage message =
          new System.Net.Mail.MailMessage(
            new System.Net.Mail.MailAddress(a.ExportStrings.bvo()),
            new System.Net.Mail.MailAddress(a.ExportStrings.bvo()));
        // resources and resourceMap are shared across all three passes, so a URL matched by more
        // than one pattern is fetched and attached once.
        System.Collections.Generic.List<System.Net.Mail.LinkedResource>
          resources =
          new System.Collections.Generic.List<System.Net.Mail.LinkedResource>();
        System.Collections.Generic.Dictionary<string, string> resourceMap =
          new System.Collections.Generic.Dictionary<string, string>();
        EmbedResources(
          resources,
          resourceMap,
          url,
          html,
          MhtmlPatterns.ResourcePatterns.SrcPattern,
          manager);
        EmbedResources(
          resources,
          resourceMap,
          url,
          html,
          MhtmlPatterns.ResourcePatterns.BackgroundPattern,
          manager);
        EmbedResources(
          resources,
          resourceMap,
          url,
          html,
          MhtmlPatterns.ResourcePatterns.LinkPattern,
          manager);
        // Built only after every pass, because html.ToString() here must already hold all
        // content-id rewrites.
        System.Net.Mail.AlternateView htmlView =
          System.Net.Mail.AlternateView.CreateAlternateViewFromString(
          html.ToString(),
          new System.Net.Mime.ContentType(a.ExportStrings.bvp()));
        htmlView.TransferEncoding =
          System.Net.Mime.TransferEncoding.SevenBit;
        foreach (System.Net.Mail.LinkedResource resource
        in resources)
          htmlView.LinkedResources.Add(resource);
        message.AlternateViews.Add(htmlView);
        // Serializes into memory, then copies the stream from position 0 into an array of exactly
        // its length.
        using (System.IO.MemoryStream stream =
          new System.IO.MemoryStream())
        {
          message.SaveMessage(stream);
          content = new byte[stream.Length];
          int bytesRead = 0;
          stream.Position = 0;
          while (bytesRead < stream.Length)
            bytesRead +=
              stream.Read(
                content, 0, (int)stream.Length - bytesRead);
        }
        return content;
      }
      catch (System.Exception ex)
      {
        Logging.ExportLogger.GetLogger()
          .WriteToLog(
            a.ExportStrings.Я(),
            a.ExportStrings.bvm(),
            a.ExportStrings.bvq(),
            ex.Message,
            url);
      }
      // Reached only after a logged failure; callers then see a single zero byte.
      return new byte[1];
    }
    /// <summary>
    /// Matches the pattern against a snapshot of html taken before any rewriting. Each distinct
    /// absolute URL is fetched once and stored as a Base64 LinkedResource with a fresh GUID content
    /// id. The raw reference text is then replaced throughout html with bvl() plus that id.
    /// </summary>
    private void EmbedResources(
      System.Collections.Generic.List<System.Net.Mail.LinkedResource> resources,
      System.Collections.Generic.Dictionary<string, string> resourceMap,
      string baseUrl,
      StringBuilder html,
      Regex pattern,
      ExportRequests.RequestManager manager
      )
    {
      foreach (System.Text.RegularExpressions.Match match in pattern.Matches(html.ToString()))
      {
        string resourceUrl =
          match.Groups[a.ExportStrings.bvk()].Value;
        string absoluteUrl =
          contentProvider.GetAbsoluteUrl(baseUrl, resourceUrl);
        // resourceMap keys dedupe by absolute URL. For example, two tags that reference the same
        // relative image resolve to one key, so the second match is skipped; the first Replace has
        // already rewritten every copy of that text.
        if (!resourceMap.ContainsKey(absoluteUrl))
        {
          try
          {
            string contentId =
                            Guid.NewGuid().ToString();
            WebContent.ContentResult result =
              contentProvider.GetContent(absoluteUrl, manager);
            // HttpContentProvider's GetContent returns null Content and ContentType on failure, so
            // these constructors throw ArgumentNullException and the catch below logs it.
            System.Net.Mail.LinkedResource linkedResource =
              new System.Net.Mail.LinkedResource(
                new MemoryStream(result.Content),
                new System.Net.Mime.ContentType(result.ContentType))
              {
                ContentId = contentId,
                TransferEncoding = System.Net.Mime.TransferEncoding.Base64
              };
            resources.Add(linkedResource);
            html.Replace(
              resourceUrl,
              a.ExportStrings.bvl() + contentId);
            resourceMap.Add(
              absoluteUrl,
              result.FileName);
          }
          catch (System.Exception ex)
          {
            // A failed URL is not added to resourceMap, so a later match of the same URL tries the
            // download again.
            Logging.ExportLogger.GetLogger()
              .WriteToLog(
                a.ExportStrings.Я(),
                a.ExportStrings.bvm(),
                a.ExportStrings.bvn(),
                ex.Message,
                resourceUrl);
          }
        }
      }
    }
  }
}
namespace WebContent
{
  /// <summary>
  /// Fetches URLs with HttpWebRequest, using credentials from the RequestManager, and resolves
  /// relative references for EmbedResources.
  /// </summary>
  public class HttpContentProvider : IContentProvider
  {
    /// <summary>
    /// Errors are logged and the partly filled result is returned, so Content, ContentType and
    /// FileName may be null. This includes the WebException that GetResponse raises for error
    /// statuses.
    /// </summary>
    public ContentResult GetContent(string url, ExportRequests.RequestManager requestManager)
    {
      ContentResult result = new ContentResult();
      try
      {
        HttpWebRequest httpWebRequest =
          (HttpWebRequest)WebRequest.Create(url);
        httpWebRequest.Credentials =
          requestManager.GetCredentials();
        httpWebRequest.ServicePoint.Expect100Continue = false;
        httpWebRequest.Proxy.Credentials =
          CredentialCache.DefaultNetworkCredentials;
        // Every request setting must come before GetResponse, which sends the request.
        requestManager.AssociateCredentialConfiguration(httpWebRequest);
        System.Net.HttpWebResponse httpWebResponse =
          (HttpWebResponse)httpWebRequest.GetResponse();
        // The body is read when a positive length is declared or the status is OK; an OK response
        // of unknown length reports -1 and still qualifies.
        if (httpWebResponse.ContentLength > 0 ||
          httpWebResponse.StatusCode == HttpStatusCode.OK)
        {
          using (MemoryStream memStream = new MemoryStream())
          {
            using (BinaryReader reader = new BinaryReader(httpWebResponse.GetResponseStream()))
            {
              // Reads 1024-byte chunks until Read returns 0 at end of stream; the final
              // zero-length Write adds nothing.
              byte[] data = new byte[1024];
              int bytesRead = 0;
              do
              {
                bytesRead = reader.Read(data, 0, data.Length);
                memStream.Write(data, 0, bytesRead);
              } while (bytesRead > 0);
            }
            memStream.Position = 0;
            result.Content = new Byte[memStream.Length];
            int totalRead = 0;
            while (totalRead < memStream.Length)
              totalRead += memStream.Read(
                  result.Content,
                  totalRead,
                  (int)memStream.Length - totalRead);
          }
          result.Url = url;
          result.ContentType = httpWebResponse.ContentType;
          string disposition =
            httpWebResponse.Headers[a.ExportStrings.bvg()];
          if (!string.IsNullOrEmpty(disposition))
          {
            Regex regex =
              MhtmlPatterns.ResourcePatterns.FileNamePattern;
            System.Text.RegularExpressions.Match match =
              regex.Match(disposition);
            if (match.Success)
            {
              result.FileName =
                match.Groups[a.ExportStrings.bvh()].Value;
            }
          }
          if (string.IsNullOrEmpty(result.FileName))
          {
            Uri uri =
              new Uri(url);
            result.FileName =
              Path.GetFileName(uri.AbsolutePath);
          }
        }
      }
      catch (System.Exception ex)
      {
        Logging.ExportLogger.GetLogger()
          .WriteToLog(
            a.ExportStrings.Я(),
            a.ExportStrings.bvi(),
            a.ExportStrings.bvj(),
            ex.Message,
            url);
      }
      return result;
    }
    /// <summary>
    /// Returns url unchanged when it starts with the bvf() prefix, compared case-insensitively.
    /// Otherwise it joins the base's scheme, host and port with the base path's directory and url.
    /// </summary>
    public string GetAbsoluteUrl(
      string baseUrl,
      string url)
    {
      if (url.StartsWith(
        a.ExportStrings.bvf(),
        StringComparison.InvariantCultureIgnoreCase))
        return url;
      Uri baseUri =
        new Uri(baseUrl);
      // Cuts the base AbsolutePath before the last occurrence of the ј() string; if that string is
      // absent, LastIndexOf returns -1 and Substring throws ArgumentOutOfRangeException.
      string basePath =
        baseUri.AbsolutePath.Substring(
          0,
          baseUri.AbsolutePath.LastIndexOf(
            a.ExportStrings.ј()));
      return baseUri.GetLeftPart(UriPartial.Authority) +
        Path.Combine(
          basePath,
          url);
    }
  }
  /// <summary>
  /// Result of one fetch; Content stays null if the fetch failed or the body was not read.
  /// </summary>
  public class ContentResult
  {
    public string Url { get; set; }
    public string FileName { get; set; }
    public string ContentType { get; set; }
    public Byte[] Content { get; set; }
  }
}
