/*
 * Loads the authenticate program's assembly, calls its non-public static Main through reflection
 * with list or delete arguments, and checks what it prints. Each test first writes a fresh RSA key
 * pair's private CSP blob under the escaped-URL file name beside that assembly. It then checks the
 * printed text or whether the file still exists. The file is deleted in finally, so a failing test
 * leaves no key file behind for the next one. Run swaps the console writer and the current folder
 * around each call and restores both even when Main throws.
 */
using System;
using System.IO;
using System.Reflection;
using System.Security.Cryptography;
using Xunit;

namespace CSharpTests
{
    /// <summary>
    /// Runs the Authenticate program's list and delete on the RSA key file that an authenticate
    /// run leaves beside the program (RSA-&lt;escaped url&gt;.ppk holding the private CSP blob).
    /// The program lists and deletes beside itself too, so the tests run it from another folder.
    /// </summary>
    public class AuthenticateKeyFileTests
    {
        private const string ServiceUrl = "http://localhost:8733/SyncService/";
        private const string KeyFileName = "RSA-http%3A%2F%2Flocalhost%3A8733%2FSyncService%2F.ppk";

        private static readonly Assembly Program = Assembly.Load("RentaRio.Lanvalor.QC.Sync.Authenticate");

        /// <summary>
        /// CodeBase is a URI, so LocalPath turns it into a file path before the folder is taken.
        /// </summary>
        private static string ProgramFolder => Path.GetDirectoryName(new Uri(Program.CodeBase).LocalPath);

        private static string Run(params string[] args)
        {
            // Main is not public, so the lookup needs NonPublic as well as Static; it is looked up
            // again on every Run.
            var main = Program.GetType("RentaRio.Lanvalor.QC.Sync.Authenticate.Program")
                .GetMethod("Main", BindingFlags.Static | BindingFlags.NonPublic);
            var oldOut = Console.Out;
            var oldDir = Directory.GetCurrentDirectory();
            var output = new StringWriter();
            try
            {
                Console.SetOut(output);
                Directory.SetCurrentDirectory(Path.GetTempPath());
                // Any exception from Main reaches the test wrapped in a TargetInvocationException.
                main.Invoke(null, new object[] { args });
            }
            finally
            {
                // The console and the current folder are process-wide, so they are put back here;
                // otherwise they would carry over into later tests.
                Console.SetOut(oldOut);
                Directory.SetCurrentDirectory(oldDir);
            }
            return output.ToString();
        }

        private static string CreateKeyFile()
        {
            using (var rsa = new RSACryptoServiceProvider(1024))
            {
                // Passing true includes the private parameters; the write replaces any earlier
                // file of that name.
                File.WriteAllBytes(Path.Combine(ProgramFolder, KeyFileName), rsa.ExportCspBlob(true));
                // The public-only blob in Base64 is the text that list is expected to print after
                // PUBLIC KEY.
                return Convert.ToBase64String(rsa.ExportCspBlob(false));
            }
        }

        [Fact]
        public void ListShowsUrlAndPublicKeyOfStoredKeyFile()
        {
            var publicKey = CreateKeyFile();
            try
            {
                var output = Run("list");

                Assert.StartsWith("VERSION: ", output);
                // The URL line and the PUBLIC KEY line must be adjacent, joined by the platform's
                // newline.
                Assert.Contains("URL: " + ServiceUrl + Environment.NewLine + "PUBLIC KEY: " + publicKey, output);
            }
            finally
            {
                File.Delete(Path.Combine(ProgramFolder, KeyFileName));
            }
        }

        [Fact]
        public void DeleteRemovesKeyFileOfThatUrlOnly()
        {
            CreateKeyFile();
            try
            {
                // An unknown URL must be reported as not found and must leave the stored key file
                // in place.
                var unknown = Run("delete", "http://localhost:9999/");
                Assert.Contains("Unable to find url: http://localhost:9999/", unknown);
                Assert.True(File.Exists(Path.Combine(ProgramFolder, KeyFileName)));

                var output = Run("delete", ServiceUrl);

                Assert.Contains("DELETED: OK", output);
                Assert.False(File.Exists(Path.Combine(ProgramFolder, KeyFileName)));
            }
            finally
            {
                // File.Delete does nothing when the file is already gone, so this cleanup also
                // holds after a successful delete.
                File.Delete(Path.Combine(ProgramFolder, KeyFileName));
            }
        }
    }
}
