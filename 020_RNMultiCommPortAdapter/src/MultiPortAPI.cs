/*
 * Sends requests to a controller through the file system and waits for replies. CreateRequestFile
 * writes a uniquely named .req file to the request folder. execMessage then waits for the matching
 * reply, retrying up to a set count with a timeout from SetRequestTimeOut. The binary variant
 * waits for a .complete marker and reads a .resp file; the XML variant waits for the .resp file.
 * Either variant takes a .err file in the dump folder as a controller error. ReadResponseFile or
 * ReadXMLResponseFile load the reply into the ResultMessage. The current request's name, GUID text
 * and ready flag are static and shared by every instance; each CreateRequestFile resets them
 * before its wait loop reads them.
 */
using System;
using System.Collections.Concurrent;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.Linq;
using GatewayCommObjects;
using log4net;
using RotemCore;
using RotemNetAPI;
using static RN_MultiCommPortAdapter.GlobalUtils;

namespace RN_MultiCommPortAdapter
{
    class MultiPortAPI
    {
        const int DEVICE_PROCESS_TIME = 500;
        /// <summary>
        /// Milliseconds. The binary wait loop sleeps this long on each pass before checking for an
        /// .err file, and SetRequestTimeOut adds half of it for each transfer direction.
        /// </summary>
        const int DEVICE_SAVE_TIME = 1000;
        const int BUSY_HOLD_TIME = 500;
        const int DATA_HOLD_TIME = 30;
        /// <summary>
        /// Default for m_intBaudrate, and always the rate for the second transfer leg in
        /// SetRequestTimeOut, whatever baud rate the constructor was given.
        /// </summary>
        const int DEVICE_BAUD_RATE = 9600;
        /// <summary>
        /// Fixed milliseconds added to every computed response timeout.
        /// </summary>
        const int WAIT_FOR_PARSI = 1500; // 4.6.2017
        private static readonly ILog log = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);
        /// <summary>
        /// GUID plus command, version and, for XML, room text. It is placed in the request file
        /// name and regenerated by each CreateRequestFile call.
        /// </summary>
        private static string m_strGd = "";
        /// <summary>
        /// CreateRequestFile sets this to false, and the wait loop sets it to true once a reply or
        /// .err file is seen. It is static, so all instances share it, and the loop condition stops
        /// as soon as it is true.
        /// </summary>
        private static bool m_boolIsReadyResponse = false;
        /// <summary>
        /// Base name, without extension, of the current request. The .req, .resp, .complete and
        /// .err names all come from it, and it is static, so every instance shares it.
        /// </summary>
        private static string m_strFileName = "";
        private string m_strRotemNetFolderLocationRequest = "";//Request folder
        private string m_strRotemNetFolderLocationResponse = "";//Response folder
        private string m_strRotemNetFolderLocationComplete = "";//Complete folder
        private string m_strRotemNetFolderLocationDumpt = "";   //Dumpt folder

        /// <summary>
        /// Recomputed by SetRequestTimeOut for each request. It is passed to WaitForFile as the
        /// wait in milliseconds for one retry pass.
        /// </summary>
        private int m_intWaitTimeForResponse = 0;
        private int m_intDeviceDelayTime = 1;
        private int m_intBaudrate = DEVICE_BAUD_RATE;
        private int m_intMsgSize = 0;

        /// <summary>
        /// Extra milliseconds used once: SetRequestTimeOut adds it to the next timeout and then
        /// resets it to 0.
        /// </summary>
        private int m_intTableDelay;
        RFileSystemWatcher m_objWatcher = null;
        /// <summary>
        /// Number of wait-loop passes per request. With 0 the loop never runs and a timeout is
        /// reported. With a negative count the loop never runs and no timeout is set, so res keeps
        /// CreateRequestFile's result with isComplete false.
        /// </summary>
        private int m_intNumberOfRetrays;
        private string m_strDebugFolder = "";

        /// <summary>
        /// Null when the first constructor is used. The XML execMessage calls it through ?.Invoke,
        /// while the second constructor calls it directly.
        /// </summary>
        DelegateWriteToLog m_funcWriteToLog = null;

        #region Constructor

