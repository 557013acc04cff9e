/*
 * Parses spreadsheet column headers made of a title, a type enclosed by OpenBrace and CloseBrace,
 * and trailing format-and-value text into a column name, type, display format and converted value.
 * It also offers small helpers for separators, joined lookup values and size conversion.
 * ParseFieldDefinition drives the flow: it splits the header, calls MapFieldType on the same
 * enclosed text for an internal type, and matches the type against the supplied column
 * definitions. It then hands the value to FormattedFormulaeField, which dispatches to date
 * shifting, text-case mapping, user resolution or ConvertToBytes. All state is static and shared:
 * ViewMode, TimeZoneOffset and UserResolver are read during parsing, and ResolveFieldValue sets
 * the value that CleanedValue and GetValueArray later read.
 */
using System;
using System.Web;
using App.Migration;
using Logging;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace SheetReading
{
    class CamlUtil
    {
        /// <summary>
        /// Holds the separator chosen by the last ResolveFieldValue call. It is shared by every
        /// caller and is empty until that method first succeeds.
        /// </summary>
        private static string _Currency = string.Empty;
        /// <summary>
        /// Backing store for ViewMode. MapFieldType reads it to pick between the number and double
        /// type names.
        /// </summary>
        private static int _viewMode;
        /// <summary>
        /// Minutes subtracted from parsed date values in FormattedFormulaeField. Set through
        /// TimeZoneOffset.
        /// </summary>
        private static int _RegionalSettingsTimeInMinute;
        /// <summary>
        /// Backing store for UserResolver, used to resolve user field values.
        /// </summary>
        private static ExportRequest _userResolver;

        /// <summary>
        /// Stores Comma in the shared field if the text contains it, otherwise Dot, and returns
        /// that choice. On failure, such as null input, the error is logged and the previous stored
        /// value is returned unchanged.
        /// </summary>
        public static string ResolveFieldValue(string FormattedValue)
        {
            try
            {
                string strFirst = Strings.Comma();
                string strSecond = Strings.Dot();

                if (FormattedValue.Contains(strFirst))
                    _Currency = strFirst;
                else
                    _Currency = strSecond;
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.MigrationLogCategory(), Strings.ResolveValueErrorCode(), ex.Message);
            }
            return _Currency;
        }

        /// <summary>
        /// Return the field value strip off '#' as few fields' lookup field values are split by ';'.
        /// </summary>       
        public static string JoinTrimmedValues(string FormattedValue)
        {
            // Splitting only on ';' leaves the '#' prefixes on the pieces, so each piece is
            // trimmed of '#', spaces and ';'. For example, "1;#Apple;#2;#Pear" gives "1", "Apple",
            // "2" and "Pear", joined with ExcelSeparator.
            string[] SplitChar = FormattedValue.Split(new char[] { ';' });
            char[] SplitSubChar = new char[] { '#', ' ', ';' };
            // Text with no ';' yields one piece and is returned exactly as given, without
            // trimming.
            if (SplitChar.Length > 1)
            {
                string CheckStrLookupvalue = string.Empty;
                foreach (string strLookup in SplitChar)
                {
                    // Pieces that are empty after trimming are skipped, so repeated ';' adds no
                    // empty entries.
                    if (!string.IsNullOrEmpty(strLookup.Trim(SplitSubChar)))
                        CheckStrLookupvalue = CheckStrLookupvalue + strLookup.Trim(SplitSubChar) + Strings.ExcelSeparator();
                }                
                // Only '#', space and ';' are trimmed from the end. A trailing ExcelSeparator is
                // removed only if it is one of those characters.
                return CheckStrLookupvalue.TrimEnd(SplitSubChar);
            }
            else
            {
                return FormattedValue;
            }
        }
        
        /// <summary>
        /// Returns Dot when the text contains the Euro string and Comma for anything else. A null
        /// argument throws, because nothing here catches it.
        /// </summary>
        public static string SelectValueByContains(string valueException)
        {
            string USNumberSeperator = Strings.Comma();
            string EuroNumberSeperator = Strings.Dot();
            if (valueException.Contains(Strings.Euro()))
                return EuroNumberSeperator;
            else
                return USNumberSeperator;
        }

        /// <summary>
        /// Reads the separator stored by ResolveFieldValue, with spaces and parentheses stripped
        /// from both ends.
        /// </summary>
        public static string CleanedValue
        {
            get
            {
                return _Currency.Trim(new char[] { ' ', '(', ')' });
            }
        }

        /// <summary>
        /// Wraps the stored separator in a one-element array. The element is empty if
        /// ResolveFieldValue has not yet succeeded.
        /// </summary>
        public static string[] GetValueArray()
        {
            string[] filters = new string[] { _Currency };
            return filters;
        }
        
        /// <summary>
        /// Multiplies the parsed whole number by 1024 and returns it as text. For example, "5"
        /// gives "5120", while "0", negative numbers and non-numeric input give an empty string;
        /// parse failures are also logged.
        /// </summary>
        public static string ConvertToBytes(string fileSize)
        {
            string strSizeInKB = string.Empty;

            try
            {
                double numSizeInMB = Convert.ToInt64(fileSize);
                if (numSizeInMB > 0)
                {
                    strSizeInKB = (numSizeInMB * 1024).ToString();
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.MigrationLogCategory(), Strings.ConvertBytesErrorCode(), ex.Message);
            }

            return strSizeInKB;
        }
    
        /// <summary>
        /// Header layout: the title comes before OpenBrace, the type lies between the braces, and
        /// the remainder after CloseBrace holds the display format, then FormatValueSeparator, then
        /// the value. Outputs are assigned step by step, so an exception part way through, which is
        /// logged, leaves later ref outputs at their incoming values.
        /// </summary>
        public static void ParseFieldDefinition(string colNameWithType, ref string colTitle, ref string colName, ref string colType, ref string fieldValue, ref string DisplayFormat, ColumnDefinitionCollection spfields)
        {
            try
            {
                string spColType = string.Empty;
                string ReadDateTimeFormat = string.Empty;
                string internalType = string.Empty;

                int idx = colNameWithType.IndexOf(Strings.OpenBrace());
                int idxClosing = colNameWithType.IndexOf(Strings.CloseBrace());
                char[] trimChars = new char[] { '#', ' ', '\'', '(', ')' };

                // Everything after the first CloseBrace becomes the format-and-value text. If a
                // brace is missing, IndexOf returns -1 and a later Substring throws into the
                // catch.
                ReadDateTimeFormat = colNameWithType.Substring(idxClosing + 1).Trim();

                colTitle = colNameWithType.Substring(0, idx).Trim(trimChars);
                spColType = colNameWithType.Substring(idx + 1, idxClosing - (idx + 1)).Trim();

                // Only one marker kind is stripped. If At is present, an Exclamation in the same
                // text stays.
                if (spColType.Contains(Strings.At()))
                {
                    spColType = spColType.Replace(Strings.At(), "").Trim();
                }
                else if (spColType.Contains(Strings.Exclamation()))
                {
                    spColType = spColType.Replace(Strings.Exclamation(), "").Trim();
                }

                // MapFieldType parses the same enclosed text again: internalType receives the raw
                // type text, and spColType is overwritten with the mapped type name used for the
                // column lookup below.
                MapFieldType(colNameWithType, ref internalType, ref spColType);

                if ((string.Equals(spColType, Strings.Calculated(), StringComparison.InvariantCultureIgnoreCase)) ||
                    (string.Equals(spColType, Strings.Currency(), StringComparison.InvariantCultureIgnoreCase)))
                {
                    // For SharePoint 2010 connections, calculated and currency types are looked up
                    // as Number instead.
                    if (ConnectionSettings.GetInstance().GetVersionFamily() == SPVersionFamily.SharePoint2010)
                    {
                        spColType = Strings.Number();
                    }
                }

                // Takes the first column whose internal name or, failing that for the same column,
                // whose title matches case-insensitively. If nothing matches, colName and colType
                // keep their incoming values.
                foreach (ColumnDefinition info in spfields)
                {
                    if (string.Equals(info.GetName(), spColType, StringComparison.InvariantCultureIgnoreCase))
                    {
                        colName = info.GetName();
                        colType = info.GetFieldType();
                        break;
                    }
                    else if (string.Equals(info.GetTitle(), spColType, StringComparison.InvariantCultureIgnoreCase))
                    {
                        colName = info.GetName();
                        colType = info.GetFieldType();
                        break;
                    }
                }

                // Either unformatted marker is kept whole as the display format, and fieldValue is
                // left untouched.
                if (string.Equals(ReadDateTimeFormat, Strings.UnformattedMarker()) || string.Equals(ReadDateTimeFormat, Strings.UnformattedMarkerAlt()))
                {
                    DisplayFormat = ReadDateTimeFormat;
                }
                else
                {
                    int idxFormat = ReadDateTimeFormat.IndexOf(Strings.FormatValueSeparator());
                    // The display format is the text before the first FormatValueSeparator. If no
                    // separator is present, Substring(0, -1) throws, is logged, and fieldValue is
                    // not set.
                    DisplayFormat = ReadDateTimeFormat.Substring(0, idxFormat);

                    if (string.Equals(internalType, Strings.LookupFieldType(), StringComparison.InvariantCultureIgnoreCase) ||
                        string.Equals(internalType, Strings.CalculatedInternalName(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        if (string.Equals(DisplayFormat, Strings.FormatAlias()))
                        {
                            DisplayFormat = Strings.FormatAliasReplacement();
                        }
                    }

                    // When the format is a removable prefix, every occurrence of it is deleted
                    // from the remainder, and the separator position is found again so that the
                    // value is cut from the shortened text. DisplayFormat still keeps the prefix.
                    if (string.Equals(DisplayFormat, Strings.RemovableFormatPrefix(), StringComparison.InvariantCultureIgnoreCase) ||
                        string.Equals(DisplayFormat, Strings.RemovableFormatPrefixAlt(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        ReadDateTimeFormat = ReadDateTimeFormat.Replace(DisplayFormat, "").Trim();
                        idxFormat = ReadDateTimeFormat.IndexOf(Strings.FormatValueSeparator());
                    }

                    int formatLength = ReadDateTimeFormat.Length - idxFormat;
                    // The cut starts at the separator itself, so the separator stays in the value
                    // unless trimChars strip it.
                    fieldValue = ReadDateTimeFormat.Substring(idxFormat, formatLength).TrimEnd(trimChars);
                    // Passes colType as the type selector, colName as the column-name check and
                    // DisplayFormat as the lookup-multi flag, in the order FormattedFormulaeField
                    // expects.
                    fieldValue = FormattedFormulaeField(fieldValue.TrimStart(trimChars), colType, colName, DisplayFormat);

                    // Lookup-multi values also lose any '*' at either end after conversion.
                    if (string.Equals(DisplayFormat, Strings.LookupMultiFormat(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        fieldValue = fieldValue.Trim(new char[] { '*' });
                    }
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.MigrationLogCategory(), Strings.ParseFieldErrorCode(), ex.Message);
            }
        }
        
        /// <summary>
        /// Sets colName to the enclosed type text with an At or Exclamation marker removed. It then
        /// maps that text, using exact case-sensitive comparison, to a type name in
        /// colTypeInTypeFormat; text with no mapping is passed through unchanged.
        /// </summary>
        public static void MapFieldType(string colNameWithType, ref string colName, ref string colTypeInTypeFormat)
        {
            /*
            Separated function for detecting column name and type to perform type conversion
            */
            try
            {
                int idx = colNameWithType.IndexOf(Strings.OpenBrace());
                int idxClosing = colNameWithType.IndexOf(Strings.CloseBrace());
                colName = colNameWithType.Substring(idx + 1, idxClosing - (idx + 1)).Trim();

                if (colName.Contains(Strings.At()))
                {
                    colName = colName.Replace(Strings.At(), "").Trim();
                }
                else if (colName.Contains(Strings.Exclamation()))
                {
                    colName = colName.Replace(Strings.Exclamation(), "").Trim();
                }

                if (colName == Strings.CalculatedInternalName() ||
                    colName == Strings.CalculatedStaticName() ||
                    colName == Strings.NumberFieldType())
                {
                    // ViewMode 1 selects the number type name, and any other value, including the
                    // default 0, selects the double type name.
                    if (ViewMode == 1)
                        colTypeInTypeFormat = Strings.NumberTypeName();
                    else
                        colTypeInTypeFormat = Strings.DoubleTypeName();
                }
                else if (colName == Strings.DateTimeFieldType())
                {
                    colTypeInTypeFormat = Strings.DateTimeTypeName();
                }
                else if (colName == Strings.BooleanFieldType())
                {
                    colTypeInTypeFormat = Strings.BooleanTypeName();
                }
                else if (colName == Strings.CurrencyFieldType())
                {
                    colTypeInTypeFormat = Strings.CurrencyTypeName();
                }
                else if (colName == Strings.IntegerFieldType())
                {
                    colTypeInTypeFormat = Strings.IntegerTypeName();
                }
                else if (colName == Strings.LookupFieldType() ||
                    colName == Strings.LookupMultiFieldType())
                {
                    colTypeInTypeFormat = Strings.LookupTypeName();
                }
                else if (colName == Strings.Number() ||
                    colName == Strings.Calculated())
                {
                    colTypeInTypeFormat = Strings.GeneralNumberTypeName();
                }
                else if (colName == Strings.PersonFieldType())
                {
                    colTypeInTypeFormat = Strings.PersonTypeName();
                }
                else if (colName == Strings.ChoiceMultiFieldType())
                {
                    colTypeInTypeFormat = Strings.ChoiceTypeName();
                }
                else
                {
                    colTypeInTypeFormat = colName;
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.MigrationLogCategory(), Strings.MapTypeErrorCode(), ex.Message);
            }
        } 

        /// <summary>
        /// Chooses a conversion by the type in the second argument. Date, text, user and file-size
        /// results are returned without HTML encoding; all other values, and any case whose branch
        /// falls through or throws, are HTML-encoded at the end.
        /// </summary>
        private static string FormattedFormulaeField(string fieldValue, string ReadDateTimeFormat, string fldType, string postFixstrNumSeperator)
        {
            DateTime dateValue = DateTime.MinValue;

            try
            {
                if (string.Equals(ReadDateTimeFormat, Strings.DateAndTime(), StringComparison.InvariantCultureIgnoreCase))
                {
                    if (DateTime.TryParse(fieldValue, out dateValue))
                    {
                        // Shifts the time back by TimeZoneOffset minutes before taking the date,
                        // so a value at 01:00 with an offset of 120 lands on the previous day.
                        // Unparseable text falls through to the encoded raw value.
                        return dateValue.AddMinutes(-_RegionalSettingsTimeInMinute).Date.ToString(Strings.DefaultDateFormat());
                    }
                }
                else if (string.Equals(ReadDateTimeFormat, Strings.TextFieldType(), StringComparison.InvariantCultureIgnoreCase))
                {
                    return ChangeTextCase(fieldValue);
                }
                else if (string.Equals(ReadDateTimeFormat, Strings.UserFieldType(), StringComparison.InvariantCultureIgnoreCase))
                {
                    if (fieldValue.Contains(Strings.UserIdSeparator()))
                        fieldValue = fieldValue.Substring(fieldValue.IndexOf(Strings.UserIdSeparator()) + 1);

                    if (string.Equals(postFixstrNumSeperator, Strings.LookupMultiFormat(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        return fieldValue;
                    }                       
                    else
                    {
                        // Requires UserResolver to be set first. If it is null, the exception is
                        // logged and the value, already cut at the separator, is returned
                        // HTML-encoded.
                        return UserResolver.ResolveUser(fieldValue, UserIDQueryType.LoginName, ref fieldValue);
                    }
                }
                else if (string.Equals(fldType, Strings.FileSizeColumnName(), StringComparison.InvariantCultureIgnoreCase) && string.Equals(ReadDateTimeFormat, Strings.FileSizeFieldType(), StringComparison.InvariantCultureIgnoreCase))
                {
                    return ConvertToBytes(fieldValue);
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.MigrationLogCategory(), Strings.FormatValueErrorCode(), ex.Message);
            }
            return HttpUtility.HtmlEncode(fieldValue);
        }

        /// <summary>
        /// Compares the lower-cased text against the aliases, so matching ignores case. Lower-case
        /// aliases, including DefaultDateFormat, map to LowerCaseFormula, upper-case aliases map to
        /// UpperCaseFormula, and anything else is returned in lower case.
        /// </summary>
        private static string ChangeTextCase(string text)
        {
            string val;
            if ((val = text.ToLower()) != null)
            {
                if (val == Strings.LowerCaseAlias1() ||
                    val == Strings.LowerCaseAlias2() ||
                    val == Strings.LowerCaseAlias3() ||
                    val == Strings.LowerCaseAlias4() ||
                    val == Strings.DefaultDateFormat() ||
                    val == Strings.LowerCaseAlias5() ||
                    val == Strings.LowerCaseAlias6() ||
                    val == Strings.LowerCaseFormula())
                {
                    return Strings.LowerCaseFormula();
                }
                if (val == Strings.UpperCaseAlias1() ||
                    val == Strings.UpperCaseAlias2() ||
                    val == Strings.UpperCaseAlias3() ||
                    val == Strings.UpperCaseFormula())
                {
                    return Strings.UpperCaseFormula();
                }
            }
            return text.ToLower();
        }

        /// <summary>
        /// Set before calling MapFieldType or ParseFieldDefinition, since the number-type choice
        /// depends on it.
        /// </summary>
        public static int ViewMode
        {
            get { return _viewMode; }
            set { _viewMode = value; }
        }

        /// <summary>
        /// Offset in minutes that FormattedFormulaeField subtracts from date values. A positive
        /// value moves times earlier.
        /// </summary>
        public static int TimeZoneOffset
        {
            get { return _RegionalSettingsTimeInMinute; }
            set { _RegionalSettingsTimeInMinute = value; }
        }

        /// <summary>
        /// Resolver that FormattedFormulaeField uses for user fields. It is shared by all callers
        /// and starts out null.
        /// </summary>
        public static ExportRequest UserResolver
        {
            get { return _userResolver; }
            set { _userResolver = value; }
        }
    }
}
