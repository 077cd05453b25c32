// STAND-IN for the maker's gateway core library (the namespace that 020 imports) (Tools, clsResult, resultType,
// RFileSystemWatcher, WatcherSetting), which can't be had. Only the members that
// 020_RNMultiCommPortAdapter calls are here; it is compiled into RN_MultiCommPortAdapter.csproj.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Threading.Tasks;
using System.Xml.Linq;

namespace RotemCore
{
    /// <summary>
    /// Supplies result objects, file helpers and a polling file watcher. Each Tools file helper
    /// runs its work through Run, which catches any exception and returns a RESULT_FAIL clsResult
    /// with the exception text and the path instead of throwing. The read helpers leave their ref
    /// argument as it was when the read fails. Paths are joined by plain concatenation, so a folder
    /// without its closing separator runs straight into the name. WaitForFile polls every 50 ms
    /// until the file exists or the timeout passes, and a file found on disk counts whether or not
    /// a watcher reported it.
    /// </summary>
    public enum resultType { RESULT_OK, RESULT_FAIL }

    public class clsResult
    {
        public resultType eResultType = resultType.RESULT_OK;
        public string sErrDescription = "";
        public string sFreeText = "";
    }

    /// <summary>File helpers: each takes a folder (ending with a separator or empty) and a name.</summary>
    public static class Tools
    {
        public enum eYesNo { No, Yes }

        /// <summary>Gives a non-empty folder name its closing separator.</summary>
        public static void ValidateFolderName(ref string Folder)
        {
            if (!string.IsNullOrEmpty(Folder) && !Folder.EndsWith(Path.DirectorySeparatorChar.ToString()) && !Folder.EndsWith("\\"))
                Folder += Path.DirectorySeparatorChar;
        }

        static clsResult Run(string Folder, string FileName, Action Work, bool CreateFolder)
        {
            var res = new clsResult();
            try
            {
                if (CreateFolder && !string.IsNullOrEmpty(Folder)) Directory.CreateDirectory(Folder);
                Work();
            }
            catch (Exception err)
            {
                res.eResultType = resultType.RESULT_FAIL;
                res.sErrDescription = err.ToString();
                res.sFreeText = "File: {" + Folder + FileName + "}.";
            }
            return res;
        }

        /// <summary>Appends Text (with a line end when AddNewLine is Yes) to the file.</summary>
        public static clsResult File_AppendText(string Folder, string FileName, string Text, eYesNo AddNewLine, eYesNo CreateFolder)
        {
            return Run(Folder, FileName, () => File.AppendAllText(Folder + FileName, AddNewLine == eYesNo.Yes ? Text + Environment.NewLine : Text), CreateFolder == eYesNo.Yes);
        }

        public static clsResult File_CreateFromByteArray(string Folder, string FileName, byte[] Data, eYesNo CreateFolder)
        {
            return Run(Folder, FileName, () => File.WriteAllBytes(Folder + FileName, Data ?? new byte[0]), CreateFolder == eYesNo.Yes);
        }

        public static clsResult File_ReadBinaryFile(string Folder, string FileName, ref byte[] Data)
        {
            byte[] read = null;
            var res = Run(Folder, FileName, () => read = File.ReadAllBytes(Folder + FileName), false);
            if (read != null) Data = read;
            return res;
        }

        public static clsResult File_DeleteOne(string Folder, string FileName)
        {
            return Run(Folder, FileName, () => File.Delete(Folder + FileName), false);
        }

        public static clsResult SaveObjectAsXMLFile(string Folder, string FileName, XElement Data)
        {
            return Run(Folder, FileName, () => Data.Save(Folder + FileName), true);
        }

        public static clsResult LoadXMLFileToObject<T>(string Folder, string FileName, ref T Data) where T : class
        {
            XElement read = null;
            var res = Run(Folder, FileName, () => read = XElement.Load(Folder + FileName), false);
            if (read != null) Data = read as T;
            return res;
        }
    }

    public class WatcherSetting
    {
        public string Folder;
        public string Filter;

        public WatcherSetting(string Folder, string Filter)
        {
            this.Folder = Folder;
            this.Filter = Filter;
        }
    }

    /// <summary>
    /// Watches folders for new files; WaitForFile ends when the named file is there (seen by a
    /// watcher or found on disk) or when the time is up, and IsFileReady tells which.
    /// </summary>
    public class RFileSystemWatcher
    {
        readonly List<WatcherSetting> m_lstSettings;
        readonly List<FileSystemWatcher> m_lstWatchers = new List<FileSystemWatcher>();
        readonly ConcurrentDictionary<string, bool> m_dicSeen = new ConcurrentDictionary<string, bool>(StringComparer.OrdinalIgnoreCase);

        public bool IsFileReady { get; private set; }

        public RFileSystemWatcher(List<WatcherSetting> Settings)
        {
            m_lstSettings = Settings;
        }

        public void StartWatchAll()
        {
            foreach (var setting in m_lstSettings)
            {
                if (string.IsNullOrEmpty(setting.Folder)) continue;
                Directory.CreateDirectory(setting.Folder);
                var watcher = new FileSystemWatcher(setting.Folder, setting.Filter);
                watcher.Created += (s, e) => m_dicSeen[e.FullPath] = true;
                watcher.Renamed += (s, e) => m_dicSeen[e.FullPath] = true;
                watcher.EnableRaisingEvents = true;
                m_lstWatchers.Add(watcher);
            }
        }

        public async Task<bool> WaitForFile(string Folder, string FileName, int TimeoutMs)
        {
            string path = Folder + FileName;
            DateTime deadline = DateTime.Now.AddMilliseconds(TimeoutMs);
            IsFileReady = false;
            while (true)
            {
                bool seen;
                if ((m_dicSeen.TryRemove(Path.GetFullPath(path), out seen) && File.Exists(path)) || File.Exists(path))
                {
                    IsFileReady = true;
                    return true;
                }
                if (DateTime.Now > deadline) return false;
                await Task.Delay(50).ConfigureAwait(false);
            }
        }
    }
}
