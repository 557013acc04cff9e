/*
 * Holds one immutable record of a source item and its destination counterpart: names, versions,
 * the destination URL, a file size kept as text, a status, remarks and an integer result. All
 * values are fixed once by the constructor and read back through get-only properties, so no caller
 * can change an instance after it is built.
 */
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
  public class ActionVersionDetails
  {
    /// <summary>
    /// These initial values are never observed, since the only constructor assigns every field.
    /// </summary>
    private string _destinationURL = string.Empty;
    private string _sourceName = string.Empty;
    private string _destinationName = string.Empty;
    private string _sourceVersion = string.Empty;
    private string _destinationVersion = string.Empty;
    private string _fileSize = string.Empty;
    private string _status = string.Empty;
    private string _remarks = string.Empty;
    private int _result = 0;

    /// <summary>
    /// Stores each argument as given with no checks, so passing null makes the matching property
    /// return null rather than an empty string.
    /// </summary>
    public ActionVersionDetails(string destinationUrl, string sourceName, string destinationName, string sourceVersion, string destinationVersion, string fileSize, string status, string remarks, int result)
    {
      this._destinationURL = destinationUrl;
      this._sourceName = sourceName;
      this._destinationName = destinationName;
      this._sourceVersion = sourceVersion;
      this._destinationVersion = destinationVersion;
      this._fileSize = fileSize;
      this._status = status;
      this._remarks = remarks;
      this._result = result;
    }

    public string DestinationURL
    {
      get
      {
        return this._destinationURL;
      }
    }

    public string SourceName
    {
      get
      {
        return this._sourceName;
      }
    }

    public string DestinationName
    {
      get
      {
        return this._destinationName;
      }
    }

    public string SourceVersion
    {
      get
      {
        return this._sourceVersion;
      }
    }

    public string DestinationVersion
    {
      get
      {
        return this._destinationVersion;
      }
    }

    public string FileSize
    {
      get
      {
        return this._fileSize;
      }
    }

    public string Status
    {
      get
      {
        return this._status;
      }
    }

    public string Remarks
    {
      get
      {
        return this._remarks;
      }
    }

    public int Result
    {
      get
      {
        return this._result;
      }
    }
  }
}
