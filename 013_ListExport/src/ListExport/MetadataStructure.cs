/*
 * Describes list columns for export and maps each column's raw type name to a display type.
 * ColumnInfo is filled either from explicit values or from a ColumnDefinition. Both constructors
 * end by calling FormatColumn, which sets CanonicalType and IsSupported from TypeName and
 * IsNullable. FieldSpec is a plain holder for a key, a value and a flag.
 */
using System;
using Properties = Pelvera.SPListX.Exporting.Properties;

namespace ListExport
{
    /// <summary>
    /// ColumnInfo is a value type, so assignment and argument passing copy it, and changes made to
    /// a copy do not reach the original.
    /// </summary>
    public struct ColumnInfo
    {
        public string Name;
        public string TypeName;
        public string CanonicalType;
        public string SourceType;
        /// <summary>
        /// IsNullable decides which of the two mapping branches FormatColumn takes.
        /// </summary>
        public bool IsNullable, IsLookup, IsSupported;
        public object DefaultValue;

        /// <summary>
        /// The flags are stored as passed: builtInColumn becomes IsNullable and isCustomized
        /// becomes IsLookup. With no column definition available, SourceType takes a default
        /// resource value.
        /// </summary>
        public ColumnInfo(string columnName, string columnType, bool builtInColumn, bool isCustomized)
        {
            Name = columnName;
            TypeName = columnType;
            IsNullable = builtInColumn;
            IsLookup = isCustomized;
            // Every field is assigned before FormatColumn runs, so the struct is fully assigned
            // before the instance call. The IsSupported value set here is overwritten there in
            // every case.
            IsSupported = IsNullable;
            DefaultValue = null;
            CanonicalType = "";
            SourceType = Properties.Resources.ClsMetadataFormatDefault;
            FormatColumn();
        }

        public ColumnInfo(ColumnDefinition columnDefinition)
        {
            Name = columnDefinition.GetName();
            TypeName = columnDefinition.GetTypeName();
            // IsNullable is true only for a writable column whose source type equals the
            // HiddenText resource or that is not visible. Every read-only column gets false and
            // goes through the longer mapping in FormatColumn.
            IsNullable = !columnDefinition.IsReadOnly() && (columnDefinition.GetSourceType() == Properties.Resources.HiddenText || !columnDefinition.IsVisible());
            // The field kind is compared with a string-table entry, ignoring case.
            IsLookup = string.Equals(columnDefinition.GetFieldKind(), StringTable.ReadStringAt22976Len16(), StringComparison.InvariantCultureIgnoreCase);
            IsSupported = IsNullable;
            DefaultValue = null;
            CanonicalType = "";
            SourceType = columnDefinition.GetSourceType();
            FormatColumn();
        }


