/*
 * Holds a task's rule filters and stores them as XML in the task's rule-settings file, reading
 * that file back through CreateInstance and writing it through Save.
 */
using System;
using System.Xml;
using System.Xml.Serialization;
using System.Collections.Generic;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;

namespace Pelvera.XPlica.Exporting.Model
{
    [Serializable]
    [System.Xml.Serialization.XmlType("RuleSettings", Namespace = "http://schemas.pelvera.com/xplica2010/rulesettings/")]
    public class RuleSettings : TaskBase
    {
        /// <summary>
        /// XmlSerializer needs this parameterless constructor to deserialize the class.
        /// </summary>
        public RuleSettings()
            : base("", "")
        {

        }

        internal RuleSettings(string taskName, string taskType)
            : base(taskName, taskType)
        {
        }

        /// <summary>
        /// A non-empty name loads the task's rule-settings file. If that gives null, a fresh
        /// instance is returned and the name is also recorded in the static _taskName. An empty
        /// name skips loading.
        /// </summary>
        public static RuleSettings CreateInstance(string taskName, string taskType)
        {
            if (taskName != "")
            {
                RuleSettings rule = XmlSerializationManager<RuleSettings>.Deserialize(TaskBase.GetRuleSettingsFile(taskName));
                if (rule == null)
                {
                    _taskName = taskName;
                    return new RuleSettings(taskName, taskType);
                }
                else
                    return rule;
            }
            else
            {
                return new RuleSettings(taskName, taskType);
            }
        }

        private static string _taskName = "";

        public void SetTaskName(string taskName)
        {
            base.TaskName = taskName;
        }

        /// <summary>
        /// Serialized as a "Filters" element whose items are also named "Filters".
        /// </summary>
        [System.Xml.Serialization.XmlArray("Filters")]
        [System.Xml.Serialization.XmlArrayItem("Filters")]
        public List<RulePair> Filters = new List<RulePair>();

        /// <summary>
        /// Ignores all three flags and always writes the whole object to RuleSettingsFile,
        /// returning true.
        /// </summary>
        public override bool Save(bool includeSch, bool includeRule, bool isOldTask)
        {
            XmlSerializationManager<RuleSettings>.Serialize(this, base.RuleSettingsFile);
            return true;
        }
    }
}
