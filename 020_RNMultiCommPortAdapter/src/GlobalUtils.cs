/*
 * Appends log lines to one file, RNComPortAddpter.log, inside the static LogFolder, which callers
 * must assign before logging. Both methods pass that folder and file name to
 * Tools.File_AppendText, so they write to the same file whatever LogFile argument is given.
 */
using RotemCore;
using System.Collections.Concurrent;
using RotemNetAPI;



namespace RN_MultiCommPortAdapter
{
    static class GlobalUtils
    {
        const string LOGGER_FILE_NAME = "RNComPortAddpter.log";
        static string m_strLoggerFile = "";

        public static string LogFolder;

        public static void WriteToLog(string LogLine)
        {
            m_strLoggerFile = LogFolder + LOGGER_FILE_NAME;
            Tools.File_AppendText(LogFolder, LOGGER_FILE_NAME, LogLine, Tools.eYesNo.No, Tools.eYesNo.Yes);
        }

        public static void WriteErrorToLog(string LogFile, string LogLine)
        {
            m_strLoggerFile = LogFolder + LOGGER_FILE_NAME;
            Tools.File_AppendText(LogFolder, LOGGER_FILE_NAME, LogLine, Tools.eYesNo.No, Tools.eYesNo.Yes);
        }
    }
}
