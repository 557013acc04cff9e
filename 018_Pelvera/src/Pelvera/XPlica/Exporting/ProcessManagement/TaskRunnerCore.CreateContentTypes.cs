/*
 * Copies SharePoint content types with their parent chains from a source to a destination, and
 * links one chosen content type to the destination list, recording each outcome in the runner's
 * shared action fields. The two hierarchy methods share their logic and differ only in reading the
 * destination version from the list or from the web. For an SP2010 destination they convert each
 * content type into a ContentTypeDetails and hand the batch to _x64updater. For SP2013 and
 * SPOnline2013 they pass the whole collection to the destination web. Each outcome is reported by
 * setting _actionResult, _actionStatus, _actionRemarks and related fields and then calling
 * TrackImportProcess; a failure also clears _canProceedItemMigration.
 */
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
  using System;
  using System.Xml;
  using System.Linq;
  using System.Text;
  using System.Windows.Forms;
  using System.Security.Permissions;
  using System.Collections.Generic;
  using Microsoft.SharePoint.Client;
  using Pelvera.DMS;
  using Pelvera.XPlica;
  using Pelvera.Windows.UI;
  using Pelvera.Windows.Application;
  using Pelvera.Windows.Application.Logging;
  using Pelvera.SharePoint.Remoting;
  using Pelvera.XPlica.Exporting.SOM;
  using Pelvera.XPlica.Exporting.UserExtensions;
  using Pelvera.XPlica.Exporting.XPlicaListManagement12;
  using Pelvera.XPlica.Exporting.XPlicaListManagement15;
  using Pelvera.XPlica.Exporting.XPlicaListManagement16;
  using Pelvera.XPlica.Exporting.XPlicaListManagement;

  public partial class TaskRunnerCore : TaskRunnerBase, Pelvera.DMS.ITaskRunner
  {
    #region Methods

    /// <summary>
    /// Creates every content type in contentTypeCollection on the destination, using the
    /// destination list's version to choose the creation route; sourceContentType supplies only the
    /// name used in UI text, logs and the tracked status.
    /// </summary>
    private void CreateContentTypeWithHierarchy(List<SPContentType> contentTypeCollection, SPContentType sourceContentType)
    {
      // Nothing at all happens, not even a log entry, unless the source list's version family
      // compares greater than zero.
      if (_sourceList.VersionFamily() > 0)
      {
        // Either condition opens the migration path, so reaching the SP2010 case below implies
        // _x64updater is non-null and reports CanUpdateSystemMetadata, because an SP2010
        // destination fails the second test.
        if ((this._x64updater != null && this._x64updater.CanUpdateSystemMetadata) || _destinationList.VersionFamily() > SPVersionFamily.SP2010)
        {
          // The action name is built from the source content type's name between two fixed pieces
          // and is shown through UpdateRunnerUI before any work starts.
          this._actionName = SPDMS_XPlicaListManagement15.i._Contenttype + sourceContentType.Name + SPDMS_XPlicaListManagement15.i._MigratingStatus;
          this.UpdateRunnerUI(this._actionName, _index, TaskRunnerCore.UIUpdateState.Migration);

          ErrorLog.ActiveErrorLogWriter.WriteToLog(SPDMS_XPlicaListManagement15.i._CONTENTYPEEXPORT, SPDMS_XPlicaListManagement15.i._CONTENTTYPEDETAIL, SPDMS_XPlicaListManagement15.i._CONTENTTYPENAMEKEY, sourceContentType.Name, sourceContentType.RawScopeWebURL, sourceContentType.RawGroup, sourceContentType.RawDescription);
          // Destination versions other than SP2010, SP2013 and SPOnline2013 match no case, so only
          // the two log calls around this switch run for them.
          switch (_destinationList.VersionFamily())
          {
            case SPVersionFamily.SP2010:
              // Collects one ContentTypeDetails per source content type, so the whole set reaches
              // the updater in a single CreateContentType call.
              List<ContentTypeDetails> contentTypeCollector = new List<ContentTypeDetails>();
              foreach (var item in contentTypeCollection)
              {
                // Each item has its own try, so an exception while reading one content type is
                // logged and the loop moves on; that item is simply left out of the batch.
                try
                {
                  ErrorLog.ActiveErrorLogWriter.WriteToLog(SPDMS_XPlicaListManagement15.i._CONTENTYPEEXPORT, SPDMS_XPlicaListManagement15.i._CONTENTTYPEDETAIL, SPDMS_XPlicaListManagement15.i._CONTENTTYPEITEMPROCESS, item.Name, item.RawScopeWebURL, item.RawGroup, item.RawDescription);
                  ContentTypeDetails contentType = new ContentTypeDetails();
                  contentType.Name = item.Name;
                  // A content type without a parent gets a null Parent, while a missing
                  // description becomes an empty string rather than null.
                  if (item.GetParent() != null)
                  {
                    contentType.Parent = item.GetParent().Name;
                  }
                  else
                  {
                    contentType.Parent = null;
                  }
                  if (item.Description != null)
                  {
                    contentType.Description = item.Description;
                  }
                  else
                  {
                    contentType.Description = string.Empty;
                  }
                  contentType.Group = item.Group;
                  List<string> fieldNames = new List<string>();
                  // Field names are read from the raw field-link XML: the element under the
                  // configured key is looked up, and each child carrying the configured name
                  // attribute adds that attribute's value. Children without the attribute are
                  // skipped, and a missing element leaves the array empty.
                  XmlElement xfieldNames = item.RawFieldLinks[SPDMS_XPlicaListManagement15.i._Systemids];
                  if (xfieldNames != null)
                  {
                    foreach (XmlElement fields in xfieldNames)
                    {
                      if (fields.HasAttribute(SPDMS_XPlicaListManagement15.i._Nameids))
                      {
                        fieldNames.Add(fields.Attributes[SPDMS_XPlicaListManagement15.i._Nameids].Value);
                      }
                    }
                  }
                  contentType.fieldNames = fieldNames.ToArray();
                  contentTypeCollector.Add(contentType);
                }
                catch (System.Exception  Ex)
                {
                  // Only the exception message is logged, which is why the loop can continue with
                  // the next item.
                  ErrorLog.ActiveErrorLogWriter.WriteToLog(SPDMS_XPlicaListManagement15.i._CONTENTYPEEXPORT, SPDMS_XPlicaListManagement15.i._CONTENTTYPEDETAIL, SPDMS_XPlicaListManagement15.i._CONTENTTYPEEXCEPTION, Ex.Message);
                }
              }
              // An empty batch, for example when every item threw, skips the updater call
              // entirely.
              if (contentTypeCollector != null && contentTypeCollector.Count > 0)
              {
                // The updater returns a sequence of error strings; a null or empty result counts
                // as full success and nothing further is logged or tracked in this case.
                var errorSetsCT = _x64updater.CreateContentType(contentTypeCollector.ToArray());
                if (errorSetsCT != null && errorSetsCT.Count() > 0)
                {
                  // Errors are joined one per line, so two errors "a" and "b" are logged as "a",
                  // newline, "b", newline, in a single entry. This case never touches
                  // _actionResult or calls TrackImportProcess.
                  StringBuilder sbError = new StringBuilder();
                  foreach (var item in errorSetsCT)
                  {
                    sbError.AppendLine(item);
                  }
                  ErrorLog.ActiveErrorLogWriter.WriteToLog(SPDMS_XPlicaListManagement15.i._CONTENTTYPEADDED, SPDMS_XPlicaListManagement15.i._CONTENTTYPEDETAIL, SPDMS_XPlicaListManagement15.i._CONTENTTYPEFAILED, sbError.ToString());
                }
              }
              break;
            case SPVersionFamily.SP2013:
            case SPVersionFamily.SPOnline2013:
              // An empty collection skips creation and tracking, leaving the action fields
              // unchanged.
              if (contentTypeCollection.Count > 0)
              {
                string errorMessage = string.Empty;
                // Any non-empty return string is treated as failure text, while errorMessage
                // collects remarks that are reported even on success.
                string updateStatus = _destinationWeb.CreateContentTypeHierarchy(contentTypeCollection,ref errorMessage);
                if (updateStatus != null && updateStatus != string.Empty)
                {
                  // On failure the fields are filled in before TrackImportProcess reads them, and
                  // item migration is blocked.
                  this._actionResult = -1;
                  this._actionSourceItemName = sourceContentType.Name; 
                  this._actionSourceFileVersion = string.Empty;
                  this._actionDestinationItemName = string.Empty;
                  this._actionDestinationFileVersion = string.Empty;
                  this._actionStatus = SPDMS_XPlicaListManagement15.i._ContenttypeHierarchy + sourceContentType.Name + SPDMS_XPlicaListManagement15.i._FailedStatus;
                  this._actionRemarks = updateStatus;
                  this._canProceedItemMigration = false;
                  this.TrackImportProcess();
                  // The reverting remarks are assigned only after the failure has been tracked.
                  this._remarksBehindReverting = updateStatus;
                }
                else
                {
                  this._actionResult = 1;
                  this._actionSourceItemName = sourceContentType.Name; 
                  this._actionStatus = SPDMS_XPlicaListManagement15.i._ContenttypeHierarchy + sourceContentType.Name + SPDMS_XPlicaListManagement15.i._CompletedStatus;
                  // Leading commas are stripped from the collected remarks, so ",ColA,ColB"
                  // becomes "ColA,ColB".
                  this._actionRemarks = errorMessage.TrimStart(',');
                  this.TrackImportProcess();
                }
              }
              break;
          }
          // Logs whatever _actionSourceItemName holds at this point; among these branches, only
          // the SP2013 and SPOnline2013 case sets it.
          ErrorLog.ActiveErrorLogWriter.WriteToLog(SPDMS_XPlicaListManagement15.i._CONTENTTYPEADDED, SPDMS_XPlicaListManagement15.i._CONTENTYPEEXPORTFINISH, _actionSourceItemName);
          return;
        }
        else
        {
          // This branch reads the source web's version even though the method otherwise works from
          // the source list.
          if (_sourceWeb.VersionFamily() == SPVersionFamily.SP2010)
          {
            this._actionResult = -1;
            this._actionSourceItemName = string.Empty;
            this._actionSourceFileVersion = string.Empty;
            this._actionDestinationItemName = string.Empty;
            this._actionDestinationFileVersion = string.Empty;
            this._actionStatus = SPDMS_XPlicaListManagement15.i._MetadataHierarchy;

            // The failure fields are always set for an SP2010 source, but they are tracked and
            // item migration is blocked only when the destination list is also SP2010.
            if (_destinationList.VersionFamily() == SPVersionFamily.SP2010)
            {
              this._canProceedItemMigration = false;
              this._actionRemarks = SPDMS_XPlicaListManagement15.i._NoHierarchyAvailable;
              this._remarksBehindReverting = SPDMS_XPlicaListManagement15.i._NoHierarchyAvailable;
              this.TrackImportProcess();
            }
          }
        }
      }
    }

    /// <summary>
    /// Same flow as CreateContentTypeWithHierarchy, except that the source and destination versions
    /// come from the webs rather than the lists. It also uses its own log keys, and its log calls
    /// pass description and group in swapped order.
    /// </summary>
    private void CreateWebContentTypeWithHierarchy(List<SPContentType> contentTypeCollection, SPContentType sourceContentType)
    {
      if (_sourceWeb.VersionFamily() > 0)
      {
        if ((this._x64updater != null && this._x64updater.CanUpdateSystemMetadata) || _destinationWeb.VersionFamily() > SPVersionFamily.SP2010)
        {
          this._actionName = SPDMS_XPlicaListManagement15.i._Contenttype + sourceContentType.Name + SPDMS_XPlicaListManagement15.i._MigratingStatus;
          this.UpdateRunnerUI(this._actionName, _index, TaskRunnerCore.UIUpdateState.Migration);

          ErrorLog.ActiveErrorLogWriter.WriteToLog(SPDMS_XPlicaListManagement15.i._CONTENTYPEEXPORT, SPDMS_XPlicaListManagement15.i._CONTENTTYPEDETAIL, SPDMS_XPlicaListManagement15.i._WEBCONTENTTYPENAMEKEY, sourceContentType.Name, sourceContentType.RawScopeWebURL, sourceContentType.RawDescription, sourceContentType.RawGroup);
          // The switch is driven by the destination web's version; the SP2010 case again relies on
          // _x64updater being non-null, which the condition above guarantees.
          switch (_destinationWeb.VersionFamily())
          {
            case SPVersionFamily.SP2010:
              List<ContentTypeDetails> contentTypeCollector = new List<ContentTypeDetails>();
              foreach (var item in contentTypeCollection)
              {
                try
                {
                  ErrorLog.ActiveErrorLogWriter.WriteToLog(SPDMS_XPlicaListManagement15.i._CONTENTYPEEXPORT, SPDMS_XPlicaListManagement15.i._CONTENTTYPEDETAIL, SPDMS_XPlicaListManagement15.i._WEBCONTENTTYPEITEMPROCESS, item.Name, item.RawScopeWebURL, item.RawDescription, item.RawGroup);
                  ContentTypeDetails contentType = new ContentTypeDetails();
                  contentType.Name = item.Name;
                  if (item.GetParent() != null)
                  {
                    contentType.Parent = item.GetParent().Name;
                  }
                  else
                  {
                    contentType.Parent = null;
                  }
                  if (item.Description != null)
                  {
                    contentType.Description = item.Description;
                  }
                  else
                  {
                    contentType.Description = string.Empty;
                  }
                  contentType.Group = item.Group;
                  List<string> fieldNames = new List<string>();
                  XmlElement xfieldNames = item.RawFieldLinks[SPDMS_XPlicaListManagement15.i._Systemids];
                  if (xfieldNames != null)
                  {
                    foreach (XmlElement fields in xfieldNames)
                    {
                      if (fields.HasAttribute(SPDMS_XPlicaListManagement15.i._Nameids))
                      {
                        fieldNames.Add(fields.Attributes[SPDMS_XPlicaListManagement15.i._Nameids].Value);
                      }
                    }
                  }
                  contentType.fieldNames = fieldNames.ToArray();
                  contentTypeCollector.Add(contentType);
                }
                catch (System.Exception  Ex)
                {
                  ErrorLog.ActiveErrorLogWriter.WriteToLog(SPDMS_XPlicaListManagement15.i._CONTENTYPEEXPORT, SPDMS_XPlicaListManagement15.i._CONTENTTYPEDETAIL, SPDMS_XPlicaListManagement15.i._CONTENTTYPEEXCEPTION, Ex.Message);
                }
              }
              // The batch is sent only when at least one content type was converted without an
              // exception, and returned errors are only logged.
              if (contentTypeCollector != null && contentTypeCollector.Count > 0)
              {
                var errorSets = _x64updater.CreateContentType(contentTypeCollector.ToArray());
                if (errorSets != null && errorSets.Count() > 0)
                {
                  StringBuilder sbError = new StringBuilder();
                  foreach (var item in errorSets)
                  {
                    sbError.AppendLine(item);
                  }
                  ErrorLog.ActiveErrorLogWriter.WriteToLog(SPDMS_XPlicaListManagement15.i._CONTENTTYPEADDED, SPDMS_XPlicaListManagement15.i._CONTENTTYPEDETAIL, SPDMS_XPlicaListManagement15.i._CONTENTTYPEFAILED, sbError.ToString());
                }
              }
              break;
            case SPVersionFamily.SP2013:
            case SPVersionFamily.SPOnline2013:
              // Creation goes through the destination web, as in the list variant; failure blocks
              // item migration, and success reports the remarks with leading commas trimmed.
              if (contentTypeCollection.Count > 0)
              {
                string errorMessage = string.Empty;
                string updateStatus = _destinationWeb.CreateContentTypeHierarchy(contentTypeCollection, ref errorMessage);
                if (updateStatus != null && updateStatus != string.Empty)
                {
                  this._actionResult = -1;
                  this._actionSourceItemName = sourceContentType.Name; 
                  this._actionSourceFileVersion = string.Empty;
                  this._actionDestinationItemName = string.Empty;
                  this._actionDestinationFileVersion = string.Empty;
                  this._actionStatus = SPDMS_XPlicaListManagement15.i._ContenttypeHierarchy + sourceContentType.Name + SPDMS_XPlicaListManagement15.i._FailedStatus;
                  this._actionRemarks = updateStatus;
                  this._canProceedItemMigration = false;
                  this.TrackImportProcess();
                  this._remarksBehindReverting = updateStatus;
                }
                else
                {
                  this._actionResult = 1;
                  this._actionSourceItemName = sourceContentType.Name; 
                  this._actionStatus = SPDMS_XPlicaListManagement15.i._ContenttypeHierarchy + sourceContentType.Name + SPDMS_XPlicaListManagement15.i._CompletedStatus;
                  this._actionRemarks = errorMessage.TrimStart(',');
                  this.TrackImportProcess();
                }
              }
              break;
          }
          // The closing log entry uses the web-specific finish key and the current
          // _actionSourceItemName.
          ErrorLog.ActiveErrorLogWriter.WriteToLog(SPDMS_XPlicaListManagement15.i._DELIMITERHASHTAG, SPDMS_XPlicaListManagement15.i._CONTYYPEWEBFINISH, _actionSourceItemName);
          return;
        }
        else
        {
          // As in the list variant, an SP2010 source records failure fields, but tracking happens
          // only for an SP2010 destination web.
          if (_sourceWeb.VersionFamily() == SPVersionFamily.SP2010)
          {
            this._actionResult = -1;
            this._actionSourceItemName = string.Empty;
            this._actionSourceFileVersion = string.Empty;
            this._actionDestinationItemName = string.Empty;
            this._actionDestinationFileVersion = string.Empty;
            this._actionStatus = SPDMS_XPlicaListManagement15.i._MetadataHierarchy;

            if (_destinationWeb.VersionFamily() == SPVersionFamily.SP2010)
            {
              this._canProceedItemMigration = false;
              this._actionRemarks = SPDMS_XPlicaListManagement15.i._NoHierarchyAvailable;
              this._remarksBehindReverting = SPDMS_XPlicaListManagement15.i._NoHierarchyAvailable;
              this.TrackImportProcess();
            }
          }
        }
      }
    }

    /// <summary>
    /// Picks the content type to apply from the folder and file mapping settings, creates it on the
    /// destination list when allowed, and tracks success or failure.
    /// </summary>
    void AssociateContentType(SPContentType contentType)
    {
      // Stays null when neither option selects anything, which leads straight to the success
      // report without creating anything.
      SPContentType itemContentType = null;

      // Folder settings are checked first: MapToExisting looks the configured name up on the
      // source list, while FromSource takes the given type only for SP2010-or-later sources whose
      // scope URL starts with the folder prefix.
      if (_columnMappingSettings.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.MapToExisting)
      {
        itemContentType = _sourceList.GetContentTypeByName(_columnMappingSettings.MetadataSettings.FolderContentType); // Custom Content type
      }
      else if (_columnMappingSettings.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.FromSource && _sourceList.VersionFamily() >= SPVersionFamily.SP2010 && contentType.RawScopeWebURL.StartsWith(SPDMS_XPlicaListManagement15.i._CONTENTTYPEFOLDER))
      {
        itemContentType = contentType; // Source Content type
        ErrorLog.ActiveErrorLogWriter.WriteToLog(SPDMS_XPlicaListManagement15.i._DELIMITERHASHTAG, SPDMS_XPlicaListManagement15.i._CONTENDTYPEAVAILABLE, itemContentType.RawScopeWebURL, itemContentType.Name, itemContentType.RawGroup, itemContentType.RawId, itemContentType.RawDescription);
      }

      // The file settings are applied second and overwrite any folder choice whenever they select
      // something. FromSource here requires the scope URL not to start with the folder prefix, so
      // the two FromSource branches never both match the same content type.
      if (_columnMappingSettings.MetadataSettings.FileContentTypeOption == ContentTypeOptions.MapToExisting)
      {
        itemContentType = _sourceList.GetContentTypeByName(_columnMappingSettings.MetadataSettings.FileContentType); // Custom Content type
      }
      else if (_columnMappingSettings.MetadataSettings.FileContentTypeOption == ContentTypeOptions.FromSource && _sourceList.VersionFamily() >= SPVersionFamily.SP2010 && !contentType.RawScopeWebURL.StartsWith(SPDMS_XPlicaListManagement15.i._CONTENTTYPEFOLDER))
      {
        itemContentType = contentType; // Source Content type
      }
      // The UI text uses the passed contentType's name even when a mapped content type was
      // selected.
      this._actionName = SPDMS_XPlicaListManagement15.i._ASSOCIATECONTENT + contentType.Name + SPDMS_XPlicaListManagement15.i._MigratingStatus;
      this.UpdateRunnerUI(this._actionName, _index, TaskRunnerCore.UIUpdateState.Migration);
      // The empty array means "no errors"; it gains an entry only when creation returns a
      // non-empty string.
      string[] processStatus = new string[] { };
      string remarks = string.Empty;
      // Creation is skipped for names equal, ignoring case, to any of the four listed constants,
      // and for destinations at SP2010 or below; a skipped creation is reported as success.
      if (itemContentType != null && 
        (
          !string.Equals(itemContentType.Name, SPDMS_XPlicaListManagement15.i._AnnouncementText, StringComparison.InvariantCultureIgnoreCase) && 
          !string.Equals(itemContentType.Name, SPDMS_XPlicaListManagement15.i._DocumentText, StringComparison.InvariantCultureIgnoreCase) && 
          !string.Equals(itemContentType.Name, SPDMS_XPlicaListManagement15.i._FolderText, StringComparison.InvariantCultureIgnoreCase) && 
          !string.Equals(itemContentType.Name, SPDMS_XPlicaListManagement15.i._Eventtext, StringComparison.InvariantCultureIgnoreCase)
        ) && _destinationList.VersionFamily() > SPVersionFamily.SP2010 )
      {
        var errorSets = _destinationList.CreateContentType(itemContentType, ref remarks);
        // Creation reports failure as a returned string, while remarks is filled through the ref
        // parameter for the success message.
        if (errorSets != string.Empty)
        {
          processStatus = new string[] { errorSets };
        }        
      }
      // Any entry means failure: base URLs of both lists are recorded, item migration is blocked
      // and the method returns early.
      if (processStatus != null && processStatus.Count() > 0)
      {
        this._actionResult = -1;
        this._actionSourceBaseURL = _sourceList.GetRawBaseURL();
        this._actionDestinationBaseURL = _destinationList.GetRawBaseURL();
        this._actionStatus = SPDMS_XPlicaListManagement15.i._FEDContenttype;
        this._canProceedItemMigration = false;
        // Each status goes on its own line; with one error "x" the remarks become "x" followed by
        // a newline.
        StringBuilder sbError = new StringBuilder();
        foreach (string status in processStatus)
        {
          sbError.Append(status);
          sbError.AppendLine();
        }
        this._actionRemarks = sbError.ToString();
        this.TrackImportProcess();
        // As in the hierarchy methods, the reverting remarks are set after TrackImportProcess has
        // run.
        this._remarksBehindReverting = sbError.ToString();
        return;
      }
      else
      {
        // Success is reported under the passed contentType's name, with leading commas stripped
        // from the remarks, so ",A" becomes "A".
        this._actionResult = 1;
        this._actionSourceItemName = contentType.Name;
        this._actionStatus = SPDMS_XPlicaListManagement15.i._ContenttypeHierarchy + contentType.Name + SPDMS_XPlicaListManagement15.i._CompletedStatusContentType;
        this._actionRemarks = remarks.TrimStart(',');
        this.TrackImportProcess();
      }
    }
    #endregion Methods
  }
}