        /// <summary>
        /// Sets up folders and starts watchers for *.complete in the complete folder and *.err in
        /// the dump folder. This overload leaves the log delegate null, so the XML execMessage
        /// skips the delegate logging when used with an instance built here.
        /// </summary>
        public MultiPortAPI(
            int DeviceDelayTime,
            string RequestFolder,
            string ResponseFolder,
            string CompleteFolder,
            string DumptFolder,
            int Baudrate,
            int NumberOfRetrays,
            string LogsFolder,
            string SavedFilesForDebugFolder = "")
        {
            m_strDebugFolder = SavedFilesForDebugFolder;
           
            //Instead dictionary:
            m_strRotemNetFolderLocationRequest = RequestFolder;
            m_strRotemNetFolderLocationResponse = ResponseFolder;
            m_strRotemNetFolderLocationComplete = CompleteFolder;
            m_strRotemNetFolderLocationDumpt = DumptFolder;
            m_intBaudrate = Baudrate;
            m_intNumberOfRetrays = NumberOfRetrays;
            m_intDeviceDelayTime = DeviceDelayTime;

            Tools.ValidateFolderName(ref LogsFolder);
            // execMessage joins these folders to file names by plain string concatenation, so each
            // folder string must already end in a directory separator.
            Tools.ValidateFolderName(ref m_strRotemNetFolderLocationRequest);
            Tools.ValidateFolderName(ref m_strRotemNetFolderLocationResponse);
            Tools.ValidateFolderName(ref m_strRotemNetFolderLocationComplete);
            Tools.ValidateFolderName(ref m_strRotemNetFolderLocationDumpt);

            WatcherSetting objWatcherSetting = null;
            // Create the watcher setting collection needed for initializing the wachers.
            var lstWatcher = new System.Collections.Generic.List<WatcherSetting>();
            objWatcherSetting = new WatcherSetting(m_strRotemNetFolderLocationComplete, "*.complete");
            lstWatcher.Add(objWatcherSetting);
            objWatcherSetting = new WatcherSetting(m_strRotemNetFolderLocationDumpt, "*.err");
            lstWatcher.Add(objWatcherSetting);
            // Instantiate the watchers.
            m_objWatcher = new RFileSystemWatcher(lstWatcher);
            // Start all watchers.
            m_objWatcher.StartWatchAll();

            log.Info("Start Multi API");

        }

        /// <summary>
        /// Same setup as the other constructor, but it stores the log delegate, which is taken by
        /// ref, and does not take a log folder. The delegate is invoked without a null check at the
        /// end, so it must be non-null.
        /// </summary>
        public MultiPortAPI(
           int DeviceDelayTime,
           string RequestFolder,
           string ResponseFolder,
           string CompleteFolder,
           string DumptFolder,
           int Baudrate,
           int NumberOfRetrays,
           ref DelegateWriteToLog WriteToLog,
           string SavedFilesForDebugFolder = "")
        {
            m_strDebugFolder = SavedFilesForDebugFolder;
            m_funcWriteToLog = WriteToLog;
        
            //Instead dictionary:
            m_strRotemNetFolderLocationRequest = RequestFolder;
            m_strRotemNetFolderLocationResponse = ResponseFolder;
            m_strRotemNetFolderLocationComplete = CompleteFolder;
            m_strRotemNetFolderLocationDumpt = DumptFolder;
            m_intBaudrate = Baudrate;
            m_intNumberOfRetrays = NumberOfRetrays;
            m_intDeviceDelayTime = DeviceDelayTime;

            Tools.ValidateFolderName(ref m_strRotemNetFolderLocationRequest);
            Tools.ValidateFolderName(ref m_strRotemNetFolderLocationResponse);
            Tools.ValidateFolderName(ref m_strRotemNetFolderLocationComplete);
            Tools.ValidateFolderName(ref m_strRotemNetFolderLocationDumpt);

            WatcherSetting objWatcherSetting = null;
            // Create the watcher setting collection needed for initializing the wachers.
            var lstWatcher = new System.Collections.Generic.List<WatcherSetting>();
            objWatcherSetting = new WatcherSetting(m_strRotemNetFolderLocationComplete, "*.complete");
            lstWatcher.Add(objWatcherSetting);
            objWatcherSetting = new WatcherSetting(m_strRotemNetFolderLocationDumpt, "*.err");
            lstWatcher.Add(objWatcherSetting);
            // Instantiate the watchers.
            m_objWatcher = new RFileSystemWatcher(lstWatcher);
            // Start all watchers.
            m_objWatcher.StartWatchAll();

            m_funcWriteToLog.Invoke("MultiPortAPI", "ctor", 0, 0, "Start Multi API", 0, false, false, "", false, true);
            log.Info("Start Multi API");

        }

