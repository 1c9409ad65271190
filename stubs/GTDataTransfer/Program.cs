// Stand-in for the device maker's data-transfer tool (GTDataTransfer.exe), which 010_MelbeFen's
// "Communicate with GOT" runs (Utiities/CommonUtilityFunctionsForCWG). The GOT is served from a
// folder of this machine; nothing goes over a cable or a network.
//
//   GTDataTransfer.exe /setting /interface:usb /timeout:<1-9999> /retry:<0-5>
//   GTDataTransfer.exe /setting /interface:ethernet /ip:<a.b.c.d> /port:<1024-65534> /timeout:<1-9999> /retry:<0-5>
//   GTDataTransfer.exe /test
//   GTDataTransfer.exe /driveinfo /drive:<A-G>
//   GTDataTransfer.exe /read /dest:"<folder>" /password:"<data password>" "A:\dir\file.G2R" ...
//
// The folder (environment variable GTDATATRANSFER_ROOT, else GOT beside this exe) holds
//   settings.txt          the communication setting of the last /setting (the tool's own state)
//   USB\                  the GOT on the serial/USB interface
//   <ip>_<port>\          a GOT on Ethernet, e.g. 127.0.0.1_5015
// and each GOT folder its drives A\ .. G\ and DataPassword.txt (its data password; no file: none).
// A GOT without a folder does not answer.
//
// Output: what was done (/driveinfo: one line per file, A:\dir\file), then "Result: OK"; on a
// failure "Error: <text>" (command or PC side) or "GOT error: <text>" (the GOT does not answer or
// refuses), and exit code 1.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;

namespace GTDataTransfer
{
    public static class Program
    {
        private static readonly string Root = Environment.GetEnvironmentVariable("GTDATATRANSFER_ROOT")
            ?? Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GOT");

        private static string SettingsFile => Path.Combine(Root, "settings.txt");

        public static int Main(string[] args)
        {
            try
            {
                Dictionary<string, string> options = args.Where(a => a.StartsWith("/"))
                    .ToDictionary(a => a.Split(':')[0].ToLowerInvariant(), a => a.Contains(":") ? a.Substring(a.IndexOf(':') + 1) : string.Empty);
                string[] files = args.Where(a => !a.StartsWith("/")).ToArray();
                if (options.ContainsKey("/setting"))
                {
                    Setting(options);
                }
                else if (options.ContainsKey("/test"))
                {
                    Connect(out string connection);
                    Console.WriteLine("Communication test with the GOT (" + connection + ") completed.");
                }
                else if (options.ContainsKey("/driveinfo"))
                {
                    DriveInfo(Option(options, "/drive").ToUpperInvariant());
                }
                else if (options.ContainsKey("/read"))
                {
                    Read(Option(options, "/dest"), options.TryGetValue("/password", out string password) ? password : string.Empty, files);
                }
                else
                {
                    throw new ArgumentException("No command is specified (/setting, /test, /driveinfo, /read).");
                }
                Console.WriteLine("Result: OK");
                return 0;
            }
            catch (GotException ex)
            {
                Console.WriteLine("GOT error: " + ex.Message);
            }
            catch (Exception ex)
            {
                Console.WriteLine("Error: " + ex.Message);
            }
            return 1;
        }

        private static void Setting(Dictionary<string, string> options)
        {
            string device;
            string connection;
            switch (Option(options, "/interface").ToLowerInvariant())
            {
                case "usb":
                    device = connection = "USB";
                    break;
                case "ethernet":
                    if (!IPAddress.TryParse(Option(options, "/ip"), out IPAddress ip) || ip.ToString() != options["/ip"])
                    {
                        throw new ArgumentException("Invalid parameter: /ip");
                    }
                    int port = Number(options, "/port", 1024, 65534);
                    device = ip + "_" + port;
                    connection = ip + ":" + port;
                    break;
                default:
                    throw new ArgumentException("Invalid parameter: /interface");
            }
            int timeout = Number(options, "/timeout", 1, 9999);
            int retry = Number(options, "/retry", 0, 5);
            Directory.CreateDirectory(Root);
            File.WriteAllLines(SettingsFile, new[] { device, connection, retry.ToString() });
            Console.WriteLine("Communication setting completed: " + connection + ", timeout " + timeout + " s, retries " + retry + ".");
        }

        /// <summary>
        /// Folder of the GOT of the last setting; throws GotException when it does not answer.
        /// </summary>
        private static string Connect(out string connection)
        {
            if (!File.Exists(SettingsFile))
            {
                throw new ArgumentException("The communication setting has not been made.");
            }
            string[] setting = File.ReadAllLines(SettingsFile);
            connection = setting[1];
            string folder = Path.Combine(Root, setting[0]);
            if (!Directory.Exists(folder))
            {
                throw new GotException("The GOT (" + connection + ") did not respond after " + (int.Parse(setting[2]) + 1) + " attempts. Check the connection and the communication settings.");
            }
            return folder;
        }

        private static void DriveInfo(string letter)
        {
            if (letter.Length != 1 || letter[0] < 'A' || letter[0] > 'G')
            {
                throw new ArgumentException("Invalid parameter: /drive");
            }
            string drive = Path.Combine(Connect(out _), letter);
            if (!Directory.Exists(drive))
            {
                throw new GotException("Drive " + letter + ": is not available on the GOT.");
            }
            foreach (string file in Directory.GetFiles(drive, "*", SearchOption.AllDirectories).OrderBy(f => f, StringComparer.OrdinalIgnoreCase))
            {
                Console.WriteLine(letter + ":\\" + file.Substring(drive.Length + 1).Replace(Path.DirectorySeparatorChar, '\\'));
            }
        }

        private static void Read(string destination, string password, string[] files)
        {
            string device = Connect(out _);
            string passwordFile = Path.Combine(device, "DataPassword.txt");
            if (File.Exists(passwordFile) && File.ReadAllText(passwordFile).Trim() != password)
            {
                throw new GotException("The data password is incorrect.");
            }
            if (files.Length == 0)
            {
                throw new ArgumentException("No resource data is specified.");
            }
            if (!Directory.Exists(destination))
            {
                throw new ArgumentException("The destination folder does not exist: " + destination);
            }
            var sources = new string[files.Length];
            for (int i = 0; i < files.Length; i++)
            {
                string[] path = files[i].Split('\\');
                sources[i] = Path.Combine(device, path[0].TrimEnd(':').ToUpperInvariant(), Path.Combine(path.Skip(1).ToArray()));
                if (path.Length < 2 || !path[0].EndsWith(":") || !File.Exists(sources[i]))
                {
                    throw new GotException("The file " + files[i] + " does not exist on the GOT.");
                }
            }
            for (int i = 0; i < files.Length; i++)
            {
                File.Copy(sources[i], Path.Combine(destination, Path.GetFileName(sources[i])), true);
                Console.WriteLine("Read " + files[i]);
            }
        }

        private static string Option(Dictionary<string, string> options, string name)
        {
            if (!options.TryGetValue(name, out string value) || value.Length == 0)
            {
                throw new ArgumentException("Missing parameter: " + name);
            }
            return value;
        }

        private static int Number(Dictionary<string, string> options, string name, int minimum, int maximum)
        {
            if (!int.TryParse(Option(options, name), out int value) || value < minimum || value > maximum)
            {
                throw new ArgumentException("Invalid parameter: " + name);
            }
            return value;
        }

        /// <summary>
        /// A refusal of the GOT, or no answer from it.
        /// </summary>
        private class GotException : Exception
        {
            public GotException(string message) : base(message)
            {
            }
        }
    }
}
