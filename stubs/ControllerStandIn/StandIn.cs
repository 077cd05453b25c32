// STAND-IN for the house controllers and for the maker's gateway, which can't be had here.
// It keeps each controller's table bytes in memory (from ControllerStandIn.xml), answers reads,
// takes writes and answers ping with the type and version its settings give. Two ways in:
//  - TCP on Address:Port, in the frames of the protocol stand-in (stubs/VelvonoNetProtocol/clsRNP.vb),
//    which the Internet transporter of 006_Communication carries;
//  - the gateway request folder of 020_RNMultiCommPortAdapter: each RNBL$...$.req file is answered
//    with a .resp and a .complete file, or an .err file holding the Nack code.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Xml.Linq;

namespace ControllerStandIn
{
    public class Table
    {
        public int Command;
        public int RecordSize = 1;
        public byte[] Bytes;
    }

    public class Controller
    {
        public int ID, Type, ProtocolVersion, SubType;
        public bool BigEndian;
        public Dictionary<int, Table> Tables = new Dictionary<int, Table>();
    }

    /// <summary>What a request comes to: a status (0 or a Nack code) and the answer's data.</summary>
    public class Answer
    {
        public byte Status;
        public byte[] Data = new byte[0];
    }

    public class StandIn
    {
        public const byte STX = 0x02;
        public const byte NACK_UNKNOWN = 0x70, NACK_RANGE = 0x75, NACK_CHECKSUM = 0x80, NACK_ILLEGAL_REQ = 0x73;
        const int REQUEST_HEADER = 12;

        public Dictionary<int, Controller> Controllers = new Dictionary<int, Controller>();
        public string Address = "127.0.0.1";
        public int Port;
        public string RequestFolder = "", ResponseFolder = "", CompleteFolder = "", DumpFolder = "";

        readonly object m_objLock = new object();
        TcpListener m_objListener;
        Thread m_objGatewayThread;
        volatile bool m_boolStop;
        readonly List<TcpClient> m_lstClients = new List<TcpClient>();

        public StandIn(XElement Settings)
        {
            Address = (string)Settings.Attribute("Address") ?? Address;
            Port = (int?)Settings.Attribute("Port") ?? 0;
            RequestFolder = (string)Settings.Attribute("RequestFolder") ?? "";
            ResponseFolder = (string)Settings.Attribute("ResponseFolder") ?? "";
            CompleteFolder = (string)Settings.Attribute("CompleteFolder") ?? "";
            DumpFolder = (string)Settings.Attribute("DumpFolder") ?? "";
            foreach (var c in Settings.Elements("Controller"))
            {
                var controller = new Controller
                {
                    ID = (int)c.Attribute("ID"),
                    Type = (int?)c.Attribute("Type") ?? 0,
                    ProtocolVersion = (int?)c.Attribute("ProtocolVersion") ?? 0,
                    SubType = (int?)c.Attribute("SubType") ?? 0,
                    BigEndian = (bool?)c.Attribute("BigEndian") ?? false
                };
                foreach (var t in c.Elements("Table"))
                {
                    var table = new Table { Command = (int)t.Attribute("Command"), RecordSize = (int?)t.Attribute("RecordSize") ?? 1 };
                    table.Bytes = new byte[(int)t.Attribute("Size")];
                    string hex = (string)t.Attribute("Data") ?? "";
                    for (int i = 0; i + 1 < hex.Length && i / 2 < table.Bytes.Length; i += 2)
                        table.Bytes[i / 2] = byte.Parse(hex.Substring(i, 2), NumberStyles.HexNumber);
                    controller.Tables[table.Command] = table;
                }
                Controllers[controller.ID] = controller;
            }
        }

        public void Start()
        {
            m_boolStop = false;
            m_objListener = new TcpListener(IPAddress.Parse(Address), Port);
            m_objListener.Start();
            Port = ((IPEndPoint)m_objListener.LocalEndpoint).Port;
            new Thread(AcceptLoop) { IsBackground = true, Name = "StandIn accept" }.Start();
            if (RequestFolder != "")
            {
                foreach (var folder in new[] { RequestFolder, ResponseFolder, CompleteFolder, DumpFolder }.Where(f => f != ""))
                    Directory.CreateDirectory(folder);
                m_objGatewayThread = new Thread(GatewayLoop) { IsBackground = true, Name = "StandIn gateway" };
                m_objGatewayThread.Start();
            }
        }

