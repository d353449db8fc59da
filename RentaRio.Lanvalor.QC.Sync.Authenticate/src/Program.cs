/*
 * Command-line tool that keeps one RSA key pair per sync service URL and uses it to get a shared
 * AES key and IV. Main picks a command with GetCommand, collects its inputs with GetDetail, then
 * runs one branch: list or delete key files, ask the server for its version, or send this
 * machine's public key plus credentials to GetAesKey. Key pairs are stored as RSA-<escaped
 * URL>.ppk files beside the executable; pathify and urlify convert between URL and file name. The
 * verbose list also reads stored AES keys from a local database.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;

namespace RentaRio.Lanvalor.QC.Sync.Authenticate {
    class Program {
        /// <summary>
        /// Used only when the Sync_ServerPublicKey app setting is absent; it is passed as-is to
        /// ImportCspBlob, so it must be a CSP blob, not PEM or XML.
        /// </summary>
        private static string _serverPublicRsaKey170201 =
            @"BgIAAACkAABSU0ExAAQAAAEAAQAFl/+oDlK8O++9/2wwnzOcORAQuXXOeI7QRlLASaFSLaO/2M/fPsgMAnRsW5pjABIMYwpYl287XRdnzOXPzJl5NEGFuzWRPi8F+bCbWM8N8/HGLt/+gj7Qj51Ty3w+LuK9pb8bJkytHmnNc2iADalIdd9hVQqJK3XlKfiae/xNrw==";

        /// <summary>
        /// Returns the base64 RSA-OAEP ciphertext of the UTF-8 password, in the form the
        /// authenticate command expects. The result differs on every call because OAEP padding is
        /// randomized.
        /// </summary>
        static private string EncryptWithServerPublicKey(string password) {
            var rsa = new RSACryptoServiceProvider();
            // The embedded blob holds the server's public key; with OAEP padding, 1024-bit RSA can
            // encrypt at most 86 bytes, so a longer UTF-8 password makes Encrypt throw.
            // The sync server may name its own key (appSetting Sync_ServerPublicKey).
            rsa.ImportCspBlob(Convert.FromBase64String(System.Configuration.ConfigurationManager.AppSettings["Sync_ServerPublicKey"] ?? _serverPublicRsaKey170201));
            return Convert.ToBase64String(rsa.Encrypt(Encoding.UTF8.GetBytes(password), true));
        }

        /// <summary>
        /// List and ListWithUrl differ only in whether a second argument follows; Authenticate is
        /// the bare form that has no keyword.
        /// </summary>
        private enum WhatToDo {
            List,
            ListWithUrl,
            Delete,
            Authenticate,
            AuthenticateAsIs,
            AuthenticateAndEncrypt,
            Usage,
            Version,
        }

        static private WhatToDo GetCommand(string[] args) {
            if (args.Length == 0) {
                return WhatToDo.Usage;
            }
            if (MatchesCommand(args, "delete", 2)) {
                return WhatToDo.Delete;
            }
            if (MatchesCommand(args, "list", 2)) {
                return WhatToDo.ListWithUrl;
            }
            if (MatchesCommand(args, "list", 1)) {
                return WhatToDo.List;
            }
            if (MatchesCommand(args, "version", 1)) {
                return WhatToDo.Version;
            }
            if (MatchesCommand(args, "authenticate", 4)) {
                return WhatToDo.AuthenticateAsIs;
            }
            if (MatchesCommand(args, "encrypt", 4)) {
                return WhatToDo.AuthenticateAndEncrypt;
            }
            // With fewer than three arguments and no keyword there is no URL, user and password,
            // so usage is shown.
            if (args.Length < 3) {
                return WhatToDo.Usage;
            }
            return WhatToDo.Authenticate;
        }

        /// <summary>
        /// minLength counts the keyword itself; the keyword is compared ignoring case in the
        /// invariant culture, so LIST matches.
        /// </summary>
        private static bool MatchesCommand(string[] args, string command, int minLength) {
            if (args.Length < minLength) {
                return false;
            }
            return args[0].Equals(command, StringComparison.InvariantCultureIgnoreCase);
        }

        static private string AtPosition(string[] args, int position, string defaultValue) {
            if (args.Length > position) {
                return args[position];
            }
            return defaultValue;
        }

        /// <summary>
        /// Holds only the inputs the chosen command needs; the other fields stay null.
        /// </summary>
        private class LoginDetail {
            public string ServiceUrl { get; set; }
            public string UserName { get; set; }
            public string Base64EncryptedPassword { get; set; }

            public string DatabaseSysAdminPassword { get; set; }
        }

        /// <summary>
        /// Keyword forms shift every argument by one, so the URL is args[1] there but args[0] for
        /// bare Authenticate. List and Usage get null, which Main never reads for those commands.
        /// </summary>
        static LoginDetail GetDetail(string[] args, WhatToDo what) {
            if (what == WhatToDo.Delete) {
                return new LoginDetail {
                    ServiceUrl = args[1],
                };
            }
            if (what == WhatToDo.ListWithUrl) {
                // all, * or verbose in any case selects the verbose listing, which is stored as
                // ServiceUrl "*" for Main to branch on; any other text becomes a substring filter.
                // An optional third argument is the database password.
                bool verbose = new[] { "all", "*", "verbose" }.Contains(args[1].ToLower());
                return new LoginDetail {
                    ServiceUrl = verbose ? "*" : args[1],
                    DatabaseSysAdminPassword = AtPosition(args, 2, "SA_PASSWORD_PLACEHOLDER")
                };
            }
            if (what == WhatToDo.Version) {
                return new LoginDetail {
                    ServiceUrl = args[1],
                };
            }
            if (what == WhatToDo.Authenticate) {
                return new LoginDetail {
                    ServiceUrl = args[0],
                    UserName = args[1],
                    Base64EncryptedPassword = args[2],
                };
            }
            // encrypt encrypts the plain password here; authenticate passes args[3] unchanged,
            // expecting it to be encrypted already.
            if (what == WhatToDo.AuthenticateAndEncrypt || what == WhatToDo.AuthenticateAsIs) {
                var encryptedPassword = args[3];
                if (what == WhatToDo.AuthenticateAndEncrypt) {
                    encryptedPassword = EncryptWithServerPublicKey(encryptedPassword);
                }
                return new LoginDetail {
                    ServiceUrl = args[1],
                    UserName = args[2],
                    Base64EncryptedPassword = encryptedPassword,
                };
            }
            return null;
        }

        static private IEnumerable<string> EnumerateRsaServiceUrlKeys() {

            foreach (var f in Directory
                .GetFiles(KeyDirectory(), "RSA-*.ppk")
                .Select(s => new FileInfo(s).Name)) {
                yield return urlify(f.Substring(4, f.Length - 8));
            }
        }

        /// <summary>
        /// Same search as EnumerateRsaServiceUrlKeys, but it yields raw file names for the verbose
        /// listing.
        /// </summary>
        static private IEnumerable<string> EnumerateMachineKeys() {
            return Directory
                .GetFiles(KeyDirectory(), "RSA-*.ppk")
                .Select(s => new FileInfo(s).Name);
        }

        static string ContainerFromFileName(string filename) {
            return filename;
        }

        /// <summary>
        /// Decodes like EnumerateRsaServiceUrlKeys but returns null for names without the RSA-
        /// prefix or of eight characters or fewer; RSA-.ppk is exactly eight, so it gives null.
        /// </summary>
        static string UrlFromContainer(string containerName) {
            if (!string.IsNullOrWhiteSpace(containerName)
                && containerName.StartsWith("RSA-")
                && containerName.Length > 8) {
                return urlify(containerName.Substring(4, containerName.Length - 8));
            }
            return null;
        }

        /// <summary>
        /// Base64PublicKey writes a new key file when none exists for the URL, so listing relies on
        /// the URL escaping back to the same file name it was read from.
        /// </summary>
        private static void DisplaySingleMachineKey(string url) {
            Console.Write(@"URL: ");
            Console.WriteLine(url);
            Console.Write(@"PUBLIC KEY: ");
            Console.WriteLine(Base64PublicKey(url));
            Console.WriteLine();
        }

        /// <summary>
        /// Prints each key file's name, URL and public key, then the AES key and IV the local
        /// database stores for that key, using detail's database password. A name that does not
        /// decode to a URL skips both lookups.
        /// </summary>
        private static void DisplayMachineKeyVerbose(LoginDetail detail) {
            var machineKeys = EnumerateMachineKeys();
            foreach (var f in machineKeys) {
                Console.WriteLine("FILE: " + f);
                var container = ContainerFromFileName(f);
                if (container == null) {
                    container = "NOT ACCESSIBLE";
                }
                Console.WriteLine("CONTAINER: " + (container == null ? "NOT ACCESSIBLE" : container));
                var url = UrlFromContainer(container);
                if (url == null) {
                    Console.WriteLine("URL: NOT RSA SERVICEURL");
                } else {
                    Console.WriteLine("URL: " + url);
                    var base64Key = Base64PublicKey(url);
                    Console.WriteLine("PUBLIC KEY: " + base64Key);
                    DisplayAesFromBase64Key(base64Key, detail.DatabaseSysAdminPassword);
                }
                Console.WriteLine();
            }
        }

        private static void DisplayAesFromBase64Key(string base64key, string password) {
            try {
                if (password.Contains(";")) {
                    throw new InvalidDataException("password cannot contain ;");
                }
                var dataset = DatabaseExecute.QueryToDataSet($@"Password={
                        password
                        };Persist Security Info=True;User ID=sa;Connection Timeout=3;Initial Catalog=LanvalorQC_Mobile;Data Source=.\GL_QC;", "SYNC_Client_GetAesKey", new {
                        ClientPublicKey = base64key
                    }, 0);
                // Only the first row of the first table is used; an empty result means no key is
                // stored for this public key.
                if (dataset == null || dataset.Tables.Count == 0 || dataset.Tables[0].Rows.Count == 0) {
                    Console.WriteLine("No key stored in ClientKey");
                } else {
                    Console.WriteLine("AESKEY: " + dataset.Tables[0].Rows[0]["SharedAesKey"]);
                    Console.WriteLine("AES IV: " + dataset.Tables[0].Rows[0]["SharedAesIv"]);                    
                }
            }
            catch (Exception ex) {
                Console.WriteLine("ERROR: " + ex.Message);
                Console.WriteLine(ex.ToString());
            }            
        }

        /// <summary>
        /// Prints the assembly version, then runs one branch. Every branch except Usage and plain
        /// List ends with EXIT: OK. Any exception, such as a missing argument or a failed service
        /// call, ends in a single ERROR: line carrying its message.
        /// </summary>
        static void Main(string[] args) {
            try {
                Console.WriteLine("VERSION: " + Assembly.GetExecutingAssembly().GetName().Version);
                var what = GetCommand(args);
                var logindetail = GetDetail(args, what);
                if (what == WhatToDo.Usage) {
                    Console.WriteLine(@"Usage:");
                    Console.WriteLine(@"  Authenticate.exe list");
                    Console.WriteLine(@"  Authenticate.exe list searchterm");
                    Console.WriteLine(@"  Authenticate.exe list * [mobilepassword]");
                    Console.WriteLine(@"  Authenticate.exe authenticate ""https://serviceurl/"", ""my.login"", ""my.encrypted.password""");
                    Console.WriteLine(@"  Authenticate.exe encrypt ""https://serviceurl/"", ""my.login"", ""my.password""");
                    return;
                }
                if (what == WhatToDo.List) {
                    foreach (var url in EnumerateRsaServiceUrlKeys()) {
                        DisplaySingleMachineKey(url);
                    }
                }
                if (what == WhatToDo.ListWithUrl) {
                    if (logindetail.ServiceUrl == "*") {
                        DisplayMachineKeyVerbose(logindetail);
                    } else {
                        foreach (var url in EnumerateRsaServiceUrlKeys()
                            .Where(u => u.Contains(logindetail.ServiceUrl))) {
                            DisplaySingleMachineKey(url);
                        }
                    }
                    Console.WriteLine("EXIT: OK");
                }
                if (what == WhatToDo.Delete) {
                    // Deletes only on an exact match with a decoded stored URL, so scheme and
                    // trailing slash must match too.
                    var known = EnumerateRsaServiceUrlKeys()
                        .Where(url => url == logindetail.ServiceUrl)
                        .FirstOrDefault();
                    if (known == null) {
                        Console.WriteLine(@"Unable to find url: " + logindetail.ServiceUrl);
                    } else {
                        Console.WriteLine(@"Deleting url RSA key: " + logindetail.ServiceUrl);
                        DeleteServiceUrlKey(logindetail.ServiceUrl);
                        Console.WriteLine(@"DELETED: OK");
                    }
                    Console.WriteLine("EXIT: OK");
                }
                if (what == WhatToDo.Version) {
                    var ms = new MicroSync();
                    using (var client = ms.GetSynchronisationServer(logindetail.ServiceUrl)) {
                        // GetVersion is called only when the ping returns true; otherwise only
                        // EXIT: OK is printed.
                        if (client.PingService()) {
                            Console.WriteLine(@"PING: OK");
                            Console.WriteLine("REMOTE-VERSION: " + client.GetVersion());
                        }
                    }
                    Console.WriteLine("EXIT: OK");
                }
                switch (what) {
                    case WhatToDo.Authenticate:
                    case WhatToDo.AuthenticateAsIs:
                    case WhatToDo.AuthenticateAndEncrypt:
                        // Creates and saves this URL's key pair on first use, so later runs for
                        // the same URL send the same public key.
                        var base64PublicKey = Base64PublicKey(logindetail.ServiceUrl);
                        var ms = new MicroSync();
                        using (var client = ms.GetSynchronisationServer(logindetail.ServiceUrl)) {
                            if (client.PingService()) {
                                Console.WriteLine(@"PING: OK");
                                // A null reply is reported as failed authentication rather than an
                                // error.
                                var tuple = client.GetAesKey(
                                    base64PublicKey,
                                    logindetail.UserName,
                                    logindetail.Base64EncryptedPassword);
                                if (tuple != null) {
                                    Console.WriteLine(@"AUTH: OK");
                                    Console.Write("KEY: ");
                                    Console.WriteLine(tuple.Item1);
                                    Console.Write("IV: ");
                                    Console.WriteLine(tuple.Item2);
                                } else {
                                    Console.WriteLine(@"AUTH: FAIL");
                                }
                            } else {
                                Console.WriteLine(@"PING: FAIL");
                            }
                        }
                        Console.WriteLine(@"EXIT: OK");
                        break;
                }
            } catch (Exception ex) {
                Console.Write(@"ERROR: ");
                Console.WriteLine(ex.Message);
            }
        }

        static private string pathify(string input) {
            return input
                .Replace(@"%", @"%25")
                .Replace(@"\", @"%5C")
                .Replace(@"/", @"%2F")
                .Replace(@":", @"%3A")
                .Replace(@"*", @"%2A")
                .Replace(@"?", @"%3F")
                .Replace(@"""", @"%22")
                .Replace(@"<", @"%3C")
                .Replace(@">", @"%3E")
                .Replace(@"|", @"%7C");
        }

        /// <summary>
        /// Reverses pathify, decoding %25 last. Example: a literal a%2Fb is stored as a%252Fb; it
        /// contains no %2F sequence, so it decodes back to a%2Fb.
        /// </summary>
        static private string urlify(string input) {
            return input
                .Replace(@"%5C", "\\")
                 .Replace(@"%2F", "/")
                 .Replace(@"%3A", ":")
                 .Replace(@"%2A", "*")
                 .Replace(@"%3F", "?")
                 .Replace(@"%22", "\"")
                 .Replace(@"%3C", "<")
                 .Replace(@"%3E", ">")
                 .Replace(@"%7C", "|")
                 .Replace(@"%25", "%");
        }

        /// <summary>
        /// On first call for a URL this generates a 2048-bit pair and writes the private blob to
        /// the file. Later calls import the stored pair, so the same URL yields the same public key
        /// for as long as the file exists. Only the public part is returned.
        /// </summary>
        static string Base64PublicKey(string serviceUrl) {
            // The key file sits next to the executable, found through CodeBase, not in the current
            // directory; listing and deleting look in the same folder.
            var ppkName = "RSA-" + pathify(serviceUrl) + ".ppk";
            var filename = new FileInfo(Path.Combine(KeyDirectory(), ppkName)).FullName;
            var keyByServiceUrl = new RSACryptoServiceProvider(2048);
            if (File.Exists(filename)) {
                keyByServiceUrl.ImportCspBlob(File.ReadAllBytes(filename));
            } else {
                File.WriteAllBytes(filename, keyByServiceUrl.ExportCspBlob(true));
            }
            return Convert.ToBase64String(keyByServiceUrl.ExportCspBlob(false));
        }

        /// <summary>
        /// Uses the same file name rule as Base64PublicKey, so each URL maps to one file; a missing
        /// file is ignored.
        /// </summary>
        static void DeleteServiceUrlKey(string serviceUrl) {
            var ppkName = "RSA-" + pathify(serviceUrl) + ".ppk";
            var filename = Path.Combine(KeyDirectory(), ppkName);
            if (File.Exists(filename)) {
                File.Delete(filename);
            }
        }

        /// <summary>
        /// Uri.LocalPath turns the assembly's file URI into a local path, unescaping characters
        /// such as spaces.
        /// </summary>
        static private string KeyDirectory() {
            return new FileInfo(new Uri(Assembly.GetExecutingAssembly().CodeBase).LocalPath).DirectoryName;
        }
    }
}
