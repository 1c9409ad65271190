using System;
using System.IO;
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
    /// is loaded at start (-dpath), connects and subscribes its item; a DDE client in the test receives the value by
    /// advise and request, and a poke writes a value to the server.
    /// </summary>
    public class BridgeTests
    {
        private const string Item = "DDE3.Value";

        [Fact]
        public void SavedConfigurationConnectsAndServesTheValueToDdeClients()
        {
            using (ServerProcess server = new ServerProcess("valberel.exe", 2))
            {
                string folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "galteto-" + Guid.NewGuid().ToString("N"))).FullName;
                string configPath = Path.Combine(folder, "ClnDdeConfigInfo.xml");
                CClnDdeConfigMgr saved = new CClnDdeConfigMgr();
                CDdeSetting setting = new CDdeSetting { OpenUri = server.Url, OpenEndPoints = "valberel [None, None]" };
                CDdeGroup group = new CDdeGroup { DdeHeader = "DDE3", VarNodeID = "ns=2;i=5001" };
                group.DdeData.Add(new CDdeData { DdeId = Item, TagNodeID = "ns=2;i=6010" });
                setting.DdeGroup.Add(group);
                saved.cClnDdeConfig.DdeSetting.Add(setting);
                Assert.True(saved.fnWriteXmlSetting(configPath));

                Program.m_options = new Program.mnCommandOptions { stOptDPath = configPath };
                MainForm form = new MainForm(TestApplication.Started);

                try
                {
                    using (DdeClient client = new DdeClient(mnOPCDDEServer.SERVICE_NAME, mnOPCDDEServer.TOPIC_TAGVALUE))
                    {
                        string advised = null;
                        client.Connect();
                        client.Advise += (sender, e) => advised = Encoding.ASCII.GetString(e.Data);
                        client.StartAdvise(Item, 1);

                        form.Show();
                        Assert.True(PumpUntil(() => advised != null, 30000), "no advise:\n" + server.Output);

                        Assert.Equal("1234.56", advised);
                        Assert.Equal("1234.56", Encoding.ASCII.GetString(client.Request(Item, 1)));
                        Assert.Equal("", Encoding.ASCII.GetString(client.Request("DDE3.Unknown", 1)));

                        // a number, then a value count that does not fit (nothing written), then a text.
                        client.Poke(Item, PokeData(1, 1, BitConverter.GetBytes(7.25)), 1);
                        Assert.True(server.WaitForOutput("Write Value: 7.25, NodeId: ns=2;i=6010", 10000), server.Output);
                        client.Poke(Item, PokeData(2, 1, BitConverter.GetBytes(9.5)), 1);
                        client.Poke(Item, PokeData(1, 2, new byte[] { 3, (byte)'8', (byte)'.', (byte)'5' }), 1);
                        Assert.True(server.WaitForOutput("Write Value: 8.5, NodeId: ns=2;i=6010", 10000), server.Output);
                        Assert.DoesNotContain("Write Value: 9.5", server.Output);
                        // a record longer than the data is refused.
                        byte[] truncated = PokeData(1, 1, BitConverter.GetBytes(1.5));
                        BitConverter.GetBytes((ushort)16).CopyTo(truncated, 10);
                        Assert.Throws<InvalidOperationException>(() => client.Poke(Item, truncated, 1));

                        // the export writes what is connected and served now; the saved DDE id stays.
                        string exportPath = Path.Combine(folder, "export.xml");
                        Assert.True(form.SaveDDeSettings(exportPath));
                        CClnDdeConfigMgr exported = new CClnDdeConfigMgr();
                        Assert.True(exported.fnLoadXmlSetting(exportPath));
                        Assert.Equal(server.Url, exported.GetUri());
                        Assert.StartsWith("valberel [None, None] [", exported.GetEndPoints());
                        CDdeData data = exported.cClnDdeConfig.DdeSetting[0].DdeGroup[0].DdeData[0];
                        Assert.Equal(Item, data.DdeId);
                        Assert.Equal("ns=2;i=6010", data.TagNodeID);
                    }
                }
                finally
                {
                    form.m_DDESvr.Unregister();
                    form.Dispose();
                    Directory.Delete(folder, true);
                }
            }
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

        private static bool PumpUntil(Func<bool> condition, int timeout)
        {
            DateTime deadline = DateTime.UtcNow.AddMilliseconds(timeout);

            while (!condition())
            {
                if (DateTime.UtcNow > deadline) return false;
                Application.DoEvents();
                Thread.Sleep(20);
            }

            return true;
        }
    }

    /// <summary>
    /// The process's client application, started once as Program.Main starts it (demo mode, certificate created).
    /// </summary>
    static class TestApplication
    {
        private static readonly Lazy<ApplicationInstance> s_started = new Lazy<ApplicationInstance>(() =>
        {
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