        public void Stop()
        {
            m_boolStop = true;
            try { m_objListener?.Stop(); } catch (Exception) { }
            lock (m_lstClients)
                foreach (var client in m_lstClients) client.Close();
            m_objGatewayThread?.Join(2000);
        }

        /// <summary>
        /// Carries out one request on the store. Null when no controller has that ID: a missing
        /// controller does not answer.
        /// </summary>
        public Answer Execute(char Op, int ControllerID, int Command, long Offset, int Size, byte[] Data)
        {
            lock (m_objLock)
            {
                Controller controller;
                if (!Controllers.TryGetValue(ControllerID, out controller)) return null;
                var answer = new Answer();
                if (Op == 'P')
                {
                    answer.Data = new byte[] { (byte)controller.Type, (byte)controller.ProtocolVersion, (byte)(controller.ProtocolVersion >> 8), (byte)(controller.BigEndian ? 1 : 0), (byte)controller.SubType };
                    return answer;
                }
                Table table;
                if (!controller.Tables.TryGetValue(Command, out table))
                {
                    answer.Status = NACK_UNKNOWN;
                    return answer;
                }
                long start = Op == 'D' ? Offset * table.RecordSize : Offset;
                long length = Op == 'D' ? (long)Size * table.RecordSize : Size;
                switch (Op)
                {
                    case 'S':
                        answer.Data = new byte[Size];
                        Array.Copy(BitConverter.GetBytes(table.Bytes.Length), answer.Data, Math.Min(4, Size));
                        break;
                    case 'R':
                    case 'D':
                        if (start < 0 || start + length > table.Bytes.Length) { answer.Status = NACK_RANGE; break; }
                        answer.Data = new byte[length];
                        Array.Copy(table.Bytes, start, answer.Data, 0, length);
                        break;
                    case 'W':
                        if (start < 0 || start + length > table.Bytes.Length || Data == null || Data.Length < length) { answer.Status = NACK_RANGE; break; }
                        Array.Copy(Data, 0, table.Bytes, start, length);
                        break;
                    default:
                        answer.Status = NACK_ILLEGAL_REQ;
                        break;
                }
                return answer;
            }
        }

        #region TCP
        void AcceptLoop()
        {
            while (!m_boolStop)
            {
                TcpClient client;
                try { client = m_objListener.AcceptTcpClient(); }
                catch (Exception) { return; }
                lock (m_lstClients) m_lstClients.Add(client);
                new Thread(() => Serve(client)) { IsBackground = true, Name = "StandIn client" }.Start();
            }
        }

        /// <summary>
        /// Answers each framed request on the link. Bytes before a frame's STX are skipped: the
        /// server's "R_serial_1" line that CommunicationManager sends after connecting is one.
        /// </summary>
        public void Serve(Stream Link)
        {
            try
            {
                while (!m_boolStop)
                {
                    int first = Link.ReadByte();
                    if (first < 0) return;
                    if (first != STX) continue;
                    var header = new byte[REQUEST_HEADER];
                    header[0] = STX;
                    if (!ReadExactly(Link, header, 1, REQUEST_HEADER - 1)) return;
                    char op = (char)header[1];
                    int size = BitConverter.ToUInt16(header, 10);
                    var rest = new byte[(op == 'W' ? size : 0) + 1];
                    if (!ReadExactly(Link, rest, 0, rest.Length)) return;
                    var frame = header.Concat(rest).ToArray();

                    Answer answer;
                    if (Checksum(frame, frame.Length - 1) != frame[frame.Length - 1])
                        answer = new Answer { Status = NACK_CHECKSUM };
                    else
                        answer = Execute(op, header[2], BitConverter.ToInt16(header, 3), BitConverter.ToUInt32(header, 6), size,
                            rest.Take(rest.Length - 1).ToArray());
                    if (answer == null) continue;

                    var reply = new List<byte> { STX, answer.Status };
                    reply.AddRange(BitConverter.GetBytes((ushort)answer.Data.Length));
                    reply.AddRange(answer.Data);
                    reply.Add(Checksum(reply, reply.Count));
                    Link.Write(reply.ToArray(), 0, reply.Count);
                    Link.Flush();
                }
            }
            catch (IOException) { }
            catch (ObjectDisposedException) { }
        }

