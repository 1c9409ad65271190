using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using NDde.Client;
using NormeTra.UaBase;
using Xunit;
using YourCompany.Tests;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace galteTo.Tests
{
    /// <summary>
    /// The main window against 017's valberel server (a Mono process on a free loopback port): a saved DDE configuration
    /// is loaded at start (-dpath), connects and subscribes its item; DDE clients talk to the window's DDE server, from
    /// another process (the DDE client program) and from the test.
    /// </summary>
    public class BridgeTests
    {
        private const string Item = "DDE3.Value";

        [Fact]
        public void SavedConfigurationConnectsAndServesTheValueToDdeClientsOfOtherProcesses()
        {
            using (Bridge bridge = new Bridge())
            using (ClientProcess client = new ClientProcess())
            {
                client.Send("connect galteTo TagValue");
                Assert.True(PumpUntil(() => client.HasLine("connected to galteTo|TagValue")), client.Output);
                client.Send("advise " + Item);
                Assert.True(PumpUntil(() => client.HasLine("advising " + Item + " (Enter stops)")), client.Output);

                // the value comes from the server once connected, and the advise loop delivers it.
                bridge.Show();
                Assert.True(PumpUntil(() => client.HasLine(Item + ": 1234.56")), "no advise:\n" + client.Output + "\n" + bridge.Server.Output);
                client.Send("");
                Assert.True(PumpUntil(() => client.HasLine("stopped")), client.Output);
                client.Send("request " + Item);
                Assert.True(PumpUntil(() => client.HasLine("1234.56")), client.Output);
                Assert.Equal("", Encoding.ASCII.GetString(bridge.Client.Request("DDE3.Unknown", 1)));

                // a poked number is written to the server.
                client.Send("pokeblock " + Item + " 7.25");
                Assert.True(bridge.Server.WaitForOutput("Write Value: 7.25, NodeId: ns=2;i=6010", 10000), client.Output + "\n" + bridge.Server.Output);

                // the export writes what is connected and served now; the saved DDE id stays.
                string exportPath = Path.Combine(bridge.Folder, "export.xml");
                Assert.True(bridge.Form.SaveDDeSettings(exportPath));
                CClnDdeConfigMgr exported = new CClnDdeConfigMgr();
                Assert.True(exported.fnLoadXmlSetting(exportPath));
                Assert.Equal("localhost:" + bridge.Server.Port, exported.GetUri());
                Assert.StartsWith("valberel [None, None] [", exported.GetEndPoints());
                CDdeData data = exported.cClnDdeConfig.DdeSetting[0].DdeGroup[0].DdeData[0];
                Assert.Equal(Item, data.DdeId);
                Assert.Equal("ns=2;i=6010", data.TagNodeID);
            }
        }

        [Fact]
        public void FirstDropDownListsTheEndpoints()
        {
            using (Bridge bridge = new Bridge(false))
            {
                bridge.Show();
                ((TextBox)bridge.Form.Controls.Find("NodeTB", true)[0]).Text = "localhost:" + bridge.Server.Port;
                ComboBox endpoints = (ComboBox)bridge.Form.Controls.Find("UrlCB", true)[0];

                // a click on the empty list.
                typeof(Control).GetMethod("OnMouseDown", BindingFlags.Instance | BindingFlags.NonPublic)
                    .Invoke(endpoints, new object[] { new MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0) });

                Assert.True(PumpUntil(() => endpoints.DroppedDown), "not dropped down");
                Assert.StartsWith("valberel [None, None] [", endpoints.Items[0].ToString());
            }
        }

        [Fact]
        public void PokedValuesAreWrittenToTheServer()
        {
            using (Bridge bridge = new Bridge())
            {
                bridge.Show();
                Assert.True(PumpUntil(() => bridge.Client.Request(Item, 1).Length > 0), "no data:\n" + bridge.Server.Output);

                // a number, then a value count that does not fit (nothing written), then a text.
                bridge.Client.Poke(Item, PokeData(1, 1, BitConverter.GetBytes(7.25)), 1);
                Assert.True(bridge.Server.WaitForOutput("Write Value: 7.25, NodeId: ns=2;i=6010", 10000), bridge.Server.Output);
                bridge.Client.Poke(Item, PokeData(2, 1, BitConverter.GetBytes(9.5)), 1);
                bridge.Client.Poke(Item, PokeData(1, 2, new byte[] { 3, (byte)'8', (byte)'.', (byte)'5' }), 1);
                Assert.True(bridge.Server.WaitForOutput("Write Value: 8.5, NodeId: ns=2;i=6010", 10000), bridge.Server.Output);
                Assert.DoesNotContain("Write Value: 9.5", bridge.Server.Output);

                // a record longer than the data is refused.
                byte[] truncated = PokeData(1, 1, BitConverter.GetBytes(1.5));
                BitConverter.GetBytes((ushort)16).CopyTo(truncated, 10);
                Assert.Throws<InvalidOperationException>(() => bridge.Client.Poke(Item, truncated, 1));
            }
        }

        [Fact]
        public void ActivatedVariableInTheBrowseTreeBecomesADdeItem()
        {
            using (Bridge bridge = new Bridge())
            {
                string advised = null;
                bridge.Client.Advise += (sender, e) => advised = Encoding.ASCII.GetString(e.Data);
                // the saved head DDE3 moved the counter on: the next node gets DDE4.
                bridge.Client.StartAdvise("DDE4.NamespaceArray", 1);

                bridge.Show();
                TreeView tree = ((BrowseControl)bridge.Form.Controls.Find("browseControl", true)[0]).BrowseTree;
                // the saved items are set up (anew) once connected; then the tree is there too.
                Assert.True(PumpUntil(() => bridge.Client.Request(Item, 1).Length > 0), "no data:\n" + bridge.Server.Output);
                TreeNode server = Find(tree.Nodes, "Server");
                server.Expand();
                TreeNode variable = Find(server.Nodes, "NamespaceArray");

                // a double click on the variable.
                typeof(TreeView).GetMethod("OnNodeMouseDoubleClick", BindingFlags.Instance | BindingFlags.NonPublic)
                    .Invoke(tree, new object[] { new TreeNodeMouseClickEventArgs(variable, MouseButtons.Left, 2, 0, 0) });

                // an array goes out one element a line.
                Assert.True(PumpUntil(() => advised != null), "no advise:\n" + bridge.Server.Output);
                Assert.StartsWith("http://opcfoundation.org/UA/\n", advised);
                Assert.Equal(advised.Split('\n').Length, bridge.Form.m_DDESvr.GetDataArrayLength("DDE4.NamespaceArray"));
            }
        }

        private static TreeNode Find(TreeNodeCollection nodes, string text)
        {
            foreach (TreeNode node in nodes)
            {
                if (node.Text == text) return node;
            }

            return null;
        }

        /// <summary>
        /// A poke block: the 8-byte header with the value count in fReserved, then one record (format, byte count, data).
        /// </summary>
        private static byte[] PokeData(int count, int format, byte[] values)
        {
            byte[] data = new byte[12 + values.Length];
            BitConverter.GetBytes((ushort)count).CopyTo(data, 4);
            BitConverter.GetBytes((ushort)format).CopyTo(data, 8);
            BitConverter.GetBytes((ushort)values.Length).CopyTo(data, 10);
            values.CopyTo(data, 12);
            return data;
        }

        private static bool PumpUntil(Func<bool> condition)
        {
            DateTime deadline = DateTime.UtcNow.AddSeconds(30);

            while (!condition())
            {
                if (DateTime.UtcNow > deadline) return false;
                Application.DoEvents();
                Thread.Sleep(20);
            }

            return true;
        }

        /// <summary>
        /// valberel, a saved configuration with ns=2;i=6010 as DDE3.Value, the main window started with it (without it
        /// when loadSaved is false; not shown yet) and a DDE client of the test connected to the window's DDE server.
        /// </summary>
        private sealed class Bridge : IDisposable
        {
            public Bridge(bool loadSaved = true)
            {
                Server = new ServerProcess("valberel.exe", 2);
                Folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "galteto-" + Guid.NewGuid().ToString("N"))).FullName;
                // the DDE service is registered in the test's own folder, which the client program inherits.
                Environment.SetEnvironmentVariable("NDDE_SERVICES", Folder);

                CClnDdeConfigMgr saved = new CClnDdeConfigMgr();
                // the node as typed in the window: host and port.
                CDdeSetting setting = new CDdeSetting { OpenUri = "localhost:" + Server.Port, OpenEndPoints = "valberel [None, None]" };
                CDdeGroup group = new CDdeGroup { DdeHeader = "DDE3", VarNodeID = "ns=2;i=5001" };
                group.DdeData.Add(new CDdeData { DdeId = Item, TagNodeID = "ns=2;i=6010" });
                setting.DdeGroup.Add(group);
                saved.cClnDdeConfig.DdeSetting.Add(setting);
                string configPath = Path.Combine(Folder, "ClnDdeConfigInfo.xml");
                Assert.True(saved.fnWriteXmlSetting(configPath));

                Program.m_options = new Program.mnCommandOptions { stOptDPath = loadSaved ? configPath : "" };
                Form = new MainForm(TestApplication.Started);
                Client = new DdeClient(mnOPCDDEServer.SERVICE_NAME, mnOPCDDEServer.TOPIC_TAGVALUE);
                Client.Connect();
            }

            public ServerProcess Server { get; private set; }
            public string Folder { get; private set; }
            public MainForm Form { get; private set; }
            public DdeClient Client { get; private set; }

            public void Show()
            {
                Form.Show();
            }

            public void Dispose()
            {
                Client.Dispose();
                // closing would ask whether to save (a modal box): the DDE server is withdrawn as closing does.
                Form.m_DDESvr.Unregister();
                Form.Dispose();
                Server.Dispose();
                Directory.Delete(Folder, true);
            }
        }
    }

    /// <summary>
    /// The DDE client program (stubs/NDde/DdeConsole) as another process: command lines in, lines out.
    /// </summary>
    sealed class ClientProcess : IDisposable
    {
        private readonly Process m_process;
        private readonly List<string> m_lines = new List<string>();

        public ClientProcess()
        {
            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DdeConsole.exe");
            m_process = Process.Start(new ProcessStartInfo("mono", "\"" + exe + "\"")
            {
                UseShellExecute = false,
                RedirectStandardInput = true,
                RedirectStandardOutput = true
            });
            m_process.OutputDataReceived += (sender, e) =>
            {
                if (e.Data != null) lock (m_lines) m_lines.Add(e.Data);
            };
            m_process.BeginOutputReadLine();
        }

        public string Output
        {
            get { lock (m_lines) return String.Join("\n", m_lines); }
        }

        public bool HasLine(string line)
        {
            lock (m_lines) return m_lines.Contains(line);
        }

        public void Send(string line)
        {
            m_process.StandardInput.WriteLine(line);
        }

        public void Dispose()
        {
            Send("quit");
            if (!m_process.WaitForExit(10000)) m_process.Kill();
            m_process.Dispose();
        }
    }

    /// <summary>
    /// The process's client application, started once as Program.Main starts it (demo mode, certificate created);
    /// its certificate store lies in a folder of the tests, not in the user's data folder that other test runs share.
    /// </summary>
    static class TestApplication
    {
        private static readonly Lazy<ApplicationInstance> s_started = new Lazy<ApplicationInstance>(() =>
        {
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Path.GetTempPath(), "galteTo.Tests"));
            ApplicationInstance.Default.AutoCreateCertificate = true;
            ApplicationInstance.Default.Start(null, null);
            return ApplicationInstance.Default;
        });

        public static ApplicationInstance Started
        {
            get { return s_started.Value; }
        }
    }
}
