/*
 * Static helpers that take one textual rule condition and turn it into a relation, a field name
 * and type, an operator and a value ready to use in a query. GetCAMLProperties finds the rule's
 * name section between two marker strings and maps it to a replacement name with
 * GetFieldDisplayName. It matches that name against the supplied field collection, splits the rest
 * into operator and value, and converts the value by field type in GetFieldValue. The class keeps
 * its state in static members: ComplexCondition stores a split condition that
 * ComplexConditionRelation and SplitCondition read back later. BaseType, SourceListTimeZone and
 * sourceWeb must be set before rules are parsed. Most methods catch exceptions, log the message
 * and return whatever they had built so far.
 */
using System;
using System.Web;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.DMS.DockitAllListForCSOM;
using Pelvera.Dockit.AllList.Updating.DockitDataSource;

namespace Pelvera.Dockit.AllList.Updating.Model
{
    internal class CAMLSettings
    {
        /// <summary>
        /// Shared by every caller of this static class; it keeps the last value chosen by
        /// ComplexCondition until the next call replaces it.
        /// </summary>
        static string _splitCondition = string.Empty;

        #region Complex Query
        /// <summary>
        /// Returns the and-label when the query contains it, otherwise the or-label, even if the
        /// query contains neither. A null query throws inside the try, and that error is logged.
        /// The method then returns whatever an earlier call left in _splitCondition.
        /// </summary>
        public static string ComplexCondition(string itemConditionQuery)
        {
            string condition = string.Empty;
            try
            {
                string andCondition = Label1999.LabelString;
                string orCondition = Label2002.LabelString;

                if (itemConditionQuery.Contains(andCondition))
                {
                    _splitCondition = andCondition;
                }
                else
                {
                    _splitCondition = orCondition;
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Label1999.LabelString, Label32.LabelString, ex.Message);
            }
            return _splitCondition;
        }
        #endregion

        /// <summary>
        /// Splits the value on ';' and trims '#', spaces and ';' from each piece. It joins the
        /// non-empty pieces with the Label4338 separator. For example "1;#Alpha;#Beta" yields the
        /// pieces "1", "Alpha" and "Beta", so the numeric piece is kept too. A value with no ';' is
        /// returned unchanged.
        /// </summary>
        public static string GetMultiTypePropertyValue(string MultiTypePropertyValue)
        {
            string strMultiTypePropertyValue = string.Empty;

            string[] splitMultiTypeProperyValue = MultiTypePropertyValue.Split(new char[2] { ';', ';' });

            var customsplit = new char[] { '#', ' ', ';' };

            if (splitMultiTypeProperyValue.Length > 1)
            {
                foreach (string str in splitMultiTypeProperyValue)
                {
                    if (!string.IsNullOrEmpty(str.Trim(customsplit)))
                        strMultiTypePropertyValue = strMultiTypePropertyValue + str.Trim(customsplit) + Label4338.LabelString;
                }

                // Only trailing '#', space or ';' characters are removed, so the last separator
                // goes only if it is made of those characters.
                return strMultiTypePropertyValue.TrimEnd(customsplit);
            }

            return MultiTypePropertyValue;
        }

        /// <summary>
        /// Returns the or-label when the relation contains the Label2000 text, and the and-label in
        /// every other case.
        /// </summary>
        public static string GetComplexRelation(string relation)
        {
            string AND = Label1999.LabelString;
            string OR = Label2002.LabelString;
            if (relation.Contains(Label2000.LabelString))
            {
                return OR;
            }
            return AND;
        }

        /// <summary>
        /// Method returns the complex query condition
        /// </summary>
        public static string ComplexConditionRelation
        {
            get
            {
                // Strips spaces and parentheses from both ends of the stored condition; inner text
                // stays as it is.
                return _splitCondition.Trim(new char[3] { ' ', '(', ')' });
            }
        }

        /// <summary>
        /// Method return split condition as a array
        /// </summary>
        public static string[] SplitCondition()
        {
            // Wraps the current stored condition in a one-element array; it is empty until
            // ComplexCondition has run.
            string[] itemCondition = { _splitCondition };
            return itemCondition;
        }

