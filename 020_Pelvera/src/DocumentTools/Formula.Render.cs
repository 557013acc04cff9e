/*
 * Defines event data for a table field record, a name-value pair and a base page view class.
 * PageViewBase stores a caption, description, log folder and page list, and exposes them a second
 * time through explicit IActivityLogViewer members, so either name reads and writes the same
 * fields. Its load and serialize methods are empty virtual hooks for derived classes. Derived
 * classes also get the status updater and the cancel flag through protected fields.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using ActivityViews;
using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Application.UI;

namespace DocumentTools
{
    public class RecordEventArgs : EventArgs
    {
        string tableName;
        string fieldName;
        string defaultValue;
        string formula;
        string displayName;
        string dataType;
        int order;
        int width;

        /// <summary>
        /// Fills every field.
        /// </summary>
        internal RecordEventArgs(string tableName, int width, string fieldName, string displayName, string formula, string defaultValue, string dataType, int order)
        {
            this.tableName = tableName;
            this.fieldName = fieldName;
            this.defaultValue = defaultValue;
            this.formula = formula;
            this.displayName = displayName;
            this.dataType = dataType;
            this.width = width;
            this.order = order;
        }



        /// <summary>
        /// Sets only the table name, field name and order; DisplayName, DataType, DefaultValue and
        /// Formula return null, and Width returns 0.
        /// </summary>
        internal RecordEventArgs(string tableName, string fieldName, string displayName, int order)
        {
            this.tableName = tableName;
            this.fieldName = fieldName;
            this.order = order;
        }

        /// <summary>
        /// Stores only the table name, field name, display name and width; Order returns 0, and
        /// DataType, DefaultValue and Formula return null.
        /// </summary>
        internal RecordEventArgs(string tableName, string category, string name, int order, int width, string fieldName, string displayName, string description, string value)
        {
            this.tableName = tableName;
            this.fieldName = fieldName;
            this.displayName = displayName;
            this.width = width;


        }
        public int Order
        {
            get
            {
                return order;
            }
        }

        public string TableName
        {
            get
            {
                return tableName;
            }
        }

        public string FieldName
        {
            get
            {
                return fieldName;
            }
        }

        public string DisplayName
        {
            get
            {
                return displayName;
            }
        }

        public string DataType
        {
            get
            {
                return dataType;
            }
        }

        public string DefaultValue
        {
            get
            {
                return defaultValue;
            }
        }

        public string Formula
        {
            get
            {
                return formula;
            }
        }

        public int Width
        {
            get
            {
                return width;
            }
        }
    }

    /// <summary>
    /// Read-only after construction; the internal constructor means only code in the same assembly
    /// can create one.
    /// </summary>
    public class NamePair
    {
        string value;
        string name;

        internal NamePair(string name, string value)
        {
            this.name = name;
            this.value = value;
        }

        public string Name
        {
            get
            {
                return name;
            }
        }

        public string Value
        {
            get
            {
                return value;
            }
        }
    }

    public class PageViewBase : IActivityLogViewer, IPageSerializer
    {
        protected ProcessStatusUpdater statusUpdater;


        protected List<IWizardPage> columns;
        protected bool loadCancelled;
        string caption;
        string description;
        string logFolder;
        bool isDirty;
        bool isBusy;

        public string Caption
        {
            get
            {
                return caption;
            }
            set
            {
                caption = value;
            }
        }

        public string Description
        {
            get
            {
                return description;
            }
            set
            {
                description = value;
            }
        }

        public string LogFolder
        {
            get
            {
                return logFolder;
            }
            set
            {
                logFolder = value;
            }
        }

        public List<IWizardPage> Columns
        {
            get
            {
                return columns;
            }
            set
            {
                columns = value;
            }
        }

        /// <summary>
        /// These explicit interface members forward to the public properties: TaskName to Caption,
        /// TaskType to Description, ActivityLogPath to LogFolder and TaskActivityPages to Columns.
        /// </summary>
        string IActivityLogViewer.TaskName { get => Caption; set => Caption = value; }

        string IActivityLogViewer.TaskType { get => Description; set => Description = value; }

        string IActivityLogViewer.ActivityLogPath { get => LogFolder; set => LogFolder = value; }

        List<IWizardPage> IActivityLogViewer.TaskActivityPages { get => Columns; set => Columns = value; }

        /// <summary>
        /// Empty in the base; derived page views override these hooks.
        /// </summary>
        public virtual void Initialize(string pageViewName)
        {
        }

        public virtual void Load(string pageViewName)
        {
        }

        /// <summary>
        /// Only raises the protected loadCancelled flag for derived code to check and returns
        /// false; nothing in the base stops a load.
        /// </summary>
        public virtual bool CancelLoad(string pageViewName)
        {
            loadCancelled = true;
            return false;
        }

        /// <summary>
        /// Process.Start is given the folder path. Any exception it throws, such as for an unset or
        /// missing path, is shown in a warning message box instead of propagating.
        /// </summary>
        public void OpenLogFolder()
        {
            try
            {
                System.Diagnostics.Process.Start(LogFolder);
            }
            catch (Exception ex)
            {
                MessageBox.Show("Unable to open the log folder " + StringFormat.Quotes(LogFolder) + "\n\n" + ex.Message, "Open Log Folder", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
        /// <summary>
        /// IsDirty and IsBusy are plain flags that the base never sets itself.
        /// </summary>
        public bool IsDirty
        {
            get
            {
                return isDirty;
            }
            set
            {
                isDirty = value;
            }
        }
        public bool IsBusy
        {
            get
            {
                return isBusy;
            }
            set
            {
                isBusy = value;
            }
        }

        /// <summary>
        /// Kept in the protected statusUpdater field for derived classes; the base itself never
        /// calls it.
        /// </summary>
        public void SetStatusUpdater(ProcessStatusUpdater updater)
        {
            statusUpdater = updater;
        }

        /// <summary>
        /// Empty in the base, like Initialize and Load.
        /// </summary>
        public virtual void Serialize(string pageViewName, string fileName)
        {
        }
    }
}
