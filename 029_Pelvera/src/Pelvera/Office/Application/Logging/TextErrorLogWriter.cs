/*
 * Appends tab-separated error entries to a text file named after the product inside a configurable
 * folder. The file is opened and closed around every single write. Each write goes through
 * OpenStreamWriter, which may wait on a named system semaphore, creates the folder if needed, and
 * compares the file's first line with the current product description. It then appends, or
 * truncates the file and writes a fresh header block, and CloseStreamWriter closes the streams and
 * releases the semaphore. Setting ErrorLogPath creates the semaphore and does one open/close pass,
 * so ProductName, ProductLongName, ProductVersion, GatewaySignalName and EnableSignaling should be
 * set before it.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections;
using System.IO;
using System.Management;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Text;
using System.Threading;

namespace Pelvera.Office.Application.Logging
{
    internal class TextErrorLogWriter : IErrorLogWriter, IDisposable
    {
        // Private member variables
        private string _errorLogPath;
        private string _productName;
        private string _productLongName;
        private string _productVersion;
        /// <summary>
        /// When false, OpenStreamWriter never waits on the semaphore, even if one was created.
        /// </summary>
        private bool _enableSignaling;
        /// <summary>
        /// Name handed to the Semaphore constructor, so every process using the same name shares
        /// one lock.
        /// </summary>
        private string _gatewaySignalName;

        private ArrayList _logHeaders;
        /// <summary>
        /// Semaphore with a single slot that serializes access to the log file between processes;
        /// created by InitializeGatewayObjects.
        /// </summary>
        private Semaphore _logGateWay;
        /// <summary>
        /// True only between a successful WaitOne in OpenStreamWriter and the matching Release.
        /// This keeps each wait to at most one release.
        /// </summary>
        private bool _gatewayHeld;

        private FileStream errorStream;
        private StreamWriter errorStreamWriter;
        private System.DateTime currentTime;
        private string formatString;
        /// <summary>
        /// True once the file is known to start with the current header; changing the path, product
        /// fields or headers clears it so the next open checks the file again.
        /// </summary>
        private bool isHeaderAvailable;
        /// <summary>
        /// Chosen by OpenStreamWriter: CreateNew for a missing file, Append when the header
        /// matches, Truncate when it does not.
        /// </summary>
        private FileMode fileMode;

        // Constructor
        internal TextErrorLogWriter()
        {
            // Initialize private members
            _enableSignaling = false;
            _gatewaySignalName = string.Empty;
            _logGateWay = null;
            _errorLogPath = null;
            _productName = null;
            _productVersion = null;
            _logHeaders = null;

            errorStream = null;
            errorStreamWriter = null;
            currentTime = System.DateTime.Now;

            formatString = "MM/dd/yyyy HH:mm:ss";
            isHeaderAvailable = false;
            fileMode = FileMode.CreateNew;
        }

        // Dispose
        public void Dispose()
        {
            // Streams are closed first, which also releases a held semaphore slot;
            // CloseGatewayObjects then closes the semaphore handle itself.
            this.CloseStreamWriter();
            this.CloseGatewayObjects();
        }

        // Properties of private member variables (accessors)
        public string ErrorLogFile
        {
            get
            {
                // Example: path C:\Logs and product Foo give C:\Logs\FooErrorLog.txt; a null
                // product name formats as empty, giving C:\Logs\ErrorLog.txt.
                return string.Format("{0}\\{1}ErrorLog.txt", ErrorLogPath, ProductName);
            }
        }
        public string ErrorLogPath
        {
            get
            {
                return _errorLogPath;
            }
            set
            {
                try
                {
                    // The comparison ignores case, so changing only letter case does nothing; the
                    // first assignment always runs because the field starts null.
                    if (_errorLogPath is null | string.Compare(_errorLogPath, value, true) != 0)
                    {
                        _errorLogPath = value;
                        isHeaderAvailable = false;
                        fileMode = FileMode.CreateNew;
                        // The semaphore is created before the trial open, so that open can already
                        // take the lock when signaling is enabled.
                        InitializeGatewayObjects();
                        // This open/close pair creates the folder and file and writes or verifies
                        // the header at once, so a bad path fails here instead of at the first
                        // entry.
                        OpenStreamWriter();
                        CloseStreamWriter();
                    }
                }
                catch (HeaderCheckingFailedException ex)
                {
                    ProjectData.SetProjectError(ex);
                    HeaderCheckingFailedException e = ex;
                    // Header check failures pass through unchanged; all other failures are wrapped
                    // as FileOpenFailedException carrying only the message.
                    throw;
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    Exception e = ex;
                    throw new FileOpenFailedException(e.Message);
                }
            }
        }
        public ArrayList LogHeaders
        {
            get
            {
                // Callers get a shallow copy, so changing the returned list does not change the
                // stored one.
                if (_logHeaders != null)
                    return (ArrayList)_logHeaders.Clone();
                else
                    return null;
            }
            set
            {
                // A null value is ignored and the current headers stay. Replacing an existing list
                // clears the header flag so the new headers are written on the next open; the
                // first assignment only copies.
                if (value != null)
                {
                    if (_logHeaders != null)
                    {
                        _logHeaders.Clear();
                        _logHeaders = (ArrayList)value.Clone();
                        isHeaderAvailable = false;
                    }
                    else
                    {
                        _logHeaders = new ArrayList(value);
                    }
                }
            }
        }
        public bool EnableSignaling
        {
            get
            {
                return _enableSignaling;
            }
            set
            {
                _enableSignaling = value;
            }
        }
        public string GatewaySignalName
        {
            get
            {
                return _gatewaySignalName;
            }
            set
            {
                _gatewaySignalName = value;
            }
        }
        public string ProductLongName
        {
            get
            {
                return _productLongName;
            }
            set
            {
                // The file's first line is compared against ProductLongName and ProductVersion, so
                // changing either forces a recheck.
                isHeaderAvailable = false;
                _productLongName = value;
            }
        }
        public string ProductName
        {
            get
            {
                return _productName;
            }
            set
            {
                // ProductName also feeds ErrorLogFile, so the next write may go to a different
                // file.
                isHeaderAvailable = false;
                _productName = value;
            }
        }
        public string ProductVersion
        {
            get
            {
                return _productVersion;
            }
            set
            {
                isHeaderAvailable = false;
                _productVersion = value;
            }
        }

        // Writes an entry into the Text file
        public bool WriteToLog(string moduleName, string functionName, string errorMessage)
        {
            bool success = false;
            try
            {
                // Opening may block on the semaphore, and it may truncate the file and write a new
                // header before this entry.
                this.OpenStreamWriter();
                if (errorStreamWriter != null)
                {
                    StringBuilder buffer = new StringBuilder();
                    // Layout: timestamp padded to 20 characters, tab, module padded to 40, tab,
                    // function padded to 40, tab, then the message. A module named "Db" is
                    // followed by 38 spaces.
                    buffer.AppendFormat("{0,-20:MM/dd/yyyy HH:mm:ss}{1}", System.DateTime.Now, '\t');
                    buffer.AppendFormat("{0,-40}{1}{2,-40}{3}{4}", new object[] { moduleName, '\t', functionName, '\t', errorMessage });
                    errorStreamWriter.WriteLine(buffer.ToString());
                    errorStreamWriter.Flush();
                    // success stays false only when no writer was opened.
                    success = true;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception e = ex;
                // Any failure, including one raised while opening, becomes
                // LogEntryWritingFailedException with only the original message; the finally block
                // still closes the file and releases the lock.
                throw new LogEntryWritingFailedException(e.Message);
            }
            finally
            {
                this.CloseStreamWriter();
            }
            return success;
        }
        public bool WriteToLog(string moduleName, string functionName, Exception ex)
        {
            bool success = false;
            try
            {
                this.OpenStreamWriter();
                if (errorStreamWriter != null)
                {
                    StringBuilder buffer = new StringBuilder();
                    buffer.AppendFormat("{0,-20:MM/dd/yyyy HH:mm:ss}{1}", System.DateTime.Now, '\t');
                    buffer.AppendFormat("{0,-40}{1}{2,-40}{3}", new object[] { moduleName, '\t', functionName, '\t' });
                    if (ex != null)
                    {
                        // Source, message and stack trace are written separated by tabs, with null
                        // values as empty text. Line breaks in the trace become spaces so the
                        // entry stays on one line. A null exception leaves only the timestamp,
                        // module and function columns.
                        buffer.AppendFormat("{0}{1}{2}{3}{4}", new object[] { Interaction.IIf(ex.Source is null, "", ex.Source), '\t', Interaction.IIf(ex.Message is null, "", ex.Message), '\t', ex.StackTrace is null ? "" : ex.StackTrace.Replace("\r\n", " ") });
                    }
                    errorStreamWriter.WriteLine(buffer.ToString());
                    errorStreamWriter.Flush();
                    success = true;
                }
            }
            catch (Exception ex1)
            {
                ProjectData.SetProjectError(ex1);
                Exception e = ex1;
                throw new LogEntryWritingFailedException(e.Message);
            }
            finally
            {
                this.CloseStreamWriter();
            }
            return success;
        }
        public bool WriteToLog(string moduleName, string functionName, params object[] errorMessages)
        {
            bool success = false;
            try
            {
                this.OpenStreamWriter();
                if (errorStreamWriter != null)
                {
                    StringBuilder buffer = new StringBuilder();
                    buffer.AppendFormat("{0,-20:MM/dd/yyyy HH:mm:ss}{1}", System.DateTime.Now, '\t');
                    buffer.AppendFormat("{0,-40}{1}{2,-40}{3}", new object[] { moduleName, '\t', functionName, '\t' });
                    // A null array writes only the timestamp, module and function columns.
                    if (errorMessages != null)
                    {
                        foreach (object msg in errorMessages)
                        {
                            // Every item is followed by a tab, and null items print as a single
                            // space. For example, ("A", null, 5) yields "A\t \t5\t".
                            buffer.AppendFormat("{0}{1}", msg is null ? " " : msg.ToString(), '\t');
                        }
                    }
                    errorStreamWriter.WriteLine(buffer.ToString());
                    errorStreamWriter.Flush();
                    success = true;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception e = ex;
                throw new LogEntryWritingFailedException(e.Message);
            }
            finally
            {
                this.CloseStreamWriter();
            }
            return success;
        }

        // Gateway object (Win32 Semaphore Object) manipulation functions
        private bool InitializeGatewayObjects()
        {
            bool success = true;
            bool createdNew = default;

            try
            {
                var SemSec = new SemaphoreSecurity();
                // Granting the Everyone SID full control lets processes running under other
                // accounts open the same named semaphore.
                var SemAcc = new SemaphoreAccessRule(new SecurityIdentifier(WellKnownSidType.WorldSid, null), SemaphoreRights.FullControl, AccessControlType.Allow);
                SemSec.SetAccessRule(SemAcc);
                // One initial and one maximum count make this a cross-process lock; if the name
                // already exists, that semaphore is opened instead and createdNew is false.
                _logGateWay = new Semaphore(1, 1, _gatewaySignalName, out createdNew, SemSec);
                success = true;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception e = ex;
                // Failure is swallowed: _logGateWay keeps its earlier value (null on first use),
                // and OpenStreamWriter then skips locking.
                success = false;
                ProjectData.ClearProjectError();
            }
            return success;
        }
        private bool CloseGatewayObjects()
        {
            bool success = default;
            try
            {
                try
                {
                    // Release only when this instance holds the slot; releasing beyond the maximum
                    // count of one would throw SemaphoreFullException.
                    if (_gatewayHeld && _logGateWay != null)
                    {
                        _gatewayHeld = false;
                        _logGateWay.Release();
                    }
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    Exception e = ex;
                    ProjectData.ClearProjectError();
                }
                if (_logGateWay != null)
                {
                    _logGateWay.Close();
                    _logGateWay = null;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception e = ex;
                ProjectData.ClearProjectError();
            }
            return success;
        }

        // Error log file management functions
        private void OpenStreamWriter()
        {
            try
            {
                // WaitOne without a timeout blocks until the other holder releases; the result is
                // stored so CloseStreamWriter releases exactly once.
                if (_enableSignaling && _logGateWay != null)
                {
                    _gatewayHeld = _logGateWay.WaitOne();
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception e = ex;
                ProjectData.ClearProjectError();
            }
            
            // A missing folder means no earlier file exists, so the header state is reset to start
            // a new file.
            if (Directory.Exists(this.ErrorLogPath) == false)
            {
                Directory.CreateDirectory(ErrorLogPath);
                isHeaderAvailable = false;
                fileMode = FileMode.CreateNew;
            }

            if (System.IO.File.Exists(this.ErrorLogFile) == true)
            {
                if (isHeaderAvailable == false)
                {
                    // The first line is read only while the flag is false, so consecutive writes
                    // skip the check.
                    isHeaderAvailable = CheckLogFileHeaders();
                }
                // Existing file: Append when its first line matches the product description,
                // otherwise Truncate so it is emptied and gets a new header.
                fileMode = (FileMode)(Conversions.ToInteger(Interaction.IIf(isHeaderAvailable, FileMode.Append, FileMode.Truncate)));
            }
            else
            {
                isHeaderAvailable = false;
                fileMode = FileMode.CreateNew;
            }

            // FileShare.ReadWrite lets other processes keep the file open while this entry is
            // written.
            errorStream = new FileStream(this.ErrorLogFile, fileMode, FileAccess.Write, FileShare.ReadWrite);
            if (errorStream != null)
            {
                errorStreamWriter = new StreamWriter(errorStream);
                if (errorStreamWriter != null)
                {
                    if (isHeaderAvailable == false)
                    {
                        // Reached for a new or truncated file, so the header always comes before
                        // the first entry.
                        this.WriteHeaders();
                    }
                }
            }
        }
        private void CloseStreamWriter()
        {
            if (errorStreamWriter != null)
            {
                // The writer is closed before the stream it wraps, and the semaphore is released
                // last so no other process gets the lock while this file is still open.
                errorStreamWriter.Close();
                ((IDisposable)errorStreamWriter).Dispose();
                errorStreamWriter = null;
            }
            if (errorStream != null)
            {
                errorStream.Close();
                ((IDisposable)errorStream).Dispose();
                errorStream = null;
            }
            try
            {
                if (_gatewayHeld && _logGateWay != null)
                {
                    _gatewayHeld = false;
                    _logGateWay.Release();
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception e = ex;
                ProjectData.ClearProjectError();
            }
        }
        private void WriteHeaders()
        {
            if (errorStreamWriter != null)
            {
                // This first line is rebuilt exactly by CheckLogFileHeaders. For example, "Foo
                // Suite" and "2.1" give "Foo Suite v2.1"; the leading tabs do not matter because
                // both sides are trimmed there.
                string productDescription = string.Format("{0} v{1}", ProductLongName, ProductVersion);
                errorStreamWriter.WriteLine("\t\t\t\t" + productDescription);

                OperatingSystem operatingSystem = Environment.OSVersion;
                if (operatingSystem != null)
                {
                    errorStreamWriter.WriteLine(string.Format("{0} {1}", "Platform:", operatingSystem.Platform.ToString()));
                    errorStreamWriter.WriteLine(string.Format("{0} {1}", "OS Version:", operatingSystem.Version.ToString()));
                    // WMI is Windows only (Mono throws NotImplementedException): without it the two WMI
                    // lines are left out and the rest of the header is still written.
                    try
                    {
                    // WMI query on the operating system; only the first instance's service pack
                    // major version and language code are written.
                    var query = new SelectQuery("Win32_OperatingSystem");
                    if (query != null)
                    {
                        var search = new ManagementObjectSearcher(query);
                        if (search != null)
                        {
                            foreach (ManagementObject item in search.Get())
                            {
                                ManagementObject managementObj = item;
                                try
                                {
                                    if (managementObj != null)
                                    {
                                        errorStreamWriter.WriteLine(string.Format("{0} {1}", "OS Service Pack:", managementObj["ServicePackMajorVersion"].ToString()));
                                        errorStreamWriter.WriteLine(string.Format("{0} {1}", "OS Language:", managementObj["oslanguage"].ToString()));
                                    }
                                }
                                catch (Exception ex)
                                {
                                    ProjectData.SetProjectError(ex);
                                    Exception e = ex;
                                    // A failure reading one property is ignored; any line already
                                    // written stays in the header.
                                    ProjectData.ClearProjectError();
                                }
                                finally
                                {
                                    managementObj.Dispose();
                                    managementObj = null;
                                }
                                // Only the first instance is read
                                break;
                            }
                            search.Dispose();
                            search = null;
                        }
                        query = null;
                    }
                    }
                    catch (NotImplementedException)
                    {
                    }
                    LogHeader header = default;
                    if (_logHeaders != null)
                    {
                        foreach (object entry in _logHeaders)
                        {
                            // A null entry is replaced by default(LogHeader); an entry of any
                            // other type throws InvalidCastException.
                            header = entry == null ? default(LogHeader) : (LogHeader)entry;
                            errorStreamWriter.WriteLine(string.Format("{0}: {1}", header.HeaderName, header.HeaderValue));
                        }
                    }
                    // This separator line ends the header block; entries follow it.
                    errorStreamWriter.WriteLine("--------------------------------------------------------------------------------");

                    // The flag is set only after the whole header is written, so later opens
                    // append instead of writing it again.
                    isHeaderAvailable = true;
                    fileMode = FileMode.Append;
                }
            }
        }

        private bool CheckLogFileHeaders()
        {
            bool consistencyonsistency = default;
            StreamReader reader = null;
            try
            {
                reader = new StreamReader(this.ErrorLogFile);
                if (reader != null)
                {
                    string fileHeading = reader.ReadLine();
                    string productDescription = string.Format("{0} v{1}", ProductLongName, ProductVersion);
                    // Only the first line is compared, trimmed on both sides and case-sensitive;
                    // an empty file reads as null and counts as a mismatch, so it gets truncated.
                    if (fileHeading != null && fileHeading.Trim().Equals(productDescription.Trim()) == true)
                    {
                        consistencyonsistency = true;
                    }
                    else
                    {
                        consistencyonsistency = false;
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception e = ex;
                // ErrorLogPath rethrows this exception unchanged, while WriteToLog wraps it as
                // LogEntryWritingFailedException.
                throw new HeaderCheckingFailedException(e.Message);
            }
            finally
            {
                if (reader != null)
                {
                    reader.Close();
                    ((IDisposable)reader).Dispose();
                    reader = null;
                }
            }
            return consistencyonsistency;
        }
    }
}