        /// <summary>
        /// Multiplies a whole number by 1024, so "5" gives "5120". Zero or a negative number gives
        /// an empty string. So does non-numeric text, which throws and is logged. A null input
        /// converts to 0 and also gives an empty string.
        /// </summary>
        public static string GetSizeFromKBToBytes(string fileSize)
        {
            string documentSize = string.Empty;
            try
            {
                double size = Convert.ToInt64(fileSize);
                if (size > 0)
                {
                    documentSize = (size * 1024).ToString();
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Label1999.LabelString, Label1980.LabelString, ex.Message);
            }
            return documentSize;
        }

        /// <summary>
        /// Read by GetFieldDisplayName, where the value 1 selects a different replacement name for
        /// three display names.
        /// </summary>
        static int _baseType;

        public static int BaseType
        {
            get
            {
                return _baseType;
            }
            set
            {
                _baseType = value;
            }
        }

        /// <summary>
        /// Treated as minutes: GetFieldValue subtracts this many minutes from parsed dates.
        /// </summary>
        static int _timeZone;

        public static int SourceListTimeZone
        {
            get
            {
                return _timeZone;
            }
            set
            {
                _timeZone = value;
            }
        }

        /// <summary>
        /// Must be set before GetCAMLProperties runs. It supplies the context version check and the
        /// user-id lookup, and a null value throws inside those try blocks.
        /// </summary>
        public static SharePointWeb sourceWeb { get; set; }

