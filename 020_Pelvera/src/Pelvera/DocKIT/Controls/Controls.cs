/*
 * Settings holders for string functions (regex, split, left, trims, clear), plus a type converter
 * for time formats. Each is marked Serializable and given an XmlType name, so its public
 * properties round-trip through XML under that name. The DisplayName, Description and Editor
 * attributes govern how a property grid labels, explains and edits each property. The myEditor UI
 * type editor handles every Property member that carries it. TimeFormatConverter supplies a fixed
 * drop-down of format strings and rejects anything else.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;

namespace Pelvera.DocKIT.Controls
{
    #region Property Grid
    /// <summary>
    /// This type has no members, so XML serialization writes only an empty element under the
    /// PropertyGrid name.
    /// </summary>
    [Serializable]
    [System.Xml.Serialization.XmlType("PropertyGrid")]
    public class PropertyGrid
    {

    }
    #endregion

    #region Regular Expression 

    [Serializable]
    [System.Xml.Serialization.XmlType("RegularExpressionFunctionSetting")]
    public class RegularExpressionFunctionSetting
    {
        /// <summary>
        /// Both fields start as empty strings, so a fresh instance is never null for either value.
        /// </summary>
        private string _property = string.Empty;
        private string _pattern = string.Empty;

        [DisplayName("Property or Value")]
        [Editor(typeof(myEditor), typeof(UITypeEditor))]
        [Description("Property is the free text or field name of which the right part is to be determined.")]
        public string Property { set { _property = value; } get { return _property; } }

        [Description("The pattern consists of various regular expression language elements that symbolically describe the string to match.")]
        public string Pattern { set { _pattern = value; } get { return _pattern; } }
    }

    #endregion

    #region Split

    [Serializable]
    [System.Xml.Serialization.XmlType("SplitFunctionSetting")]
    public class SplitFunctionSettings
    {
        private string _property = string.Empty;
        /// <summary>
        /// Unlike _property, _splitter has no initializer and stays null until set; _level starts
        /// at 0.
        /// </summary>
        private string _splitter;
        private int _level;



        [DisplayName("Property or Value")]
        [Editor(typeof(myEditor), typeof(UITypeEditor))]
        [Description("Property is the free text or field name of which the right part is to be determined.")]
        public string Property { set { _property = value; } get { return _property; } }

        [Description("The splitter delimits the substrings from parameter value.")]
        public string Splitter { set { _splitter = value; } get { return _splitter; } }

        /// <summary>
        /// The setter takes any int, including zero and negative numbers, with no range check.
        /// </summary>
        [Description("The level of item to be extracted from parameter value.")]
        public int Level { set { _level = value; } get { return _level; } }
    }

    #endregion

    #region Left

    [Serializable]
    [System.Xml.Serialization.XmlType("LeftFunctionSettings")]
    public class LeftFunctionSettings
    {

        private string _property = string.Empty;
        [Description("Property is the free text or field name where the initial partial words are to be determined.")]
        [Editor(typeof(myEditor), typeof(UITypeEditor))]
        [DisplayName("Property or Value")]
        public string Property { set { _property = value; } get { return _property; } }

        /// <summary>
        /// The default of 1 matches the description's promise of one character when no count is
        /// given.
        /// </summary>
        private int _count = 1;
        [Description("The count specifies the number of characters to be returned. If it is not defined, one character is returned.")]
        public int Count { set { _count = value; } get { return _count; } }


    }

    #endregion

    #region Left Trim

    [Serializable]
    [System.Xml.Serialization.XmlType("LtrimFunctionSettings")]
    public class LTrimFunctionSettings
    {
        private string _property = string.Empty;
        /// <summary>
        /// Count starts at 1, as in LeftFunctionSettings, and the setter accepts any value.
        /// </summary>
        private int _count = 1;


        [DisplayName("Property or Value")]
        [Editor(typeof(myEditor), typeof(UITypeEditor))]
        [Description("Property is the free text or field name of which the left part is to be removed.")]
        public string Property { set { _property = value; } get { return _property; } }

        [Description("The count specifies the number of characters to be returned. If it is not defined, one character is returned.")]
        public int Count { set { _count = value; } get { return _count; } }
    } 

    #endregion

    #region Right Trim

    [Serializable]
    [System.Xml.Serialization.XmlType("RtrimFunctionSettings")]
    public class RTrimFunctionSettings
    {
        private string _property = string.Empty;
        /// <summary>
        /// Same defaults as the left trim settings: empty Property and a Count of 1.
        /// </summary>
        private int _count = 1;

        [Editor(typeof(myEditor), typeof(UITypeEditor))]
        [DisplayName("Property or Value")]
        [Description("Property is the free text or field name of which the right part is to be removed.")]
        public string Property { set { _property = value; } get { return _property; } }

        [Description("The count specifies the number of characters to be returned. If it is not defined, one character is returned.")]
        public int Count { set { _count = value; } get { return _count; } }
    }

    #endregion

    #region Clear

    [Serializable]
    [System.Xml.Serialization.XmlType("clearFunctionSettings")]
    public class ClearFunctionSettings
    {
        private string _property = string.Empty;


        /// <summary>
        /// This property has neither DisplayName nor Description, so a property grid lists it as
        /// "Property" with no help text.
        /// </summary>
        [Editor(typeof(myEditor),
                        typeof(UITypeEditor))]
        public string Property { set { _property = value; } get { return _property; } }

    }

    #endregion

    #region Time Converter

    /// <summary>
    /// Deriving from StringConverter keeps the value a plain string; the overrides below only add a
    /// list of standard choices.
    /// </summary>
    [Serializable]
    [System.Xml.Serialization.XmlType("timeconv")]
    public class TimeFormatConverter : StringConverter
    {
        /// <summary>
        /// Returning true makes a property grid show these values in a drop-down.
        /// </summary>
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // A new collection is built on each call, in this order. In .NET patterns, H is a
            // 24-hour hour, h a 12-hour hour, tt the AM/PM designator, and quoted text such as '
            // Uhr ' is copied literally.
            return new StandardValuesCollection(new string[]{
                                                "<No Time>",
                                                "H.m",
                                                "H.m.s",
                                                "H.m' Uhr '",
                                                "H:m",
                                                "H:m:s",
                                                "h.m",
                                                "h.m tt",
                                                "h.m.s",
                                                "h.m.s tt",
                                                "h:m",
                                                "h:m tt",
                                                "h:m:s",
                                                "h:m:s tt",
                                                "h:m:s.tt"});
        }

        /// <summary>
        /// Exclusive means the grid accepts only entries from the list above.
        /// </summary>
        public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
        {
            // Do not allow custom entered values
            return true;
        }
    }

    #endregion


}