        #endregion Constructor

        /// <summary>
        /// Writes a binary request, waits for its .complete marker in the complete folder, then
        /// reads the .resp bytes from the response folder into res.ByteArr and into byteArr.
        /// </summary>
        public async Task<ResultMessage> execMessage(MessageType msgType, byte[] byteArr, int controllerID, int msgCommand, int msgSize, int Offset, int CommandVersion)
        {
            // CreateRequestFile must run first: it resets m_boolIsReadyResponse and sets
            // m_strFileName, and the file names below are built from it. A baud rate of 0 makes
            // the next call throw outside the try block.
            ResultMessage res = CreateRequestFile(msgType, byteArr, controllerID, msgCommand, msgSize, Offset, CommandVersion);
            m_intWaitTimeForResponse = SetRequestTimeOut(msgSize);

            string ResponseLocation = m_strRotemNetFolderLocationResponse;
            string CompleteLocation = m_strRotemNetFolderLocationComplete;

            string CompleteFile = m_strFileName + ".complete";
            string ResponseFile = m_strFileName + ".resp";

            //If reading Request file failed there is no reason wo wait for complete File - blink and return 
            if (res.result.eResultType == resultType.RESULT_FAIL)
                return res;

            // A pass either finds the .complete file, or sleeps DEVICE_SAVE_TIME, checks for .err
            // and otherwise awaits the watcher. For example, 3 retries with a 3063 ms timeout can
            // take about 3 × (1000 + 3063) ms before reporting a timeout.
            int NumberOfRetrays = m_intNumberOfRetrays;
            try
            {
                res.isComplete = false;

                while (NumberOfRetrays > 0 && !m_boolIsReadyResponse)
                {
                    if (File.Exists(CompleteLocation + CompleteFile)) //binary file
                    {
                        m_boolIsReadyResponse = true;
                    }
                    else
                    {
                        Thread.Sleep(DEVICE_SAVE_TIME);
                        // An .err file redirects the read to the dump folder and marks the result
                        // failed. It still goes through the read, copy and delete path below.
                        if (!m_boolIsReadyResponse && File.Exists(m_strRotemNetFolderLocationDumpt + m_strFileName + ".err"))
                        {
                            ResponseLocation = m_strRotemNetFolderLocationDumpt;
                            ResponseFile = m_strFileName + ".err";
                            res.result.eResultType = resultType.RESULT_FAIL;
                            res.result.sErrDescription = "Controller return an error";
                            res.result.sFreeText = "Error file received from controller: {" + ResponseLocation + ResponseFile + "}.";
                            m_boolIsReadyResponse = true;
                        }
                        else
                        {
                            // The outcome of this wait is read from the watcher's IsFileReady
                            // property and not from the returned task.
                            await m_objWatcher.WaitForFile(CompleteLocation, CompleteFile, Convert.ToInt32(m_intWaitTimeForResponse));
                            m_boolIsReadyResponse = m_objWatcher.IsFileReady;
                        }
                    }
                    NumberOfRetrays--;
                }

                if (m_boolIsReadyResponse)
                {
                    ReadResponseFile(ResponseLocation, ResponseFile, ref res);
                    if (byteArr != null)
                    {
                        //copy result to provided array
                        if (res.ByteArr.Length > byteArr.Length)
                        {
                            System.Array.Copy(res.ByteArr, byteArr, byteArr.Length);
                        }
                        else
                        {
                            System.Array.Copy(res.ByteArr, byteArr, res.ByteArr.Length);
                        }
                    }

                    // Deletes the file that was read and the .complete marker. On the .err path,
                    // the file read is the .err file in the dump folder.
                    Tools.File_DeleteOne(ResponseLocation, ResponseFile);
                    Tools.File_DeleteOne(CompleteLocation, CompleteFile);
                    // This is set true even after the .err branch marked the result RESULT_FAIL,
                    // so callers must check res.result as well.
                    res.isComplete = true;
                }
                else
                {
                    // The loop ends early only when the reply is ready, so here the retries are
                    // used up; a negative starting count fails the == 0 test and reports nothing.
                    if (!m_boolIsReadyResponse && NumberOfRetrays == 0)
                    {
                        res.result.eResultType = resultType.RESULT_FAIL;
                        res.result.sErrDescription = "Time out waiting for response";
                        res.result.sFreeText = "Error while waiting To Result File: {" + m_strRotemNetFolderLocationResponse + m_strFileName + ".resp}.";
                    }
                }
                return res;
            }
            catch (Exception err)
            {
                // Any exception in waiting, reading or deleting is folded into a failed result
                // instead of being rethrown.
                res.result.eResultType = resultType.RESULT_FAIL;
                res.result.sErrDescription = err.ToString();
                res.result.sFreeText = "Error while waiting To Result File: {" + m_strRotemNetFolderLocationResponse + m_strFileName + ".resp}.";
                return res;
            }
        }

