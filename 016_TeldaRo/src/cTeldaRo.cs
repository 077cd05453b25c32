#define DEBUG

using System;
using System.Collections.Generic;
using System.Text;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

#pragma warning disable 109, 114, 219, 429, 168, 162, 108

namespace TeldaRo
{
    public class cTeldaRo
    {
        private static readonly Microsoft.VisualBasic.Devices.Computer computer = new Microsoft.VisualBasic.Devices.Computer();
        private static readonly Microsoft.VisualBasic.MyServices.FileSystemProxy fileSystem = computer.FileSystem;
        private static readonly Microsoft.VisualBasic.ApplicationServices.AssemblyInfo project_info = new Microsoft.VisualBasic.ApplicationServices.ApplicationBase().Info;

        public enum DEBUG_MODULES
        {
            COLLECT = 0,
            SAVE_AND_LOAD_SETTING = 1,
            NONE = 2
        }

        //logger params
        private string LoggerFileName;
        private string LoggerFilePath;
        private string LoggerArchivePath;
        private long LoggerFileMaxLength;
        private bool LoggerActive;
        private Encoding encode;
        private string m_strDebugModule;

        /// <summary>
        /// This constructor sets no path, file name or start time, and writes no header. The
        /// properties must be set before logging.
        /// </summary>
        public cTeldaRo()
        {
            encode = Encoding.Default;
            m_strDebugModule = "";
            m_objSyncLock = new object();

            LoggerActive = false;
            // The default limit here is 5,000,000 bytes, while the other constructor defaults to
            // 50,000,000.
            LoggerFileMaxLength = 5000000;
        }

        public cTeldaRo(string LoggerFileName, string LoggerPath, string LoggerArchivePath, string AppVersion, int MaxLoggerFileLength = 50000000)
        {
            encode = Encoding.Default;
            m_strDebugModule = "";
            m_objSyncLock = new object();


            LoggerActive = false;

            m_strLoggerStartTime = "APPLICATION START:" + Conversions.ToString(DateAndTime.Now.ToLocalTime());
            LoggerFilePath = LoggerPath;
            // The name is joined to the path with no separator, so LoggerPath must end with one.
            // Module and loglog files add "\" themselves.
            this.LoggerFileName = LoggerPath + LoggerFileName;
            this.LoggerArchivePath = LoggerArchivePath;
            LoggerFileMaxLength = MaxLoggerFileLength;
            m_strAppVersion = AppVersion;

            // Validate Log File Size
            if (LoggerFileToBig(this.LoggerFileName))
            {
                // Move Current Log To Archive Folder and reset log and write header to new file
                MoveLoggerFileToArchive(this.LoggerFileName);
            }
            else
            {
                // The header is written here only when no archive move happened, because the move
                // writes its own header.
                WriteLogHeader();
            }
        }

        //params properties
        public string FileName
        {
            get
            {
                return LoggerFileName;
            }
            set
            {
                LoggerFileName = value;
            }
        }

        public string Path
        {
            get
            {
                return LoggerFilePath;
            }
            set
            {
                LoggerFilePath = value;
            }
        }

        public string Archive
        {
            get
            {
                return LoggerArchivePath;
            }
            set
            {
                LoggerArchivePath = value;
            }
        }

        /// <summary>
        /// The long limit is exposed as int, so a value above int.MaxValue would not come back as
        /// set.
        /// </summary>
        public int FileMaxLength
        {
            get
            {
                return (int)LoggerFileMaxLength;
            }
            set
            {
                LoggerFileMaxLength = value;
            }
        }

        public bool ActivateLogger
        {
            get
            {
                return LoggerActive;
            }
            set
            {
                LoggerActive = value;
            }
        }

        private string m_strLoggerStartTime;
        private string m_strAppVersion;
        private string m_strSiteInfo;

        public string SiteInfo
        {
            get
            {
                return m_strSiteInfo;
            }
            set
            {
                m_strSiteInfo = value;
            }
        }

        private object m_objSyncLock;

