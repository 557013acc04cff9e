/*
 * Defines two event-argument types that carry data from a publisher to its subscribers.
 * MessageEventArgs holds a category, name, value, code, flags and up to seven unsigned counters,
 * and PairEventArgs holds a key and text. Both are filled only by internal constructors and expose
 * only getters, so an instance does not change after it is built. The five MessageEventArgs
 * constructors set more fields as they take more arguments, and any field left unset keeps its
 * default of null or zero. Which argument FirstValue through SeventhValue return depends on the
 * constructor that filled them.
 */
using System;

namespace App.Core
{
    /// <summary>
    /// Category stays null when either of the first two constructors is used, because only the
    /// three constructors with a source argument assign it.
    /// </summary>
    public class MessageEventArgs : EventArgs
    {
        /// <summary>
        /// The field names do not decide what a property returns; for example FirstValue reads
        /// lTotalUsedVirtualMemory, which the twelve-argument constructor fills from its
        /// paging-used argument.
        /// </summary>
        private string strExceptionSource;
        private string strExceptionInfo;
        private string strExceptionMessage;
        private int nExceptionId;
        private int nStatusFlag;

        /// <summary>
        /// Seven counters are read back through FirstValue to SeventhValue. The ten-argument
        /// constructor never assigns lAllocatedPagingFileMemory or lAvailablePagingFileMemory, so
        /// FifthValue and SixthValue read 0 after it.
        /// </summary>
        private ulong lTotalUsedPhysicalMemory;
        private ulong lTotalAvailablePhysicalMemory;
        private ulong lTotalUsedVirtualMemory;
        private ulong lTotalAvailableVirtualMemory;
        private ulong lTotalUsedPagingFileMemory;
        private ulong lAllocatedPagingFileMemory;
        private ulong lAvailablePagingFileMemory;

        /// <summary>
        /// MessageEventArgs class constructor
        /// </summary>
        /// <param name="strExceptionInfo">
        /// Name of the message
        /// </param>
        /// <param name="strExceptionMessage">
        /// Value of the message
        /// </param>
        internal MessageEventArgs(string strExceptionInfo,
                                  string strExceptionMessage)
        {
            this.strExceptionInfo = strExceptionInfo;
            this.strExceptionMessage = strExceptionMessage;
            // Code and Flags are zeroed here, while Category and all seven counters keep their
            // defaults of null and 0.
            this.nExceptionId = 0;
            this.nStatusFlag = 0;
        }

        /// <summary>
        /// MessageEventArgs class constructor
        /// </summary>
        /// <param name="strExceptionInfo">
        /// Name of the message
        /// </param>
        /// <param name="strExceptionMessage">
        /// Value of the message
        /// </param>
        /// <param name="nExceptionId">
        /// Code of the message
        /// </param>
        internal MessageEventArgs(string strExceptionInfo,
                                  string strExceptionMessage,
                                  int nExceptionId)
        {
            this.strExceptionInfo = strExceptionInfo;
            this.strExceptionMessage = strExceptionMessage;
            // Only Code differs from the two-argument form; Category and every counter stay at
            // their defaults.
            this.nExceptionId = nExceptionId;
            this.nStatusFlag = 0;
        }

        /// <summary>
        /// MessageEventArgs class constructor
        /// </summary>
        /// <param name="strExceptionSource">
        /// Category of the message
        /// </param>
        /// <param name="strExceptionInfo">
        /// Name of the message
        /// </param>
        /// <param name="strExceptionMessage">
        /// Value of the message
        /// </param>
        /// <param name="nExceptionId">
        /// Code of the message
        /// </param>
        internal MessageEventArgs(string strExceptionSource,
                                  string strExceptionInfo,
                                  string strExceptionMessage,
                                  int nExceptionId)
        {
            this.strExceptionSource = strExceptionSource;
            this.strExceptionInfo = strExceptionInfo;
            this.strExceptionMessage = strExceptionMessage;
            this.nExceptionId = nExceptionId;
            // Flags is forced to 0 and every counter stays 0, so only the string fields and Code
            // carry data.
            this.nStatusFlag = 0;
        }

        /// <summary>
        /// MessageEventArgs class constructor
        /// </summary>
        /// <param name="strExceptionSource">
        /// Category of the message
        /// </param>
        /// <param name="strExceptionInfo">
        /// Name of the message
        /// </param>
        internal MessageEventArgs(string strExceptionSource,
                                  string strExceptionInfo,
                                  string strExceptionMessage,
                                  int nExceptionId,
                                  int nStatusFlag,
                                  ulong lTotalPhysicalMemory_Used,
                                  ulong lTotalPhysicalMemory_Available,
                                  ulong lTotalVirtualMemory_Used,
                                  ulong lTotalVirtualMemory_Available,
                                  ulong lTotalPagingMemory_Used)
        {
            // Each argument goes to the field of matching name. Numbering the five memory
            // arguments 1 to 5 in parameter order, the properties read FourthValue=1,
            // ThirdValue=2, FirstValue=3, SecondValue=4 and SeventhValue=5, with FifthValue and
            // SixthValue at 0.
            this.strExceptionSource = strExceptionSource;
            this.strExceptionInfo = strExceptionInfo;
            this.strExceptionMessage = strExceptionMessage;
            this.nExceptionId = nExceptionId;
            this.nStatusFlag = nStatusFlag;
            this.lTotalUsedPhysicalMemory = lTotalPhysicalMemory_Used;
            this.lTotalAvailablePhysicalMemory = lTotalPhysicalMemory_Available;
            this.lTotalUsedVirtualMemory = lTotalVirtualMemory_Used;
            this.lTotalAvailableVirtualMemory = lTotalVirtualMemory_Available;
            this.lTotalUsedPagingFileMemory = lTotalPagingMemory_Used;
        }

