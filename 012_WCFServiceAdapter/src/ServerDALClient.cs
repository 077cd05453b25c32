/*
 * Implements the service contract as a WCF client proxy, forwarding every contract operation to
 * the base class Channel. Each channel call runs through WithoutContext, which clears the calling
 * thread's SynchronizationContext for the call's duration and then restores it. Every operation
 * that returns a DataSet or DataTable catches any exception and returns an "ErrorData" table built
 * by SetErrorResponse, either inside its DataSet or as Tables[0], while GetData and the three void
 * operations let exceptions reach the caller. The error state lives in instance fields that each
 * new failure replaces. GetWCFVersion reports this assembly's own version as numbers and a packed
 * string.
 */
using System;

namespace WCFServiceAdapter {
    public class ServerDALClient : System.ServiceModel.ClientBase<WCFServiceAdapter.IServerDAL>, WCFServiceAdapter.IServerDAL {
        /// <summary>
        /// Each error response is built in a new DataSet, so a later failure leaves a DataSet
        /// returned by an earlier one untouched.
        /// </summary>
        private System.Data.DataSet m_dsResponse;
        /// <summary>
        /// Holds the most recently built error table; the next SetErrorResponse call disposes it
        /// and builds a new one.
        /// </summary>
        private System.Data.DataTable m_dtErrorResponse;
        private System.Data.DataRow m_dr;

        /// <summary>
        /// Each constructor starts with an empty DataSet; the base overloads choose the endpoint
        /// from configuration by name, from a configuration name plus address, or from an explicit
        /// binding and address.
        /// </summary>
        public ServerDALClient() { m_dsResponse = new System.Data.DataSet(); }
        public ServerDALClient(string endpointConfigurationName) : base(endpointConfigurationName) { m_dsResponse = new System.Data.DataSet(); }
        public ServerDALClient(string endpointConfigurationName, string remoteAddress) : base(endpointConfigurationName, remoteAddress) { m_dsResponse = new System.Data.DataSet(); }
        public ServerDALClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : base(endpointConfigurationName, remoteAddress) { m_dsResponse = new System.Data.DataSet(); }
        public ServerDALClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : base(binding, remoteAddress) { m_dsResponse = new System.Data.DataSet(); }


        /// <summary>
        /// Runs a blocking call without the calling thread's SynchronizationContext. Under Mono a call
        /// made on the WinForms UI thread hands the release of its HTTP connection to that thread,
        /// which is blocked in the next call, so that call waits for a free connection until it times out.
        /// </summary>
        private static T WithoutContext<T>(Func<T> call) {
            System.Threading.SynchronizationContext objContext = System.Threading.SynchronizationContext.Current;
            // Clearing the context for the duration of the call is what moves the connection
            // release off the blocked UI thread.
            System.Threading.SynchronizationContext.SetSynchronizationContext(null);
            // The finally block restores the saved context even when the call throws, so the
            // caller's thread gets back the context it had before.
            try { return call(); } finally { System.Threading.SynchronizationContext.SetSynchronizationContext(objContext); }
        }

        private static void WithoutContext(Action call) {
            // Wraps the Action in a Func that returns a dummy true, so void and value-returning
            // calls share one context-switching path.
            WithoutContext(() => { call(); return true; });
        }

        public string GetData(int value) {
            // Has no catch, so a communication or fault exception reaches the caller instead of
            // becoming an error table.
            return WithoutContext(() => Channel.GetData(value));
        }


        public System.Data.DataSet SetTags(System.Data.DataSet prmDS, int callerid) {
            try {
                return WithoutContext(() => Channel.SetTags(prmDS, callerid));
            } catch (Exception ex) {
                // The caller gets a DataSet either way, so it tells a failure apart by finding a
                // table named "ErrorData" rather than by catching an exception.
                return SetErrorResponse(ex, "SetTags");
            }
        }


        public System.Data.DataSet GetLastRecords(long FarmID, int HouseID) {
            try {
                return WithoutContext(() => Channel.GetLastRecords(FarmID, HouseID));
            } catch (Exception ex) {
                return SetErrorResponse(ex, "GetLastRecords");
            }
        }


