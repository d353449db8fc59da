// Stand-in for the Lanvalor Storage REST API server: starts StorageApiServer on 127.0.0.1 until Ctrl+C (or kill).
using System;
using System.Threading;

namespace StorageApi
{
    /// <summary>
    /// Reads flag/value pairs and returns 2 with the usage text on an unknown flag, an odd argument
    /// count or a missing key or secret; otherwise it serves until the process ends.
    /// </summary>
    public static class Program
    {
        private const string Usage = "usage: StorageApi.exe --key <ApiKey> --secret <GLSSecret> [--port 5080] [--folder storage] [--types jpg,png,...]";

        public static int Main(string[] args)
        {
            string key = null, secret = null, folder = "storage", types = null;
            var port = 5080;
            for (var i = 0; i + 1 < args.Length; i += 2)
            {
                switch (args[i])
                {
                    case "--key": key = args[i + 1]; break;
                    case "--secret": secret = args[i + 1]; break;
                    case "--port": port = int.Parse(args[i + 1]); break;
                    case "--folder": folder = args[i + 1]; break;
                    case "--types": types = args[i + 1]; break;
                    default: Console.Error.WriteLine(Usage); return 2;
                }
            }
            if (args.Length % 2 != 0 || string.IsNullOrEmpty(key) || string.IsNullOrEmpty(secret))
            {
                Console.Error.WriteLine(Usage);
                return 2;
            }

            using (var server = new StorageApiServer(port, key, secret, folder, types))
            {
                server.Log = Console.WriteLine;
                server.Start();
                Console.WriteLine("Storage API stand-in listening on " + server.BaseUrl + " (files in " + server.Folder + ")");
                var stop = new ManualResetEvent(false);
                stop.WaitOne();
            }
            return 0;
        }
    }
}
