// STAND-IN (part of the sensors server stand-in, see Program.cs): hosts ServerDAL with WCF
// (ServiceHost, BasicHttpBinding) at http://127.0.0.1:PORT/PATH. Any other path on the port answers
// 404 Not Found, as a web server does for a service folder it doesn't have.
using System;
using System.Net;
using System.ServiceModel;

namespace SensorsServer {
    public class SensorsServerHost : IDisposable {
        public const string DEFAULT_PATH = "/SUpload_V10201/WCFIISHost.svc";
        private ServiceHost m_objHost;
        private HttpListener m_objNotFound;
        public ServerStore Store { get; private set; }
        public string Address { get; private set; }

        public SensorsServerHost(ServerStore store, int port, string path = DEFAULT_PATH, string cultureName = "en-US") {
            Store = store;
            Address = "http://127.0.0.1:" + port + path;
            m_objHost = new ServiceHost(new ServerDAL(store, cultureName));
            BasicHttpBinding binding = new BasicHttpBinding();
            binding.MaxReceivedMessageSize = int.MaxValue;
            binding.MaxBufferSize = int.MaxValue;
            binding.HostNameComparisonMode = HostNameComparisonMode.Exact;
            m_objHost.AddServiceEndpoint(typeof(WCFServiceAdapter.IServerDAL), binding, Address);
            m_objNotFound = new HttpListener();
            m_objNotFound.Prefixes.Add("http://127.0.0.1:" + port + "/");
        }

        public void Start() {
            m_objHost.Open();
            m_objNotFound.Start();
            m_objNotFound.BeginGetContext(AnswerNotFound, null);
        }

        private void AnswerNotFound(IAsyncResult result) {
            try {
                HttpListenerContext context = m_objNotFound.EndGetContext(result);
                m_objNotFound.BeginGetContext(AnswerNotFound, null);
                context.Response.StatusCode = 404;
                context.Response.Close();
            } catch (Exception) {
                // the listener was stopped
            }
        }

        public void Dispose() {
            try { m_objNotFound.Close(); } catch { }
            try { m_objHost.Close(); } catch { m_objHost.Abort(); }
        }
    }
}