        public System.Data.DataSet GetAccountID(string accountname, string password) {
            try {
                return WithoutContext(() => Channel.GetAccountID(accountname, password));
            } catch (Exception ex) {
                return SetErrorResponse(ex, "GetAccountID");
            }
        }

        public System.Data.DataSet GetClientSystemConfiguration(int AccountID) {
            try {
                return WithoutContext(() => Channel.GetClientSystemConfiguration(AccountID));
            } catch (Exception ex) {
                return SetErrorResponse(ex, "GetClientSystemConfiguration");
            }
        }


        /// <summary>
        /// Has no catch, so a failure surfaces as an exception; the same holds for the two Insert
        /// methods below.
        /// </summary>
        public void SetClientHousesConfiguration(System.Data.DataSet prmDS, int AccountID) {
            WithoutContext(() => Channel.SetClientHousesConfiguration(prmDS, AccountID));
        }


        public System.Data.DataSet GetHouseRealTimeData(int FarmID, int HouseID) {
            try {
                return WithoutContext(() => Channel.GetHouseRealTimeData(FarmID, HouseID));
            } catch (Exception ex) {
                return SetErrorResponse(ex, "GetHouseRealTimeData");
            }
        }

        public System.Data.DataSet GetHouseRealTimeAlarms(int FarmID, int HouseID) {
            try {
                return WithoutContext(() => Channel.GetHouseRealTimeAlarms(FarmID, HouseID));
            } catch (Exception ex) {
                return SetErrorResponse(ex, "GetHouseRealTimeAlarms");
            }
        }
        


        public void InsertRealTimeData(System.Data.DataSet prmDS, int AccountID) {
            WithoutContext(() => Channel.InsertRealTimeData(prmDS, AccountID));
        }

        public void InsertRealTimeAlarmsData(System.Data.DataTable AlarmsData) {
            WithoutContext(() => Channel.InsertRealTimeAlarmsData(AlarmsData));
        }
        
        
        public System.Data.DataTable GetHouseTagsData(int FarmID, int ControllerID, int FlockID, int HouseID) {
            try {
                return WithoutContext(() => Channel.GetHouseTagsData(FarmID, ControllerID, FlockID, HouseID));
            } catch (Exception ex) {
                // Tables[0] is the error table because SetErrorResponse adds it as the only table
                // of a new DataSet; the returned table stays a member of that DataSet.
                return SetErrorResponse(ex, "GetHouseTagsData").Tables[0];
            }
        }


        public System.Data.DataTable VelvonoNetLogToFile(bool IsError, string LogMessage) {
            try {
                return WithoutContext(() => Channel.VelvonoNetLogToFile(IsError, LogMessage));
            } catch (Exception ex) {
                return SetErrorResponse(ex, "VelvonoNetLogToFile").Tables[0];
            }
        }


        public System.Data.DataTable GetVersions() {
            try {
                return WithoutContext(() => Channel.GetVersions());
            } catch (Exception ex) {
                return SetErrorResponse(ex, "GetVersions").Tables[0];
            }
        }

        public System.Data.DataTable GetServerDateFormat() {
            try {
                return WithoutContext(() => Channel.GetServerDateFormat());
            } catch (Exception ex) {
                return SetErrorResponse(ex, "GetServerDateFormat").Tables[0];
            }
        }

        /// <summary>
        /// Reads the version of the executing assembly, that is this adapter, not the remote
        /// service; the build number is left out.
        /// </summary>
        public WCFVersion GetWCFVersion() {
            WCFVersion structVersion = new WCFVersion();

            structVersion.Major = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major;
            structVersion.Minor = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor;
            structVersion.Revision = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Revision;
            // Major is written unpadded and Minor and Revision with at least two digits: version
            // 1.2.3 gives "10203" and 10203. A Minor or Revision of 100 or more takes three
            // digits, and a string past the Int32 range makes Convert.ToInt32 throw an
            // OverflowException.
            structVersion.strVersion = String.Format("{0:0}{1:00}{2:00}", structVersion.Major, structVersion.Minor, structVersion.Revision);
            structVersion.intVersion = Convert.ToInt32(structVersion.strVersion);
            return structVersion;
        }


