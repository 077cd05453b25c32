// STAND-IN (part of the sensors server stand-in, see Program.cs): what the server holds - accounts
// with their collect settings, and every table the client sends - kept in one DataSet that is
// written to DIR/SensorsServer.xml after each change.
using System;
using System.Data;
using System.IO;
using System.Linq;

namespace SensorsServer {
    public class ServerStore {
        public const string FILE_NAME = "SensorsServer.xml";
        // Tables the client asks for as templates (clsSensorDBManager.ServerTablesTamplates).
        public static readonly string[] TEMPLATE_TABLES = { "Tags", "RealTimeTags", "Alarms", "RealTimeAlarms", "TagsMetaData" };

        private readonly string m_strFile;
        private readonly object m_objLock = new object();
        public DataSet Data { get; private set; }

        public ServerStore(string folder) {
            Directory.CreateDirectory(folder);
            m_strFile = Path.Combine(folder, FILE_NAME);
            Data = CreateSchema();
            if (File.Exists(m_strFile)) Data.ReadXml(m_strFile, XmlReadMode.ReadSchema);
        }

        private static DataSet CreateSchema() {
            DataSet ds = new DataSet("SensorsServer");
            DataTable t = ds.Tables.Add("Accounts");
            t.Columns.Add("AccountID", typeof(int));
            t.Columns.Add("AccountName", typeof(string));
            t.Columns.Add("Password", typeof(string));
            // The client's collect settings (clsSensorDBManager WEBConfig.ParseWebDSConfig).
            t.Columns.Add("ActiveCollectUpload", typeof(bool)).DefaultValue = true;
            t.Columns.Add("AutoCollectTime", typeof(string)).DefaultValue = "23:00";
            t.Columns.Add("SaveLocalyToEXCEL", typeof(bool)).DefaultValue = false;
            t.Columns.Add("CollectTablesList", typeof(string)).DefaultValue = "";
            t.Columns.Add("CollectHouses", typeof(string)).DefaultValue = "";
            t.Columns.Add("CollectUploadInterval", typeof(int)).DefaultValue = 12;
            t.Columns.Add("NumberOfRetrys", typeof(int)).DefaultValue = 3;
            t.Columns.Add("NumberOfRecordsToUpload", typeof(int)).DefaultValue = 2000;
            t.Columns.Add("WaitTimeBetweenMainScreenUpload", typeof(int)).DefaultValue = 300;
            t.Columns.Add("RealTimeHousesToUpdate", typeof(string)).DefaultValue = "";
            t.Columns.Add("DownloadSettingIntervalInMinutes", typeof(int)).DefaultValue = 5;

            t = ds.Tables.Add("Tags");
            AddTagColumns(t);
            t.Columns.Add("RelationID", typeof(int));
            t.Columns.Add("RoomNumber", typeof(int));
            t.Columns.Add("TagKey", typeof(decimal));

            t = ds.Tables.Add("RealTimeTags");
            AddTagColumns(t);
            t.Columns.Add("ControllerDT", typeof(DateTime));
            t.Columns.Add("RoomNumber", typeof(int));

            foreach (string name in new[] { "Alarms", "RealTimeAlarms" }) {
                t = ds.Tables.Add(name);
                AddTagColumns(t);
                t.Columns.Add("ControllerDT", typeof(DateTime));
                t.Columns.Add("AlarmCode", typeof(int));
                t.Columns.Add("AlarmStatus", typeof(string));
                t.Columns.Add("RecordID", typeof(string));
                t.Columns.Add("IsNew", typeof(string));
            }

            t = ds.Tables.Add("TagsMetaData");
            t.Columns.Add("TagID", typeof(string));
            t.Columns.Add("FarmID", typeof(int));
            t.Columns.Add("ControllerID", typeof(int));
            t.Columns.Add("RoomNumber", typeof(int));
            t.Columns.Add("HouseID", typeof(int));
            t.Columns.Add("ControllerDT", typeof(DateTime));
            t.Columns.Add("FlockID", typeof(int));
            t.Columns.Add("TotalDevices", typeof(int));
            t.Columns.Add("DeviceType", typeof(int));
            t.Columns.Add("UnitType", typeof(int));

            t = ds.Tables.Add("ClientHousesConfiguration");
            foreach (string c in new[] { "AccountID", "HousesNumbers", "HousesType", "HousesVersion", "RealTimeTags", "RotemNetVersion", "UploaderVersion" })
                t.Columns.Add(c, typeof(string));
            return ds;
        }