        void Serve(TcpClient Client)
        {
            using (Client)
                try { Serve(Client.GetStream()); }
                catch (ObjectDisposedException) { }  // stopped before this client's thread began
                catch (InvalidOperationException) { }
                catch (IOException) { }  // the client had gone before its thread took the link
        }

        static bool ReadExactly(Stream Link, byte[] Buffer, int Offset, int Count)
        {
            while (Count > 0)
            {
                int read = Link.Read(Buffer, Offset, Count);
                if (read <= 0) return false;
                Offset += read;
                Count -= read;
            }
            return true;
        }

        public static byte Checksum(IList<byte> Frame, int Count)
        {
            int sum = 0;
            for (int i = 0; i < Count; i++) sum += Frame[i];
            return (byte)(sum & 0xFF);
        }
        #endregion

        #region Gateway
        static readonly Dictionary<string, char> GatewayKinds = new Dictionary<string, char>
        {
            { "Read", 'R' }, { "Transmit", 'W' }, { "Size", 'S' }, { "ReadDB", 'D' }, { "Ping", 'P' }
        };

        void GatewayLoop()
        {
            while (!m_boolStop)
            {
                foreach (var request in Directory.GetFiles(RequestFolder, "*.req"))
                {
                    try { AnswerRequestFile(request); }
                    catch (IOException) { continue; } // still being written: next round
                    File.Delete(request);
                }
                Thread.Sleep(100);
            }
        }

        /// <summary>
        /// The request's name is RNBL$GD$kind$controller$(command&lt;&lt;24 | version&lt;&lt;16)$offset$size;
        /// a transmit's body is the data to write.
        /// </summary>
        void AnswerRequestFile(string RequestPath)
        {
            string name = Path.GetFileNameWithoutExtension(RequestPath);
            byte[] body;
            using (var file = new FileStream(RequestPath, FileMode.Open, FileAccess.Read, FileShare.None))
            {
                body = new byte[file.Length];
                ReadExactly(file, body, 0, body.Length);
            }
            string[] field = name.Split('$');
            char op;
            Answer answer;
            if (field.Length != 7 || !GatewayKinds.TryGetValue(field[2], out op))
                answer = new Answer { Status = NACK_ILLEGAL_REQ };
            else
            {
                ulong commandWithVersion = ulong.Parse(field[4]);
                answer = Execute(op, int.Parse(field[3]), (int)(commandWithVersion >> 24), long.Parse(field[5]), int.Parse(field[6]), body);
            }
            if (answer == null) return;
            if (answer.Status != 0)
            {
                File.WriteAllBytes(Path.Combine(DumpFolder, name + ".err"), new[] { answer.Status });
                return;
            }
            File.WriteAllBytes(Path.Combine(ResponseFolder != "" ? ResponseFolder : CompleteFolder, name + ".resp"), answer.Data);
            File.WriteAllBytes(Path.Combine(CompleteFolder, name + ".complete"), new byte[0]);
        }
        #endregion
    }

    public static class Program
    {
        /// <summary>
        /// ControllerStandIn.exe [settings.xml] [--port N]: serves until Ctrl+C.
        /// </summary>
        public static int Main(string[] args)
        {
            string settingsPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ControllerStandIn.xml");
            int? port = null;
            for (int i = 0; i < args.Length; i++)
            {
                if (args[i] == "--port" && i + 1 < args.Length) port = int.Parse(args[++i]);
                else settingsPath = args[i];
            }
            var standIn = new StandIn(XElement.Load(settingsPath));
            if (port.HasValue) standIn.Port = port.Value;
            standIn.Start();
            Console.WriteLine("Controller stand-in listening on {0}:{1}{2}", standIn.Address, standIn.Port,
                standIn.RequestFolder != "" ? ", gateway requests in " + standIn.RequestFolder : "");
            var stop = new ManualResetEvent(false);
            Console.CancelKeyPress += (s, e) => { e.Cancel = true; stop.Set(); };
            stop.WaitOne();
            standIn.Stop();
            return 0;
        }
    }
}