        /// <summary>
        /// Synchronous XML variant. It writes an XML request and waits for the .resp file in the
        /// response folder, with no .complete marker, blocking on the watcher's task.
        /// </summary>
        public ResultMessage execMessage(QueryType msgType, XElement xData, int controllerID, int RoomNumber, int msgCommand, string msgName, int msgSize, int Offset, int CommandVersion)
        {
            ResultMessage res = CreateRequestFile(msgType, xData, controllerID, RoomNumber, msgCommand, msgName, msgSize, Offset, CommandVersion);
            m_intWaitTimeForResponse = SetRequestTimeOut(msgSize);

            string ResponseLocation = m_strRotemNetFolderLocationResponse;
            string ResponseFile = m_strFileName + ".resp";

            //If reading Request file failed there is no reason wo wait for complete File - blink and return 
            if (res.result.eResultType == resultType.RESULT_FAIL)
                return res;

            int NumberOfRetrays = m_intNumberOfRetrays;
            // Logging goes to both the optional delegate and log4net at each step, so the same
            // line appears in both logs.
            m_funcWriteToLog?.Invoke("MultiPortAPI","execMessage",0,0, "request file: " + ResponseFile + "  NumberOfRetrays:" + NumberOfRetrays + "  m_intWaitTimeForResponse:" + m_intWaitTimeForResponse.ToString(), 0, false, false, "", false, false);
            log.InfoFormat("request file:{0}  NumberOfRetrays:{1}  m_intWaitTimeForResponse:{2}", ResponseFile, NumberOfRetrays, m_intWaitTimeForResponse.ToString());
            try
            {
                res.isComplete = false;

                while (NumberOfRetrays > 0 && !m_boolIsReadyResponse)
                {
                    m_funcWriteToLog?.Invoke("MultiPortAPI", "execMessage", 0, 0, "NumberOfRetrays: " + NumberOfRetrays + "  m_boolIsReadyResponse:" + m_boolIsReadyResponse.ToString(), 0, false, false, "", false, false);
                    log.InfoFormat("NumberOfRetrays:{0}  m_boolIsReadyResponse:{1}", NumberOfRetrays, m_boolIsReadyResponse.ToString());

                    if (File.Exists(ResponseLocation + ResponseFile))
                    {
                        m_funcWriteToLog?.Invoke("MultiPortAPI", "execMessage", 0, 0, "Response file found, NumberOfRetrays: " + NumberOfRetrays + "  m_boolIsReadyResponse:" + m_boolIsReadyResponse.ToString(), 0, false, false, "", false, false);
                        log.InfoFormat("Response file found, NumberOfRetrays:{0}  m_boolIsReadyResponse:{1}", NumberOfRetrays, m_boolIsReadyResponse.ToString());

                        m_boolIsReadyResponse = true;
                    }
                    else
                    {
                        // .Result blocks the calling thread until the watcher's wait ends.
                        // Readiness is then taken from m_objWatcher.IsFileReady.
                        var fileFound = m_objWatcher.WaitForFile(ResponseLocation, ResponseFile, Convert.ToInt32(m_intWaitTimeForResponse)).Result;
                        m_funcWriteToLog?.Invoke("MultiPortAPI", "execMessage", 0, 0, "Response file found, NumberOfRetrays: " + NumberOfRetrays + "  m_boolIsReadyResponse:" + m_boolIsReadyResponse.ToString(), 0, false, false, "", false, false);
                        log.InfoFormat("Response file found, NumberOfRetrays:{0}  m_boolIsReadyResponse:{1}", NumberOfRetrays, m_boolIsReadyResponse.ToString());
                        m_boolIsReadyResponse = m_objWatcher.IsFileReady;
                    }

                    // Unlike the binary variant, this .err check runs after the wait in the same
                    // pass with no extra sleep. An .err file that appears during the wait is seen
                    // before the retry count drops.
                    if (!m_boolIsReadyResponse && File.Exists(m_strRotemNetFolderLocationDumpt + m_strFileName + ".err"))
                    {
                        ResponseLocation = m_strRotemNetFolderLocationDumpt;
                        ResponseFile = m_strFileName + ".err";
                        res.result.eResultType = resultType.RESULT_FAIL;
                        res.result.sErrDescription = "Controller return an error";
                        res.result.sFreeText = "Error file received from controller: {" + ResponseLocation + ResponseFile + "}.";
                        m_boolIsReadyResponse = true;
                    }

                    NumberOfRetrays--;
                }
                if (m_boolIsReadyResponse)
                {
                    ReadXMLResponseFile(ResponseLocation, ResponseFile, ref res);
                    // Any parsed XML marks the call OK, unless an .err file set it to
                    // RESULT_FAIL.
                    if (res.xData != null && res.result.eResultType != resultType.RESULT_FAIL)
                    {
                        res.result.eResultType = resultType.RESULT_OK;
                    }
                    // Only the file that was read is deleted, since this path has no .complete
                    // marker.
                    Tools.File_DeleteOne(ResponseLocation , ResponseFile);
                    res.isComplete = true;
                }
                else
                {
                    if (!m_boolIsReadyResponse && NumberOfRetrays == 0)
                    {
                        res.result.eResultType = resultType.RESULT_FAIL;
                        res.result.sErrDescription = "Time out waiting for response";
                        res.result.sFreeText = "Error while waiting To Result File: {" + m_strRotemNetFolderLocationResponse + m_strFileName + ".resp}.";
                    }
                }
                return res;
            }
            catch (Exception err)
            {
                res.result.eResultType = resultType.RESULT_FAIL;
                res.result.sErrDescription = err.ToString();
                res.result.sFreeText = "Error while waiting To Result File: {" + m_strRotemNetFolderLocationResponse + m_strFileName + ".resp}.";
                return res;
            }
        }


