using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;

namespace Pelvera.XPlica.Exporting.Model
{    
    /// <summary>
    /// Settings root for feature exclusion; an empty ExcludeFeatures list makes Contains and
    /// ContainsKey return false for every input.
    /// </summary>
    [XmlType("FeatureManager", Namespace = "http://schemas.pelvera.com/XPlica2010/FeatureManager/")]
    public class FeatureManager
    {
        /// <summary>
        /// Each entry is written as an ExcludeFeatures element inside an ExcludeFeatures wrapper,
        /// so renaming either name stops older saved files from loading their entries.
        /// </summary>
        [XmlArray("ExcludeFeatures")]
        [XmlArrayItem("ExcludeFeatures")]
        public List<Feature> ExcludeFeatures = new List<Feature>();
        [XmlAttribute]
        public bool doesExclude = true;
        [XmlAttribute]
        public bool doesCustomized = false;
        /// <summary>
        /// Function to check whether the feature is present in Exclude List
        /// </summary>
        /// <param name="featureName">It contains the Feature Name</param>
        /// <returns>Returns true if the feature name is present else false</returns>

        public bool Contains(string featureName)
        {
            bool returnValue = false;
            // Matching trims both sides and ignores case, so " MyFeature " matches "myfeature"; a
            // null DisplayName or featureName throws here.
            IEnumerable<Feature> feature = from c in this.ExcludeFeatures
                                           where ((string.Equals(c.DisplayName.Trim(), featureName.Trim(), StringComparison.InvariantCultureIgnoreCase) == true))
                                           select c;

            // The query result is never null; only the count decides the result.
            if (feature != null && feature.Count() > 0)
            {
                returnValue = true;
            }
            return returnValue;
        }
        /// <summary>
        /// Function to check whether the feature is present in Exclude List based in Feature Id
        /// </summary>
        /// <param name="id">It contains the feature Id</param>
        /// <returns>Returns true if the feature Id is present in the list</returns>

        public bool ContainsKey(string id)
        {
            bool returnValue = false;
            // Same trimmed, case-insensitive rule as Contains, but on ID; a null ID in any entry
            // or a null argument throws.
            IEnumerable<Feature> feature = from c in this.ExcludeFeatures
                                           where ((string.Equals(c.ID.Trim(), id.Trim(), StringComparison.InvariantCultureIgnoreCase) == true))
                                           select c;

            if (feature != null && feature.Count() > 0)
            {
                returnValue = true;
            }
            return returnValue;
        }
        /// <summary>
        /// Function to add new feature to the exclude list
        /// </summary>
        /// <param name="featureName">It contains the feature name</param>
        /// <param name="id">It contains the feature Id</param>
        public void Add(string featureName, string id)
        {
            // No duplicate check is made, so adding the same name or ID twice stores two entries.
            Feature featureManager = new Feature(featureName, id);
            this.ExcludeFeatures.Add(featureManager);
        }        
    }

    public class Feature
    {
        [XmlAttribute]
        public string DisplayName = "";
        [XmlAttribute]
        public string ID = "";
        public Feature()
        {
            this.DisplayName = "";
            this.ID = "";
        }
        public Feature(string featureName, string id)
        {
            this.DisplayName = featureName;
            this.ID = id;
        }
    }
}
