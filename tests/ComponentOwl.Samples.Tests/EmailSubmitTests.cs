/*
 * Each test instance starts a Python submission server and reads its port from the server's first
 * output line. A background thread then collects each further output line as one request. Submit
 * runs EmailSubmit.exe under mono with http_proxy pointing at that port, and the tests check the
 * exit code, the request count and the record file the server writes. Dispose kills the server and
 * deletes the record file.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using Xunit;

namespace ComponentOwl.Samples.Tests {
    /// <summary>
    /// Runs EmailSubmit.exe against the stand-in submission server, reached as its HTTP proxy.
    /// </summary>
    public class EmailSubmitTests : IDisposable {
        private readonly Process server;
        /// <summary>
        /// The temporary file the server is given to write accepted submissions to, one line each.
        /// </summary>
        private readonly string record = Path.GetTempFileName();
        /// <summary>
        /// Filled by the reader thread and read by the test thread, so every access takes its lock.
        /// </summary>
        private readonly List<string> requests = new List<string>();
        private readonly int port;

        public EmailSubmitTests() {
            string script = Path.Combine(TestPaths.RepositoryRoot, "stubs", "SubmitServer", "submit_server.py");
            server = Process.Start(new ProcessStartInfo("python3", "\"" + script + "\" 0 \"" + record + "\"") {
                UseShellExecute = false,
                RedirectStandardOutput = true,
            });
            // The last space-separated token of the first line is parsed as the port; a
            // non-numeric token throws here.
            port = int.Parse(server.StandardOutput.ReadLine().Split(' ').Last());
            // As a background thread it does not keep the test process alive; ReadLine returns
            // null once the killed server's output ends.
            new Thread(() => {
                string line;
                while ((line = server.StandardOutput.ReadLine()) != null)
                    lock (requests)
                        requests.Add(line);
            }) { IsBackground = true }.Start();
        }

        public void Dispose() {
            server.Kill();
            File.Delete(record);
        }

        private int Submit(string arguments) {
            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EmailSubmit.exe");
            var start = new ProcessStartInfo("mono", "\"" + exe + "\" " + arguments) { UseShellExecute = false };
            start.EnvironmentVariables["http_proxy"] = "http://127.0.0.1:" + port;
            using (Process process = Process.Start(start)) {
                process.WaitForExit();
                return process.ExitCode;
            }
        }

        private int RequestCount() {
            // The pause gives the reader thread time to add lines that are still in the pipe
            // before they are counted.
            Thread.Sleep(200);
            lock (requests)
                return requests.Count;
        }

        [Fact]
        public void GoodAddressExitsZeroAndIsRecorded() {
            Assert.Equal(0, Submit("ann@mail.example Ann P-1"));
            // One line with tab-separated fields: the address, the name, a fixed product field and
            // the last argument.
            Assert.Equal(new[] { "ann@mail.example\tAnn\tComponentOwl\tP-1" }, File.ReadAllLines(record));
        }

        [Fact]
        public void EmptyAddressExitsOneAfterOneRequest() {
            Stopwatch watch = Stopwatch.StartNew();
            Assert.Equal(1, Submit(""));
            // Finishing within 4 seconds, together with the single request, shows the failure was
            // not retried.
            Assert.True(watch.Elapsed < TimeSpan.FromSeconds(4), "no retry");
            Assert.Equal(1, RequestCount());
            Assert.Empty(File.ReadAllLines(record));
        }
    }
}
