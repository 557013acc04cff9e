using System;
using App.Resources;
using Diagnostics2;

namespace App.Sharepoint.Export
{
    /// <summary>
    /// ItemData
    /// </summary>
    internal sealed class ItemLinkRecord : ExportTasks.DatabaseEntity
    {
        /// <summary>
        /// SourceUrl
        /// </summary>
        public string SourceUrl { get; set; }

        /// <summary>
        /// ItemId
        /// </summary>
        public string ItemId { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="ItemLinkRecord" /> class.
        /// </summary>
        public ItemLinkRecord()
        {
            // Empty strings, not null, are the defaults, so the error log in ReadEntity has text
            // to write even if a read fails early.
            SourceUrl = string.Empty;
            ItemId = string.Empty;
        }

        /// <summary>
        /// Reads the Entitiy.
        /// </summary>
        /// <param name="reader">Database reader.</param>
        public void ReadEntity(System.Data.Common.DbDataReader reader)
        {
            // A failed read is only logged. Fields read before the failure keep their new values,
            // and the rest keep their old ones.
            try
            {
                SourceUrl = reader.GetString(reader.GetOrdinal(StringTable.DecodeAt3358Len18()));
                // This column name is also used by ItemVersionRecord, so both records read the
                // item ID from the same column.
                ItemId = reader.GetString(reader.GetOrdinal(StringTable.ReadText218()));
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.DecodeAt8062Len38(), StringTable.DecodeAt7472Len20(), ItemId, SourceUrl, ex.Message, ex.StackTrace);
            }
        }
    }

    /// <summary>
    /// ItemDataEntry
    /// </summary>
    internal sealed class ItemVersionRecord : ExportTasks.DatabaseEntity
    {
        /// <summary>
        /// ExportDate
        /// </summary>
        public DateTime ExportDate { get; set; }

        /// <summary>
        /// Version
        /// </summary>
        public string Version { get; set; }

        /// <summary>
        /// SourceUrl
        /// </summary>
        public string SourceUrl { get; set; }

        /// <summary>
        /// ItemId
        /// </summary>
        public string ItemId { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="ItemVersionRecord" /> class.
        /// </summary>
        public ItemVersionRecord()
        {
            // DateTime.MinValue means no date was read, for example when the read failed before
            // the date column.
            ExportDate = DateTime.MinValue;
            Version = string.Empty;
            SourceUrl = string.Empty;
            ItemId = string.Empty;
        }

        /// <summary>
        /// Reads the Entitiy.
        /// </summary>
        /// <param name="reader">Database reader.</param>
        public void ReadEntity(System.Data.Common.DbDataReader reader)
        {
            try
            {
                // GetDateTime throws on a null database value. The catch then leaves ExportDate
                // and all later fields unchanged.
                ExportDate = reader.GetDateTime(reader.GetOrdinal(StringTable.DecodeAt3320Len20()));
                Version = reader.GetString(reader.GetOrdinal(StringTable.DecodeAt3342Len14()));
                // The URL column is given by a different entry in the string table than the one
                // ItemLinkRecord uses.
                SourceUrl = reader.GetString(reader.GetOrdinal(StringTable.DecodeAt34226Len18()));
                ItemId = reader.GetString(reader.GetOrdinal(StringTable.ReadText218()));
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.DecodeAt18000Len38(), StringTable.DecodeAt7472Len20(), ItemId, SourceUrl, ex.Message, ex.StackTrace);
            }
        }
    }

    /// <summary>
    /// Action Log
    /// </summary>
    internal class ActionLogEntry
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="ActionLogEntry" /> class.
        /// </summary>
        public ActionLogEntry()
        {
            // The time is taken when the entry is built, not when it is written to the log.
            ActionTime = DateTime.Now;
            // -1 means no source has been given.
            SourceIndex = -1;
            ActionSourceAbsoluteURL = string.Empty;
            ActionSourceBaseURL = string.Empty;
            ActionItemName = string.Empty;
            ActionDestination = string.Empty;
            ActionFileVersion = string.Empty;
            ActionFileSize = string.Empty;
            // 0 is the default for both the result and the item type until a caller sets them.
            ActionResult = 0;
            ActionRemarks = string.Empty;
            ActionResolutionTip = string.Empty;
            ActionStatus = string.Empty;
            ActionItemType = 0;
            ActionID = string.Empty;
        }

        /// <summary>
        /// ActionDestination
        /// </summary>
        public string ActionDestination { get; set; }

        /// <summary>
        /// ActionFileSize
        /// </summary>
        public string ActionFileSize { get; set; }

        /// <summary>
        /// ActionFileVersion
        /// </summary>
        public string ActionFileVersion { get; set; }

        /// <summary>
        /// ActionID
        /// </summary>
        public string ActionID { get; set; }

        /// <summary>
        /// ActionItemName
        /// </summary>
        public string ActionItemName { get; set; }

        /// <summary>
        /// ActionItemType
        /// </summary>
        public int ActionItemType { get; set; }

        /// <summary>
        /// ActionRemarks
        /// </summary>
        public string ActionRemarks { get; set; }

        /// <summary>
        /// ActionResolutionTip
        /// </summary>
        public string ActionResolutionTip { get; set; }

        /// <summary>
        /// ActionResult
        /// </summary>
        public int ActionResult { get; set; }

        /// <summary>
        /// ActionSourceAbsoluteURL
        /// </summary>
        public string ActionSourceAbsoluteURL { get; set; }

        /// <summary>
        /// ActionSourceBaseURL
        /// </summary>
        public string ActionSourceBaseURL { get; set; }

        /// <summary>
        /// ActionStatus
        /// </summary>
        public string ActionStatus { get; set; }

        /// <summary>
        /// ActionTime
        /// </summary>
        public DateTime ActionTime { get; set; }

        /// <summary>
        /// SourceIndex
        /// </summary>
        public int SourceIndex { get; set; }
    }

    /// <summary>
    /// ExportSessionBase
    /// </summary>
    internal class ExportSessionBase
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="ExportSessionBase" /> class.
        /// </summary>
        public ExportSessionBase()
        {
        }
    }
}
