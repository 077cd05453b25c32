// STAND-IN (part of the sensors server stand-in, see Program.cs): the IServerDAL operations that
// clsSensorDBManager calls, answered from and into the ServerStore. Failures come back as an
// "ErrorData" table (ErrorCode, ErrorMessage) with the codes the client knows (WCFAndDBErrorCodes).
using System;
using System.Data;
using System.Globalization;
using System.Linq;
using System.ServiceModel;

namespace SensorsServer {
    /// <summary>
    /// Answers the service contract from one shared ServerStore; the attribute has WCF use this
    /// single instance for every call and let calls overlap, and this class takes no locks of its
    /// own. An unknown account name or id, a wrong password, an unknown SetTags option or an empty
    /// send comes back as a one-row ErrorData table in a DataSet. The void operations throw
    /// FaultException for an unknown account, and UploadMainScreenMetaData returns the bare error
    /// table and checks FarmID as an account id. Uploads go into named store tables through Keep,
    /// and the account configuration is returned without its Password column. Unused contract
    /// operations throw NotSupportedException.
    /// </summary>
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Multiple)]
    public class ServerDAL : WCFServiceAdapter.IServerDAL {
        public const int ERR_ACCOUNT_NAME_NOT_FOUND = -1005;
        public const int ERR_ACCOUNT_WRONG_PWD = -1004;
        public const int ERR_ACCOUNT_ID_NOT_FOUND = -1002;
        public const int ERR_DATA = -803;

        private readonly ServerStore m_objStore;
        private readonly CultureInfo m_objCulture;

        public ServerDAL(ServerStore store, string cultureName) {
            m_objStore = store;
            m_objCulture = new CultureInfo(cultureName);
        }

        private static DataTable ErrorTable(int code, string message) {
            DataTable dt = new DataTable("ErrorData");
            dt.Columns.Add("ErrorCode");
            dt.Columns.Add("ErrorMessage");
            dt.Rows.Add(code, message);
            return dt;
        }

        private static DataSet InDataSet(DataTable dt) {
            DataSet ds = new DataSet();
            ds.Tables.Add(dt);
            return ds;
        }

        public DataSet GetAccountID(string accountname, string password) {
            DataRow account = m_objStore.FindAccount(accountname ?? "");
            if (account == null) return InDataSet(ErrorTable(ERR_ACCOUNT_NAME_NOT_FOUND, "Account " + accountname + " not found"));
            if ((string)account["Password"] != password) return InDataSet(ErrorTable(ERR_ACCOUNT_WRONG_PWD, "Wrong password for account " + accountname));
            DataTable dt = new DataTable("Account");
            dt.Columns.Add("AccountID", typeof(int));
            dt.Rows.Add(account["AccountID"]);
            return InDataSet(dt);
        }

        public DataSet GetClientSystemConfiguration(int AccountID) {
            DataRow account = m_objStore.FindAccount(AccountID);
            if (account == null) return InDataSet(ErrorTable(ERR_ACCOUNT_ID_NOT_FOUND, "Account id " + AccountID + " not found"));
            DataTable dt = m_objStore.Table("Accounts").Clone();
            dt.TableName = "ClientSystemConfiguration";
            dt.ImportRow(account);
            dt.Columns.Remove("Password");
            return InDataSet(dt);
        }

        public DataTable GetServerDateFormat() {
            DataTable dt = new DataTable("ServerDateFormat");
            dt.Columns.Add("DatePattern");
            dt.Columns.Add("DateSeperator");
            dt.Columns.Add("CultureName");
            dt.Rows.Add(m_objCulture.DateTimeFormat.ShortDatePattern, m_objCulture.DateTimeFormat.DateSeparator, m_objCulture.Name);
            return dt;
        }

        /// <summary>Each template is the stored table's layout with its name added as the last column.</summary>
        public DataSet GetTablesTemplates() {
            DataSet ds = new DataSet("TablesTemplates");
            foreach (string name in ServerStore.TEMPLATE_TABLES) {
                DataTable dt = m_objStore.Table(name).Clone();
                dt.TableName = "Template_" + name;
                dt.Columns.Add(name);
                ds.Tables.Add(dt);
            }
            return ds;
        }

        public void SetClientHousesConfiguration(DataSet prmDS, int AccountID) {
            if (m_objStore.FindAccount(AccountID) == null) throw new FaultException("Account id " + AccountID + " not found");
            m_objStore.Keep("ClientHousesConfiguration", prmDS.Tables[0]);
        }

        /// <summary>callerid is the client's SetTagsOptions: 6 Tags, 8 RealTimeTag, 9 Alarms, 10 RealTimeAlarms.</summary>
        public DataSet SetTags(DataSet prmDS, int callerid) {
            string table;
            switch (callerid) {
                case 6: table = "Tags"; break;
                case 8: table = "RealTimeTags"; break;
                case 9: table = "Alarms"; break;
                case 10: table = "RealTimeAlarms"; break;
                default: return InDataSet(ErrorTable(ERR_DATA, "SetTags option " + callerid + " not supported"));
            }
            if (prmDS == null || prmDS.Tables.Count == 0) return InDataSet(ErrorTable(ERR_DATA, "No table sent"));
            int count = m_objStore.Keep(table, prmDS.Tables[0]);
            DataTable ok = new DataTable("SetTagsOK");
            ok.Columns.Add("RowsInserted", typeof(int));
            ok.Rows.Add(count);
            return InDataSet(ok);
        }

        public DataTable GetHouseTagsData(int FarmID, int ControllerID, int FlockID, int HouseID) {
            DataTable dt = m_objStore.Select("Tags", r => r.Field<int?>("FarmID") == FarmID && r.Field<int?>("ControllerID") == ControllerID
                                                      && r.Field<int?>("FlockID") == FlockID && r.Field<int?>("HouseID") == HouseID);
            dt.TableName = "HouseTagsData";
            return dt;
        }

        public void InsertRealTimeData(DataSet prmDS, int AccountID) {
            if (m_objStore.FindAccount(AccountID) == null) throw new FaultException("Account id " + AccountID + " not found");
            m_objStore.Keep("RealTimeTags", prmDS.Tables[0]);
        }

        /// <summary>Hands back the house's real-time alarms and removes them, so new ones replace them.</summary>
        public DataSet GetHouseRealTimeAlarms(int FarmID, int HouseID) {
            DataTable dt = m_objStore.Take("RealTimeAlarms", r => r.Field<int?>("FarmID") == FarmID && r.Field<int?>("HouseID") == HouseID);
            dt.TableName = "RealTimeAlarms";
            return InDataSet(dt);
        }

        public DataTable UploadMainScreenMetaData(DataTable MainScreenMetaData, int FarmID, int ControllerID, int FlockID, int HouseID) {
            if (m_objStore.FindAccount(FarmID) == null) return ErrorTable(ERR_ACCOUNT_ID_NOT_FOUND, "Account id " + FarmID + " not found");
            // The house's earlier meta data is replaced by the new one.
            m_objStore.Take("TagsMetaData", r => r.Field<int?>("FarmID") == FarmID && r.Field<int?>("HouseID") == HouseID);
            DataTable ok = new DataTable("MainScreenMetaDataOK");
            ok.Columns.Add("RowsInserted", typeof(int));
            ok.Rows.Add(m_objStore.Keep("TagsMetaData", MainScreenMetaData));
            return ok;
        }

        // Operations of the contract that clsSensorDBManager does not call.
        public string GetData(int value) { throw new NotSupportedException("GetData"); }
        public DataSet GetLastRecords(long FarmID, int HouseID) { throw new NotSupportedException("GetLastRecords"); }
        public DataSet GetHouseRealTimeData(int FarmID, int HouseID) { throw new NotSupportedException("GetHouseRealTimeData"); }
        public void InsertRealTimeAlarmsData(DataTable AlarmsData) { throw new NotSupportedException("InsertRealTimeAlarmsData"); }
        public DataTable VelvonoNetLogToFile(bool IsError, string LogMessage) { throw new NotSupportedException("VelvonoNetLogToFile"); }
        public DataTable GetVersions() { throw new NotSupportedException("GetVersions"); }
    }
}