        /// <summary>
        /// Parses one rule, filling the ref outputs in order: relation, then field name and type,
        /// then operator and value. Either marker missing makes IndexOf return -1, and the
        /// Substring calls then throw. The error is logged, and outputs keep whatever was set
        /// before the failure.
        /// </summary>
        public static void GetCAMLProperties(string rule, ref string relation, ref string fieldName, ref string fieldType, ref string fieldValue, ref string operatorName, SPFieldCollection fieldCollection)
        {
            try
            {
                string fieldOriginalDisplayName = string.Empty;
                string fieldValueRelation = string.Empty;
                string fieldInternalName = string.Empty;
                string firstLetter = string.Empty;
                string lastLetter = string.Empty;

                int openParam = rule.IndexOf(Label2004.LabelString);
                int closeParam = rule.IndexOf(Label1943.LabelString);

                char[] customSplit = new char[5] { '#', ' ', '\'', '(', ')' };

                //Get property type and field name
                fieldValueRelation = rule.Substring(closeParam + 1).Trim();
                // The relation is everything before the opening marker. The name is the text
                // between the markers, each taken as one character wide.
                relation = rule.Substring(0, openParam).Trim(customSplit);
                fieldOriginalDisplayName = rule.Substring(openParam + 1, closeParam - (openParam + 1)).Trim();
                if (fieldOriginalDisplayName.Contains(Label1996.LabelString))
                {
                    fieldOriginalDisplayName = fieldOriginalDisplayName.Replace(Label1996.LabelString, "").Trim();
                }
                else if (fieldOriginalDisplayName.Contains(Label1997.LabelString))
                {
                    fieldOriginalDisplayName = fieldOriginalDisplayName.Replace(Label1997.LabelString, "").Trim();
                }

                // This call re-reads the name from the rule. Afterwards firstLetter holds the
                // unmapped display name and fieldOriginalDisplayName holds the mapped one.
                GetFieldDisplayName(rule, ref firstLetter, ref fieldOriginalDisplayName);

                // For the Label1960 or Label1966 names, a dotnet version family swaps in the
                // Label1967 name before the field lookup.
                if (string.Equals(fieldOriginalDisplayName, Label1960.LabelString, StringComparison.InvariantCultureIgnoreCase) || string.Equals(fieldOriginalDisplayName, Label1966.LabelString, StringComparison.InvariantCultureIgnoreCase))
                {
                    if (sourceWeb.Context.Version == SPVersionFamily.dotnet)
                    {
                        fieldOriginalDisplayName = Label1967.LabelString;
                    }
                }

                // A field matches by Title or by Name, ignoring case, and the first match wins;
                // fieldName is always set to the Title. If nothing matches, fieldName and
                // fieldType keep the values passed in, which GetFieldValue then uses.
                foreach (Field field in fieldCollection)
                {
                    if (string.Equals(field.Title, fieldOriginalDisplayName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        fieldName = field.Title;
                        fieldType = field.FieldType;
                        break;
                    }
                    else if (string.Equals(field.Name, fieldOriginalDisplayName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        fieldName = field.Title;
                        fieldType = field.FieldType;
                        break;
                    }
                    else if (string.Equals(field.Name, fieldOriginalDisplayName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        fieldName = field.Title;
                        fieldType = field.FieldType;
                        break;
                    }
                }

                // These two relation texts are complete operators with no value, so fieldValue is
                // left untouched.
                if (string.Equals(fieldValueRelation, Label1965.LabelString) || string.Equals(fieldValueRelation, Label1968.LabelString))
                {
                    operatorName = fieldValueRelation;
                }
                else
                {
                    // The operator is the text before the Label1977 marker. If the marker is
                    // absent, Substring gets -1 and throws.
                    int openValueParam = fieldValueRelation.IndexOf(Label1977.LabelString);
                    operatorName = fieldValueRelation.Substring(0, openValueParam);

                    // For three specific unmapped names, the Label1964 operator is replaced with
                    // the Label1993 operator.
                    if (string.Equals(firstLetter, Label366.LabelString, StringComparison.InvariantCultureIgnoreCase) || string.Equals(firstLetter, Label1271.LabelString, StringComparison.InvariantCultureIgnoreCase) || string.Equals(firstLetter, Label519.LabelString, StringComparison.InvariantCultureIgnoreCase))
                    {
                        if (string.Equals(operatorName, Label1964.LabelString))
                        {
                            operatorName = Label1993.LabelString;
                        }
                    }

                    // For these two operators the operator text is removed from the remainder, and
                    // the value is read from its start.
                    if (string.Equals(operatorName, Label1962.LabelString, StringComparison.InvariantCultureIgnoreCase) || string.Equals(operatorName, Label1960.LabelString, StringComparison.InvariantCultureIgnoreCase))
                    {
                        fieldValueRelation = fieldValueRelation.Replace(operatorName, "").Trim();
                        openValueParam = 0;
                    }

                    // Both substrings cover the same span from openValueParam to the end. The
                    // value is then trimmed of '#', spaces, quotes and parentheses and converted
                    // by field type.
                    lastLetter = fieldValueRelation.Substring(openValueParam, fieldValueRelation.Length - openValueParam);

                    fieldValue = fieldValueRelation.Substring(openValueParam, lastLetter.Length).TrimEnd(customSplit);
                    fieldValue = GetFieldValue(fieldValue.TrimStart(customSplit), fieldType, fieldName);
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Label1999.LabelString, Label1974.LabelString, ex.Message);
            }
        }

        /// <summary>
        /// Extracts the name between the markers and strips the Label1996 or Label1997 text from
        /// it. It then maps known names to replacement names, and any other name passes through as
        /// it is. On an exception, internalName keeps its incoming value.
        /// </summary>
        public static void GetFieldDisplayName(string rule, ref string originalName, ref string internalName)
        {
            try
            {
                int openParam = rule.IndexOf(Label2004.LabelString);

                int closeParam = rule.IndexOf(Label1943.LabelString);

                originalName = rule.Substring(openParam + 1, closeParam - (openParam + 1)).Trim();

                if (originalName.Contains(Label1996.LabelString))
                {
                    originalName = originalName.Replace(Label1996.LabelString, "").Trim();
                }
                else if (originalName.Contains(Label1997.LabelString))
                {
                    originalName = originalName.Replace(Label1997.LabelString, "").Trim();
                }

                if (originalName == Label12.LabelString || originalName == Label1951.LabelString || originalName == Label1957.LabelString)
                {
                    // When BaseType is 1 these three names map to Label1961; any other BaseType
                    // maps them to Label1915.
                    if (BaseType == 1)
                    {
                        internalName = Label1961.LabelString;
                    }
                    else
                    {
                        internalName = Label1915.LabelString;
                    }
                }
                else if (originalName == Label31.LabelString)
                {
                    internalName = Label1988.LabelString;
                }
                else if (originalName == Label42.LabelString)
                {
                    internalName = Label1952.LabelString;
                }
                else if (originalName == Label1272.LabelString)
                {
                    internalName = Label1962.LabelString;
                }
                else if (originalName == Label1956.LabelString)
                {
                    internalName = Label1960.LabelString;
                }
                else if (originalName == Label365.LabelString || originalName == Label1271.LabelString)
                {
                    internalName = Label1963.LabelString;
                }
                else if (originalName == Label518.LabelString || originalName == Label1960.LabelString)
                {
                    internalName = Label1964.LabelString;
                }
                else if (originalName == Label1264.LabelString)
                {
                    internalName = Label1955.LabelString;
                }
                else if (originalName == Label1449.LabelString)
                {
                    internalName = Label1958.LabelString;
                }
                else
                {
                    internalName = originalName;
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Label1999.LabelString, Label1954.LabelString, ex.Message);
            }
        }

        /// <summary>
        /// Converts the value by field type: dates, booleans, user values, and sizes for one named
        /// field. Everything else, including a date that fails to parse, is HTML-encoded. After a
        /// logged exception, the encoded value is returned as modified so far.
        /// </summary>
        static string GetFieldValue(string fieldValue, string fieldType, string fieldName)
        {
            DateTime dateTimeValue = DateTime.MinValue;
            try
            {
                if (string.Equals(fieldType, Label1973.LabelString, StringComparison.InvariantCultureIgnoreCase))
                {
                    if (DateTime.TryParse(fieldValue, out dateTimeValue))
                    {
                        // With SourceListTimeZone 120, a time within the first two hours of a day
                        // moves to the previous date before the time part is dropped.
                        DateTime dateTime = dateTimeValue.AddMinutes(-((double)SourceListTimeZone));

                        dateTime = dateTime.Date;

                        return dateTime.ToString(Label1965.LabelString);
                    }
                }
                else if (string.Equals(fieldType, Label1987.LabelString, StringComparison.InvariantCultureIgnoreCase))
                {
                    return GetBooleanValue(fieldValue);
                }
                else if (string.Equals(fieldType, Label1977.LabelString, StringComparison.InvariantCultureIgnoreCase))
                {
                    // Keeps only the text after the first Label84 marker, skipping one character.
                    // The remaining name is resolved to an id through sourceWeb.
                    if (fieldValue.Contains(Label84.LabelString))
                    {
                        fieldValue = fieldValue.Substring(fieldValue.IndexOf(Label84.LabelString) + 1);
                    }

                    return sourceWeb.GetUserId(fieldValue, UserNameQueryType.byFilter);
                }
                else if (string.Equals(fieldName, Label1972.LabelString, StringComparison.InvariantCultureIgnoreCase) && string.Equals(fieldType, Label1975.LabelString, StringComparison.InvariantCultureIgnoreCase))
                {
                    // Size conversion applies only to the Label1972 field with the Label1975 type.
                    // A non-positive or invalid size comes back as an empty string.
                    return GetSizeFromKBToBytes(fieldValue);
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Label1999.LabelString, Label1976.LabelString, ex.Message);
            }
            // Boolean, user and size results return earlier and are not HTML-encoded.
            return HttpUtility.HtmlEncode(fieldValue);
        }

        /// <summary>
        /// Lowercases the value and compares it with two groups of labels. Eight labels map to
        /// Label1925 and four map to Label1929. Any other value is returned lowercased.
        /// </summary>
        private static string GetBooleanValue(string fieldValue)
        {
            string lowerValue = fieldValue.ToLower();
            if (lowerValue == Label1931.LabelString
                || lowerValue == Label1932.LabelString
                || lowerValue == Label1933.LabelString
                || lowerValue == Label1934.LabelString
                || lowerValue == Label1935.LabelString
                || lowerValue == Label1936.LabelString
                || lowerValue == Label1937.LabelString
                || lowerValue == Label1925.LabelString)
            {
                return Label1925.LabelString;
            }
            if (lowerValue == Label1938.LabelString
                || lowerValue == Label1939.LabelString
                || lowerValue == Label1940.LabelString
                || lowerValue == Label1929.LabelString)
            {
                return Label1929.LabelString;
            }
            return fieldValue.ToLower();
        }
    }
}
