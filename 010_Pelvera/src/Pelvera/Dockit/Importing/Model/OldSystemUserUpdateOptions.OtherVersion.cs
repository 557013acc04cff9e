namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// Represents the options used when dealing with old system user values.
    /// </summary>
    public enum OldSystemUserUpdateOptions
    {
        /// <summary>
        /// Do not update old system users.
        /// </summary>
        None,

        /// <summary>
        /// Specific old system users will be updated with the specified new value.
        /// </summary>
        Specific,

        /// <summary>
        /// The old system user values will be updated with the value in the specified metadata file column based on match of item name and old system user values.
        /// </summary>
        MetadataFileColumn,

        /// <summary>
        /// The old system user values will be updated with the user profile property values.
        /// </summary>
        CustomProperty,

        /// <summary>
        /// The destination values of specified columns will be used as new values.
        /// </summary>
        UseAsDestination,

        /// <summary>
        /// The only member with no description of its own; nothing shown here says how it updates
        /// old system user values, so check its callers before relying on it.
        /// </summary>
        SummaryProperty,
    }
}
