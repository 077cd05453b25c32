// STAND-IN for the maker's gateway objects (GatewayCommObjects: MessageType, QueryType,
// ResultMessage, GWCommAPI, clsRequestData, eRequestType; RotemNetAPI: DelegateWriteToLog), which
// can't be had. Only what 020_RNMultiCommPortAdapter calls is here; the gateway side that answers
// the request files is stubs/ControllerStandIn.
using System.Xml.Linq;
using RotemCore;

namespace GatewayCommObjects
{
    /// <summary>The binary request kinds; Value is the kind's field in the request file name.</summary>
    public class MessageType
    {
        public string Value { get; private set; }
        MessageType(string Value) { this.Value = Value; }

        public static readonly MessageType ReadMessage = new MessageType("Read");
        public static readonly MessageType TransmitMessage = new MessageType("Transmit");
        public static readonly MessageType GetCommandSize = new MessageType("Size");
        public static readonly MessageType ReadDBMessage = new MessageType("ReadDB");
        public static readonly MessageType Ping = new MessageType("Ping");
    }

    /// <summary>The XML request kinds.</summary>
    public class QueryType
    {
        public string Value { get; private set; }
        QueryType(string Value) { this.Value = Value; }

        public static readonly QueryType Get = new QueryType("Get");
        public static readonly QueryType Set = new QueryType("Set");
    }

    public enum eRequestType { Unknown, Get, Set }

    public class ResultMessage
    {
        public clsResult result = new clsResult();
        public bool isComplete;
        public byte[] ByteArr = new byte[0];
        public XElement xData;
    }

    public class clsRequestData
    {
        public eRequestType RequestType;
        public string QueryType, ControllerID, RoomNumber, Command, Name, Size, Offset, Version;
        public XElement Data;

        public clsRequestData(eRequestType RequestType, string QueryType, string ControllerID, string RoomNumber, string Command,
            string Name, string Size, string Offset, string Version, XElement Data)
        {
            this.RequestType = RequestType;
            this.QueryType = QueryType;
            this.ControllerID = ControllerID;
            this.RoomNumber = RoomNumber;
            this.Command = Command;
            this.Name = Name;
            this.Size = Size;
            this.Offset = Offset;
            this.Version = Version;
            this.Data = Data;
        }
    }

    public class GWCommAPI
    {
        /// <summary>The request's XML body: its fields as attributes, the set data inside.</summary>
        public XElement CreateRequest(clsRequestData Data)
        {
            return new XElement("Request",
                new XAttribute("Type", Data.RequestType), new XAttribute("Query", Data.QueryType ?? ""),
                new XAttribute("ControllerID", Data.ControllerID ?? ""), new XAttribute("Room", Data.RoomNumber ?? ""),
                new XAttribute("Command", Data.Command ?? ""), new XAttribute("Name", Data.Name ?? ""),
                new XAttribute("Size", Data.Size ?? ""), new XAttribute("Offset", Data.Offset ?? ""),
                new XAttribute("Version", Data.Version ?? ""), Data.Data);
        }
    }
}

namespace RotemNetAPI
{
    /// <summary>A log writer in the form of DalnoMex's Utilities.WriteLoggerFile.</summary>
    public delegate void DelegateWriteToLog(string module_nm, string func_nm, int control_num, int table_number, string log_str,
        int attempt, bool write_anyway, bool WriteToDebugModuleOnly, string FileName, bool ShowMessage, bool EmphasisMsg);
}