        public System.Data.DataTable UploadMainScreenMetaData(System.Data.DataTable MainScreenMetaData, int FarmID, int ControllerID, int FlockID, int HouseID) {
            try {
                return WithoutContext(() => Channel.UploadMainScreenMetaData(MainScreenMetaData, FarmID, ControllerID, FlockID, HouseID));
            } catch (Exception ex) {
                return SetErrorResponse(ex, "UploadMainScreenMetaData").Tables[0];
            }
        }
        
        
        public System.Data.DataSet GetTablesTemplates() {
            try {
                return WithoutContext(() => Channel.GetTablesTemplates());
            } catch (Exception ex) {
                return SetErrorResponse(ex, "GetTablesTemplates");
            }
        }


        /// <summary>
        /// Builds a one-row "ErrorData" table with ErrorCode and ErrorMessage and returns it inside
        /// a new DataSet. Codes are picked by matching the exception type name: -801 action
        /// not supported, -802 endpoint not found or timeout, -804 server too busy, and -800 for
        /// anything else.
        /// </summary>
        private System.Data.DataSet SetErrorResponse(System.Exception ex, string Func) {

            // Only the previous error table is disposed here; the previous DataSet is simply
            // replaced, which the field comment above relies on.
            if (m_dtErrorResponse != null) {
                m_dtErrorResponse.Dispose();
                m_dtErrorResponse = null;
            }
            // A fresh DataSet keeps the error table as Tables[0]. The DataTable-returning methods
            // depend on that index.
            m_dsResponse = new System.Data.DataSet();
            m_dtErrorResponse = new System.Data.DataTable("ErrorData");
            // Columns added by name alone are string columns, so ErrorCode is stored and read back
            // as text such as "-800".
            m_dtErrorResponse.Columns.Add("ErrorCode");
            m_dtErrorResponse.Columns.Add("ErrorMessage");

            m_dr = m_dtErrorResponse.NewRow();
            // -800 is the fallback code; the checks below overwrite it when the exception's type
            // name matches.
            m_dr["ErrorCode"] = (-800);

            // The checks run in order and a later match overwrites an earlier one:
            // TimeoutException contains "Timeout" and ends as -802, and ServerTooBusyException
            // ends as -804. Only the outer exception's simple type name is tested, not its inner
            // exceptions.
            if (ex.GetType().Name.Contains("ActionNotSupported")) m_dr["ErrorCode"] = (-801);
            if (ex.GetType().Name.Contains("EndpointNotFound") | ex.GetType().Name.Contains("Timeout")) m_dr["ErrorCode"] = (-802);
            if (ex.GetType().Name.Contains("ServerTooBusy")) m_dr["ErrorCode"] = (-804);


            // ex.ToString() puts the exception type, message and stack trace after the function
            // name and a CRLF.
            m_dr["ErrorMessage"] = "Function Name:" + Func + "\r\n" + ex.ToString();

            // For an unsupported action the message is replaced by a short text that names only
            // the function and drops the exception details.
            if (ex.GetType().Name.Contains("ActionNotSupported")) m_dr["ErrorMessage"] = "Function Name:" + Func + " Not Supported By The Remote WCF";

            m_dtErrorResponse.Rows.Add(m_dr);


            // Adding the table to the new DataSet makes it that DataSet's first and only table.
            m_dsResponse.Tables.Add(m_dtErrorResponse);

            return m_dsResponse;
        }


        /// <summary>
        /// Carries the values GetWCFVersion fills in: the three version parts read from the
        /// assembly, plus strVersion and intVersion, which it derives from them.
        /// </summary>
        public struct WCFVersion {
            public int Major;
            public int Minor;
            public int Revision;
            public string strVersion;
            public int intVersion;
        }

    }
}
