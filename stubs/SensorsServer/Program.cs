// STAND-IN: a small replacement for the sensors web server that 026_SensorsDBManager uploads to
// (the real server can't be had). It serves the IServerDAL contract of 012_WCFServiceAdapter over
// basic HTTP on 127.0.0.1 and keeps what it is sent in its data folder (SensorsServer.xml).
//
//   SensorsServer [--port N] [--path /SUpload_V10201/WCFIISHost.svc] [--data DIR]
//                 [--account NAME PASSWORD]      adds an account (or sets its password)
//                 [--setting NAME VALUE]         sets a collect setting of that account, e.g.
//                                                --setting CollectTablesList "Daily History"
//                                                --setting CollectHouses 1,2
//                 [--list]                       prints what the server holds and exits
using System;
using System.IO;

namespace SensorsServer {
    public static class Program {
        public static int Main(string[] args) {
            int port = 8090;
            string path = SensorsServerHost.DEFAULT_PATH;
            string data = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SensorsServerData");
            string accountName = null, accountPwd = null;
            bool list = false;
            System.Collections.Generic.List<string[]> settings = new System.Collections.Generic.List<string[]>();
            for (int i = 0; i < args.Length; i++) {
                switch (args[i]) {
                    case "--port": port = int.Parse(args[++i]); break;
                    case "--path": path = args[++i]; break;
                    case "--data": data = args[++i]; break;
                    case "--account": accountName = args[++i]; accountPwd = args[++i]; break;
                    case "--setting": settings.Add(new[] { args[++i], args[++i] }); break;
                    case "--list": list = true; break;
                    default: Console.Error.WriteLine("unknown option " + args[i]); return 2;
                }
            }
            ServerStore store = new ServerStore(data);
            if (accountName != null) {
                int accountId = store.AddAccount(accountName, accountPwd);
                foreach (string[] setting in settings) store.SetAccountSetting(accountId, setting[0], setting[1]);
                Console.WriteLine("Account " + accountName + " has id " + accountId);
            }
            if (list) { store.Data.WriteXml(Console.Out); return 0; }
            using (SensorsServerHost host = new SensorsServerHost(store, port, path)) {
                host.Start();
                Console.WriteLine("Sensors server stand-in listening at " + host.Address + " (data: " + data + "). Enter to stop.");
                Console.ReadLine();
            }
            return 0;
        }
    }
}
