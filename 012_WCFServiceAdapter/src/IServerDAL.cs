/*
 * Declares the WCF service contract that the client proxy in this namespace implements and calls
 * through its channel. Each operation carries explicit Action and ReplyAction strings, and WCF
 * routes request and reply messages to operations by these strings, so they must match what the
 * remote service uses. Data travels mostly as System.Data.DataSet or DataTable values serialized
 * into the messages, keyed by farm, house, controller, flock or account ids.
 */
namespace WCFServiceAdapter {
    /// <summary>
    /// defines the interface contracs for the wcf
    /// </summary>
    [System.ServiceModel.ServiceContractAttribute()]
    public interface IServerDAL {

        /// <summary>
        /// The contract's only operation that returns a plain string; its action strings follow the
        /// same request and response pattern as most of the others.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/IServerDAL/GetData", ReplyAction = "http://tempuri.org/IServerDAL/GetDataResponse")]
        string GetData(int value);

        /// <summary>
        /// Sends a DataSet together with a caller id and receives a DataSet in reply.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/IServerDAL/SetTags", ReplyAction = "http://tempuri.org/IServerDAL/SetTagsResponse")]
        System.Data.DataSet SetTags(System.Data.DataSet prmDS, int callerid);

        /// <summary>
        /// FarmID is a long here, while every other operation that takes a farm id takes an int.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/IServerDAL/GetLastRecords", ReplyAction = "http://tempuri.org/IServerDAL/GetLastRecordsResponse")]
        System.Data.DataSet GetLastRecords(long FarmID, int HouseID);

        /// <summary>
        /// The account name and password travel as plain string parameters, and any protection they
        /// get comes from the binding the client is configured with.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/IServerDAL/GetAccountID", ReplyAction = "http://tempuri.org/IServerDAL/GetAccountIDResponse")]
        System.Data.DataSet GetAccountID(string accountname, string password);

        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/IServerDAL/GetClientSystemConfiguration", ReplyAction = "http://tempuri.org/IServerDAL/GetClientSystemConfigurationResponse")]
        System.Data.DataSet GetClientSystemConfiguration(int AccountID);

        /// <summary>
        /// Void operations here are not marked one-way, so each is still request and reply: the
        /// caller blocks until the service answers, and service faults come back to the caller as
        /// exceptions.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/IServerDAL/SetClientHousesConfiguration", ReplyAction = "http://tempuri.org/IServerDAL/SetClientHousesConfigurationResponse")]
        void SetClientHousesConfiguration(System.Data.DataSet prmDS, int AccountID);

        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/IServerDAL/GetHouseRealTimeData", ReplyAction = "http://tempuri.org/IServerDAL/GetHouseRealTimeDataResponse")]
        System.Data.DataSet GetHouseRealTimeData(int FarmID, int HouseID);

        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/IServerDAL/InsertRealTimeData", ReplyAction = "http://tempuri.org/IServerDAL/InsertRealTimeDataResponse")]
        void InsertRealTimeData(System.Data.DataSet prmDS, int AccountID);

        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/IServerDAL/InsertRealTimeAlarmsData", ReplyAction = "http://tempuri.org/IServerDAL/InsertRealTimeAlarmsDataResponse")]
        void InsertRealTimeAlarmsData(System.Data.DataTable AlarmsData);

        /// <summary>
        /// Takes four ids in the order farm, controller, flock, house, the same order
        /// UploadMainScreenMetaData uses after its table argument.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/IServerDAL/GetHouseTagsData", ReplyAction = "http://tempuri.org/IServerDAL/GetHouseTagsData")]
        System.Data.DataTable GetHouseTagsData(int FarmID, int ControllerID, int FlockID, int HouseID);

        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/IServerDAL/VelvonoNetLogToFile", ReplyAction = "http://tempuri.org/IServerDAL/VelvonoNetLogToFileResponse")]
        System.Data.DataTable VelvonoNetLogToFile(bool IsError, string LogMessage);

        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/IServerDAL/GetVersions", ReplyAction = "http://tempuri.org/IServerDAL/GetVersionsResponse")]
        System.Data.DataTable GetVersions();

        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/IServerDAL/GetServerDateFormat", ReplyAction = "http://tempuri.org/IServerDAL/GetServerDateFormatResponse")]
        System.Data.DataTable GetServerDateFormat();

        /// <summary>
        /// Uploads a DataTable for the house named by the four ids and returns a DataTable from the
        /// service.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/IServerDAL/UploadMainScreenMetaData", ReplyAction = "http://tempuri.org/IServerDAL/UploadMainScreenMetaDataResponse")]
        System.Data.DataTable UploadMainScreenMetaData(System.Data.DataTable MainScreenMetaData, int FarmID, int ControllerID, int FlockID, int HouseID);

        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/IServerDAL/GetHouseRealTimeAlarms", ReplyAction = "http://tempuri.org/IServerDAL/GetHouseRealTimeAlarmsResponse")]
        System.Data.DataSet GetHouseRealTimeAlarms(int FarmID, int HouseID);

        [System.ServiceModel.OperationContractAttribute(Action = "http://tempuri.org/IServerDAL/GetTablesTemplates", ReplyAction = "http://tempuri.org/IServerDAL/GetTablesTemplatesResponse")]
        System.Data.DataSet GetTablesTemplates();
    }
}
