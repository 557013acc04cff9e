/*
 * Checks at run time whether the platform's package URI helper can resolve a part URI against
 * another, and keeps the result in static flags read through properties. ValidatePartUris sets the
 * flag and logs any failure.
 */
using System;
using System.IO.Packaging;
using Pelvera.Windows.Application.Logging;

namespace Encryption
{
  public static class PreRunChecks
  {
    private static bool isInitialized;

    private static bool isReady;

    private static bool isUriValid;

    /// <summary>
    /// Checks whether package part URIs can be resolved and records the result.
    /// </summary>
    public static void ValidatePartUris()
    {
      // Cleared first so that a failed or repeated check never leaves an earlier true result in
      // place.
      isUriValid = false;
      try
      {
        PackUriHelper.ResolvePartUri(new Uri(global::Export.Data.ImportMessages.bow(), global::System.UriKind.Relative), new Uri(global::Export.Data.ImportMessages.cxz(), global::System.UriKind.Relative));
        // Reached only when ResolvePartUri returned without throwing.
        isUriValid = true;
      }
      catch (global::System.Exception ex)
      {
        // The exception is logged and not rethrown, so callers learn of the failure only through
        // IsUriValid being false.
        ErrorLog.ActiveErrorLogWriter.WriteToLog(global::Export.Data.ImportMessages.cox(), global::Export.Data.ImportMessages.coy(), new [] { ex.Message, global::Export.Data.ImportMessages.coz() });
      }
    }

    public static bool IsInitialized
    {
      get
      {
        return isInitialized;
      }
    }

    public static bool IsReady
    {
      get
      {
        return isReady;
      }
    }

    public static bool IsUriValid
    {
      get
      {
        return isUriValid;
      }
    }

    static PreRunChecks()
    {
    }
  }
}