        #region Private :- Build Files and handle requests --------------------------------------------------
        /// <summary>
        /// Builds a fresh unique request name and writes the .req file. The file holds the
        /// transmitted bytes for TransmitMessage and is otherwise an empty text file whose name
        /// carries the parameters.
        /// </summary>
        private ResultMessage CreateRequestFile(MessageType msgType, byte[] byteArr, int controllerID, int msgCommand, int msgSize, int Offset, int CommandVersion)
        {
            ResultMessage res = new ResultMessage();

            ulong msCommand = (ulong)msgCommand;
            ulong cmdVersion = (ulong)CommandVersion;
            //Calculate command and version
            ulong CommandWithVersion = (msCommand << 24) | (cmdVersion << 16);

            //Prepare for complete time out
            m_intMsgSize = msgSize;
            // Without this reset, a true flag left by the previous request would end the next wait
            // loop before it starts.
            m_boolIsReadyResponse = false;

            // The new GUID keeps each request name distinct even when the command, version and
            // controller repeat.
            m_strGd = System.Guid.NewGuid().ToString() + "{cmd:" + msCommand.ToString() + "}{ver:" + cmdVersion.ToString() + "}";

            // !!! Must be init before some actions are made concurrently
            m_strFileName = "";
            // The name becomes RNBL$<gd>$<type>$<controller>$<cmd+ver>$<offset>$<size>, for
            // example RNBL$<guid>{cmd_5}{ver_2}$<type>$12$84017152$0$256 after the ':' replacement
            // below.
            m_strFileName += "RNBL";   //Header of file name
            m_strFileName += "$" + m_strGd.ToString();//param0 - GD
            m_strFileName += "$" + msgType.Value;//param1 - MessageType
            m_strFileName += "$" + controllerID.ToString();//param2 - controllerID
            m_strFileName += "$" + CommandWithVersion.ToString();
            m_strFileName += "$" + Offset.ToString();
            m_strFileName += "$" + msgSize.ToString();


            //Replace ":" with "_" as it is an illegal character in a file name.
            m_strFileName = m_strFileName.Replace(":", "_");

            try
            {
                if (msgType.Value == MessageType.TransmitMessage.Value)
                {
                    res.result = Tools.File_CreateFromByteArray(m_strRotemNetFolderLocationRequest, m_strFileName + ".req", byteArr, Tools.eYesNo.Yes);
                }
                else
                {
                    res.result = Tools.File_AppendText(m_strRotemNetFolderLocationRequest, m_strFileName + ".req", "", Tools.eYesNo.No, Tools.eYesNo.Yes);
                }
            }
            catch (Exception err)
            {
                res.result.eResultType = resultType.RESULT_FAIL;
                res.result.sErrDescription = err.ToString();
                res.result.sFreeText = "Failed Creating The File: {" + m_strFileName + ".req}.";
            }

            return res;
        }

