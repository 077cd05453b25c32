using System;
using System.Threading.Tasks;
using GatewayCommObjects;
using RotemCore;

namespace RN_MultiCommPortAdapter
{
    /// <summary>
    /// The protocol object CommunicationManager makes for the multi-port adapter: it offers the
    /// calls MessageAssembly makes on a protocol and passes each one to the gateway through
    /// MultiPortAPI's request files, one request at a time. When no response folder is given the
    /// response is looked for beside its .complete file.
    /// </summary>
    public class VelvonoNetAPI
    {
        const int NACK_TIMEOUT = 0x77;
        const int NACK_BUSY = 0x7F;
        const int PING_ANSWER_SIZE = 5;

        private MultiPortAPI m_objMultiPortAPI;
        private int m_intStatus = 0;
        private bool m_boolAbort = false;
        private bool m_boolWriteToLog;
        private readonly object m_objLock = new object();

        public VelvonoNetAPI(int DeviceDelayTime, string RequestFolder, string ResponseFolder, string CompleteFolder, string DumptFolder,
            int Baudrate, int NumberOfRetrays, string LogsFolder, bool WriteToLog, string SavedFilesForDebugFolder)
        {
            GlobalUtils.LogFolder = LogsFolder;
            Tools.ValidateFolderName(ref GlobalUtils.LogFolder);
            m_boolWriteToLog = WriteToLog;
            m_objMultiPortAPI = new MultiPortAPI(DeviceDelayTime, RequestFolder, string.IsNullOrEmpty(ResponseFolder) ? CompleteFolder : ResponseFolder,
                CompleteFolder, DumptFolder, Baudrate, NumberOfRetrays, LogsFolder, SavedFilesForDebugFolder);
        }

        /// <summary>0 after a good answer, else the Nack code of the gateway's error file, or timeout.</summary>
        public int RequestStatus()
        {
            return m_intStatus;
        }

        public void AbortProtoclProcess()
        {
            m_boolAbort = true;
        }

        public void ResumeProtoclProcess()
        {
            m_boolAbort = false;
        }

        public bool ReadMessage(ref byte[] Buffer, byte ControllerID, short MessageCommand, ushort MessageSize, int Offset, byte MessageVersion)
        {
            return Exec(MessageType.ReadMessage, Buffer, ControllerID, MessageCommand, MessageSize, Offset, MessageVersion);
        }

        public bool GetCommandSize(ref byte[] Buffer, byte ControllerID, short MessageCommand, ushort TotalMessageSize, byte MessageVersion)
        {
            return Exec(MessageType.GetCommandSize, Buffer, ControllerID, MessageCommand, TotalMessageSize, 0, MessageVersion);
        }

        public bool ReadDBMessage(ref byte[] Buffer, byte ControllerID, short MessageCommand, ulong TotalRecordsToRead, ulong MasterDBIndex, byte MessageVersion)
        {
            return Exec(MessageType.ReadDBMessage, Buffer, ControllerID, MessageCommand, (int)TotalRecordsToRead, (int)MasterDBIndex, MessageVersion);
        }

        public bool TransmitMessage(byte[] Buffer, byte ControllerID, short MessageCommand, ushort MessageSize, int Offset, byte MessageVersion)
        {
            return Exec(MessageType.TransmitMessage, Buffer, ControllerID, MessageCommand, MessageSize, Offset, MessageVersion);
        }

        public bool ping(int ControllerID, ref int ProtocolVersion, ref int ControllerType, ref bool BigEndian)
        {
            int SubType = 0;
            return ping(ControllerID, ref ProtocolVersion, ref ControllerType, ref BigEndian, ref SubType);
        }

        /// <summary>The gateway answers the controller's type, protocol version (2 bytes), byte order and sub type.</summary>
        public bool ping(int ControllerID, ref int ProtocolVersion, ref int ControllerType, ref bool BigEndian, ref int ControllerSubType)
        {
            byte[] Answer = new byte[PING_ANSWER_SIZE];
            if (!Exec(MessageType.Ping, Answer, ControllerID, 0, PING_ANSWER_SIZE, 0, 0))
                return false;
            ControllerType = Answer[0];
            ProtocolVersion = BitConverter.ToUInt16(Answer, 1);
            BigEndian = Answer[3] != 0;
            ControllerSubType = Answer[4];
            return true;
        }

        /// <summary>
        /// Runs one request; a read's answer is copied into Buffer from index 0, a transmit sends
        /// Buffer's first Size bytes. The request runs off the caller's thread, so a UI thread
        /// waiting here does not hold up its completion.
        /// </summary>
        private bool Exec(MessageType Type, byte[] Buffer, int ControllerID, int Command, int Size, int Offset, int Version)
        {
            lock (m_objLock)
            {
                if (m_boolAbort)
                {
                    m_intStatus = NACK_BUSY;
                    return false;
                }
                byte[] Data = new byte[Math.Max(Size, 0)];
                if (Type.Value == MessageType.TransmitMessage.Value)
                    Array.Copy(Buffer, Data, Math.Min(Buffer.Length, Data.Length));

                ResultMessage res = Task.Run(() => m_objMultiPortAPI.execMessage(Type, Data, ControllerID, Command, Size, Offset, Version)).Result;
                bool Succeeded = res.isComplete && res.result.eResultType == resultType.RESULT_OK;
                if (Succeeded)
                {
                    m_intStatus = 0;
                    if (Buffer != null && Type.Value != MessageType.TransmitMessage.Value)
                        Array.Copy(Data, Buffer, Math.Min(Buffer.Length, Data.Length));
                }
                else
                {
                    m_intStatus = res.isComplete && res.ByteArr != null && res.ByteArr.Length > 0 ? res.ByteArr[0] : NACK_TIMEOUT;
                }
                if (m_boolWriteToLog)
                    GlobalUtils.WriteToLog("[" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff") + "] " + Type.Value + " controller " + ControllerID + " command " + Command +
                        " offset " + Offset + " size " + Size + ": " + (Succeeded ? "OK" : "status " + m_intStatus + " " + res.result.sErrDescription));
                return Succeeded;
            }
        }
    }
}