        /// <summary>
        /// MessageEventArgs class constructor
        /// </summary>
        /// <param name="strExceptionSource">
        /// Category of the message
        /// </param>
        /// <param name="strExceptionInfo">
        /// Name of the message
        /// </param>
        internal MessageEventArgs(string strExceptionSource,
                                  string strExceptionInfo,
                                  string strExceptionMessage,
                                  int nExceptionId,
                                  int nStatusFlag,
                                  ulong lTotalPhysicalMemory_Used,
                                  ulong lTotalPhysicalMemory_Available,
                                  ulong lTotalVirtualMemory_Used,
                                  ulong lTotalVirtualMemory_Available,
                                  ulong lTotalPagingMemory_Used,
                                  ulong lTotalPagingMemory_Allocated,
                                  ulong lTotalPagingMemory_Available)
        {
            // The memory arguments are stored crosswise rather than by name. Numbering the seven
            // memory arguments 1 to 7 in parameter order (physical used, physical available,
            // virtual used, virtual available, paging used, paging allocated, paging available),
            // FirstValue through SeventhValue read 5, 6, 4, 3, 1, 2, 7.
            this.strExceptionSource = strExceptionSource;
            this.strExceptionInfo = strExceptionInfo;
            this.strExceptionMessage = strExceptionMessage;
            this.nExceptionId = nExceptionId;
            this.nStatusFlag = nStatusFlag;
            this.lTotalUsedVirtualMemory = lTotalPagingMemory_Used;
            this.lTotalAvailableVirtualMemory = lTotalPagingMemory_Allocated;
            this.lTotalAvailablePhysicalMemory = lTotalVirtualMemory_Available;
            this.lTotalUsedPhysicalMemory = lTotalVirtualMemory_Used;
            this.lAllocatedPagingFileMemory = lTotalPhysicalMemory_Used;
            this.lAvailablePagingFileMemory = lTotalPhysicalMemory_Available;
            this.lTotalUsedPagingFileMemory = lTotalPagingMemory_Available;
        }

        /// <summary>
        /// Retrieves the category
        /// </summary>
        public string Category
        {
            get
            {
                // Null after either of the first two constructors.
                return this.strExceptionSource;
            }
        }

        /// <summary>
        /// Retrieves the name
        /// </summary>
        public string Name
        {
            get
            {
                return this.strExceptionInfo;
            }
        }

        /// <summary>
        /// Retrieves the value
        /// </summary>
        public string Value
        {
            get
            {
                return this.strExceptionMessage;
            }
        }

        /// <summary>
        /// Retrieves the code
        /// </summary>
        public int Code
        {
            get
            {
                // Zero after the two-argument constructor.
                return this.nExceptionId;
            }
        }

        /// <summary>
        /// Retrieves the flags
        /// </summary>
        public int Flags
        {
            get
            {
                // Only the ten- and twelve-argument constructors set this; every other constructor
                // stores 0.
                return this.nStatusFlag;
            }
        }

        public ulong FirstValue
        {
            get
            {
                // Holds the virtual-used argument after the ten-argument constructor but the
                // paging-used argument after the twelve-argument one.
                return this.lTotalUsedVirtualMemory;
            }
        }

        public ulong SecondValue
        {
            get
            {
                return this.lTotalAvailableVirtualMemory;
            }
        }

        public ulong ThirdValue
        {
            get
            {
                return this.lTotalAvailablePhysicalMemory;
            }
        }

        public ulong FourthValue
        {
            get
            {
                return this.lTotalUsedPhysicalMemory;
            }
        }

        public ulong SixthValue
        {
            get
            {
                // Declared before FifthValue but independent of it; filled only by the
                // twelve-argument constructor, from its physical-available argument, and 0 after
                // any other constructor.
                return this.lAvailablePagingFileMemory;
            }
        }

        public ulong FifthValue
        {
            get
            {
                // Filled only by the twelve-argument constructor, from its physical-used argument;
                // 0 after any other constructor.
                return this.lAllocatedPagingFileMemory;
            }
        }

        public ulong SeventhValue
        {
            get
            {
                // Holds the paging-used argument after the ten-argument constructor and the
                // paging-available argument after the twelve-argument one.
                return this.lTotalUsedPagingFileMemory;
            }
        }
    }

    /// <summary>
    /// Unlike MessageEventArgs, this type does not derive from EventArgs;
    /// EventPublisher.RaisePairReceived builds it for PairReceived subscribers.
    /// </summary>
    public class PairEventArgs
    {
        private string strText;
        private string strKey;

        /// <summary>
        /// PairEventArgs class constructor
        /// </summary>
        /// <param name="strKey">
        /// Key of the pair
        /// </param>
        /// <param name="strText">
        /// Text of the pair
        /// </param>
        internal PairEventArgs(string strKey, string strText)
        {
            // Both values are stored as given with no checks, so a null key or text comes back as
            // null from Key or Text.
            this.strKey = strKey;
            this.strText = strText;
        }

        /// <summary>
        /// Retrieves the key
        /// </summary>
        public string Key
        {
            get
            {
                return strKey;
            }
        }

        /// <summary>
        /// Retrieves the text
        /// </summary>
        public string Text
        {
            get
            {
                return strText;
            }
        }
    }
}
