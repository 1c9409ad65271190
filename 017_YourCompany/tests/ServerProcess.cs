/*
 * Launches a server program under Mono in its own temporary tree, lets tests watch its console
 * output, and stops it. The constructor copies the program, two libraries and the Model folder,
 * then writes a generated app.config that binds a free loopback port. It then starts the process
 * with redirected streams and blocks until the startup prompt appears. Lines from both output
 * streams go into one shared buffer, and Append pulses any waiters so WaitForOutput rechecks after
 * each line. Stop sends a newline on standard input; Dispose falls back to Kill and then deletes
 * the tree.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Runtime.Serialization;
using System.Text;
using System.Threading;
using System.Xml;
using NormeTra.UaBase;
using NormeTra.UaSchema;
using ApplicationType = NormeTra.UaSchema.ApplicationType;

namespace YourCompany.Tests
{
    /// <summary>
    /// Runs one of the server programs as `mono X.exe` in a temporary copy whose app.config points its
    /// base address at a free loopback port; Dispose presses Enter and waits for the program to stop.
    /// </summary>
    sealed class ServerProcess : IDisposable
    {
        private readonly string m_root;
        private readonly Process m_process;
        /// <summary>
        /// Both reader threads write here and tests read it, so every access locks this object.
        /// </summary>
        private readonly StringBuilder m_output = new StringBuilder();

        /// <param name="exeName">The program's file name in the test output.</param>
        /// <param name="levelsBelowRoot">Folders between the temporary root and the working directory (valberel loads ../../Model).</param>
        public ServerProcess(string exeName, int levelsBelowRoot)
        {
            string source = AppDomain.CurrentDomain.BaseDirectory;
            m_root = Path.Combine(Path.GetTempPath(), "yc-" + Guid.NewGuid().ToString("N"));
            string directory = m_root;
            // With levelsBelowRoot 2 the working directory is root/bin0/bin1, so ../../Model
            // resolves to root/Model, where the Model copy below lands. With 0 the program runs in
            // root itself.
            for (int ii = 0; ii < levelsBelowRoot; ii++) directory = Path.Combine(directory, "bin" + ii);
            Directory.CreateDirectory(directory);

            foreach (string file in new[] { exeName, "NormeTra.dll", "BouncyCastle.Cryptography.dll" })
            {
                File.Copy(Path.Combine(source, file), Path.Combine(directory, file));
            }

            // Model is copied next to the root whatever the depth of the program folder.
            CopyDirectory(Path.Combine(source, "Model"), Path.Combine(m_root, "Model"));

            Port = FreePort();
            Url = "opc.tcp://localhost:" + Port;
            // This must follow the Url assignment, because CreateConfiguration puts Url into the
            // base addresses.
            File.WriteAllText(Path.Combine(directory, exeName + ".config"), CreateConfiguration(exeName));

            ProcessStartInfo info = new ProcessStartInfo("mono", "\"" + Path.Combine(directory, exeName) + "\"")
            {
                WorkingDirectory = directory,
                UseShellExecute = false,
                RedirectStandardInput = true,
                RedirectStandardOutput = true,
                RedirectStandardError = true
            };

            // the default PKI and trace folders lie under the user's data folder.
            info.EnvironmentVariables["HOME"] = m_root;
            // Pointing HOME and XDG_DATA_HOME into the root keeps every folder the server creates
            // inside the tree that Dispose deletes.
            info.EnvironmentVariables["XDG_DATA_HOME"] = Path.Combine(m_root, "data");
            m_process = Process.Start(info);
            // The handlers are attached before BeginOutputReadLine and BeginErrorReadLine start
            // the asynchronous reads, so no early line is lost.
            m_process.OutputDataReceived += (s, e) => Append(e.Data);
            m_process.ErrorDataReceived += (s, e) => Append(e.Data);
            m_process.BeginOutputReadLine();
            m_process.BeginErrorReadLine();

            // This waits up to 60 s for the exit prompt. The endpoint banner must also be in the
            // output by then; otherwise Dispose stops or kills the process and the whole output
            // goes into the exception.
            if (!WaitForOutput("Press <enter> to exit the program.", 60000) || !Output.Contains("Listening at the following endpoints:"))
            {
                Dispose();
                throw new InvalidOperationException("The server did not start:\n" + Output);
            }
        }

        public int Port { get; private set; }
        public string Url { get; private set; }

        public string Output
        {
            // Locks the buffer because Append runs on the process reader threads.
            get { lock (m_output) return m_output.ToString(); }
        }

        private void Append(string line)
        {
            // A null Data marks the end of a redirected stream, so there is nothing to append.
            if (line == null) return;
            lock (m_output)
            {
                m_output.AppendLine(line);
                // Wakes every WaitForOutput caller blocked in Monitor.Wait so it can recheck the
                // buffer.
                Monitor.PulseAll(m_output);
            }
        }

        public bool WaitForOutput(string text, int timeout)
        {
            // The deadline is fixed once, so wakeups for unrelated lines do not extend the total
            // wait.
            DateTime deadline = DateTime.UtcNow.AddMilliseconds(timeout);

            lock (m_output)
            {
                while (!m_output.ToString().Contains(text))
                {
                    TimeSpan left = deadline - DateTime.UtcNow;
                    // Monitor.Wait returns false when the time left runs out. The buffer is
                    // searched one last time before the result is returned.
                    if (left <= TimeSpan.Zero || !Monitor.Wait(m_output, left)) return m_output.ToString().Contains(text);
                }

                return true;
            }
        }

        /// <summary>
        /// Presses Enter; returns whether the program stopped.
        /// </summary>
        public bool Stop()
        {
            // A process that has already exited, for example after an earlier Stop, counts as
            // stopped.
            if (m_process.HasExited) return true;
            // The empty line is the Enter that the program's exit prompt waits for.
            m_process.StandardInput.WriteLine();
            return m_process.WaitForExit(20000);
        }

        public void Dispose()
        {
            // If the program has not exited within Stop's 20 s, it is killed so that the folder
            // can be deleted.
            if (!Stop()) m_process.Kill();
            m_process.Dispose();

            try
            {
                // An IOException from the delete is ignored so that Dispose does not throw.
                Directory.Delete(m_root, true);
            }
            catch (IOException)
            {
            }
        }

        private static int FreePort()
        {
            TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return port;
        }

        /// <summary>
        /// Copies only the files directly inside source; subfolders are not copied.
        /// </summary>
        private static void CopyDirectory(string source, string target)
        {
            Directory.CreateDirectory(target);
            foreach (string file in Directory.GetFiles(source)) File.Copy(file, Path.Combine(target, Path.GetFileName(file)));
        }

        /// <summary>
        /// The app.config with the UaApplicationConfiguration section the SDK loads first.
        /// </summary>
        private string CreateConfiguration(string exeName)
        {
            // The own, trusted, issuers and rejected stores all sit under root/pki, which Dispose
            // removes.
            string pki = Path.Combine(m_root, "pki");
            SecuredApplication application = new SecuredApplication
            {
                ApplicationName = Path.GetFileNameWithoutExtension(exeName),
                ApplicationUri = "urn:localhost:YourCompany.Tests:" + Path.GetFileNameWithoutExtension(exeName),
                ApplicationType = ApplicationType.Server,
                ProductName = "YourCompany.Tests",
                ApplicationCertificate = new CertificateIdentifier { StoreType = "Directory", StorePath = Path.Combine(pki, "own"), SubjectName = "CN=" + exeName },
                TrustedCertificateStore = new CertificateStoreIdentifier { StoreType = "Directory", StorePath = Path.Combine(pki, "trusted") },
                IssuerCertificateStore = new CertificateStoreIdentifier { StoreType = "Directory", StorePath = Path.Combine(pki, "issuers") },
                RejectedCertificatesStore = new CertificateStoreIdentifier { StoreType = "Directory", StorePath = Path.Combine(pki, "rejected") },
                BaseAddresses = new ListOfBaseAddresses { Url },
                SecurityProfiles = new ListOfSecurityProfiles { new SecurityProfile { ProfileUri = "http://opcfoundation.org/UA/SecurityPolicy#None", Enabled = true } }
            };

            StringBuilder section = new StringBuilder();

            // The XML declaration is omitted because the serialized object is placed inside the
            // UaApplicationConfiguration element of a larger document.
            using (XmlWriter writer = XmlWriter.Create(section, new XmlWriterSettings { OmitXmlDeclaration = true }))
            {
                new DataContractSerializer(typeof(SecuredApplication)).WriteObject(writer, application);
            }

            // The section is declared in configSections with its handler type so that the
            // configuration system accepts the UaApplicationConfiguration element. The startup
            // element names the .NET Framework 4.8 runtime.
            return "<?xml version=\"1.0\" encoding=\"utf-8\"?>\n<configuration>\n" +
                "  <configSections>\n    <section name=\"UaApplicationConfiguration\" type=\"NormeTra.UaBase.ApplicationConfigurationSection, NormeTra\" />\n  </configSections>\n" +
                "  <UaApplicationConfiguration>" + section + "</UaApplicationConfiguration>\n" +
                "  <startup><supportedRuntime version=\"v4.0\" sku=\".NETFramework,Version=v4.8\" /></startup>\n</configuration>\n";
        }
    }
}