        /// <summary>
        /// XML variant. It uses the same naming scheme with a room tag added, builds the request
        /// body with GWCommAPI.CreateRequest and saves it as an XML .req file.
        /// </summary>
        private ResultMessage CreateRequestFile(QueryType msgType, XElement Request, int controllerID, int RoomNumber,
            int msgCommand, string msgName, int msgSize, int Offset, int CommandVersion)
        {
            ResultMessage res = new ResultMessage();


            ulong msCommand = (ulong)msgCommand;
            ulong cmdVersion = (ulong)CommandVersion;
            //Calculate command and version
            ulong CommandWithVersion = (msCommand << 24) | (cmdVersion << 16);

            //Prepare for complete time out
            m_intMsgSize = msgSize;
            m_boolIsReadyResponse = false;

            // The tags use '_' here, so this part of the name needs no ':' replacement.
            m_strGd = System.Guid.NewGuid().ToString() + "{cmd_" + msCommand.ToString() + "}{ver_" + cmdVersion.ToString() + "}{room_" + RoomNumber.ToString() + "}";

            // !!! Must be init before some actions are made concurrently
            m_strFileName = "";
            m_strFileName += "RNBL";                              //Header of file name
            m_strFileName += "$" + m_strGd;  //param0 - GD
            m_strFileName += "$" + msgType.Value;                 //param1 - MessageType
            m_strFileName += "$" + controllerID;                  //param2 - controllerID
            m_strFileName += "$" + CommandWithVersion;                   //param3-5 Cmd(3) Version(4) 0-unused(5)
            m_strFileName += "$" + Offset;                               //param6 - Offset
            m_strFileName += "$" + msgSize;                           //param7 - Size 

            try
            {
                eRequestType reqType = eRequestType.Unknown;

                XElement reqData = null;

                // A Set carries data only when Request has content. A Set with a null or empty
                // Request keeps reqType Unknown and reqData null, which still go to CreateRequest.
                // Any other query type becomes a Get without data.
                if (msgType.Value == QueryType.Set.Value)
                {
                    //Create set request only if data is not empty
                    if (Request != null && !Request.IsEmpty)
                    {
                        reqType = eRequestType.Set;
                        reqData = Request;
                    }
                }
                else
                {
                    reqType = eRequestType.Get;
                }

                //Create file
                GWCommAPI r = new GWCommAPI();

                clsRequestData rData = new clsRequestData(reqType, msgType.Value, controllerID.ToString(), RoomNumber.ToString(), msgCommand.ToString(), msgName, msgSize.ToString(), Offset.ToString(), CommandVersion.ToString(), reqData);

                XElement reqLogData = r.CreateRequest(rData);

                // Only the name written to disk gets ':' replaced; m_strFileName itself is left as
                // built, and execMessage derives the .resp and .err names from it.
                res.result = RotemCore.Tools.SaveObjectAsXMLFile(m_strRotemNetFolderLocationRequest, m_strFileName.Replace(":", "_") + ".req", reqLogData);
            }
            catch (Exception err)
            {
                res.result.eResultType = resultType.RESULT_FAIL;
                res.result.sErrDescription = err.ToString();
                res.result.sFreeText = "Failed Creating The File: {" + m_strFileName + ".req}.";
            }
            return res;
        }

