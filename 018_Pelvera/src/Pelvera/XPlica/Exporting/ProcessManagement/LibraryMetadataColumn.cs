using System;
using Pelvera.XPlica.Exporting.PackageManager;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
  /// <summary>
  /// Associates the column name in site with display name.
  /// </summary>
  public struct LibraryMetadataColumn
  {

    #region Public Fields

    /// <summary>
    /// Display name of the column like File,Author.
    /// </summary>
    public string DisplayName;
    /// <summary>
    /// Column according to site
    /// </summary>
    public string InternalName;
    /// <summary>
    /// Column according to Pelvera assemblies
    /// </summary>
    public string PropertyName;
    /// <summary>
    /// Used to indentify the column is library metadata column or custom column.
    /// custom column indicates other than default library columns.
    /// </summary>
    public string ColumnType;
    /// <summary>
    /// Used to indentify the column is custom column of default library column.
    /// </summary>
    public bool IsCustomColumn;
    /// <summary>
    /// Indicates whether the column effect on version
    /// </summary>
    public bool DoesVersionAffect;
    /// <summary>
    /// Value of the column.
    /// </summary>
    public object ColumnValue;

    #endregion

    #region Constructor

    /// <summary>
    /// Initializes a new instance of the LibraryMetadataColumn class using the specified display name, internal name, and status specifying whether the column is custom metadata.
    /// </summary>
    /// <param name="pdisplayName">The display name of the library metadata column.</param>
    /// <param name="internalName">The internal name of the library metadata column.</param>
    /// <param name="pIsCustomColumn">If <c>true</c>, the column is custom column; else it is system/default column.</param>
    public LibraryMetadataColumn(string pdisplayName, string internalName, bool pIsCustomColumn)
    {
      this.DisplayName = pdisplayName;
      this.InternalName = internalName;
      this.IsCustomColumn = pIsCustomColumn;
      // Provisional value only; PrepareLibraryMetadataColumn decides the final DoesVersionAffect
      // for every column.
      this.DoesVersionAffect = this.IsCustomColumn;
      // A struct constructor must assign every field before an instance method can be called on
      // this, so these defaults have to come before the call below.
      this.ColumnValue = null;
      this.PropertyName = "";
      // Without a field to read from, the column type defaults to String.
      this.ColumnType = DataType.String.ToString();
      // Must stay last: the mapping reads InternalName and IsCustomColumn, which are set above.
      this.PrepareLibraryMetadataColumn(null);
    }

    /// <summary>
    /// Initializes a new instance of the LibraryColumn structure.
    /// </summary>
    /// <param name="pField">The field that specifies the column name.</param>
    public LibraryMetadataColumn(PackageField pField)
    {
      DisplayName = pField.GetPackageFieldDisplayName();
      InternalName = pField.GetFieldInternalName();
      // A column counts as custom if it comes from a source other than CAML.FieldSource, is a
      // multi-user or multi-lookup field, or sits outside CAML.FieldGroup. The source and group
      // checks ignore case.
      IsCustomColumn = !pField.GetPackageFieldSource().Equals(CAML.FieldSource, StringComparison.InvariantCultureIgnoreCase) || ((pField.GetFieldTypeAs() == DataType.UserMulti || pField.GetFieldTypeAs() == DataType.LookupMulti) || !pField.GetFieldGroup().Equals(CAML.FieldGroup, StringComparison.InvariantCultureIgnoreCase));
      // A calculated field is always treated as custom, even when the checks above mark it as
      // built-in.
      IsCustomColumn = IsCustomColumn || pField.GetFieldIsCalculated();
      // Provisional value; the mapping below overwrites it.
      this.DoesVersionAffect = IsCustomColumn;
      this.ColumnValue = null;
      this.PropertyName = "";

      ColumnType = pField.GetFieldType();
      // All fields are assigned above, which is required before this instance call.
      this.PrepareLibraryMetadataColumn(pField);
    }

    #endregion

    #region Private Methods

    /// <summary>
    /// Prepare the column names to maintain library and its custom data.
    /// </summary>
    private void PrepareLibraryMetadataColumn(PackageField field)
    {
      // Custom columns always affect versions. Built-in columns affect versions only when their
      // internal name matches one of the names listed below.
      if (this.IsCustomColumn)
      {
        this.DoesVersionAffect = true;
        // These comparisons are ordinal and case-sensitive, unlike the source and group checks in
        // the constructor. A name that differs only in letter case falls through to the default
        // mapping.
        if (String.CompareOrdinal(this.InternalName, CAML.PublishingPageLayout) == 0)
        {
          this.PropertyName = Pelvera.XPlica.Exporting.PackageManager.Constants.PageLayout;
        }
        else if (String.CompareOrdinal(this.InternalName, CAML.PublishingPageContent) == 0)
        {
          this.PropertyName = Pelvera.XPlica.Exporting.PackageManager.Constants.PageContent;
        }
        else if (String.CompareOrdinal(this.InternalName, CAML.PublishingRollupImage) == 0)
        {
          this.PropertyName = Pelvera.XPlica.Exporting.PackageManager.Constants.PageImage;
        }
        else
          this.PropertyName = this.InternalName;
      }
      else
      {
        //Default columns.
        this.DoesVersionAffect = true;
        // Several internal names can map to one package property. For example, both content type
        // names export as Constants.ContentType. The first matching branch wins.
        if (String.CompareOrdinal(this.InternalName, CAML.ContentType) == 0 ||
            String.CompareOrdinal(this.InternalName, CAML.DMSDocumentType) == 0)
        {
          this.PropertyName = Pelvera.XPlica.Exporting.PackageManager.Constants.ContentType;
        }
        else if (String.CompareOrdinal(this.InternalName, CAML.Created) == 0 ||
            String.CompareOrdinal(this.InternalName, CAML.Created1) == 0)
        {
          this.PropertyName = Pelvera.XPlica.Exporting.PackageManager.Constants.Created;
        }
        else if (String.CompareOrdinal(this.InternalName, CAML.Author) == 0 ||
            String.CompareOrdinal(this.InternalName, CAML.Author1) == 0)
        {
          this.PropertyName = Pelvera.XPlica.Exporting.PackageManager.Constants.Author;
        }
        else if (String.CompareOrdinal(this.InternalName, CAML.Editor) == 0 ||
            String.CompareOrdinal(this.InternalName, CAML.Editor1) == 0)
        {
          this.PropertyName = Pelvera.XPlica.Exporting.PackageManager.Constants.Editor;
        }
        else if (String.CompareOrdinal(this.InternalName, CAML.Modified) == 0 ||
            String.CompareOrdinal(this.InternalName, CAML.Modified1) == 0 ||
            String.CompareOrdinal(this.InternalName, CAML.DMSEffectiveDateProperty) == 0)
        {
          // The effective-date column is exported as Modified, not as a separate date.
          this.PropertyName = Pelvera.XPlica.Exporting.PackageManager.Constants.Modified;
        }
        else if (String.CompareOrdinal(this.InternalName, CAML.DMSExpirationDateProperty) == 0 ||
            String.CompareOrdinal(this.InternalName, CAML.DMSImplementationDateProperty) == 0)
        {
          this.PropertyName = Pelvera.XPlica.Exporting.PackageManager.Constants.DisappearedDate;
        }
        else if (String.CompareOrdinal(this.InternalName, CAML.DMSAuthorProperty) == 0 ||
            String.CompareOrdinal(this.InternalName, CAML.DMSOriginatorProperty) == 0 ||
            String.CompareOrdinal(this.InternalName, CAML.DMSOriginalAuthorProperty) == 0 ||
            String.CompareOrdinal(this.InternalName, CAML.DMSContentOwner) == 0)
        {
          this.PropertyName = Pelvera.XPlica.Exporting.PackageManager.Constants.DocumentOwner;
        }
        else if (String.CompareOrdinal(this.InternalName, CAML.DMSOriginatingAreaProperty) == 0)
        {
          this.PropertyName = Pelvera.XPlica.Exporting.PackageManager.Constants.InternationalBusinessUnit;
        }
        else if (String.CompareOrdinal(this.InternalName, CAML.DMSSourceProperty) == 0)
        {
          this.PropertyName = Pelvera.XPlica.Exporting.PackageManager.Constants.Source;
        }
        else if (String.CompareOrdinal(this.InternalName, CAML.DMSDeliveryBinderProperty) == 0 ||
          String.CompareOrdinal(this.InternalName, CAML.DMSContainerIDProperty) == 0 ||
          String.CompareOrdinal(this.InternalName, CAML.DMSDispositionApproved) == 0 ||
          String.CompareOrdinal(this.InternalName, CAML.DMSDocumentIDProperty) == 0)
        {
          // Four unrelated internal names all export to the same business unit code property.
          this.PropertyName = Pelvera.XPlica.Exporting.PackageManager.Constants.BusinessUnitCode;
        }
        else if (String.CompareOrdinal(this.InternalName, CAML.DispositionApprovedBy) == 0 ||
              String.CompareOrdinal(this.InternalName, CAML.DMSApprovedBy) == 0)
        {
          this.PropertyName = Pelvera.XPlica.Exporting.PackageManager.Constants.ApprovedBy;
        }
        else if (String.CompareOrdinal(this.InternalName, CAML.DMSModifiedColumnName) == 0)
        {
          this.PropertyName = Pelvera.XPlica.Exporting.PackageManager.Constants.UpdateType;
        }
        else if (String.CompareOrdinal(this.InternalName, CAML.DMSHTMLTemplateUrl) == 0)
        {
          this.PropertyName = Pelvera.XPlica.Exporting.PackageManager.Constants.DestinationType;
        }
        else if (String.CompareOrdinal(this.InternalName, CAML.DMSChangedPerson) == 0)
        {
          this.PropertyName = Pelvera.XPlica.Exporting.PackageManager.Constants.LastModifiedPerson;
        }
        else if (String.CompareOrdinal(this.InternalName, CAML.ID) == 0)
        {
          this.PropertyName = Pelvera.XPlica.Exporting.PackageManager.Constants.ID;
        }
        else if (String.CompareOrdinal(this.InternalName, CAML.SharedWith) == 0)
        {
          this.PropertyName = Pelvera.XPlica.Exporting.PackageManager.Constants.SharedWith;
        }
        else if (String.CompareOrdinal(this.InternalName, CAML.Title) == 0)
        {
          this.PropertyName = Pelvera.XPlica.Exporting.PackageManager.Constants.Title;
        }
        else if (String.CompareOrdinal(this.InternalName, CAML.IsCurrentVersion) == 0)
        {
          this.PropertyName = Pelvera.XPlica.Exporting.PackageManager.Constants.IsCurrentVersion;
        }
        else
        {
          // An unrecognised built-in column keeps its internal name as the property name.
          this.PropertyName = this.InternalName;
          // This is the only path where DoesVersionAffect ends up false.
          this.DoesVersionAffect = false;
        }
      }
    }

    #endregion
  }
}
