// Stands in for Microsoft SQL Server on this machine: listens for TDS on 127.0.0.1 and answers SQL Browser (SSRP) on UDP 1434.
using System;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace SqlServerStandIn
{
    /// <summary>
    /// Accepts TDS clients on one TCP port, each on its own background thread and Session, and
    /// answers SQL Browser requests on a background thread with that same port for whatever
    /// instance name is asked, unlike SQL Server Browser, which answers only for installed
    /// instances.
    /// </summary>
    static class Program
    {
        public static string Backend;   // MySqlConnector connection string of the MariaDB server (no login: each session uses its own)
        public static string ServerName = Environment.MachineName;
        public static bool Trace;

        static string Setting(string name, string dflt) => Environment.GetEnvironmentVariable(name) is { Length: > 0 } v ? v : dflt;

        static int Main(string[] args)
        {
            if (args.Length > 0 && args[0] == "--translate") // shows what T-SQL (stdin) becomes in MariaDB
            {
                foreach (var st in TSql.Split(TSql.Parse(Console.In.ReadToEnd()))) Console.WriteLine(TSql.Translate(st) ?? "(no statement)");
                return 0;
            }
            int port = int.Parse(Setting("SQLSTANDIN_PORT", "1433"));
            int ssrpPort = int.Parse(Setting("SQLSTANDIN_SSRP_PORT", "1434"));
            var host = IPAddress.Parse(Setting("SQLSTANDIN_HOST", "127.0.0.1"));
            Backend = Setting("SQLSTANDIN_BACKEND", "Server=127.0.0.1;Port=3306");
            Trace = Setting("SQLSTANDIN_TRACE", "") == "1";

            var ssrp = new Thread(() => Ssrp(host, ssrpPort, port)) { IsBackground = true };
            ssrp.Start();
            var listener = new TcpListener(host, port);
            listener.Start();
            Console.WriteLine($"SQL Server stand-in listening on {host}:{port} (SSRP on UDP {ssrpPort}), backend {Backend}");
            while (true)
            {
                var c = listener.AcceptTcpClient();
                c.NoDelay = true;
                new Thread(() => new Session(c).Run()) { IsBackground = true }.Start();
            }
        }

        /// <summary>SQL Server Browser: any named instance (".\GL_QC") resolves to our TCP port.</summary>
        static void Ssrp(IPAddress host, int ssrpPort, int tcpPort)
        {
            try
            {
                using var udp = new UdpClient(new IPEndPoint(host, ssrpPort));
                while (true)
                {
                    var from = new IPEndPoint(IPAddress.Any, 0);
                    var req = udp.Receive(ref from);
                    if (req.Length == 0 || req[0] is not (2 or 3 or 4)) continue;
                    string inst = req[0] == 4 && req.Length > 1 ? Encoding.ASCII.GetString(req, 1, req.Length - 1).TrimEnd('\0') : "MSSQLSERVER";
                    var text = Encoding.ASCII.GetBytes($"ServerName;{ServerName};InstanceName;{inst.ToUpperInvariant()};IsClustered;No;Version;15.0.2000.5;tcp;{tcpPort};;");
                    var resp = new byte[3 + text.Length];
                    resp[0] = 5; resp[1] = (byte)text.Length; resp[2] = (byte)(text.Length >> 8);
                    text.CopyTo(resp, 3);
                    udp.Send(resp, resp.Length, from);
                }
            }
            catch (SocketException e) { Console.Error.WriteLine("SSRP not available: " + e.Message); }
        }
    }
}