        /// <summary>
        /// On a successful read, the whole file goes into res.ByteArr. On a failed read, the Tools
        /// result is copied into res.result and res.ByteArr is left unchanged.
        /// </summary>
        private void ReadResponseFile(string ResponseLocation, string ResponseFile, ref ResultMessage res)
        {
            // Empty starting buffer, filled in place by File_ReadBinaryFile through the ref
            // parameter.
            byte[] bReadArr = new byte[0];
            try
            {
                clsResult readRes = Tools.File_ReadBinaryFile(ResponseLocation, ResponseFile, ref bReadArr);
                if (readRes.eResultType == resultType.RESULT_OK)
                {
                    res.ByteArr = bReadArr;
                    res.isComplete = true;
                }
                else
                {
                    res.result.eResultType = readRes.eResultType;
                    res.result.sErrDescription = readRes.sErrDescription;
                    res.result.sFreeText = readRes.sFreeText;
                }
            }
            catch (Exception err)
            {
                res.result.eResultType = resultType.RESULT_FAIL;
                res.result.sErrDescription = err.ToString();
                res.result.sFreeText = "Error while reading Response File: {" + ResponseFile + "}.";
            }
        }

        /// <summary>
        /// Loads the file as an XElement and stores a copy in res.xData. A load failure copies its
        /// result into res.result; a failure while building the copy clears xData and marks the
        /// call failed.
        /// </summary>
        private void ReadXMLResponseFile(string ResponseLocation, string ResponseFile, ref ResultMessage res)
        {
            clsResult readRes;
            // Placeholder root that LoadXMLFileToObject fills through the ref parameter.
            XElement xrevXData = new XElement("XMLResponse");
            try
            {
                readRes = Tools.LoadXMLFileToObject<XElement>(ResponseLocation, ResponseFile, ref xrevXData);

                if (readRes.eResultType == resultType.RESULT_OK)
                {
                    // Workaround to overcome the issue - '.Correctness of the type being deserialized from the XML.'
                    try
                    {
                        res.xData = new XElement(xrevXData);
                        res.isComplete = true;
                    }
                    catch (Exception xmlParsexErr)
                    {
                        res.xData = null;
                        res.isComplete = false;
                        res.result.eResultType = resultType.RESULT_FAIL;
                        res.result.sErrDescription = xmlParsexErr.ToString();
                        res.result.sFreeText = " Failed to parse XML result file: {" + ResponseFile + "}";
                    }

                }
                else
                {
                    res.result.eResultType = readRes.eResultType;
                    res.result.sErrDescription = readRes.sErrDescription;
                    res.result.sFreeText = readRes.sFreeText;
                }
            }
            catch (Exception err)
            {
                res.result.eResultType = resultType.RESULT_FAIL;
                res.result.sErrDescription = err.ToString();
                res.result.sFreeText = "Error while reading Response File: {" + ResponseFile + "}.";
            }
        }
        #endregion Private :- Build Files and handle requests -----------------------------------------------

        #region timeout/busy

        /// <summary>
        /// The timeout covers a send at the configured baud rate and a reply at 9600, plus fixed
        /// hold times and delays. At 9600 baud with 256 bytes, each leg is 266 ms:
        /// 266+500+30+266+500+1500 = 3062, plus the device delay (default 1) gives 3063 ms.
        /// </summary>
        private int SetRequestTimeOut(int SizeOfMessage)
        {
            int WaitTimeOut = 0;

            WaitTimeOut = DataTerminalTimeout(m_intBaudrate, SizeOfMessage);
            WaitTimeOut += DEVICE_SAVE_TIME / 2; // wait time to send answer
            WaitTimeOut += DATA_HOLD_TIME;
            // The second leg always uses DEVICE_BAUD_RATE, not m_intBaudrate.
            WaitTimeOut += DataTerminalTimeout(DEVICE_BAUD_RATE, SizeOfMessage);
            WaitTimeOut += DEVICE_SAVE_TIME / 2; // wait time to receive answer

            WaitTimeOut += m_intDeviceDelayTime + m_intTableDelay;

            WaitTimeOut += WAIT_FOR_PARSI;

            // Clearing the table delay makes it apply only to the one request that follows its
            // setting.
            m_intTableDelay = 0;
            return WaitTimeOut;
        }

        /// <summary>
        /// Transfer time in milliseconds at 10 bits per byte, using integer division. 256 bytes at
        /// 9600 gives 2560000 / 9600 = 266. The long product avoids int overflow for large sizes,
        /// and a BaudRate of 0 throws DivideByZeroException.
        /// </summary>
        private int DataTerminalTimeout(int BaudRate, int DataSize)
        {
            int Timeout = 0;
            Timeout = (int)((long)DataSize * 10 * 1000 / BaudRate);
            return Timeout;
        }
        #endregion timeout/busy
    }
}
