/*
 * Runs getPicture.exe under mono as a separate process and judges it only by its exit code and by
 * the files it leaves. One test serves 5000 random bytes from a local HttpListener and checks that
 * the downloaded file holds exactly those bytes. The other passes a single argument and checks
 * that an empty temporary folder stays empty.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Threading;
using Xunit;

namespace getPicture.Tests
{
    public class DownloadTests
    {
        static readonly string Exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "getPicture.exe");

        static int Run(params string[] args)
        {
            // Each argument is wrapped in double quotes, so a temporary path with spaces still
            // reaches the program as one argument.
            var psi = new ProcessStartInfo("mono", "\"" + Exe + "\" " + string.Join(" ", Array.ConvertAll(args, a => "\"" + a + "\"")))
            { UseShellExecute = false };
            // Waits at most 60 seconds for the program to exit.
            using (var p = Process.Start(psi)) { p.WaitForExit(60000); return p.ExitCode; }
        }

        [Fact]
        public void DownloadsServedFileBytesUnchanged()
        {
            var body = new byte[5000];
            // The fixed seed 7 gives the same 5000 bytes on every run.
            new Random(7).NextBytes(body);
            var listener = new HttpListener();
            // Next has an exclusive upper bound, so the port lies between 20000 and 39999.
            int port = new Random().Next(20000, 40000);
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            // The server thread answers exactly one request and then closes the response.
            var server = new Thread(() =>
            {
                var ctx = listener.GetContext();
                ctx.Response.OutputStream.Write(body, 0, body.Length);
                ctx.Response.Close();
            });
            server.Start();
            string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".png");
            try
            {
                // The first argument is the URL and the second is the file to write; exit code 0
                // counts as success.
                Assert.Equal(0, Run("http://127.0.0.1:" + port + "/picture.png", path));
                Assert.Equal(body, File.ReadAllBytes(path));
            }
            finally { listener.Stop(); File.Delete(path); }
        }

        [Fact]
        public void OneArgumentWritesNothing()
        {
            string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
            Directory.CreateDirectory(dir);
            try
            {
                // The only argument is a file path inside the fresh folder.
                Assert.Equal(0, Run(Path.Combine(dir, "x.png")));
                Assert.Empty(Directory.GetFiles(dir));
            }
            finally { Directory.Delete(dir, true); }
        }
    }
}