        private static void AddTagColumns(DataTable t) {
            t.Columns.Add("TagID", typeof(string));
            t.Columns.Add("GrowthDay", typeof(int));
            t.Columns.Add("RValue", typeof(string));
            t.Columns.Add("RDateTime", typeof(DateTime));
            t.Columns.Add("FarmID", typeof(int));
            t.Columns.Add("ControllerID", typeof(int));
            t.Columns.Add("HouseID", typeof(int));
            t.Columns.Add("FlockID", typeof(int));
        }

        public DataTable Table(string name) { return Data.Tables[name]; }

        /// <summary>Adds an account (or gives the existing one a new password) and returns its id.</summary>
        public int AddAccount(string name, string password) {
            lock (m_objLock) {
                DataRow row = FindAccount(name);
                if (row == null) {
                    row = Table("Accounts").NewRow();
                    row["AccountID"] = Table("Accounts").AsEnumerable().Select(r => r.Field<int>("AccountID")).DefaultIfEmpty(0).Max() + 1;
                    row["AccountName"] = name;
                    Table("Accounts").Rows.Add(row);
                }
                row["Password"] = password;
                Save();
                return (int)row["AccountID"];
            }
        }

        /// <summary>Changes one collect setting of an account (a column of Accounts).</summary>
        public void SetAccountSetting(int accountId, string setting, object value) {
            lock (m_objLock) {
                FindAccount(accountId)[setting] = value;
                Save();
            }
        }

        public DataRow FindAccount(string name) {
            return Table("Accounts").AsEnumerable().FirstOrDefault(r => string.Equals(r.Field<string>("AccountName"), name, StringComparison.OrdinalIgnoreCase));
        }

        public DataRow FindAccount(int accountId) {
            return Table("Accounts").AsEnumerable().FirstOrDefault(r => r.Field<int>("AccountID") == accountId);
        }

        /// <summary>Appends the rows of a table the client sent to the stored table of that name.</summary>
        public int Keep(string tableName, DataTable rows) {
            lock (m_objLock) {
                DataTable target = Table(tableName);
                foreach (DataRow r in rows.Rows) {
                    DataRow n = target.NewRow();
                    foreach (DataColumn c in rows.Columns)
                        if (target.Columns.Contains(c.ColumnName) && r[c] != DBNull.Value) n[c.ColumnName] = r[c];
                    target.Rows.Add(n);
                }
                Save();
                return rows.Rows.Count;
            }
        }

        /// <summary>Removes the stored rows that match, and hands them back.</summary>
        public DataTable Take(string tableName, Func<DataRow, bool> match) {
            lock (m_objLock) {
                DataTable target = Table(tableName);
                DataTable taken = target.Clone();
                foreach (DataRow r in target.AsEnumerable().Where(match).ToList()) {
                    taken.ImportRow(r);
                    target.Rows.Remove(r);
                }
                Save();
                return taken;
            }
        }

        public DataTable Select(string tableName, Func<DataRow, bool> match) {
            lock (m_objLock) {
                DataTable target = Table(tableName);
                DataTable found = target.Clone();
                foreach (DataRow r in target.AsEnumerable().Where(match)) found.ImportRow(r);
                return found;
            }
        }

        private void Save() {
            Data.WriteXml(m_strFile, XmlWriteMode.WriteSchema);
        }
    }
}