        /// <summary>
        /// Sets CanonicalType from TypeName using case-insensitive comparisons, so a type name in
        /// any casing maps to the same value. TypeName must not be null, because Equals is called
        /// on it.
        /// </summary>
        private void FormatColumn()
        {
            // For IsNullable columns, only text, multiline text and lookup are renamed. Any other
            // type name is copied unchanged, and the column still counts as supported.
            if (IsNullable)
            {
                IsSupported = true;
                if (TypeName.Equals(Properties.Resources.ColumnNameText, StringComparison.InvariantCultureIgnoreCase))
                {
                    CanonicalType = Properties.Resources.MetadataSingleLineOfText;
                }
                else if (TypeName.Equals(Properties.Resources.ColumnNameMultilineText, StringComparison.InvariantCultureIgnoreCase))
                {
                    CanonicalType = Properties.Resources.MetadataMultipleLinesOfText;
                }
                else if (TypeName.Equals(Properties.Resources.ColumnNameLookup, StringComparison.InvariantCultureIgnoreCase))
                {
                    CanonicalType = Properties.Resources.MetadataLookup;
                }
                else
                {
                    CanonicalType = TypeName;
                }
            }
            else
            {
                // The first matching comparison wins. The text test appears in both branches and
                // gives the same result in each.
                IsSupported = true;
                if (TypeName.Equals(Properties.Resources.ColumnNameDate, StringComparison.InvariantCultureIgnoreCase) || TypeName.Equals(Properties.Resources.ColumnNameDateTime, StringComparison.InvariantCultureIgnoreCase))
                {
                    CanonicalType = Properties.Resources.MetadataDateAndTime;
                }
                else if (TypeName.Equals(Properties.Resources.ColumnNameChoice, StringComparison.InvariantCultureIgnoreCase) || TypeName.Equals(Properties.Resources.ColumnNameMultiChoice, StringComparison.InvariantCultureIgnoreCase))
                {
                    CanonicalType = Properties.Resources.MetadataChoice;
                }
                else if (TypeName.Equals(StringTable.ReadStringAt16220Len12(), StringComparison.InvariantCultureIgnoreCase) || TypeName.Equals(StringTable.ReadStringAt17466Len34(), StringComparison.InvariantCultureIgnoreCase))
                {
                    CanonicalType = StringTable.ReadStringAt15826Len28();
                }
                else if (TypeName.Equals(StringTable.ReadStringAt15950Len30(), StringComparison.InvariantCultureIgnoreCase) || TypeName.Equals(StringTable.ReadStringAt15942Len38(), StringComparison.InvariantCultureIgnoreCase))
                {
                    CanonicalType = StringTable.ReadStringAt14816Len58();
                }
                else if (TypeName.Equals(Properties.Resources.ColumnNamePeopleGroup, StringComparison.InvariantCultureIgnoreCase) || TypeName.Equals(Properties.Resources.ColumnNameMultiUser, StringComparison.InvariantCultureIgnoreCase) || TypeName.Equals(Properties.Resources.ColumnNameAssignedTo, StringComparison.InvariantCultureIgnoreCase) || TypeName.Equals(Properties.Resources.InternalColumnNameMultipleUser, StringComparison.InvariantCultureIgnoreCase))
                {
                    CanonicalType = Properties.Resources.MetadataPeopleAndGroups;
                }
                else if (TypeName.Equals(StringTable.ReadStringAt12952Len30(), StringComparison.InvariantCultureIgnoreCase))
                {
                    CanonicalType = StringTable.ReadStringAt22044Len62();
                }
                else if (TypeName.Equals(StringTable.ReadStringAt10208Len34(), StringComparison.InvariantCultureIgnoreCase))
                {
                    CanonicalType = StringTable.ReadStringAt9314Len36();
                }
                else if (TypeName.Equals(StringTable.ReadStringAt8362Len12(), StringComparison.InvariantCultureIgnoreCase))
                {
                    CanonicalType = StringTable.ReadStringAt8134Len18();
                }
                else if (TypeName.Equals(StringTable.ReadStringAt23068Len32(), StringComparison.InvariantCultureIgnoreCase))
                {
                    CanonicalType = StringTable.ReadStringAt3606Len48();
                }
                else if (TypeName.Equals(StringTable.ReadStringAt7650Len34(), StringComparison.InvariantCultureIgnoreCase))
                {
                    // Some branches assign the same string-table entry they compare against. A
                    // match keeps the name but replaces the input's casing with the entry's
                    // casing.
                    CanonicalType = StringTable.ReadStringAt7650Len34();
                }
                else if (TypeName.Equals(Properties.Resources.ColumnNameText, StringComparison.InvariantCultureIgnoreCase))
                {
                    CanonicalType = Properties.Resources.MetadataSingleLineOfText;
                }
                else if (TypeName.Equals(StringTable.ReadStringAt5800Len22(), StringComparison.InvariantCultureIgnoreCase))
                {
                    CanonicalType = StringTable.ReadStringAt5800Len22();
                }
                else if (TypeName.Equals(StringTable.ReadStringAt27158Len26(), StringComparison.InvariantCultureIgnoreCase))
                {
                    CanonicalType = StringTable.ReadStringAt27158Len26();
                }
                else
                {
                    // IsSupported ends up false only here: the column is not IsNullable and its
                    // type matches none of the names above, and CanonicalType keeps the raw name.
                    CanonicalType = TypeName;
                    IsSupported = false;
                }
            }
        }
    }

    /// <summary>
    /// The constructors take a file name and a sheet name and store them in Key and Value. IsFlag
    /// stays false unless the three-argument constructor sets it.
    /// </summary>
    internal class FieldSpec
    {
        public string Key;
        public string Value;
        public bool IsFlag;
        /// <summary>
        /// The parameterless constructor leaves Key and Value null and IsFlag false.
        /// </summary>
        public FieldSpec()
        {
            Key = null;
            Value = null;
        }

        public FieldSpec(string fileName, string sheet)
        {
            Key = fileName;
            Value = sheet;
        }

        public FieldSpec(string fileName, string sheet, bool updateSheet)
        {
            Key = fileName;
            Value = sheet;
            IsFlag = updateSheet;
        }
    }
}
