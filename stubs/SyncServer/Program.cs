// Stand-in for the Lanvalor sync WCF service host: serves ISyncService over basicHttp at --url, keeping its data in
// the central QC database (--db, default from SyncServer.exe.config) through the SQL Server stand-in.
//   mono SyncServer.exe [--url http://127.0.0.1:8733/LanvalorSync/SyncService.svc] [--db "conn"] [--keys DIR]
//   mono SyncServer.exe [--db ..] [--keys DIR] command CLIENTID "SQL"   (signs a mobile command and queues it)
// The server's own RSA (password encryption) and DSA (command signing) key pairs are made on first start in --keys;
// their public halves are printed and written beside them as server-rsa.pub / server-dsa.pub (Base64 CSP blobs).
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Security.Cryptography;
using System.ServiceModel;
using System.Text;
using System.Threading;

namespace SyncServer {
    public class ServerKeys {
        public RSACryptoServiceProvider Rsa;
        public DSACryptoServiceProvider Dsa;

        public static ServerKeys LoadOrCreate(string folder) {
            Directory.CreateDirectory(folder);
            var keys = new ServerKeys { Rsa = new RSACryptoServiceProvider(1024), Dsa = new DSACryptoServiceProvider(1024) };
            Load(keys.Rsa, Path.Combine(folder, "server-rsa"));
            Load(keys.Dsa, Path.Combine(folder, "server-dsa"));
            return keys;
        }

        static void Load(ICspAsymmetricAlgorithm key, string path) {
            if (File.Exists(path + ".key")) {
                key.ImportCspBlob(File.ReadAllBytes(path + ".key"));
            } else {
                File.WriteAllBytes(path + ".key", key.ExportCspBlob(true));
            }
            File.WriteAllText(path + ".pub", Convert.ToBase64String(key.ExportCspBlob(false)));
        }

        // DSA/SHA1 signature of the UTF-8 command, as 007 MobileCommandProcessor.VerifyCommand checks it.
        public string Sign(string command) {
            var hash = new SHA1CryptoServiceProvider().ComputeHash(Encoding.UTF8.GetBytes(command));
            var formatter = new DSASignatureFormatter(Dsa);
            formatter.SetHashAlgorithm("SHA1");
            return Convert.ToBase64String(formatter.CreateSignature(hash));
        }
    }

    static class Program {
        static int Main(string[] args) {
            var options = new Dictionary<string, string> {
                { "--url", "http://127.0.0.1:8733/LanvalorSync/SyncService.svc" },
                { "--db", ConfigurationManager.AppSettings["CentralDatabase"] },
                { "--keys", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SyncServerKeys") },
            };
            var rest = new List<string>();
            for (int i = 0; i < args.Length; i++) {
                if (options.ContainsKey(args[i]) && i + 1 < args.Length) options[args[i]] = args[++i];
                else rest.Add(args[i]);
            }
            SyncService.ConnectionString = options["--db"];
            SyncService.Keys = ServerKeys.LoadOrCreate(options["--keys"]);
            Console.WriteLine("RSA PUBLIC KEY: " + Convert.ToBase64String(SyncService.Keys.Rsa.ExportCspBlob(false)));
            Console.WriteLine("DSA PUBLIC KEY: " + Convert.ToBase64String(SyncService.Keys.Dsa.ExportCspBlob(false)));

            if (rest.Count == 3 && rest[0] == "command") {
                using (var c = new System.Data.SqlClient.SqlConnection(SyncService.ConnectionString)) {
                    c.Open();
                    var cmd = new System.Data.SqlClient.SqlCommand("INSERT INTO SYNC_MobileCommand (ClientID, Command, SecurityTag) VALUES (@ClientID, @Command, @SecurityTag)", c);
                    cmd.Parameters.AddWithValue("@ClientID", int.Parse(rest[1]));
                    cmd.Parameters.AddWithValue("@Command", rest[2]);
                    cmd.Parameters.AddWithValue("@SecurityTag", SyncService.Keys.Sign(rest[2]));
                    cmd.ExecuteNonQuery();
                }
                Console.WriteLine("QUEUED: OK");
                return 0;
            }

            var binding = new BasicHttpBinding {
                MaxReceivedMessageSize = int.MaxValue,
                ReaderQuotas = { MaxArrayLength = int.MaxValue, MaxStringContentLength = int.MaxValue, MaxDepth = 64 },
            };
            var host = new ServiceHost(typeof(SyncService), new Uri(options["--url"]));
            host.AddServiceEndpoint(typeof(ISyncService), binding, "");
            host.Open();
            Console.WriteLine("LISTENING: " + options["--url"]);
            var stop = new ManualResetEvent(false);
            AppDomain.CurrentDomain.ProcessExit += (s, e) => stop.Set();
            stop.WaitOne();
            host.Close();
            return 0;
        }
    }
}
