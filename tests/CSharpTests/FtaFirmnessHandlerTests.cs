/*
 * Drives the pressure-tester handler that the resolver returns. Initialising extracts and starts
 * one server process in the temp folder, readings appended to the file named by FTA_READINGS come
 * back as float reading events, and Dispose stops the server. Each test subscribes lists to
 * ReadinessChanged and ErrorOccurred before calling the handler and asserts on them afterwards.
 * Servers are counted by matching each process's command line against the temp-folder path of the
 * server executable. The environment variable and the temp folder are process-wide, so each test
 * sets or clears them itself and undoes them in finally.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using InstrumentHandlers;
using Xunit;

namespace CSharpTests
{
    /// <summary>
    /// 025 FtaFirmnessHandler through 002 FtaWcf.Server.exe (extracted to %TEMP%, net.tcp duplex) and the FTA_DLL
    /// stand-in, whose "serial port" is the file named by FTA_READINGS. One class, so the tests never share the port.
    /// </summary>
    public class FtaFirmnessHandlerTests
    {
        // Only the server the handler extracted to this run's temp folder: other runs on the machine start their own.
        private static int ServersRunning() =>
            Process.GetProcesses().Count(p =>
            {
                // A process whose command line cannot be read, for example one that has already
                // exited, counts as not running.
                try { return File.ReadAllText($"/proc/{p.Id}/cmdline").Contains(Path.Combine(Path.GetTempPath(), "FtaWcf.Server.exe")); }
                catch { return false; }
            });

        // The server is killed, not waited for: give it a moment to go.
        private static bool ServerStopped()
        {
            // Polls up to 50 times at 100 ms, about five seconds, then counts once more for the
            // result.
            for (var i = 0; i < 50 && ServersRunning() > 0; i++) Thread.Sleep(100);
            return ServersRunning() == 0;
        }

        /// <summary>
        /// The events are wired before any call, so readiness and errors raised during initialise
        /// are caught.
        /// </summary>
        private static IInstrumentHandler Fta(List<bool> readiness, List<Exception> errors)
        {
            var handler = InstrumentHandlerResolver.ResolveHandler((int)Instrument.QuaribexFtaPressure);
            handler.ReadinessChanged += (s, r) => readiness.Add(r);
            handler.ErrorOccurred += (s, ex) => errors.Add(ex);
            return handler;
        }

        [Fact]
        public void SamplesDialogGetsEachFirmnessThePressMeasures()
        {
            var port = Path.GetTempFileName();
            // Set before initialise; the empty temp file means the port holds no readings yet.
            Environment.SetEnvironmentVariable("FTA_READINGS", port);
            var readiness = new List<bool>();
            var errors = new List<Exception>();
            // A BlockingCollection lets the test wait, with a timeout, for reading events raised
            // while it blocks.
            var readings = new BlockingCollection<object>();
            var handler = Fta(readiness, errors);
            handler.NewReadingAvailable += (s, r) => readings.Add(r);
            try
            {
                handler.UserInitializeInstrument();
                Assert.Empty(errors);
                Assert.Equal(new[] { true }, readiness);
                Assert.Equal(1, ServersRunning());
                handler.ExecuteUserAction("ProbeUp");

                // Two fruit pressed: each reading passed on arms the next.
                File.AppendAllText(port, "6.8\n9.35\n");
                // Each take waits up to 20 seconds, so a missing reading fails the test instead of
                // hanging it.
                Assert.True(readings.TryTake(out var first, 20000));
                Assert.True(readings.TryTake(out var second, 20000));
                // Readings arrive boxed as float, so Equal needs 6.8f; the double 6.8 would not
                // match.
                Assert.Equal(6.8f, first);
                Assert.Equal(9.35f, second);
            }
            finally
            {
                // Dispose runs before the variable and file are removed; the server check sits
                // after finally, so it runs only when the test body passed.
                handler.Dispose();
                Environment.SetEnvironmentVariable("FTA_READINGS", null);
                File.Delete(port);
            }
            Assert.True(ServerStopped());
        }

        [Fact]
        public void SetUpThenInitialiseLeavesOneServerRunning()
        {
            var port = Path.GetTempFileName();
            Environment.SetEnvironmentVariable("FTA_READINGS", port);
            var readiness = new List<bool>();
            var errors = new List<Exception>();
            var handler = Fta(readiness, errors);
            try
            {
                // Setup's server waits on its message box while the user reads it; initialise starts the reading server.
                handler.UserSetupInstrument();
                // Gives the setup server time to start before initialise asks for the reading
                // server.
                Thread.Sleep(3000);
                handler.UserInitializeInstrument();
                Assert.Empty(errors);
                Assert.Equal(new[] { true }, readiness);
                // The setup server may still be running when initialise returns, so the count is
                // polled down to one before the assertion.
                for (var i = 0; i < 50 && ServersRunning() > 1; i++) Thread.Sleep(100);
                Assert.Equal(1, ServersRunning());
            }
            finally
            {
                handler.Dispose();
                Environment.SetEnvironmentVariable("FTA_READINGS", null);
                File.Delete(port);
            }
            Assert.True(ServerStopped());
        }

        [Fact]
        public void SamplesDialogOffersSetUpInitialiseAndProbeUp()
        {
            var handler = InstrumentHandlerResolver.ResolveHandler((int)Instrument.QuaribexFtaPressure);

            Assert.Equal("Set Up FTA", handler.UserInstrumentSetupInfo.SetupDisplayText);
            Assert.Equal("Initialise FTA for Readings", handler.UserInstrumentInitializeInfo.InitialisationDisplayText);
            Assert.Equal(new[] { "ProbeUp" }, handler.UserInstrumentActionsInfo.Select(a => a.ActionName));
            // The import instrument resolves to no handler at all.
            Assert.Null(InstrumentHandlerResolver.ResolveHandler((int)Instrument.FtaImport));
        }

        [Fact]
        public void TesterNotConnectedLeavesTheHandlerNotReadyAndStopsTheServer()
        {
            // With the variable cleared, the handler finds no tester: readiness goes false once
            // and no error is raised.
            Environment.SetEnvironmentVariable("FTA_READINGS", null);
            var readiness = new List<bool>();
            var errors = new List<Exception>();
            var handler = Fta(readiness, errors);

            handler.UserInitializeInstrument();
            handler.Dispose();

            Assert.Equal(new[] { false }, readiness);
            Assert.Empty(errors);
            Assert.True(ServerStopped());
        }

        [Fact]
        public void ServerThatCannotBeWrittenToTempIsAnErrorNotAThrow()
        {
            // A folder in the way of FtaWcf.Server.exe, as a locked file would be on Windows.
            var blocked = Path.Combine(Path.GetTempPath(), "FtaWcf.Server.exe");
            File.Delete(blocked);
            Directory.CreateDirectory(blocked);
            var readiness = new List<bool>();
            var errors = new List<Exception>();
            var handler = Fta(readiness, errors);
            try
            {
                handler.UserInitializeInstrument();
            }
            finally
            {
                // Removed so that later tests can extract the server into the temp folder again.
                Directory.Delete(blocked);
            }

            // A server that cannot be written is reported once through ErrorOccurred, with
            // readiness false, rather than thrown from initialise.
            Assert.Equal(new[] { false }, readiness);
            Assert.Single(errors);
            Assert.True(ServerStopped());
        }
    }
}