        /// <summary>
        /// Write Errors To Logger File
        /// </summary>
        /// <param name="log_str">Message To Write</param>
        /// <remarks></remarks>
        public void WriteErrorToFile(string log_str, string DebugModule = "", bool WriteToDebugModuleOnly = false)
        {
            // One lock per instance serializes size checks, archiving and appends across threads.
            lock (m_objSyncLock)
            {
                // Validate Log File Size
                try
                {
                    if (LoggerFileToBig(LoggerFileName))
                    {
                        // Move Current Log To Archive Folder And create new Log
                        MoveLoggerFileToArchive(LoggerFileName);
                    }

                    // Encoding is reset to the system ANSI default on every error write.
                    encode = Encoding.Default;
                    if (!WriteToDebugModuleOnly)
                        fileSystem.WriteAllText(FileName, "ERROR MSG: " + log_str + "\r\n", true, encode);

                    // Unlike WriteLoggerFile, this uses the module name passed on each call and
                    // does no size check on the module file.
                    if (Operators.CompareString(DebugModule, "", false) != 0)
                        fileSystem.WriteAllText(LoggerFilePath + @"\" + DebugModule.ToString() + ".log", "ERROR MSG: " + log_str + "\r\n", true, encode);
                }
                catch (Exception ex)
                {
                }
            }
        }

        /// <summary>
        /// Write - Append - To Logger File
        /// </summary>
        /// <param name="log_str">Log String</param>
        /// <param name="write_anyway">Flag To Write Log </param>
        /// <remarks>if write_annyway flag is on then the log will be saved regardles of the log_active flag</remarks>
        public void WriteLoggerFile(string log_str, bool write_anyway = false, string DebugModule = "", bool WriteToDebugModuleOnly = false)
        {
            lock (m_objSyncLock)
            {
                // Writing is skipped unless logging is active or write_anyway forces it.
                if (!LoggerActive & !write_anyway)
                    return;

                try
                {
                    // Validate Log File Size
                    if (LoggerFileToBig(LoggerFileName))
                    {
                        //Move Current Log To Archive Folder and write the the log header info on new file;
                        MoveLoggerFileToArchive(LoggerFileName);
                    }

                    // The first non-empty DebugModule passed here is kept for the life of the
                    // object. Later calls with a different module name still write to that first
                    // module's file.
                    if (Operators.CompareString(m_strDebugModule, "", false) == 0 & Operators.CompareString(DebugModule, "", false) != 0)
                        m_strDebugModule = DebugModule;

                    if (!WriteToDebugModuleOnly)
                        fileSystem.WriteAllText(FileName, log_str + "\r\n", true, encode);

                    // The module file is written when a module name is passed or
                    // WriteToDebugModuleOnly is true. The flag only makes the main log be skipped.
                    if (WriteToDebugModuleOnly | Operators.CompareString(DebugModule, "", false) != 0)
                        if (Operators.CompareString(m_strDebugModule, "", false) != 0)
                    {
                        // The module file gets its own size check and archive move before the
                        // append.
                        if (LoggerFileToBig(LoggerFilePath + @"\" + m_strDebugModule + ".log"))
                            MoveLoggerFileToArchive(LoggerFilePath + @"\" + m_strDebugModule + ".log");

                        fileSystem.WriteAllText(LoggerFilePath + @"\" + m_strDebugModule + ".log", log_str + "\r\n", true, encode);
                    }
                }
                catch (Exception ex)
                {
                }
            }
        }

        public void ResetLogger()
        {
            MoveLoggerFileToArchive(LoggerFileName);
        }

        // Return Bool to indicate the validity of the log file size
        private bool LoggerFileToBig(string LogFile)
        {
            // Check every request to log object to see if 
            // allready archived log files are to old, if so
            // they delete. 
            // I dont want that the log archive will over use 
            // the system resorces
            ClearArchiveFolder();

            try
            {
                // A missing file counts as not too big, so the first write creates it.
                if (!fileSystem.FileExists(LogFile))
                {
                    return false;
                }
                else
                {
                    System.IO.FileInfo fileInfo = fileSystem.GetFileInfo(LogFile);
                    if (fileInfo.Length >= LoggerFileMaxLength)
                    {
                        //true = is tooo big
                        return true;
                    }
                    else
                    {
                        //false = is not too big
                        return false;
                    }
                }
            }
            catch (Exception ex)
            {
                // Any error in the size check is treated as not too big, so writing continues.
                System.Diagnostics.Debug.WriteLine("[{0}],[{1}],[{2}],[{3}]", "cTeldaRo", "LoggerFileToBig", "\r\n", ex.ToString());
                return false;
            }
        }

        private bool MoveLoggerFileToArchive(string LogFile)
        {
            try
            {
                System.IO.FileInfo fileInfo = fileSystem.GetFileInfo(LogFile);

                // make sure Archive folder exists
                if (!fileSystem.DirectoryExists(Archive))
                    fileSystem.CreateDirectory(Archive);

                // get current count of Archive files
                // also create new string array with more room to use in the next step
                System.Collections.ObjectModel.ReadOnlyCollection<string> myReadOnlyCollection = fileSystem.GetFiles(Archive);
                // The copy has one spare slot beyond the archive file count.
                string[] filesInArchive = new string[myReadOnlyCollection.Count + 1];
                myReadOnlyCollection.CopyTo(filesInArchive, 0);

                // init counter to track Archived files count
                int iArchivecounter = 1;

                // now itterate on all files found in Archive folder
                // and count the archived files of this product
                foreach (string item in myReadOnlyCollection)
                {
                    fileInfo = fileSystem.GetFileInfo(item);

                    // Only files whose name contains the product name are counted in the loop.
                    if (fileInfo.Name.Contains(project_info.ProductName))
                    {
                        iArchivecounter = iArchivecounter + 1;

                        // The counter is bumped again when the numbered name already exists.
                        if (fileSystem.FileExists(Archive + @"\" + project_info.ProductName + "_" + Conversions.ToString(iArchivecounter) + ".Log"))
                            iArchivecounter = iArchivecounter + 1;
                    }
                }

                // Slashes, spaces and colons in the local date-time text become underscores so the
                // archive name is a legal file name. A move within the same second as an earlier
                // one gets a numbered suffix.
                string strDate = DateAndTime.Now.ToLocalTime().ToString().Replace("/", "_").Replace(" ", "_").Replace(":", "_");
                string strArchiveFile = Archive + @"\" + project_info.ProductName + "_" + strDate + ".Log";
                while (fileSystem.FileExists(strArchiveFile))
                {
                    strArchiveFile = Archive + @"\" + project_info.ProductName + "_" + strDate + "_" + Conversions.ToString(iArchivecounter) + ".Log";
                    iArchivecounter = iArchivecounter + 1;
                }

                // now we move the file to archive
                fileSystem.MoveFile(fileSystem.GetFileInfo(LogFile).FullName, strArchiveFile);

                // write log header
                string strMainLogFile = LoggerFileName;
                LoggerFileName = LogFile;
                WriteLogHeader();
                LoggerFileName = strMainLogFile;
                return true;
            }
            catch (Exception ex)
            {
                // This write is outside any try block, so an exception here propagates to the
                // caller.
                fileSystem.WriteAllText(LoggerFilePath + @"\loglog.log", "MoveLoggerFileToArchive" + "\r\n" + ex.ToString() + "\r\n", true, encode);
                return false;
            }
        }

        // logger start logging header
        private bool LogIsEmpty()
        {
            // A missing file is reported as not empty.
            if (!fileSystem.FileExists(LoggerFileName))
            {
                return false;
            }
            else
            {
                System.IO.FileInfo fileInfo = fileSystem.GetFileInfo(LoggerFileName);

                if (fileInfo.Length == 0)
                {
                    // The file at path is Empty
                    return true;
                }
                else
                {
                    // The file is Not Empty
                    return false;
                }
            }
        }

        private void WriteLogHeader()
        {
            // This stays " 32" unless the 64-bit check below succeeds.
            string bit_number = " 32";
            List<string> currentLineList = new List<string>();

            string hash = new string('*', 144);
            string dashLine = new string('-', 31);
            string blanksLine = new string('*', 20);
            string tabs = new string('\t', 3);

            string new_line = string.Format("{0}{1}{2}{0}{1}{2}", tabs, hash, "\r\n");

            // System Info Collection
            string os_name = "";
            string os_version = "";
            string dot_net_version = "";
            string user_name = "";

            // Each value is read in its own try, so one failure leaves that field empty and the
            // header is still written.
            try
            {
                // get os name
                try
                {
                    os_name = computer.Info.OSFullName;
                }
                catch (Exception ex)
                {
                    System.Diagnostics.Debug.WriteLine(ex.ToString());
                }
                // is 64 bit os

                try
                {
                    if (Environment.Is64BitOperatingSystem)
                        bit_number = " 64";
                }
                catch (Exception ex)
                {
                    System.Diagnostics.Debug.WriteLine(ex.ToString());
                }

                // get user name

                try
                {
                    user_name = Environment.UserName;
                }
                catch (Exception ex)
                {
                    System.Diagnostics.Debug.WriteLine(ex.ToString());
                }

                // get os version
                try
                {
                    os_version = Environment.OSVersion.ToString();
                }
                catch (Exception ex)
                {
                    System.Diagnostics.Debug.WriteLine(ex.ToString());
                }
                // get dot net version

                try
                {
                    dot_net_version = Environment.Version.ToString();
                }
                catch (Exception ex)
                {
                    System.Diagnostics.Debug.WriteLine(ex.ToString());
                }


                bit_number = bit_number + " Bit Machine";


                // Create Diffrent Headeres
                currentLineList = new List<string> { m_strLoggerStartTime ?? "", dashLine, "System & Environment Info", dashLine };
                // All Data To Place On The Header
                List<string> columnDataList = new List<string> { computer.Name, computer.Info.TotalPhysicalMemory.ToString(), computer.Info.AvailablePhysicalMemory.ToString(), Environment.WorkingSet.ToString(), os_name + bit_number, os_version, dot_net_version, user_name, m_strAppVersion ?? "", Path };
                // The Headers Of Every Column
                List<string> columnNameList = new List<string> { "Computer Name", "Total Physical Memory", "Available Physical Memory", "Application Memory Allocated", "OS", "OS Version", "Dot Net Framework Version", "User Name", "App Version", "Log Folder" };

                string firstLine = "";
                string currentLine = "";
                int maxFirstLineLenth = 0;
                int maxCurrentLineLenth = 0;
                int headerLength = 0;

                // Find Longest Lines
                for (int i = 0, lastIndex = columnDataList.Count - 1; i <= lastIndex; i++)
                {
                    if (maxFirstLineLenth < (columnDataList[i].Length + 4))
                        maxFirstLineLenth = columnDataList[i].Length + 4;

                    if (maxCurrentLineLenth < (columnNameList[i].Length + 4))
                        maxCurrentLineLenth = columnNameList[i].Length + 4;
                }

                // Format String Acording To Longest Lines
                for (int i = 0, lastIndex = columnDataList.Count - 1; i <= lastIndex; i++)
                {
                    // Column widths are the longest name and the longest value plus 4. For
                    // example, "Dot Net Framework Version" (25 chars) gives a name column of 29.
                    firstLine = string.Format("{0,-" + Conversions.ToString(maxCurrentLineLenth) + "}:{1,-" + Conversions.ToString(maxFirstLineLenth) + "}", columnNameList[i], columnDataList[i]);
                    currentLine = currentLine + string.Format("{4}{3,-24}{0,-" + Conversions.ToString(maxCurrentLineLenth) + "}:{1,-" + Conversions.ToString(maxFirstLineLenth) + "}{3}{2}", columnNameList[i], columnDataList[i], "\r\n", blanksLine, tabs);

                    // headerLength is the widest formatted row plus 8 and drives the centering of
                    // the title rows below.
                    if (headerLength < (firstLine.Length + 8))
                        headerLength = firstLine.Length + 8;
                }

                // Create The Header With Twice as Much ***** at the Header
                for (int i = 0, lastIndex = currentLineList.Count - 1; i <= lastIndex; i++)
                {
                    // Half of the spare width goes before the title. With headerLength 60 and a
                    // 25-char title, extraSpacing is 17, and the remaining 60-17-4 = 39 pads the
                    // right side.
                    int extraSpacing = (int)((headerLength - currentLineList[i].Length) / 2d); // add extra spacing for center aline of header

                    // A format failure here drops only that title row; the rest of the header is
                    // still built.
                    try
                    {
                        new_line = new_line + string.Format("{0}{1,-" + Conversions.ToString(blanksLine.Length + extraSpacing) + "}{2,-" + Conversions.ToString(headerLength - extraSpacing - 4) + "}{1}{3}", tabs, blanksLine, currentLineList[i], "\r\n");
                    }
                    catch (Exception ex)
                    {
                        // idiot proof in case we are using the wrong delimiters
                    }

                    // A hash line follows only the first title row, the start-time line.
                    if (i == 0)
                        new_line = new_line + string.Format("{0}{1}{2}{0}{1}{2}", tabs, hash, "\r\n");
                }

                // Add Header to text to be suttable with Debug
                System.Diagnostics.Debug.WriteLine(new_line);
                System.Diagnostics.Debug.WriteLine(currentLine);

                // Merge the multiple lines on the same string header +++++ info line +++
                new_line = new_line + currentLine + string.Format("{0}{1}{2}{0}{1}{2}", tabs, hash, "\r\n");
                System.Diagnostics.Debug.WriteLine(new_line);

                // write the header to File
                fileSystem.WriteAllText(FileName, new_line + "\r\n", true, encode);
            }
            // Write Header And Debug
            catch (Exception ex)
            {
                System.Diagnostics.Debug.WriteLine(ex.ToString());
            }
        }

        private int m_intArchiveCleanerCounter = 1;
        /// <summary>
        /// Deletion covers every file in the archive folder, not only this product's logs.
        /// </summary>
        private void ClearArchiveFolder()
        {
            // The archive is scanned only on every 100th call. The counter starts at 1, so calls 1
            // to 99 only increment it and the 100th call resets it and scans. Every size check
            // counts, including the extra check made for a module file.
            if (m_intArchiveCleanerCounter < 100)
            {
                m_intArchiveCleanerCounter++;
            }
            else
            {
                m_intArchiveCleanerCounter = 1;

                try
                {
                    System.Collections.ObjectModel.ReadOnlyCollection<string> myReadOnlyCollection = fileSystem.GetFiles(Archive);
                    // Check For Archived Log Files And Delete Logs That are More Than 3 Days Old
                    foreach (string item in myReadOnlyCollection)
                    {
                        System.IO.FileInfo fileInfo = fileSystem.GetFileInfo(item);
                        DateTime oDateLastWrite = fileInfo.LastWriteTime;
                        // DateDiff with DateInterval.Day counts calendar-day boundaries crossed,
                        // not elapsed 24-hour spans. Math.Abs makes a file dated in the future age
                        // the same way as a past one. Only files more than 3 boundaries away are
                        // deleted, so the cutoff is the 4th day boundary.
                        if (Math.Abs(DateAndTime.DateDiff(DateInterval.Day, DateAndTime.Now, oDateLastWrite, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1)) > 3)
                        {
                            fileSystem.DeleteFile(fileInfo.FullName);
                        }
                    }
                }
                catch (Exception ex)
                {
                    System.Diagnostics.Debug.WriteLine("[{0}],[{1}],[{2}],[{3}]", "cTeldaRo", "ClearArchiveFolder", "\r\n", ex.ToString());
                }
            }
        }
    }
}
