/*
 * Runs the authentication console program in-process against a sync server process and a SQL
 * Server database, covering its version, authenticate and list-all commands. xUnit builds a new
 * instance per test, so each test gets its own server: the constructor starts it, reads its RSA
 * public key from its startup output and waits for its listening line, and Dispose kills it. Run
 * calls the program's non-public Main by reflection with console output captured and the working
 * folder set to the program's own, and the tests assert on the printed lines. Database logins come
 * from an environment variable or else the repository's config file.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;
using Xunit;

namespace CSharpTests
{
    /// <summary>
    /// The Authenticate program's jobs that need the sync server and the device's database (version, authenticate, list
    /// all), against the sync server stand-in (bin/SyncServer.exe on its own port with its own key pair) and the SQL Server
    /// stand-in (stubs/SqlServer/start-db.sh).
    /// </summary>
    public class SyncAuthenticateTests : IDisposable
    {
        // (8735 is the FTA server's net.tcp port in FtaFirmnessHandlerTests)
        private const string ServiceUrl = "http://127.0.0.1:8736/LanvalorSync/SyncService.svc";
        /// <summary>
        /// Loaded by name so that Main can be reached by reflection and the program's folder found
        /// from the assembly's location.
        /// </summary>
        private static readonly Assembly Program = Assembly.Load("RentaRio.Lanvalor.QC.Sync.Authenticate");
        private static string ProgramFolder => Path.GetDirectoryName(new Uri(Program.CodeBase).LocalPath);
        private readonly Process _server;
        private readonly string _serverRsaKey;

        /// <summary>
        /// Walks up from the program's folder to the first directory that holds the solution file.
        /// </summary>
        private static string RepoRoot {
            get {
                var d = new DirectoryInfo(ProgramFolder);
                while (d != null && !File.Exists(Path.Combine(d.FullName, "Lanvalor.sln"))) d = d.Parent;
                return d.FullName;
            }
        }

        // The stand-in's logins (standin.conf): "user:password" pairs, the first the programs' login, then sa.
        private static string[] Login(int index) {
            var logins = Environment.GetEnvironmentVariable("SQLSTANDIN_LOGINS");
            if (string.IsNullOrEmpty(logins)) {
                var line = File.ReadAllLines(Path.Combine(RepoRoot, "stubs", "SqlServer", "standin.conf")).First(l => l.StartsWith("SQLSTANDIN_LOGINS="));
                // The config line keeps a shell-style default after :-", so the text after that
                // marker, with trailing } and " trimmed, is the space-separated list; for example
                // SQLSTANDIN_LOGINS=${SQLSTANDIN_LOGINS:-"u:p sa:q"} gives u:p sa:q.
                logins = line.Substring(line.IndexOf(":-\"") + 3).TrimEnd('}', '"');
            }
            // Index 0 is the programs' login and 1 is sa; the split is at the first colon only, so
            // sa:a:b yields user sa and password a:b.
            var pair = logins.Split(' ')[index];
            return new[] { pair.Substring(0, pair.IndexOf(':')), pair.Substring(pair.IndexOf(':') + 1) };
        }

        private static string Connection(string database) {
            var login = Login(0);
            return $"Data Source=127.0.0.1;Initial Catalog={database};User ID={login[0]};Password={login[1]};Connection Timeout=30";
        }

        private static DataTable Query(string database, string sql, params object[] args) {
            using (var cn = new SqlConnection(Connection(database))) {
                cn.Open();
                var cmd = new SqlCommand(sql, cn);
                // Arguments bind to @p0, @p1 and so on in order; null becomes DBNull so that it
                // reaches SQL as NULL.
                for (int i = 0; i < args.Length; i++) cmd.Parameters.AddWithValue("@p" + i, args[i] ?? DBNull.Value);
                var dt = new DataTable();
                // The whole result is loaded while the connection is still open, so the table can
                // be read after it closes.
                using (var r = cmd.ExecuteReader()) dt.Load(r);
                return dt;
            }
        }

        public SyncAuthenticateTests() {
            var keys = Path.Combine(Path.GetTempPath(), "lanvalor-syncserver-csharp-tests");
            // Starts the server under mono with this class's URL, a fixed key folder in the temp
            // directory and a connection to the main database; output is redirected so the
            // constructor can read it.
            _server = Process.Start(new ProcessStartInfo("mono", $"\"{Path.Combine(RepoRoot, "bin", "SyncServer.exe")}\" --url {ServiceUrl} --keys \"{keys}\" --db \"{Connection("LanvalorQC")}\"") {
                UseShellExecute = false, RedirectStandardOutput = true, CreateNoWindow = true });
            string line;
            // Reads output up to the LISTENING line, keeping the text after the 16-character RSA
            // PUBLIC KEY: prefix; if output ends first, line is null and the assertion fails the
            // test.
            while ((line = _server.StandardOutput.ReadLine()) != null && !line.StartsWith("LISTENING: ")) {
                if (line.StartsWith("RSA PUBLIC KEY: ")) _serverRsaKey = line.Substring(16);
            }
            Assert.NotNull(line);
        }

        public void Dispose() {
            // Kills the server only if it is still running, so the port is free again for the next
            // test's server.
            if (!_server.HasExited) _server.Kill();
        }

        /// <summary>
        /// Calls the non-public static Main with the given arguments and returns everything it
        /// printed. The working folder is switched because the program keeps its .ppk files beside
        /// itself, and the finally restores console and folder even when Main throws, so later
        /// tests are unaffected.
        /// </summary>
        private static string Run(params string[] args) {
            var main = Program.GetType("RentaRio.Lanvalor.QC.Sync.Authenticate.Program").GetMethod("Main", BindingFlags.Static | BindingFlags.NonPublic);
            var oldOut = Console.Out;
            var oldDir = Directory.GetCurrentDirectory();
            var output = new StringWriter();
            try {
                Console.SetOut(output);
                Directory.SetCurrentDirectory(ProgramFolder);
                main.Invoke(null, new object[] { args });
            } finally {
                Console.SetOut(oldOut);
                Directory.SetCurrentDirectory(oldDir);
            }
            return output.ToString();
        }

        private string EncryptToServer(string password) {
            using (var rsa = new RSACryptoServiceProvider()) {
                // Imports the server's key from its base64 CSP blob and encrypts with OAEP padding
                // (the true argument); the authenticate command receives this ciphertext, not the
                // plain password.
                rsa.ImportCspBlob(Convert.FromBase64String(_serverRsaKey));
                return Convert.ToBase64String(rsa.Encrypt(Encoding.UTF8.GetBytes(password), true));
            }
        }

        /// <summary>
        /// Returns the text after prefix on the first output line that starts with it; First throws
        /// if there is no such line.
        /// </summary>
        private static string Line(string output, string prefix) =>
            output.Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries).First(l => l.StartsWith(prefix)).Substring(prefix.Length);

        [Fact]
        public void VersionPingsTheServerAndShowsItsVersion() {
            var output = Run("version", ServiceUrl);
            Assert.Contains("PING: OK", output);
            Assert.Contains("REMOTE-VERSION: ", output);
            Assert.Contains("EXIT: OK", output);
        }

        [Fact]
        public void AuthenticateReceivesTheSharedKeyEncryptedToTheDevicesKey() {
            // Removes key files for this URL, whose name holds the URL percent-encoded, so the
            // single .ppk found afterwards is the one this call created.
            foreach (var old in Directory.GetFiles(ProgramFolder, "RSA-http%3A%2F%2F127.0.0.1%3A8736*.ppk")) File.Delete(old);
            var output = Run("authenticate", ServiceUrl, "admin", EncryptToServer("Lanvalor#2026"));
            Assert.Contains("AUTH: OK", output);

            // the device's key pair is the .ppk the program keeps beside itself for this URL
            var ppk = Directory.GetFiles(ProgramFolder, "RSA-http%3A%2F%2F127.0.0.1%3A8736*.ppk").Single();
            using (var device = new RSACryptoServiceProvider()) {
                device.ImportCspBlob(File.ReadAllBytes(ppk));
                // The KEY line holds the shared key encrypted with OAEP to the device's public
                // key, so only the .ppk's private key decrypts it.
                var key = device.Decrypt(Convert.FromBase64String(Line(output, "KEY: ")), true);
                // The server's row is looked up by the device's public key blob
                // (ExportCspBlob(false) leaves out the private part) and must hold the same key in
                // base64.
                var stored = Query("LanvalorQC", "SELECT SharedAesKey FROM SYNC_ServerKey WHERE ClientPublicKey = @p0", Convert.ToBase64String(device.ExportCspBlob(false)));
                Assert.Equal(Convert.ToBase64String(key), stored.Rows[0][0]);
                // 32 bytes is a 256-bit AES key.
                Assert.Equal(32, key.Length);
                Assert.Equal(2048, device.KeySize);
            }
        }

        [Fact]
        public void AuthenticateWithAWrongPasswordFails() {
            var output = Run("authenticate", ServiceUrl, "admin", EncryptToServer("not the password"));
            Assert.Contains("AUTH: FAIL", output);
            Assert.DoesNotContain("KEY: ", output);
        }

        [Fact]
        public void ListAllShowsTheKeyStoredOnTheDevice() {
            // Authenticating first makes the program create and keep the device's key pair, whose
            // public half is then read back.
            Run("authenticate", ServiceUrl, "admin", EncryptToServer("Lanvalor#2026"));
            var ppk = Directory.GetFiles(ProgramFolder, "RSA-http%3A%2F%2F127.0.0.1%3A8736*.ppk").Single();
            string publicKey;
            using (var device = new RSACryptoServiceProvider()) {
                device.ImportCspBlob(File.ReadAllBytes(ppk));
                publicKey = Convert.ToBase64String(device.ExportCspBlob(false));
            }
            // stored as 011 clsSyncConfig.SaveLocalAes stores it
            using (var cn = new SqlConnection(Connection("LanvalorQC_Mobile"))) {
                cn.Open();
                // Stores an AES key and IV for that public key in the device database through the
                // stored procedure; the list output must echo both base64 values unchanged.
                var cmd = new SqlCommand("SYNC_Client_SetAesKey", cn) { CommandType = CommandType.StoredProcedure };
                cmd.Parameters.AddWithValue("@ClientPublicKeyBase64", publicKey);
                cmd.Parameters.AddWithValue("@SharedAesKey", "a2V5");
                cmd.Parameters.AddWithValue("@SharedAesIv", "aXY=");
                cmd.ExecuteNonQuery();
            }

            // The list-all command takes the sa password as its third argument.
            var output = Run("list", "all", Login(1)[1]);

            Assert.Contains("URL: " + ServiceUrl, output);
            Assert.Contains("AESKEY: a2V5", output);
            Assert.Contains("AES IV: aXY=", output);
        }
    }
}
